using System;
using System.Collections.Specialized;
using System.Diagnostics;
using System.IO;
using Newtonsoft.Json;
using VelsaTo.Common;
using VelsaTo.Common.Models;
using VelsaTo.Common.Services;

namespace VelsaTo.Server.Project
{
    /// <summary>
    /// Starts the BMF program set in BaseSetting.BMFStartPath on a building code: BuildCode (the settings window's test),
    /// else the request's buildcode (the startbmf route).
    /// </summary>
    public class ServerForBMF2018
    {
        public NameValueCollection QueryString { get; set; }
        public string Token { get; set; }
        public string HostName { get; set; }
        public string HostPort { get; set; }
        public bool bTest { get; set; }
        public string BuildCode { get; set; }

        /// <summary>
        /// In test mode strMsg is the error text (empty once started); on the route it is {"msg": true} or {"msg": error}.
        /// </summary>
        public bool StartBMFProcess(ref string strMsg)
        {
            string error = "";
            try
            {
                string path = SettingsService.Instance.GetSetting<BaseSetting>().BMFStartPath;
                if (string.IsNullOrEmpty(path) || !File.Exists(path))
                    error = "没有找到启动文件，请在助手重新设置BMF启动路径！";
                else
                    Process.Start(new ProcessStartInfo(path, "\"" + (BuildCode ?? QueryString?["buildcode"]) + "\"") { UseShellExecute = false, WorkingDirectory = Path.GetDirectoryName(path) })?.Dispose();
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
                error = "启动BMF出现异常：" + ex.Message;
            }
            strMsg = bTest ? error : JsonConvert.SerializeObject(new { msg = error == "" ? (object)true : error });
            return error == "";
        }
    }
}
