/*
 * Carries out the commands LocalServer dispatches; each writes a small JSON answer into the ref
 * string and returns whether it succeeded. Token, host name, port and the parsed query are set by
 * the caller before any method runs, and the project methods copy them into a per-project object
 * and hand over. The three user methods share a userinfo.json file in the application base
 * directory that holds a dictionary keyed by user name. The two signing methods download a PDF
 * from the web backend, start the signing device with a callback, poll up to five minutes for it
 * and upload the signed file.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.IDCard;
using VelsaTo.Common.Models;
using VelsaTo.Common.SDK.JY;
using VelsaTo.Common.Services;
using VelsaTo.Server.Project;
using VelsaTo.Server.Project.TALNOTIX;
using VelsaTo.Server.WorkTask;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using DalteTia;
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Threading;

namespace VelsaTo.Server
{
    /// <summary>
    /// 处理请求类
    /// </summary>
    public class ServerProcess
    {
        /// <summary>
        /// Parsed from the raw URL query by the caller; the signing methods read imgid and djbh
        /// from it.
        /// </summary>
        public NameValueCollection QueryString { get; set; }

        /// <summary>
        /// SaveUserInfo turns this token into the user record it stores.
        /// </summary>
        public string Token { get; set; }

        public string HostName { get; set; }
        public string HostPort { get; set; }

        /// <summary>
        /// 保存用户信息，连接后，加密的token可在证件照下载的接口中使用。处于方便，本地服务保存后面几次连接的用户信息，以方便处理后续的工作
        /// </summary>
        /// <param name="strResult"></param>
        /// <returns></returns>
        public bool SaveUserInfo(ref string strResult)
        {
            // The answer has a single key, msg: true on success or the exception message on
            // failure.
            JObject jo = new JObject();
            try
            {
                Dictionary<string, ApplicationUser> users = new Dictionary<string, ApplicationUser>();

                // A token that yields no user leaves the file alone but still answers msg true.
                var user = FunHelper.DeserialiseUser(Token);

                if (user != null)
                {
                    // With no file the dictionary starts empty, so the first save creates a file
                    // holding one user.
                    if (File.Exists(AppDomain.CurrentDomain.BaseDirectory + "/userinfo.json"))
                    {
                        string str = File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory + "/userinfo.json");
                        users = JsonConvert.DeserializeObject<Dictionary<string, ApplicationUser>>(str);
                    }

                    // Both branches end the same way: one entry per user name, holding the most
                    // recently saved user.
                    if (!users.ContainsKey(user.UserName.ToString()))
                    {
                        users.Add(user.UserName.ToString(), user);
                    }
                    else
                    {
                        users[user.UserName] = user;
                    }

                    // The whole dictionary is rewritten on every save.
                    File.WriteAllText(AppDomain.CurrentDomain.BaseDirectory + "/userinfo.json", JsonConvert.SerializeObject(users));
                }
                jo["msg"] = true;
                strResult = JsonConvert.SerializeObject(jo);
                return true;
            }
            catch (Exception ex)
            {
                jo["msg"] = ex.Message;
                strResult = JsonConvert.SerializeObject(jo);
                return false;
            }

        }
        /// <summary>
        /// 获取保存的用户信息
        /// </summary>
        /// <param name="strMsg"></param>
        /// <param name="m_connectionID"></param>
        /// <returns></returns>
        public bool GetUserInfo(ref string strMsg, string m_connectionID)
        {
            JObject jo = new JObject();
            try
            {
                string str = "";
                // The file text is returned unparsed, as a JSON string inside the user field.
                if (File.Exists(AppDomain.CurrentDomain.BaseDirectory + "/userinfo.json"))
                {
                    str = File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory + "/userinfo.json"); jo["user"] = str;
                    //连接service,交换树
                    if (!string.IsNullOrEmpty(m_connectionID))
                    {
                        // With a connectionid the stored users are also posted to the backend
                        // under that id.
                        string url = HttpHelper.Origin + ApiUrl.SaveUserInfo;
                        var rr = HttpHelper.PostToApi(url, new { ConnectionID = m_connectionID, Connection_UserInfo = str });
                        // State 0 puts the backend's Message into msg; otherwise msg ends up
                        // holding Result.
                        if (rr.State == 0)
                            jo["msg"] = rr.Message;
                        else
                        {
                            if (rr.Result == "success") jo["msg"] = true;
                            jo["msg"] = rr.Result;//连接标识    
                        }
                    }

                }
                else
                {
                    // A missing file is not treated as an error; the method still returns true.
                    jo["msg"] = "未保存过用户";
                }

                strMsg = JsonConvert.SerializeObject(jo);
                return true;
            }
            catch (Exception ex)
            {
                jo["msg"] = ex.Message;
                strMsg = JsonConvert.SerializeObject(jo);
                return false;
            }
        }
        /// <summary>
        /// 删除缓存的用户信息
        /// </summary>
        /// <param name="strMsg"></param>
        /// <param name="m_parameter"></param>
        /// <returns></returns>
        public bool DelUserInfo(ref string strMsg, string m_parameter)
        {
            JObject jo = new JObject();
            try
            {
                Dictionary<string, ApplicationUser> users = new Dictionary<string, ApplicationUser>();

                if (File.Exists(AppDomain.CurrentDomain.BaseDirectory + "/userinfo.json"))
                {
                    string str = File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory + "/userinfo.json");
                    users = JsonConvert.DeserializeObject<Dictionary<string, ApplicationUser>>(str);
                }

                // m_parameter is a user name key. An unknown name leaves the file unchanged and
                // still answers msg true; a null name throws in ContainsKey, and the catch reports
                // failure.
                if (users.ContainsKey(m_parameter))
                {
                    users.Remove(m_parameter);
                    File.WriteAllText(AppDomain.CurrentDomain.BaseDirectory + "/userinfo.json", JsonConvert.SerializeObject(users));
                }
                jo["msg"] = true;
                strMsg = JsonConvert.SerializeObject(jo);
                return true;
            }
            catch (Exception ex)
            {
                jo["msg"] = ex.Message;
                strMsg = JsonConvert.SerializeObject(jo);
                return false;
            }
        }
        /// <summary>
        /// 仅支持pdf
        /// </summary>
        /// <param name="strMsg"></param>
        /// <returns></returns>
        public bool JYGWQ_DZQM(ref string strMsg)
        {
            JObject jo = new JObject();
            try
            {
                // A forbidden token answers false at once, before any download.
                if (CurrentUserInfo.instance.IsForbidden())
                {
                    jo["msg"] = "TOKEN验证过期，请重新登录系统！";
                    strMsg = JsonConvert.SerializeObject(jo);
                    return false;
                }

                //获取图片
                string url = HttpHelper.Origin + ApiUrl.GetScanFile + "?imgid=" + QueryString["imgid"];
                // Files go under temp/dzqm/{djbh}/ in the base directory. A new GUID in "n" form,
                // 32 hex digits, names each pair, so parallel signings for one djbh keep separate
                // input and _sign output files.
                string path = string.Format("{0}temp/dzqm/{1}/", AppDomain.CurrentDomain.BaseDirectory, QueryString["djbh"]);
                MyIO.CreateDirectory(path);
                string fileName = Guid.NewGuid().ToString("n");
                string tempFilePathIn = path + fileName + ".pdf";


                string tempFilePathOut = path + fileName + "_sign.pdf";

                // A failed download answers false with HttpHelper.LastError as msg.
                bool result = HttpHelper.HttpGetDownloadFile(url, tempFilePathIn);
                if (result)
                {
                    bool isCompleted = false;
                    // Declared outside the call so GC.KeepAlive below can reach the delegate.
                    GWQDll.CallBackGWQ_StartSign callback = null;
                    int ret = GWQDll.GWQ_StartSign(System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(tempFilePathIn),
                        System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(""),
                        System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi("2,0,450,500"),
                        System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi("test"),
                        300,
                        callback = (int ErrorCode, IntPtr SignPdfBase64, IntPtr SignNameBase64, IntPtr FingerPrintBase64, IntPtr MixBase64) =>
                        {
                            // Runs when the device finishes. On success it decodes the signed PDF
                            // from base64 into the output path; in every case it sets isCompleted
                            // to end the wait.
                            if (ErrorCode != 0)
                            {
                                jo["msg"] = $"设备返回代码 [{ErrorCode}]：" + GWQErrorCode.GetMsg(ErrorCode);
                            }
                            else
                            {
                                string Base64 = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(SignPdfBase64);
                                MyIO.WriteFileFromBase64(Base64, tempFilePathOut);
                                jo["msg"] = "签名成功";
                            }
                            isCompleted = true;
                        }
                        );


                    // A nonzero return means the device did not start, so there is no wait.
                    if (ret != 0)
                    {
                        jo["msg"] = $"设备返回代码 [{ret}]：" + GWQErrorCode.GetMsg(ret);
                    }
                    else
                    {
                        int iTimeOut = 0;
                        // 300 waits of one second give the five-minute limit; the loop ends early
                        // once the callback sets isCompleted.
                        while (!isCompleted && iTimeOut < 300)
                        {
                            Thread.Sleep(1000);
                            iTimeOut++;//设置过期时间为5分钟 
                        }
                        // The device holds the callback until it answers: keep it from being collected during the wait.
                        GC.KeepAlive(callback);
                        // Example: with no callback within 300 seconds iTimeOut reaches 300, so
                        // the operation is cancelled on the device.
                        if (iTimeOut >= 300)
                        {
                            GWQDll.GWQ_CancelOperate();
                            jo["msg"] = "操作超时";
                        }
                        else
                        {
                            // The output file exists only if the callback succeeded. A device
                            // error sent through the callback also takes the else branch, so its
                            // msg is replaced by the cancel text.
                            if (File.Exists(tempFilePathOut))
                            {
                                url = HttpHelper.Origin + ApiUrl.SaveSJCL_EditFile + "?imgid=" + QueryString["imgid"];
                                // msg holds the upload response as raw text, so the page must
                                // parse it again.
                                string json = HttpHelper.HttpPostUploadFile(url, tempFilePathOut);
                                jo["msg"] = json;
                            }
                            else
                                jo["msg"] = "签名已取消";
                        }
                    }

                    strMsg = JsonConvert.SerializeObject(jo);
                    // Returns true whenever the download worked, even after timeout, cancel or
                    // device error; the outcome is only in msg.
                    return true;
                }
                else
                {
                    jo["msg"] = HttpHelper.LastError;
                    strMsg = JsonConvert.SerializeObject(jo);
                    return false;
                }
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
                jo["msg"] = ex.Message;
                strMsg = JsonConvert.SerializeObject(jo);
                return false;
            }
        }

        /// <summary>
        /// Follows the same flow as JYGWQ_DZQM, but the PDF is fetched and saved back by djbh
        /// through the XX_DZQM endpoints instead of by imgid. The folder name comes from
        /// QueryString djbh while the URLs use the parameter; LocalServer passes the same query
        /// value for both.
        /// </summary>
        internal bool JYGWQ_DZQM_DZBD(ref string strMsg,string djbh)
        {
            JObject jo = new JObject();
            try
            {
                if (CurrentUserInfo.instance.IsForbidden())
                {
                    jo["msg"] = "TOKEN验证过期，请重新登录系统！";
                    strMsg = JsonConvert.SerializeObject(jo);
                    return false;
                }

                //获取图片
                string url = HttpHelper.Origin + ApiUrl.XX_DZQM_GetSPB + "?djbh=" + djbh;
                string path = string.Format("{0}temp/dzqm/{1}/", AppDomain.CurrentDomain.BaseDirectory, QueryString["djbh"]);
                MyIO.CreateDirectory(path);
                string fileName = Guid.NewGuid().ToString("n");
                string tempFilePathIn = path + fileName + ".pdf";


                string tempFilePathOut = path + fileName + "_sign.pdf";

                bool result = HttpHelper.HttpGetDownloadFile(url, tempFilePathIn);
                if (result)
                {
                    bool isCompleted = false;
                    // Declared outside the call so GC.KeepAlive below can reach the delegate.
                    GWQDll.CallBackGWQ_StartSign callback = null;
                    int ret = GWQDll.GWQ_StartSign(System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(tempFilePathIn),
                        System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(""),
                        System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi("2,0,450,500"),
                        System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi("test"),
                        300,
                        callback = (int ErrorCode, IntPtr SignPdfBase64, IntPtr SignNameBase64, IntPtr FingerPrintBase64, IntPtr MixBase64) =>
                        {
                            if (ErrorCode != 0)
                            {
                                jo["msg"] = $"设备返回代码 [{ErrorCode}]：" + GWQErrorCode.GetMsg(ErrorCode);
                            }
                            else
                            {
                                string Base64 = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(SignPdfBase64);
                                MyIO.WriteFileFromBase64(Base64, tempFilePathOut);
                                jo["msg"] = "签名成功";
                            }
                            isCompleted = true;
                        }
                        );


                    if (ret != 0)
                    {
                        jo["msg"] = $"设备返回代码 [{ret}]：" + GWQErrorCode.GetMsg(ret);
                    }
                    else
                    {
                        int iTimeOut = 0;
                        // Same five-minute limit: up to 300 one-second waits, ending early when
                        // the callback fires.
                        while (!isCompleted && iTimeOut < 300)
                        {
                            Thread.Sleep(1000);
                            iTimeOut++;//设置过期时间为5分钟 
                        }
                        // The device holds the callback until it answers: keep it from being collected during the wait.
                        GC.KeepAlive(callback);
                        if (iTimeOut >= 300)
                        {
                            GWQDll.GWQ_CancelOperate();
                            jo["msg"] = "操作超时";
                        }
                        else
                        {
                            if (File.Exists(tempFilePathOut))
                            {
                                // The signed file goes back to the save endpoint for the same djbh
                                // it was fetched with.
                                url = HttpHelper.Origin + ApiUrl.XX_DZQM_SaveSPB + "?djbh=" + djbh;
                                string json = HttpHelper.HttpPostUploadFile(url, tempFilePathOut);
                                jo["msg"] = json;
                            }
                            else
                                jo["msg"] = "签名已取消";
                        }
                    }

                    strMsg = JsonConvert.SerializeObject(jo);
                    // As above, true only means the download worked; timeout, cancel and device
                    // errors show only in msg.
                    return true;
                }
                else
                {
                    jo["msg"] = HttpHelper.LastError;
                    strMsg = JsonConvert.SerializeObject(jo);
                    return false;
                }
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
                jo["msg"] = ex.Message;
                strMsg = JsonConvert.SerializeObject(jo);
                return false;
            }
        }

        /// <summary>
        /// Each project wrapper copies this request's host, port, token and query into a new
        /// project object, so no project state is kept between requests.
        /// </summary>
        public bool Project_XX_JYDZQM_SPB(ref string strMsg, string djbh)
        {
            ServerProject_XX prj = new ServerProject_XX
            {
                HostName = HostName,
                HostPort = HostPort,
                Token = Token,
                QueryString = QueryString
            };

            return prj.Project_XX_JYDZQM_SPB(ref strMsg, djbh);
        }

        public bool Project_XX_BJCA_Sign(ref string strMsg)
        {
            ServerProject_XX prj = new ServerProject_XX
            {
                HostName = HostName,
                HostPort = HostPort,
                Token = Token,
                QueryString = QueryString
            };
            return prj.Project_XX_BJCA_Sign(ref strMsg);
        }

        public bool Project_XX_BJCA_Sign2(ref string strMsg)
        {
            ServerProject_XX prj = new ServerProject_XX
            {
                HostName = HostName,
                HostPort = HostPort,
                Token = Token,
                QueryString = QueryString
            };
            return prj.Project_XX_BJCA_Sign2(ref strMsg);
        }

        public bool Project_CZ_CA_PDFSIGN(ref string strMsg)
        {
            ServerProject_CZ prj = new ServerProject_CZ
            {
                HostName = this.HostName,
                HostPort = this.HostPort,
                Token = Token,
                QueryString = QueryString
            };
            return prj.Project_CZ_CA_SignPDF(ref strMsg);
        }

        /// <summary>
        /// Static call that receives only djbh from the query, not the token or host.
        /// </summary>
        public bool Project_TALNOTIX_PDFSign(ref string strMsg)
        {
            return ServerProject_TALNOTIX.Project_TALNOTIX_PDFSign(ref strMsg,QueryString["djbh"]);
        }

        public bool StartBMF2008(ref string strMsg)
        {
            // Same copying as the project wrappers, with bTest set to false.
            ServerForBMF2018 task = new ServerForBMF2018()
            {
                HostName = this.HostName,
                HostPort = this.HostPort,
                Token = Token,
                QueryString = QueryString,
                bTest = false
            };
            return task.StartBMFProcess(ref strMsg);
        }

    }
}
