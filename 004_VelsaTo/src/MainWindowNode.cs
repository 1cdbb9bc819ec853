/*
 * Routes URI-style messages to actions. Process parses the query string, stores origin, user and
 * token in CurrentUserInfo, and branches on proc_type and cmd. The branches are the project
 * handlers, a user-info upload to the web server, or the main window's dispatcher. It then shows
 * the main window unless display=none. The project handlers keep one HK_NVR window, one DH_EVS
 * window and one GWQ form and reuse them across calls. CanOpenTabScanByYWH asks the server whether
 * a business number may be scanned and opens a scan tab, reporting any failure through LastError.
 * mainWindow must be assigned before Process, SetArgs or the CanOpenTabScanByYWH error path run,
 * because they dereference it.
 */
using System;
using System.Collections.Specialized;
using System.Diagnostics;
using System.IO;
using System.Web;
using System.Windows;


using System.IO.Ports;

using System.Windows.Threading;

using VelsaTo.Common;
using VelsaTo.Common.Models;
using VelsaTo.infrastructure;
using VelsaTo.Notify;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using VelsaTo.Common.Services;
using VelsaTo.Common.Helpers;

namespace VelsaTo
{
    public class MainWindowNode
    {
        private VelsaTo.Common.Models.ScanType m_scanType;
        public MainWindow mainWindow;
        /// <summary>
        /// Held between calls so that a recording window already open for one DJBH blocks uploads
        /// for a different DJBH until it exits.
        /// </summary>
        private VelsaTo.Pages.Project.GalneBex.HK_NVR Nvr;
        private VelsaTo.Pages.Project.GalneBex.DH_EVS Evs;
        public string LastError { get; private set; } = string.Empty;

        public MainWindowNode()
        {
            // The default scan type is read once, when the object is constructed.
            m_scanType = VelsaTo.Common.Services.SettingsService.Instance.GetSetting<BaseSetting>().DefaultScanType;
        }

        public void Process(string strMsg)
        {
            // Throws for a string that is not an absolute URI, and Process does not catch it, so
            // the caller gets the exception.
            var uri = new Uri(strMsg);
            string s2 = uri.Query;
            var parameters = HttpUtility.ParseQueryString(s2);
            CurrentUserInfo.instance.Origin = string.IsNullOrEmpty(parameters["origin"])?"http://"+ parameters["hostname"]+":"+ parameters["port"]: parameters["origin"];
            CurrentUserInfo.instance.UserName = parameters["user"];
            CurrentUserInfo.instance.Token = parameters["token"];
            switch (parameters["proc_type"])
            {
               case "project":
                    ProcessProject(parameters);
                    break;               
               // Also taken when proc_type is absent, because the switch value is then null.
               default:
                    if (parameters["cmd"] == "getuserinfo") //导入WEB的用户信息
                    {
                        mainWindow.mFun.SetUserInfoToWEB(parameters);
                    }
                    else
                    {
                        this.SetArgs(strMsg);
                    }
                    break;
            }
            // An absent display parameter is null, which is not "none", so the window is shown.
            if (parameters["display"]!="none")
            {
                mainWindow.Show();                
                mainWindow.Activate();
            }
        }

        /// <summary>
        /// 1.根据业务号请求可否打开及操作号，
        /// 2.打开扫描工作页
        /// </summary>
        /// <param name="strDJBH"></param>
        /// <returns></returns>
        public bool CanOpenTabScanByYWH(String strDJBH)
        {
            try
            {
                if (string.IsNullOrEmpty(strDJBH))
                {
                    this.LastError = "传入参数为空";
                    return false;
                }
                if (VelsaTo.Common.Models.CurrentUserInfo.instance.AppUser == null)
                {
                    this.LastError = "未能获取当前用户信息，请从网站启动本程序";
                    return false;
                }

                if (string.IsNullOrEmpty(VelsaTo.Common.Models.CurrentUserInfo.instance.Origin))
                {
                    this.LastError = "未能获取当前主机信息，请从网站启动本程序";
                    return false;
                }

                var userId = VelsaTo.Common.Models.CurrentUserInfo.instance.AppUser.Id.ToString();
                var url = VelsaTo.Common.Helpers.HttpHelper.Origin + VelsaTo.Common.Helpers.ApiUrl.CanOpenYW + "?djbh=" + strDJBH + "&userid=" + userId;
                var resp = VelsaTo.Common.Helpers.HttpHelper.Get(url);
                // A State of 0 marks a failed request, and the helper's Message becomes the error
                // text.
                if (resp.State == 0)
                {
                    this.LastError = resp.Message;
                    return false;
                }
                var result = resp.Result;
                //1+OPID
                //-1+msg
                if (result.StartsWith("1"))
                {
                    this.LastError = result.Substring(2);
                }
                else
                {
                    this.LastError = result;
                    return false;
                }
                // Dropping the first two characters leaves only the JSON. Continuing the example,
                // this yields {"opid":"42"}.
                result = resp.Result.Substring(2);
                var json = JsonConvert.DeserializeObject(result) as JObject;
                var nc = new System.Collections.Specialized.NameValueCollection();
                nc.Add("djbh", strDJBH);
                // If the reply is not a JSON object or has no opid, a NullReferenceException is
                // raised here and handled by the catch below.
                nc.Add("opid", json["opid"].ToString());
                var work = new Pages.Scan.Work.ScanWork() { QueryString = nc, Title = "扫描"+strDJBH };
                CmdDispatch.Instance.OpenTabWithWorker(work, false);
                return true;
            }
            catch (Exception ex)
            {
                this.LastError = "指定业务号进行扫描出现异常：" + ex.Message;
                MyLog.Log("指定业务号进行扫描出现异常", ex);
                mainWindow.EndWait();
                return false;
            }
        }

        /// <summary>
        /// 清除旧的历史文件目录 
        /// </summary>
        public void ClearTemp()
        {
            // A single try covers all deletions, so the first failure, such as a locked file,
            // skips the remaining folders.
            try
            {
                var dir = AppDomain.CurrentDomain.BaseDirectory;
                var path = dir + "\\ScanTemp\\";
                if (Directory.Exists(path)) Directory.Delete(path,true);

                path = dir + "\\temp\\";
                if (Directory.Exists(path)) Directory.Delete(path, true);

                path = dir + "\\temp\\psf";
                if (Directory.Exists(path)) Directory.Delete(path,true);

                path = dir + "\\历史记录\\";
                if (Directory.Exists(path))
                {
                    DirectoryInfo d = new DirectoryInfo(path);
                    foreach (DirectoryInfo d1 in d.GetDirectories())
                    {
                        // Removes history subfolders created more than one calendar month ago,
                        // compared by creation time. For example, on the 20th, folders created
                        // before the 20th of the previous month are deleted.
                        if (d1.CreationTime < DateTime.Now.AddMonths(-1)) d1.Delete(true);
                    }
                }
            }
            catch (Exception ex)
            {
                VelsaTo.Common.MyLog.Log(ex);
            }
        }
        
        /// <summary>
        /// 取得当前用户信息，通过内部接口传给WEB服务器
        /// </summary>
        /// <param name="nc"></param>
        public void SetUserInfoToWEB(NameValueCollection nc)
        {
            try
            {
                var hostname = nc["hostname"];
                var port = nc["port"];
                var myConnId = nc["connectionid"];
                string json = "";
                string filePath = System.AppDomain.CurrentDomain.BaseDirectory + "userinfo.json";
                // Nothing is sent unless both the saved userinfo.json exists and a connectionid
                // was supplied.
                if (File.Exists(filePath))
                {
                    json = File.ReadAllText(filePath);
                    if (!string.IsNullOrEmpty(myConnId ))
                    {
                        var url =  VelsaTo.Common.Helpers.HttpHelper.Origin + "/api/ClientAPI/SetUserInfo";
                        // The anonymous object's property names come from the variable names,
                        // myConnId and strUserInfoJson.
                        var content = new { myConnId, strUserInfoJson= json };
                        var resp = HttpHelper.PostToApi(url, content);                        
                    }
                    
                }
            }
            catch (Exception ex)
            {
                MyLog.Log("MainWindow.SetUserInfo2WEB", ex);
            }
        }
        public void SetArgs(string strMsg)
        {
            try
            {
                // A chrome-extension message makes the program read one message from standard
                // input, show it, and write a fixed reply to standard output.
                if (strMsg.StartsWith("chrome-extension"))
                {
                    var read = GoogleExchange.OpenStandardStreamIn();
                    MessageBox.Show(read);
                    GoogleExchange.OpenStandardStreamOut("后台程序返回消息");
                }
                else
                {
                    // Other messages go to the main window's dispatcher. When it returns false,
                    // its ErrorMsg is shown.
                    if (!mainWindow.m_dispatch.DispatchWork(strMsg))
                    {
                        MessageHelper.instanse.Error("错误", mainWindow.m_dispatch.ErrorMsg);
                    }
                }
            }
            catch (Exception ex)
            {
                VelsaTo.Notify.MessageHelper.instanse.Error("错误", ex.Message);
            }
            
        }

        #region ProcessProject=============================================
        private void ProcessProject(NameValueCollection urlPara)
        {
            // A cmd that matches neither case is ignored.
            switch (urlPara["cmd"])
            {
                case "HKVISION_NVR_UPLOAD":
                    RECORD_UPLOAD(urlPara);
                    break;
                case "TALNOTIX_GWQ":
                    TALNOTIX_GWQ(urlPara);
                    break;
            }
        }

        public void RECORD_UPLOAD(NameValueCollection para)
        {
            var appSetting = SettingsService.Instance.GetSetting<DeviceConfig>();
            // The device setting chooses the recorder. Any value other than DH_EVS, including
            // HK_NVR, goes to the HK_NVR path.
            switch (appSetting.RecordType)
            {
                case RecordType.HK_NVR:
                    HKVISION_NVR_UPLOAD(para);
                    break;
                case RecordType.DH_EVS:
                    DAHUA_EVS_UPLOAD(para);
                    break;
                default:
                    HKVISION_NVR_UPLOAD(para);
                    break;
            }
        }

        public void HKVISION_NVR_UPLOAD(NameValueCollection para)
        {
            string ss = "";
            // A forbidden user session stops the upload with a warning, before any window is
            // created.
            if (CurrentUserInfo.instance.IsForbidden(ref ss))
            {
                MessageHelper.instanse.Warning(ss, "登录超时，请重新登录系统！");
                return;
            }
            // A new window is created only when none exists or the previous one has exited. DJBH,
            // Host and Port are therefore fixed at creation, and a repeat call for the same DJBH
            // keeps the earlier host and port.
            if (Nvr == null || Nvr.isExited)
            {
                Nvr = new Pages.Project.GalneBex.HK_NVR() { DJBH = para["DJBH"], Host = para["hostname"], Port = para["port"] };
            }
            else
            {
                // For example, if the window is recording DJBH A, a request for B is refused with
                // a warning, while a repeat request for A just shows the existing window again.
                if (Nvr.DJBH != para["DJBH"])
                {
                    MessageHelper.instanse.Warning("提示", "正在录像中，请先办结之前业务：" + Nvr.DJBH);
                    return;
                }
            }
            Nvr.Show();
        }

        public void DAHUA_EVS_UPLOAD(NameValueCollection para)
        {
            string ss = "";
            if (CurrentUserInfo.instance.IsForbidden(ref ss))
            {
                MessageHelper.instanse.Warning(ss, "登录超时，请重新登录系统！");
                return;
            }
            // Follows the same rules as the HK_NVR path: one DH_EVS window is kept, and a
            // different DJBH is refused while it is open.
            if (Evs == null || Evs.isExited)
            {
                Evs = new Pages.Project.GalneBex.DH_EVS() { DJBH = para["DJBH"], Host = para["hostname"], Port = para["port"] };
            }
            else
            {
                if (Evs.DJBH != para["DJBH"])
                {
                    MessageHelper.instanse.Warning("提示", "正在录像中，请先办结之前业务：" + Evs.DJBH);
                    return;
                }
            }
            Evs.Show();
        }

        private VelsaTo.Pages.Project.GardeRix.Form_GWQ_WELSANEX form_talnotix_gwq { get; set; }

        private void TALNOTIX_GWQ(NameValueCollection urlPara)
        {
            // The form is created once, minimized. Later calls only replace its UrlPara.
            if (form_talnotix_gwq == null) form_talnotix_gwq = new Pages.Project.GardeRix.Form_GWQ_WELSANEX() { UrlPara = urlPara, WindowState= System.Windows.Forms.FormWindowState.Minimized };
            else form_talnotix_gwq.UrlPara = urlPara;

            // Show immediately followed by Hide leaves the form hidden while CMD runs with the
            // proc_cmd value.
            form_talnotix_gwq.Show();
            form_talnotix_gwq.Hide();
            form_talnotix_gwq.CMD(urlPara["proc_cmd"]);
        }
  
        #endregion//ProcessProject============================================
    }
}
