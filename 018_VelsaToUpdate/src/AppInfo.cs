/*
 * Loads and saves the updater's settings as App.json in the application's base folder. GetInstance
 * reads the file when it exists, or else returns an instance with every field empty. Save writes
 * the current values back and turns any write error into false.
 */
using Newtonsoft.Json;
using System;
using System.IO;
namespace VelsaTo.Update {
    public class AppInfo {
        private AppInfo() {
            version = "";
            service = "";
            update = "";
            inner_version = "";
        }

        public string version { get; set; }
        /// <summary>
        /// GetPatch appends update to this value to build the request address, and an empty value
        /// stops the update.
        /// </summary>
        public string service { get; set; }
        public string update { get; set; }
        public string inner_version { get; set; }

        public static AppInfo GetInstance() {
            string path = AppDomain.CurrentDomain.BaseDirectory + "/App.json";
            if(File.Exists(path)) {
                return JsonConvert.DeserializeObject<AppInfo>(File.ReadAllText(path));
            } else {
                return new AppInfo();
            }
        }
        public bool Save() {
            try {
                string json = JsonConvert.SerializeObject(this);
                string path = AppDomain.CurrentDomain.BaseDirectory + "/App.json";
                File.WriteAllText(path, json);
                return true;
            } catch(Exception) {
                return false;
            }
        }
    }
}
