/*
 * Stores settings objects as indented JSON files under a config folder in the application base
 * directory, one file per settings type or per given name. Get and Save build the same path from
 * CONFIG_BASE_DIR, an optional subfolder and the name, so an object saved under a name is read
 * back under that name. Get falls back to the object passed in whenever the file is missing or
 * cannot be read.
 */
using Newtonsoft.Json;
using System;
using System.IO;

namespace VelsaTo.Common.Helpers
{
    public class MySetting
    {
        /// <summary>
        /// Public and writable, so changing it moves every later Get and Save to another root
        /// folder.
        /// </summary>
        public static String CONFIG_BASE_DIR = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config");
        private MySetting() { }

        /// <summary>  
        /// 读取设置信息  
        /// </summary>  
        /// <typeparam name="T">设置对应的类型</typeparam>  
        /// <param name="settings">以类型名称作为文件名</param>  
        /// <param name="folderName">文件夹名，默认为config</param>  
        /// <returns></returns>  
        public static T Get<T>() where T : new() => Get(new T());

        public static T Get<T>(T settings, String folderName = "")
        {
            try
            {
                // The file name comes from the runtime type of settings, not from T, and
                // Path.Combine skips an empty folderName, so a BaseSetting instance maps to
                // config\BaseSetting.json.
                String filePath = Path.Combine(CONFIG_BASE_DIR, folderName, settings.GetType().Name + ".json");
                if (File.Exists(filePath))
                {
                    // The file replaces the defaults as a whole: properties absent from the JSON
                    // take T's own initial values, not those of the passed object. Read or parse
                    // errors are logged, and the passed object is returned.
                    return JsonConvert.DeserializeObject<T>(File.ReadAllText(filePath));
                }
                return settings;
            }
            catch (Exception ex)
            {
                MyLog.Log("获取[" + typeof(T).Name + "]类型的设置信息出现异常", ex);
                return settings;
            }
        }


        /// <summary>  
        /// 读取设置信息  
        /// </summary>  
        /// <typeparam name="T">设置对应的类型</typeparam>  
        /// <param name="settings">以类型名称作为文件名</param>  
        /// <param name="folderName">文件夹名，默认为config</param>  
        /// <returns></returns>  
        public static T Get<T>(T settings, String fileName, String folderName = "")
        {
            try
            {
                // Same lookup as above, but with an explicit file name, so several objects of one
                // type can be kept apart.
                String filePath = Path.Combine(CONFIG_BASE_DIR, folderName, fileName + ".json");
                if (File.Exists(filePath))
                {
                    return JsonConvert.DeserializeObject<T>(File.ReadAllText(filePath));
                }
                return settings;
            }
            catch (Exception ex)
            {
                MyLog.Log("获取[" + typeof(T).Name + "]类型的设置信息出现异常", ex);
                return settings;
            }
        }


        /// <summary>  
        /// 保存设置信息  
        /// </summary>  
        /// <typeparam name="T">设置对应的类型</typeparam>  
        /// <param name="settings">以类型名称作为文件名</param>  
        /// <param name="folderName">文件夹名，默认为config</param>  
        /// <returns></returns>  
        public static Boolean Save<T>(T settings, String folderName = "")
        {
            try
            {
                // Creates the folder on the first save and overwrites any existing file; errors
                // are logged and reported as false.
                String filePath = Path.Combine(CONFIG_BASE_DIR, folderName, settings.GetType().Name + ".json");
                if (!Directory.Exists(Path.GetDirectoryName(filePath)))
                {
                    Directory.CreateDirectory(Path.GetDirectoryName(filePath));
                }
                File.WriteAllText(filePath, JsonConvert.SerializeObject(settings, Formatting.Indented));
                return true;
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
                return false;
            }
        }

        /// <summary>  
        /// 保存设置信息  
        /// </summary>  
        /// <typeparam name="T">设置对应的类型</typeparam>  
        /// <param name="settings">以类型名称作为文件名</param>  
        /// <param name="folderName">文件夹名，默认为config</param>  
        /// <returns></returns>  
        public static Boolean Save<T>(T settings,String fileName,String folderName = "")
        {
            try
            {
                String filePath = Path.Combine(CONFIG_BASE_DIR, folderName, fileName+ ".json");
                if (!Directory.Exists(Path.GetDirectoryName(filePath)))
                {
                    Directory.CreateDirectory(Path.GetDirectoryName(filePath));
                }
                File.WriteAllText(filePath, JsonConvert.SerializeObject(settings, Formatting.Indented));
                return true;
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
                return false;
            }
        }
    }
}
