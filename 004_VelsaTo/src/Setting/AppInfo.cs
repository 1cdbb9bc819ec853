/*
 * Holds the version and update-server fields stored in App.json next to the executable.
 * GetInstance deserializes a fresh object on every call, and Save writes the current values back
 * as indented JSON. HasUpdate posts the version fields to service followed by update.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using Newtonsoft.Json;
using System;

namespace VelsaTo.Setting
{
    public class AppInfo
    {

        /// <summary>
        /// These defaults apply when App.json is missing or unreadable. They also apply to
        /// properties the JSON omits, since Json.NET falls back to this non-public constructor.
        /// </summary>
        private AppInfo()
        {
            this.version = "";
            this.service = "";
            this.update = "";
            this.inner_version = "0";
            this.beta = false;
        }

        public static AppInfo GetInstance()
        {
            try
            {
                // A missing file, or any read or parse error, returns defaults instead of
                // throwing.
                string cfgpath = AppDomain.CurrentDomain.BaseDirectory + "/App.json";
                if (System.IO.File.Exists(cfgpath))
                {
                    string content = System.IO.File.ReadAllText(cfgpath);
                    AppInfo appInfo = JsonConvert.DeserializeObject<AppInfo>(content);
                    return appInfo;
                }
                return new AppInfo();
            }
            catch (Exception)
            {
                return new AppInfo();
            }
            
        }

        /// <summary>
        /// 判断配置文件是否存在以确定是否已配置设备
        /// </summary>
        /// <returns></returns>
        public bool HasDeviceConfig()
        {
            // Only the file's existence is checked; its contents are not read.
            string cfgpath = AppDomain.CurrentDomain.BaseDirectory + "config\\DeviceConfig.config";

            MyLog.Log("启动配置项路径:" + cfgpath);

            return System.IO.File.Exists(cfgpath);
        }

        /// <summary>
        /// 判断是否有更新
        /// </summary>
        /// <returns></returns>
        public bool HasUpdate()
        {
            try
            {
                // Joins the two parts with no separator: service "A/" and update "b" give "A/b".
                string strUrl = String.Format("{0}{1}", this.service, this.update);

                var resultObj = HttpHelper.PostToApi(strUrl, new
                {
                    version=this.version,
                    innerVersion=this.inner_version,
                    cmd = "checkPatch"
                });
                // State 0 means no update, and any other state counts as an update. Any exception,
                // such as a network failure, counts as no update.
                if (resultObj.State == 0)
                {
                    return false;
                }

                return true;

            }
            catch (System.Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// 保存
        /// </summary>
        /// <returns></returns>
        public bool Save()
        {
            try
            {
                // Overwrites App.json with all five properties, and returns false instead of
                // throwing when the write fails.
                string jsonObj = JsonConvert.SerializeObject(this,Formatting.Indented);

                //保存
                string local_service = AppDomain.CurrentDomain.BaseDirectory + "/App.json";
                System.IO.File.WriteAllText(local_service, jsonObj);

                return true;

            }
            catch (System.Exception)
            {
                return false;
            }
        }

        //软件版本号，动态设定
        public string version { get; set; }

        //软件内置版号
        public string inner_version { get; set; }

        //服务器通知的地址
        public string service { get; set; }

        //更新地址
        public string update { get; set; }

        //是否为软件测试服务器
        public bool beta { get; set; }

    }
}
