/*
 * Runs a local HTTP listener on localhost that takes commands from a web page as query-string
 * parameters and answers with JSON, wrapped in a JSONP callback when one is given. The static
 * constructor reads the port and path from settings and creates the single Instance. StartServer
 * opens the listener, and each accepted request first arms the next accept, then goes through
 * HttpListerAsyncResult, which sets CORS headers, stores origin, token and user in the shared
 * CurrentUserInfo, and calls ProcessCommand. ProcessCommand maps the lowercased cmd to a
 * ServerProcess method, a read task run in place, or ReadCardAndSave2DB, which reads an ID card
 * and uploads the result to the web backend. The listener, running flag and last error are static
 * and shared by every caller.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Common.Services;
using VelsaTo.Server.Project;
using VelsaTo.Server.WorkTask;
using VelsaTo.Server.Task;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;

namespace VelsaTo.Server
{
    public class LocalServer
    {
        // A JSONP callback is written back only when it is a script name.
        static readonly System.Text.RegularExpressions.Regex CallbackName = new System.Text.RegularExpressions.Regex(@"^[\w$.]+\z");

        /// <summary>
        /// Runs once before the class is first used. Port and path name are read from ServerSetting
        /// only here, so StartServer always uses the values loaded at that moment. It also
        /// registers the factory that ReadCardTask uses for its terminal card reader.
        /// </summary>
        static LocalServer()
        {
            m_strPort = string.Empty;
            m_strPathName = string.Empty;

            Instance = new LocalServer();
            m_bRunning = false;
            m_strLastError = string.Empty;

            var _SetServer = SettingsService.Instance.GetSetting<ServerSetting>();
            m_strPathName = _SetServer.PathName;
            m_strPort = _SetServer.Port;
            ReadCardTask.TerminalCardReader = () => new Project.TALNOTIX.HLSTIDCardServicesImpl();
        }

        /// <summary>
        /// Private, so Instance is the only object; all state is static anyway.
        /// </summary>
        private LocalServer()
        {

        }

        static string m_strPort;
        static string m_strPathName;
        public static LocalServer Instance;
        /// <summary>
        /// Replaced each time StartServer runs while m_bRunning is false; the accept callback reads
        /// it on every request.
        /// </summary>
        static HttpListener m_httpListener { get; set; }
        /// <summary>
        /// Set true only after Start succeeds and false by StopServer; StartServer checks it so a
        /// second listener is never opened.
        /// </summary>
        static bool m_bRunning;
        /// <summary>
        /// Holds the message of the last failed start; a later successful start does not clear it.
        /// </summary>
        static string m_strLastError;

        public bool IsRunning { get { return m_bRunning; } }

        public string LastError { get { return m_strLastError; } }

        public bool StartServer()
        {
            try
            {
                if (m_bRunning)
                {
                    return true;
                }
                string strPrefixes = $"http://localhost:{m_strPort}/{m_strPathName}";
                if (!strPrefixes.EndsWith("/")) strPrefixes += "/";
                m_httpListener = new HttpListener();                

                m_httpListener.AuthenticationSchemes = AuthenticationSchemes.Anonymous;
                m_httpListener.Prefixes.Add(strPrefixes);
                // Start can throw, for example when the prefix is already taken or not permitted;
                // the catch then leaves m_bRunning false and fills LastError.
                m_httpListener.Start();
                m_bRunning = true;

                // Only one accept is pending at a time; each callback arms the next one before
                // handling its own request.
                m_httpListener.BeginGetContext(HttpListerAsyncResult, null);
                return true;
            }
            catch (Exception ex)
            {
                m_strLastError = $"启动服务出现异常：{ex.Message}";
                MyLog.Log(m_strLastError);
                return false;
            }
        }

        private void HttpListerAsyncResult(IAsyncResult ar)
        {
            // After StopServer the pending accept completes with the listener closed; returning
            // here calls no EndGetContext and arms no new accept, which ends the loop.
            if (!m_httpListener.IsListening) return;
            /*
             * 字段	            类型	默认值	    说明
                success	        int	    0	命令执行成功或失败
                lasterror	    string	空	        失败原因，成功则为空
                message	        object	Null	    ocx返回的数据
             */
            HttpListenerContext context = null;
            // start the next listen before doing the current one, to allow simultaneous requests
            m_httpListener.BeginGetContext(HttpListerAsyncResult, null);
            try
            {
                // If EndGetContext throws, context stays null, so the catch only logs and writes
                // no answer.
                context = m_httpListener.EndGetContext(ar);//获取请求的上下文                
                // These headers are set before the method check, so both the preflight and the
                // real request carry them and a page from any origin may call the service, sending
                // ID and PW headers.
                context.Response.AppendHeader("Access-Control-Allow-Origin", "*");// 允许外域访问//跨域
                context.Response.AppendHeader("Access-Control-Allow-Headers", "ID,PW");
                context.Response.AppendHeader("Access-Control-Allow-Method", "post");
                context.Response.ContentType = "application/json;charset=UTF-8";
                context.Response.AddHeader("Content-type", "application/json");
                context.Response.ContentEncoding = Encoding.UTF8;

                // Browsers send OPTIONS as a CORS preflight; it gets 200 with the headers above
                // and an empty body, and no command runs.
                if (context.Request.HttpMethod.ToUpper() == "OPTIONS")
                {
                    context.Response.StatusCode = 200;//设置返回给客服端http状态代码
                    using (StreamWriter writer = new StreamWriter(
                        context.Response.OutputStream,
                        Encoding.UTF8))
                    {
                        writer.Flush();
                    }
                    return;
                }

                /*
                 cmd        必选参数    命令类型，字符串
                 origin     请求者域名及端口；如果origin为空，将根据请求者的hostname和port组合成http://hostname:port
                 token      token字符串
                 user       用户名
                 callback   可选参数    页面回调函数名，字符串；如果不提供或不是函数名，直接返回数据
                 */
                string CurrentOrigin = string.IsNullOrEmpty(context.Request.QueryString["origin"]) ? "http://" + context.Request.QueryString["hostname"] + ":" + context.Request.QueryString["port"] : context.Request.QueryString["origin"];
                CurrentUserInfo.instance.Origin = CurrentOrigin;
                CurrentUserInfo.instance.Token = context.Request.QueryString["token"];
                CurrentUserInfo.instance.UserName = context.Request.QueryString["user"];


                string result = string.Empty;

                // A missing or empty cmd still answers status 200 with success 0, not an HTTP
                // error.
                if (string.IsNullOrEmpty(context.Request.QueryString["cmd"]))//客户机未传入命令字符串
                {
                    var oResult = new { success = 0, lasterror = "没有检测到传入的命令", message = "" };
                    result = JsonConvert.SerializeObject(oResult);
                }
                else
                {
                    // The bool returned by ProcessCommand is not used here; success or failure
                    // reaches the client only inside the JSON in result.
                    ProcessCommand(context.Request, ref result);
                }

                context.Response.StatusCode = 200;
                using (StreamWriter writer = new StreamWriter(
                    context.Response.OutputStream,
                    Encoding.UTF8))
                {
                    // The same name check guards the error answer below, so a callback value that
                    // fails it gets plain JSON in both paths.
                    if (CallbackName.IsMatch(context.Request.QueryString["callback"] ?? ""))
                    {
                        writer.Write(context.Request.QueryString["callback"] + "(" + result + ")");
                    }
                    else
                    {
                        writer.Write(result);
                    }
                    writer.Flush();
                }
            }
            catch (Exception ex)
            {
                // ProcessCommand catches its own exceptions, so only failures outside it arrive
                // here; they are answered with status 500 and the same success, lasterror, message
                // shape.
                MyLog.Log(ex);
                if (context != null)
                {
                    try
                    {
                        context.Response.StatusCode = 500;
                        using (StreamWriter writer = new StreamWriter(
                            context.Response.OutputStream,
                            Encoding.UTF8))
                        {
                            var formatResult = JsonConvert.SerializeObject(new { success = 0, lasterror = ex.Message, message = "" });
                            if (CallbackName.IsMatch(context.Request.QueryString["callback"] ?? ""))
                            {
                                writer.Write(context.Request.QueryString["callback"] + "(" + formatResult + ")");
                            }
                            else
                                writer.Write(formatResult);
                            writer.Flush();
                        }
                    }
                    catch (Exception)
                    {
                        // The client is gone or the answer is already sent: no error answer can follow.
                    }
                }

            }


        }

        /// <summary>
        /// Returns true whether or not a listener was running. Stop ends the pending accept, whose
        /// callback then finds IsListening false and stops re-arming.
        /// </summary>
        public bool StopServer()
        {
            if (m_bRunning)
            {
                m_bRunning = false;
                m_httpListener.Stop();
            }
            return true;
        }

        /// <summary>
        /// Fills strMsg with the JSON answer for the query's cmd and returns whether it succeeded.
        /// Every exception, including an unknown command, becomes a success 0 answer here and is
        /// logged with its full stack trace.
        /// </summary>
        private bool ProcessCommand(HttpListenerRequest Request, ref string strMsg)
        {
            try
            {
                IBackgroundTask task = null;

                // A new ServerProcess per request carries the token, host, port and the whole
                // query, parsed again from the raw URL, into the handler.
                ServerProcess processCommand = new ServerProcess();
                processCommand.Token = Request.QueryString["token"];
                processCommand.HostPort = Request.QueryString["port"];
                processCommand.HostName = Request.QueryString["hostname"];
                processCommand.QueryString = System.Web.HttpUtility.ParseQueryString(Request.Url.Query);

                // Matching goes through ToLower, so "READ001" and "read001" reach the same case.
                // Cases that return hand back the handler's own result and message.
                switch (Request.QueryString["cmd"].ToLower())
                {
                    case "saveuserinfo":
                        return processCommand.SaveUserInfo(ref strMsg);
                    case "getuserinfo":
                        return processCommand.GetUserInfo(ref strMsg, Request.QueryString["connectionid"]);
                    case "deluserinfo":
                        return processCommand.DelUserInfo(ref strMsg, Request.QueryString["parameter"]);

                    case "xx_dzqm_spb":
                        return processCommand.Project_XX_JYDZQM_SPB(ref strMsg,Request.QueryString["djbh"]);
                    case "xx_bjca_sign":
                        return processCommand.Project_XX_BJCA_Sign(ref strMsg);
                    case "xx_bjca_sign2":
                        return processCommand.Project_XX_BJCA_Sign2(ref strMsg);
                    case "jygwq_dzqm":
                        return processCommand.JYGWQ_DZQM(ref strMsg);
                    case "jygwq_dzqm_dzbd":
                        return processCommand.JYGWQ_DZQM_DZBD(ref strMsg,Request.QueryString["djbh"]);
                    case "cz_ca_pdfsign":
                        return processCommand.Project_CZ_CA_PDFSIGN(ref strMsg);
                    case "talnotix_pdfsign":
                        return processCommand.Project_TALNOTIX_PDFSign(ref strMsg);
                    case "startbmf":
                        return processCommand.StartBMF2008(ref strMsg);

                    // The two read commands only pick a task here; it is run after the switch.
                    case "read001"://阅读身份证
                        task = new ReadCardTask(Request.QueryString["type"], Request.QueryString["param"]);
                        break;
                    case "read002"://阅读USB交易证书
                        task = new ReadKeyTask(Request.QueryString["parameter"]);
                        break;
                    case "read003":
                        // The request is passed along so the upload can read djbh and rylx from
                        // it.
                        bool result = ReadCardAndSave2DB(Request, Request.QueryString["type"], Request.QueryString["param"], ref strMsg);
                        return result;

                    case "project":
                        return Project.ProjectService.Run(ref strMsg, Request.QueryString);
                }



                // Reached for any cmd with no case; the exception is caught below, so the client
                // gets the not-found text inside lasterror.
                if (task == null)
                {
                    throw new ArgumentNullException($"未能找到命令【{Request.QueryString["cmd"]}】的处理程序");
                }


                // Work is called on this request's thread with a null argument, and its JSON
                // result is taken right after it returns.
                task.Work(null);
                strMsg = task.GetJsonResult();
                return true;
            }
            catch (Exception ex)
            {
                string LastError = $"执行命令【{Request.QueryString["cmd"]}】出现异常：{ex.Message}";
                var oResult = new { success = 0, lasterror = LastError, message = "" };
                strMsg = JsonConvert.SerializeObject(oResult);

                MyLog.Log($"执行命令【{Request.QueryString["cmd"]}】出现异常：{ex.ToString()}");
                return false;
            }

        }

        /// <summary>
        /// 读卡或读指纹，并把照片上传到Web端，然后返回结果
        /// </summary>
        /// <param name="strKeyType"></param>
        /// <param name="strParam"></param>
        /// <param name="strResult"></param>
        /// <returns></returns>
        public static bool ReadCardAndSave2DB(HttpListenerRequest Request, string strKeyType, string strParam, ref string strResult)
        {
            // 0： 拍摄照片；1：用户上传照片
            var UsePhoto = (string.IsNullOrEmpty(strParam) ? "0" : strParam);

            // strParam defaults to "0" when empty. The chosen value goes to the reader task and
            // later decides between file upload and base64 upload for SFZ_New readers.
            IBackgroundTask task = new ReadCardTask(strKeyType, UsePhoto);
            task.Work(null);

            string jsonResult = task.GetJsonResult();
            // The reader's JSON is parsed into WorkResult; message then holds the card data as a
            // JObject, which the steps below read and extend.
            var result = JsonConvert.DeserializeObject<WorkResult>(jsonResult);
            // A failed read returns the reader's own JSON untouched and uploads nothing.
            if (result.success == 0)
            {
                //出现错误，直接返回
                strResult = jsonResult;
                return false;
            }
            else
            {
                DeviceConfig _ConfigSetting = SettingsService.Instance.GetSetting<DeviceConfig>();
                //当身份证阅读器时，由项目上传数据
                if (_ConfigSetting.CardReader == CardReaderType.SFZ_None)
                {
                    strResult = jsonResult;
                    return true;
                }

                // IsForbidden may return null, and only true stops the upload. When called from
                // ProcessCommand, the exception becomes a success 0 answer there.
                bool? forbidden = HttpHelper.IsForbidden();
                if (forbidden != null && forbidden == true)
                {
                    throw new UnauthorizedAccessException($"您无权访问后台服务。请登陆或者重连");
                }


                //从读卡结果中取出图片路径           
                JObject joResult = result.message as JObject;
                // The card data must carry photopath; it names the photo file sent by the
                // file-upload branches.
                string photoId = joResult["photopath"].ToString();

                Dictionary<string, string> dic = new Dictionary<string, string>();
                // idinfo carries the whole card record as JSON text in every branch.
                dic["idinfo"] = result.message.ToString();

                string saveSFZXX_Result = string.Empty;


                // strKeyType is checked first: "JY" posts the photo bytes as a file, "JY_COMPARE"
                // posts base64 card and face images with the compare flag, and any other value
                // falls through to the reader type.
                if (strKeyType == "JY")
                {
                    string url = HttpHelper.Origin + ApiUrl.SaveSFZXX;
                    // pInfo_jy must be an IDCardInfo here; its photo bytes are sent together with
                    // the photopath name.
                    saveSFZXX_Result = HttpHelper.HttpPostDataAndFile(url, dic, photoId, ((DalteTia.IDCardInfo)(task as ReadCardTask).pInfo_jy).PhotoOfByte);
                }
                else if (strKeyType == "JY_COMPARE")//交易新标准
                {
                    var info = (task as ReadCardTask).pInfo_jy;
                    dic["photo_card"] = info.base64_ID;
                    dic["djbh"] = Request?.QueryString["djbh"];
                    dic["photo_compare"] = info.base64_Face;
                    dic["photo_passFlag"] = info.passFlag.ToString();
                    // rylx defaults to "0" when missing; djbh is null if Request is null.
                    dic["rylx"] = string.IsNullOrEmpty(Request?.QueryString["rylx"]) ? "0" : Request?.QueryString["rylx"];

                    string url = HttpHelper.Origin + ApiUrl.SaveSFZXX_JY;
                    saveSFZXX_Result = HttpHelper.HttpPostToApi(url, dic);
                }
                else//阅读身份证                
                {
                    // Only JY_Compare and SFZ_New get their own handling; every other reader type
                    // posts the file named by photopath.
                    switch ((task as ReadCardTask).cardReaderType)
                    {
                        case CardReaderType.JY_Compare:
                            {
                                var info = (task as ReadCardTask).pInfo_jy;
                                dic["photo_card"] = info.base64_ID;
                                dic["djbh"] = Request?.QueryString["djbh"];
                                dic["photo_compare"] = info.base64_Face;
                                dic["photo_passFlag"] = info.passFlag.ToString();
                                dic["rylx"] = string.IsNullOrEmpty(Request?.QueryString["rylx"]) ? "0" : Request?.QueryString["rylx"];

                                string url = HttpHelper.Origin + ApiUrl.SaveSFZXX_JY;
                                saveSFZXX_Result = HttpHelper.HttpPostToApi(url, dic);
                            }
                            break;
                        case CardReaderType.SFZ_New:
                            {
                                // "1" sends the photo file as is; any other value takes the base64
                                // path below.
                                if (UsePhoto == "1")
                                {
                                    saveSFZXX_Result = HttpHelper.HttpPostDataAndFile(HttpHelper.Origin + ApiUrl.SaveSFZXX, dic, photoId);
                                }
                                else
                                {
                                    //强制保存到后台
                                    SFZXX info = JsonConvert.DeserializeObject<SFZXX>(JsonConvert.SerializeObject(result.message));

                                    // Both images are read from local paths in the card data and
                                    // sent as base64 text.
                                    dic["photo_card"] = MyImage.GetBase64ByPath(info.photopath);

                                    dic["djbh"] = Request?.QueryString["djbh"];
                                    dic["photo_compare"] = MyImage.GetBase64ByPath( info.Photo_ComparePath);
                                    dic["photo_passFlag"] = info.photo_passFlag;
                                    dic["rylx"] = string.IsNullOrEmpty(Request?.QueryString["rylx"]) ? "0" : Request?.QueryString["rylx"];

                                    string url = HttpHelper.Origin + ApiUrl.SaveSFZXX_JY;
                                    saveSFZXX_Result = HttpHelper.HttpPostToApi(url, dic);
                                    ///传给前端，用来区分是身份证和比对信息
                                    info.photo_compare = dic["photo_compare"];
                                    // message is replaced by the SFZXX record with photo_compare
                                    // filled in, and joResult is pointed at it too, so the key
                                    // added below lands in the returned object.
                                    result.message = joResult = JObject.FromObject(info);
                                }
                                break;
                            }
                        default:
                            saveSFZXX_Result = HttpHelper.HttpPostDataAndFile(HttpHelper.Origin + ApiUrl.SaveSFZXX, dic, photoId);
                            break;
                    }


                }


                // The backend answer must be a JSON object with an integer success and a lasterror
                // field; key is optional and defaults to empty.
                JObject joResult2 = JsonConvert.DeserializeObject(saveSFZXX_Result) as JObject;
                int success = int.Parse(joResult2["success"].ToString());
                string lastError = joResult2["lasterror"].ToString();
                string key = joResult2["key"] == null ? "" : joResult2["key"].ToString();

                // Example: {"success":1,"lasterror":"","key":"k1"} adds key k1 to the card data.
                // Success 0 copies lasterror into the result and marks it failed.
                if (success > 0)
                {
                    //加上缓存文件那一项 
                    joResult.Add("key", key);
                }
                else
                {
                    result.lasterror = lastError;
                    result.success = 0;
                }


                // The returned value follows the backend's success, not the read's, so a good read
                // with a failed upload returns false.
                strResult = JsonConvert.SerializeObject(result); //结果再转一次字符串                
                return success > 0;
            }


        }


    }
}
