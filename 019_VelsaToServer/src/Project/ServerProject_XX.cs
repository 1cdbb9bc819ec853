/*
 * Fetches PDFs from the request's origin server, signs them and uploads the signed file back, all
 * reporting a JSON {"msg": ...} string through the ref strMsg argument. Two paths exist: a CA path
 * where BJCA_Login reads the certificate and seal from a local device and BJCA_SignPdfFile runs a
 * two-round digest exchange with an ESS server, and a handwriting path where a GWQDll device
 * returns signature and fingerprint images that XX_AnySign signs through an AxASAppCom control on
 * the UI thread. The CA path shares state through instance properties, so the server address and
 * keyword must be set, then BJCA_Login must succeed, before BJCA_SignPdfFile runs and fills
 * listSignFilesOut.
 */
using AxASAppComLib;
using BelreMex;
using BelreMex.anysign;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using static VelsaTo.Common.Models.Project.XX_BJCA;
using VelsaTo.Common.SDK.JY;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using PDFClientLoginLib;
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Text;
using System.Threading;
using System.Windows;
using System.Windows.Forms.Integration;

namespace VelsaTo.Server.Project
{
    public class ServerProject_XX
    {
        /// <summary>
        /// Request parameters read throughout (djbh, imgid, clid, formid, keyword, searchOrder, xm,
        /// zjhm); an absent key indexes to null.
        /// </summary>
        public NameValueCollection QueryString { set; get; }
        public string Token { set; get; }
        public string HostName { set; get; }
        public string HostPort { set; get; }

        /// <summary>
        /// Created by BJCA_Login and used again by BJCA_SignPdfFile to sign each hash, so signing
        /// needs a successful login on the same instance first.
        /// </summary>
        private ClientLogin BJCA_Client { set; get; }
        /// <summary>
        /// Filled by BJCA_Login; the certificate and seal image below are passed to
        /// genClientSignDigest, the ID to each local Sign call.
        /// </summary>
        private string BJCA_CertID { set; get; }
        private string BJCA_signCert { set; get; }
        private string BJCA_sealImg { set; get; }
        /// <summary>
        /// Filled from the "host:port" text returned by XX_BJCA_SERVER; the port text is converted
        /// with MyString.ToInt only when the ESS client is built.
        /// </summary>
        private string BJCA_Server_IP { set; get; }
        private string BJCA_Server_Port { set; get; }
        /// <summary>
        /// When null or empty, BJCA_SignPdfFile places the seal in a fixed rectangle; otherwise it
        /// searches the PDF for this keyword.
        /// </summary>
        private string BJCA_KEYWORD { set; get; }
        /// <summary>
        /// Set by callers just before BJCA_SignPdfFile; the output list is replaced on each
        /// successful signing round and holds only files that exist after writing.
        /// </summary>
        private List<MyFileInfo> listSignFilesIn { set; get; }
        private List<MyFileInfo> listSignFilesOut { set; get; }
        public string LastError { set; get; }

        /// <summary>
        /// Signed CA output lands under this base-directory folder, in a subfolder named by djbh.
        /// </summary>
        private string TempDir = AppDomain.CurrentDomain.BaseDirectory + "temp/bjca_sign/upload/";

        /// <summary>Where Project_XX_BJCA_Sign2 gets the PDF by djbh and saves it signed (ServerProject_CZ names its own).</summary>
        protected virtual string GetPdfApi => ApiUrl.XX_DZQM_GetSPB;
        /// <summary>
        /// Overridable together with GetPdfApi; Project_XX_BJCA_Sign2 posts the signed file here
        /// with djbh appended.
        /// </summary>
        protected virtual string SavePdfApi => ApiUrl.XX_DZQM_SaveSPB;

        /// <summary>
        /// Resolves both paths to full form and throws ArgumentException unless path sits under
        /// folder, case-insensitively. Example: folder ".../temp/dzqz/" with djbh "../x" resolves
        /// to ".../temp/x/", which fails the prefix test and throws.
        /// </summary>
        private static void CheckPathInFolder(string path, string folder)
        {
            // The separator is trimmed and re-added so the prefix ends in exactly one separator
            // either way; without it a sibling such as ".../dzqzX" would pass the prefix test.
            string folderFull = Path.GetFullPath(folder).TrimEnd('\\', '/') + Path.DirectorySeparatorChar;
            string pathFull = Path.GetFullPath(path);
            if (!pathFull.StartsWith(folderFull, StringComparison.OrdinalIgnoreCase))
                throw new ArgumentException("路径超出临时目录：" + path);
        }

        /// <summary>
        /// Builds one sign request per input file, asks the ESS server for digests, signs each
        /// digest with the local certificate, sends them back and writes the returned PDFs to
        /// TempDir. Any non-200 status sets LastError and returns false.
        /// </summary>
        private bool BJCA_SignPdfFile()
        {
            List<ClientSignMessage> clientSignMessageList = new List<ClientSignMessage>();

            foreach (var file in listSignFilesIn)
            {
                ClientSignMessage clientSignMessage = new ClientSignMessage();
                // No keyword means rule "2" with a fixed rectangle on page 1; a keyword means rule
                // "1", a text search in the PDF.
                if (string.IsNullOrEmpty(BJCA_KEYWORD))
                {
                    clientSignMessage.setRuleType("2");
                    RectangleBean rectangleBean = new RectangleBean();
                    rectangleBean.setPageNo(1);
                    rectangleBean.setLeft(200);
                    rectangleBean.setTop(300);
                    rectangleBean.setRight(300);
                    rectangleBean.setBottom(200);
                    clientSignMessage.setRectangleBean(rectangleBean);
                }
                else
                {
                    clientSignMessage.setRuleType("1");
                    clientSignMessage.setKeyword(BJCA_KEYWORD);
                    // searchOrder defaults to "1" when the request does not carry one.
                    clientSignMessage.setSearchOrder(string.IsNullOrEmpty(QueryString["searchOrder"]) ? "1" : QueryString["searchOrder"]);
                }
                // The move settings apply to both rule types.
                clientSignMessage.setMoveType("1");
                clientSignMessage.setMoveSize(50);
                clientSignMessage.setHeightMoveSize(0);
                clientSignMessage.setPdfBty(ClientUtil.readFileToByteArray(file.FilePath));
                // The server echoes this Base64 id back as getSignUniqueId, and its decoded form
                // becomes the output file name; e.g. input "abc.pdf" gives the name "abc_已签章.pdf".
                clientSignMessage.setFileUniqueId(MyString.StringToBase64(Path.GetFileNameWithoutExtension(file.FilePath) + "_已签章.pdf"));
                clientSignMessageList.Add(clientSignMessage);
            }
            ESSPDFClient essClient = new ESSPDFClient(BJCA_Server_IP, MyString.ToInt(BJCA_Server_Port));
            essClient.setTimeout(5000);
            essClient.setRespTimeout(5000);
            // The response body is JSON that deserializes into SignDigest, one digest message per
            // file.
            ChannelMessage messageDigest = essClient.genClientSignDigest(clientSignMessageList, BJCA_signCert, BJCA_sealImg, 100, 100);
            if (messageDigest.getStatusCode() == "200")
            {
                // The body is decoded with Encoding.Default, the system's default code page on
                // .NET Framework, so the server's text must be in that encoding.
                string strMessageDigest = Encoding.Default.GetString(messageDigest.getBody());

                SignDigest signedDigest = JsonConvert.DeserializeObject<SignDigest>(strMessageDigest);
                // Each digest is signed in place, so the re-serialized object carries
                // clientSignData beside its own hashData in the original order.
                for (int i = 0; i < signedDigest.digestMessages.Length; i++)
                {
                    signedDigest.digestMessages[i].clientSignData = BJCA_Client.Sign(BJCA_CertID, signedDigest.digestMessages[i].hashData);
                }
                string strSignedDigest = JsonConvert.SerializeObject(signedDigest); //序列化
                // Second round: the server combines the signed digests with the PDFs and returns
                // the signed files.
                ChannelMessage signed = essClient.genClientSign(strSignedDigest);

                if (signed.getStatusCode() == "200")
                {
                    List<ClientSignBean> signResultList = signed.getClientSignList();

                    if (!Directory.Exists(TempDir)) Directory.CreateDirectory(TempDir);

                    // Reset only after both rounds succeed; on an earlier failure the list keeps
                    // whatever it held before.
                    listSignFilesOut = new List<MyFileInfo>();
                    foreach (ClientSignBean result in signResultList)
                    {
                        // E.g. djbh "D01" and an id decoding to "abc_已签章.pdf" give
                        // ".../temp/bjca_sign/upload/D01/abc_已签章.pdf"; CheckPathInFolder throws if
                        // djbh or the returned name leads outside TempDir, and the exception
                        // reaches the caller's catch.
                        string filePath = TempDir + QueryString["djbh"] + "/" + MyString.Base64ToString(result.getSignUniqueId());
                        CheckPathInFolder(filePath, TempDir);
                        MyIO.CreateDirectory(Path.GetDirectoryName(filePath));
                        ClientUtil.writeByteArrayToFile(filePath, result.getPdfBty());
                        // Returns true however many files were written; with none, the callers'
                        // listSignFilesOut[0] throws and their catch reports it.
                        if (File.Exists(filePath))
                            listSignFilesOut.Add(new MyFileInfo(filePath));
                    }
                    return true;
                }
                else
                {
                    // BJCA_ErrorCode.GetMsg turns the status code into the message text.
                    LastError = "签章失败：" + BJCA_ErrorCode.GetMsg(signed.getStatusCode());
                    return false;
                }
            }
            else
            {
                LastError = "生成摘要失败：" + BJCA_ErrorCode.GetMsg(messageDigest.getStatusCode());
                return false;
            }
        }

        /// <summary>
        /// Creates a new ClientLogin on each call and reads the certificate ID, signing certificate
        /// and seal image from the local device.
        /// </summary>
        private bool BJCA_Login()
        {
            BJCA_Client = new ClientLogin();
            #region 获取证书信息
            //获取 DN 格式证书ID
            BJCA_CertID = BJCA_Client.GetCertID();
            // Only a null certificate ID makes this fail; the caller then asks the user to pick
            // the CA device and enter the password. Null certificate or seal values are not
            // checked here.
            if (BJCA_CertID == null) return false;
            //获取签名证书
            BJCA_signCert = BJCA_Client.GetUserCert(BJCA_CertID);
            //获取签章图片
            BJCA_sealImg = BJCA_Client.GetUserEseal(BJCA_CertID);
            #endregion
            return true;
        }

        /// <summary>
        /// Seals the scan file chosen by imgid with the local CA certificate, then uploads the
        /// result to the request's origin. Returns false with the message in strMsg on any failure.
        /// </summary>
        public bool Project_XX_BJCA_Sign(ref string strMsg)
        {
            // Every exit path serializes this object into strMsg, so callers get {"msg": ...} on
            // success and failure alike.
            JObject ResultObject = new JObject();

            #region PDF自动签章
            try
            {
                // The token check comes first, before any network call.
                if (CurrentUserInfo.instance.IsForbidden())
                {
                    ResultObject["msg"] = "TOKEN验证过期，请重新登录系统！";
                    strMsg = JsonConvert.SerializeObject(ResultObject);
                    return false;
                }

                // 获取BJCA签章服务器信息
                string api = HttpHelper.Origin + ApiUrl.XX_BJCA_SERVER;
                // Posts an empty body; State 0 means failure, otherwise Result holds "host:port".
                ResponseResult result = HttpHelper.PostToApi(api, "");
                if (result.State == 0)
                {
                    MyLog.Log(LastError = result.Message);
                    ResultObject["msg"] = LastError;
                    strMsg = JsonConvert.SerializeObject(ResultObject);
                    return false;
                }
                // Splits around the colon, e.g. "host:8080" gives IP "host" and port "8080".
                BJCA_Server_IP = result.Result.strLeft(":");
                BJCA_Server_Port = result.Result.strRight(":");

                //获取关键字
                if (!string.IsNullOrEmpty(QueryString["keyword"]))
                {
                    BJCA_KEYWORD = QueryString["keyword"];
                }
                else
                {
                    api = HttpHelper.Origin + ApiUrl.XX_BJCA_KEYWORD + "?id=" + QueryString["formid"];
                    result = HttpHelper.PostToApi(api, new { id = QueryString["formid"] });
                    // A failed lookup is only logged; BJCA_KEYWORD keeps its previous value, null
                    // on a fresh instance, so signing falls back to the fixed rectangle.
                    if (result.State == 0) MyLog.Log(LastError = result.Message);
                    else BJCA_KEYWORD = result.Result;
                }



                // The source is the scan file chosen by imgid.
                api = HttpHelper.Origin + ApiUrl.GetScanFile + "?imgid=" + QueryString["imgid"];

                // Per-djbh download folder; CheckPathInFolder throws if djbh resolves outside
                // temp/dzqz/.
                string downloadPath = string.Format("{0}temp/dzqz/{1}/", AppDomain.CurrentDomain.BaseDirectory, QueryString["djbh"]);
                CheckPathInFolder(downloadPath, AppDomain.CurrentDomain.BaseDirectory + "temp/dzqz/");
                MyIO.CreateDirectory(downloadPath);
                // The "n" format gives 32 hex digits without hyphens, so repeated requests for one
                // djbh never share a file name.
                string downloadName = Guid.NewGuid().ToString("n");
                string pdfPathIn = downloadPath + downloadName + ".pdf";
                // On failure the message comes from HttpHelper.LastError.
                bool isSuccess = HttpHelper.HttpGetDownloadFile(api, pdfPathIn);
                if (isSuccess)
                {
                    // The CA login runs only after the PDF is downloaded, so the device prompt
                    // never appears for a missing file.
                    if (!BJCA_Login())
                    {
                        ResultObject["msg"] = "请选择对应CA设备并输入正确密码进行签章！";
                        strMsg = JsonConvert.SerializeObject(ResultObject);
                        return false;
                    }

                    // One file in, so only element 0 of the output list is used below.
                    listSignFilesIn = new List<MyFileInfo>() { new MyFileInfo(pdfPathIn) };
                    if (!BJCA_SignPdfFile())
                    {
                        ResultObject["msg"] = LastError;
                        strMsg = JsonConvert.SerializeObject(ResultObject);
                        return false;
                    }

                    // 上传到云扫描
                    api = HttpHelper.Origin + string.Format("{0}?clid={1}&imgid={2}&FilePath={3}", ApiUrl.XX_File_Save, QueryString["clid"], QueryString["imgid"], listSignFilesOut[0].FilePath);
                    string msg = HttpHelper.HttpPostUploadFile(api, listSignFilesOut[0].FilePath);
                    // The upload's reply text becomes the result message, and true is returned
                    // whatever it says.
                    ResultObject["msg"] = msg;
                    strMsg = JsonConvert.SerializeObject(ResultObject);
                    return true;
                }
                else
                {
                    ResultObject["msg"] = HttpHelper.LastError;
                    strMsg = JsonConvert.SerializeObject(ResultObject);
                    return false;
                }
            }
            catch (Exception e)
            {
                // Any exception, including path checks and an empty output list, is logged and its
                // message returned.
                MyLog.Log(e);
                ResultObject["msg"] = e.Message;
                strMsg = JsonConvert.SerializeObject(ResultObject);
                return false;
            }
            #endregion
        }

        /// <summary>
        /// Same flow as Project_XX_BJCA_Sign, except the source PDF is fetched by djbh and the
        /// result is saved back by djbh (XX_DZQM_GetSPB / XX_DZQM_SaveSPB here, GetPdfApi / SavePdfApi).
        /// </summary>
        public bool Project_XX_BJCA_Sign2(ref string strMsg)
        {
            JObject ResultObject = new JObject();

            #region PDF自动签章
            try
            {
                if (CurrentUserInfo.instance.IsForbidden())
                {
                    ResultObject["msg"] = "TOKEN验证过期，请重新登录系统！";
                    strMsg = JsonConvert.SerializeObject(ResultObject);
                    return false;
                }

                // 获取BJCA签章服务器信息
                string api = HttpHelper.Origin + ApiUrl.XX_BJCA_SERVER;
                ResponseResult result = HttpHelper.PostToApi(api, "");
                if (result.State == 0)
                {
                    MyLog.Log(LastError = result.Message);
                    ResultObject["msg"] = LastError;
                    strMsg = JsonConvert.SerializeObject(ResultObject);
                    return false;
                }
                BJCA_Server_IP = result.Result.strLeft(":");
                BJCA_Server_Port = result.Result.strRight(":");

                //获取关键字
                if (!string.IsNullOrEmpty(QueryString["keyword"]))
                {
                    BJCA_KEYWORD = QueryString["keyword"];
                }
                else
                {
                    api = HttpHelper.Origin + ApiUrl.XX_BJCA_KEYWORD + "?id=" + QueryString["formid"];
                    result = HttpHelper.PostToApi(api, new { id = QueryString["formid"] });
                    // Same fallback as Project_XX_BJCA_Sign: a failed keyword lookup only logs.
                    if (result.State == 0) MyLog.Log(LastError = result.Message);
                    else BJCA_KEYWORD = result.Result;
                }



                // GetPdfApi is virtual, so a subclass changes the source endpoint without touching
                // this flow.
                api = HttpHelper.Origin + GetPdfApi + "?djbh=" + QueryString["djbh"];

                string downloadPath = string.Format("{0}temp/dzqz/{1}/", AppDomain.CurrentDomain.BaseDirectory, QueryString["djbh"]);
                CheckPathInFolder(downloadPath, AppDomain.CurrentDomain.BaseDirectory + "temp/dzqz/");
                MyIO.CreateDirectory(downloadPath);
                string downloadName = Guid.NewGuid().ToString("n");
                string pdfPathIn = downloadPath + downloadName + ".pdf";
                bool isSuccess = HttpHelper.HttpGetDownloadFile(api, pdfPathIn);
                if (isSuccess)
                {
                    if (!BJCA_Login())
                    {
                        ResultObject["msg"] = "请选择对应CA设备并输入正确密码进行签章！";
                        strMsg = JsonConvert.SerializeObject(ResultObject);
                        return false;
                    }

                    listSignFilesIn = new List<MyFileInfo>() { new MyFileInfo(pdfPathIn) };
                    if (!BJCA_SignPdfFile())
                    {
                        ResultObject["msg"] = LastError;
                        strMsg = JsonConvert.SerializeObject(ResultObject);
                        return false;
                    }

                    // 上传到云扫描
                    api = HttpHelper.Origin + SavePdfApi + "?djbh=" + QueryString["djbh"];
                    string msg = HttpHelper.HttpPostUploadFile(api, listSignFilesOut[0].FilePath);
                    ResultObject["msg"] = msg;
                    strMsg = JsonConvert.SerializeObject(ResultObject);
                    return true;
                }
                else
                {
                    ResultObject["msg"] = HttpHelper.LastError;
                    strMsg = JsonConvert.SerializeObject(ResultObject);
                    return false;
                }
            }
            catch (Exception e)
            {
                MyLog.Log(e);
                ResultObject["msg"] = e.Message;
                strMsg = JsonConvert.SerializeObject(ResultObject);
                return false;
            }
            #endregion
        }

        /// <summary>
        /// Downloads the PDF by djbh, collects handwritten signatures and fingerprints from the
        /// GWQDll device, pairs them with the names and ID numbers in the query, has XX_AnySign
        /// sign the PDF in place, then uploads it. Every failure is thrown and turned into {"msg":
        /// ...} with a false result in the catch.
        /// </summary>
        public bool Project_XX_JYDZQM_SPB(ref string strMsg, string djbh)
        {
            JObject ResultObject = new JObject();
            try
            {
                // Throwing instead of returning lets the single catch build the failure message.
                if (CurrentUserInfo.instance.IsForbidden()) throw new Exception("TOKEN验证过期，请重新登录系统！");

                string api = HttpHelper.Origin + ApiUrl.XX_DZQM_GetSPB + "?djbh=" + djbh;
                string downloadPath = string.Format("{0}temp/dzqm/{1}/", AppDomain.CurrentDomain.BaseDirectory, djbh);
                CheckPathInFolder(downloadPath, AppDomain.CurrentDomain.BaseDirectory + "temp/dzqm/");
                MyIO.CreateDirectory(downloadPath);
                string downloadName = Guid.NewGuid().ToString("n");
                string pdfPathIn = downloadPath + downloadName + ".pdf";
                string filePathOut = downloadPath + downloadName + "_sign.pdf";
                if (!HttpHelper.HttpGetDownloadFile(api, pdfPathIn)) throw new Exception(HttpHelper.LastError);

                // Carries the inputs XX_AnySign reads; serverIP, serverPort, qdh and listSignPic
                // are added below.
                Dictionary<string, object> pamObj = new Dictionary<string, object>()
                { ["pdfPathIn"] = pdfPathIn, ["djbh"] = djbh };

                #region 获取身份信息
                // xm and zjhm are semicolon lists matched by position; e.g. "A;B" and "1;2" give
                // [["A","1"],["B","2"]]. A missing key makes Split throw, which ends in the catch.
                string[] xmList = QueryString["xm"].Split(';');
                string[] zjhmList = QueryString["zjhm"].Split(';');
                if (xmList.Length != zjhmList.Length) throw new Exception("姓名和证件号码数量不一致！");

                List<string[]> listZJXX = new List<string[]>();
                for (int i = 0; i < xmList.Length; i++)
                {
                    string[] info = { xmList[i], zjhmList[i] };
                    listZJXX.Add(info);
                }
                #endregion

                // 获取BJCA签章服务器信息
                api = HttpHelper.Origin + ApiUrl.XX_ANYSIGN_SERVER;
                // The reply is JSON with serverIP, serverPort and qdh; a missing key or a
                // non-numeric port throws.
                ResponseResult result = HttpHelper.PostToApi(api, "");
                if (result.State == 0) throw new Exception(result.Message);
                JObject obj = JsonConvert.DeserializeObject<JObject>(result.Result);
                pamObj["serverIP"] = ((JValue)obj["serverIP"]).ToString();
                pamObj["serverPort"] = int.Parse(((JValue)obj["serverPort"]).ToString());
                pamObj["qdh"] = ((JValue)obj["qdh"]).ToString();

                JObject SignName = null;
                JObject FingerPrint = null;
                bool isCompleted = false;
                int errorCode = 0;
                // Held in a local so GC.KeepAlive below can reference it after the wait.
                GWQDll.CallBackGWQ_StartSign callback = null;
                // Returns a start code at once; the device reports its result later through the
                // callback.
                errorCode = GWQDll.GWQ_StartSign(
                Marshal.StringToHGlobalAnsi(pdfPathIn),
                Marshal.StringToHGlobalAnsi(""),
                Marshal.StringToHGlobalAnsi("2,0,450,500"),
                Marshal.StringToHGlobalAnsi("test"),
                300,
                callback = new GWQDll.CallBackGWQ_StartSign((int ErrorCode, IntPtr SignPdfBase64, IntPtr SignNameBase64, IntPtr FingerPrintBase64, IntPtr MixBase64) =>
                {
                    // The callback writes these captured locals, and the polling loop below reads
                    // them to learn when and how the device finished.
                    errorCode = ErrorCode;
                    if (errorCode != 0) ResultObject["msg"] = "设备返回代码 [" + ErrorCode + "]：" + GWQErrorCode.GetMsg(ErrorCode);
                    else
                    {
                        SignName = JsonConvert.DeserializeObject<JObject>(Marshal.PtrToStringAnsi(SignNameBase64));
                        FingerPrint = JsonConvert.DeserializeObject<JObject>(Marshal.PtrToStringAnsi(FingerPrintBase64));
                    }
                    isCompleted = true;
                }));
                // A nonzero start code means the device never began, so there is nothing to wait
                // for.
                if (errorCode != 0) throw new Exception("设备返回代码 [" + errorCode + "]：" + GWQErrorCode.GetMsg(errorCode));

                int timeoutCount = 0;
                // Polls once a second, at most 300 times, so the wait is capped at about 300
                // seconds.
                while (!isCompleted && timeoutCount < 300)
                {
                    Thread.Sleep(1000);
                    timeoutCount++;
                }
                // The device holds the callback until it answers: keep it from being collected during the wait.
                GC.KeepAlive(callback);
                // On timeout the device operation is cancelled before the error is thrown.
                if (timeoutCount >= 300)
                {
                    GWQDll.GWQ_CancelOperate();
                    throw new Exception("操作超时");
                }
                // A nonzero code here came from the callback, after the device answered.
                if (errorCode != 0) throw new Exception("设备返回代码 [" + errorCode + "]：" + GWQErrorCode.GetMsg(errorCode));

                // SignName holds SignNameCount and entries SignName0 to SignName(n-1); FingerPrint
                // holds FingerCount and FingerPrint0 onward. The checks require at least one
                // signature, equal signature and fingerprint counts, and one signature per name.
                if (((JValue)SignName["SignNameCount"]).ToString() == "0") throw new Exception("文件未签名，请重试！");
                if (int.Parse(((JValue)SignName["SignNameCount"]).ToString()) != int.Parse(((JValue)FingerPrint["FingerCount"]).ToString())) throw new Exception("PDF签名与指纹数量不一致！");
                if (xmList.Length != int.Parse(((JValue)SignName["SignNameCount"]).ToString())) throw new Exception("设备签名数量与传入需要签名的数量不一致！");

                List<Dictionary<string, object>> signPicInfo = new List<Dictionary<string, object>>();
                for (int num = 0; num < int.Parse(((JValue)SignName["SignNameCount"]).ToString()); num++)
                {
                    Dictionary<string, object> picInfo = new Dictionary<string, object>();
                    // Each entry is "<base64 image>;page,x,y"; e.g. "...;1,120,300" gives pageNo
                    // 1, buttom_x 120, buttom_y 300. An entry without ";" means the device's
                    // format is not supported.
                    if (((JValue)SignName["SignName" + num]).ToString().Contains(";"))
                    {
                        string[] SignNameInfo = ((JValue)SignName["SignName" + num]).ToString().Split(';');
                        picInfo["signPic"] = new Bitmap(new MemoryStream(Convert.FromBase64String(SignNameInfo[0])));
                        string[] picPostion = SignNameInfo[1].Split(',');
                        picInfo["pageNo"] = int.Parse(picPostion[0]);
                        picInfo["buttom_x"] = int.Parse(picPostion[1]);
                        picInfo["buttom_y"] = int.Parse(picPostion[2]);
                        picInfo["picType"] = "SignName";
                    }
                    else
                    {
                        throw new Exception("请升级柜外清设备，当前版本不支持！");
                    }
                    signPicInfo.Add(picInfo);
                }

                // Several signers: a modal form on the UI thread lets the operator match each
                // signature to a name, and its result replaces the list. Dispatcher.Invoke blocks
                // until the dialog closes. One signer: entry 0 gets the only name directly.
                if (listZJXX.Count > 1)
                {
                    Application.Current.Dispatcher.Invoke(() =>
                    {
                        Form_XX_SignNameToXM form = new Form_XX_SignNameToXM()
                        {
                            paramPic = signPicInfo,
                            paramZJXX = listZJXX,
                            Topmost = true
                        };
                        form.ShowDialog();
                        signPicInfo = form.GetResult();
                    });
                }
                else
                {
                    signPicInfo[0]["xm"] = listZJXX[0][0];
                    signPicInfo[0]["zjhm"] = listZJXX[0][1];
                }

                // Fingerprints are matched to names by index, the num-th fingerprint to the num-th
                // person; the count checks above keep listZJXX[num] in range.
                for (int num = 0; num < int.Parse(((JValue)FingerPrint["FingerCount"]).ToString()); num++)
                {
                    Dictionary<string, object> picInfo = new Dictionary<string, object>();
                    if (((JValue)FingerPrint["FingerPrint" + num]).ToString().Contains(";"))
                    {
                        string[] fingerInfo = ((JValue)FingerPrint["FingerPrint" + num]).ToString().Split(';');
                        picInfo["signPic"] = new Bitmap(new MemoryStream(Convert.FromBase64String(fingerInfo[0])));
                        string[] picPostion = fingerInfo[1].Split(',');
                        picInfo["pageNo"] = int.Parse(picPostion[0]);
                        picInfo["buttom_x"] = int.Parse(picPostion[1]);
                        picInfo["buttom_y"] = int.Parse(picPostion[2]);
                        picInfo["picType"] = "FingerPrint";
                        picInfo["xm"] = listZJXX[num][0];
                        picInfo["zjhm"] = listZJXX[num][1];
                    }
                    else throw new Exception("请升级柜外清设备，当前版本不支持！");
                    signPicInfo.Add(picInfo);
                }

                // Signatures come first, then fingerprints; XX_AnySign reads xm, zjhm, signPic,
                // pageNo, buttom_x and buttom_y from every entry.
                pamObj["listSignPic"] = signPicInfo;

                // An empty string means success; any other text is the failure message.
                string err = XX_AnySign(pamObj);
                if (!string.IsNullOrEmpty(err)) throw new Exception(err);

                // XX_AnySign writes the signed bytes over pdfPathIn, so the upload sends the file
                // at that same path.
                if (File.Exists((string)pamObj["pdfPathIn"]))
                {
                    api = HttpHelper.Origin + ApiUrl.XX_DZQM_SaveSPB + "?djbh=" + djbh;
                    string msg = HttpHelper.HttpPostUploadFile(api, (string)pamObj["pdfPathIn"]);
                    // The upload's reply text is returned as the message.
                    ResultObject["msg"] = msg;
                }
                else throw new Exception("pdf缓存文件丢失！");
            }
            catch (Exception e)
            {
                MyLog.Log(e);
                ResultObject["msg"] = e.Message;
                strMsg = JsonConvert.SerializeObject(ResultObject);
                return false;
            }

            // The try block never sets strMsg, so the success result is serialized here.
            strMsg = JsonConvert.SerializeObject(ResultObject);
            return true;
        }

        /// <summary>
        /// Drives an AxASAppCom control hosted in a WindowsFormsHost on the UI thread: initialize,
        /// set business parameters and the PDF, add each signer with position and image, build the
        /// encrypted package, send it to the signing server and write the returned file over
        /// pdfPathIn. It returns "" on success or a message. Each return inside the delegate leaves
        /// only the delegate, so retMsg carries the error out.
        /// </summary>
        private string XX_AnySign(Dictionary<string, object> param)
        {
            string retMsg = "";
            try
            {
                Application.Current.Dispatcher.Invoke(() =>
                {

                    // The control is made the host's child between BeginInit and EndInit, before
                    // any AS_ call.
                    WindowsFormsHost windowsFormsHost = new WindowsFormsHost();
                    AxASAppCom asAppCom = new AxASAppCom();
                    asAppCom.BeginInit();
                    windowsFormsHost.Child = asAppCom;
                    asAppCom.EndInit();

                    //使用证书类型[0：签名证书，1：加密证书，2：双证书]
                    long retVal = asAppCom.AS_InitSign(0);
                    if (retVal != 0)
                    {
                        retMsg = "BJCA初始化失败：" + XX_AnySign_Util.GetErrorMessage(retVal);
                        return;
                    }

                    //设置工单号
                    retVal = asAppCom.AS_SetBusinessParam(1, (string)param["djbh"]);
                    if (retVal != 0)
                    {
                        retMsg = "设置工单号失败：" + XX_AnySign_Util.GetErrorMessage(retVal);
                        return;
                    }
                    //设置渠道号
                    retVal = asAppCom.AS_SetBusinessParam(2, (string)param["qdh"]);
                    if (retVal != 0)
                    {
                        retMsg = "设置渠道号失败：" + XX_AnySign_Util.GetErrorMessage(retVal);
                        return;
                    }
                    //设置签名pdf
                    string pdfPath = asAppCom.AS_Base64Encode(param["pdfPathIn"].ToString(), "GBK");
                    if (string.IsNullOrEmpty(pdfPath))
                    {
                        retMsg = "设置PDF路径失败：" + XX_AnySign_Util.GetErrorMessage(asAppCom.AS_GetLastError());
                        return;
                    }
                    string pdfFiles = asAppCom.AS_ReadFile(pdfPath);
                    if (string.IsNullOrEmpty(pdfFiles))
                    {
                        retMsg = "获取PDF文件失败：" + XX_AnySign_Util.GetErrorMessage(asAppCom.AS_GetLastError());
                        return;
                    }
                    retVal = asAppCom.AS_SetPdfGenerateData(2, pdfFiles, "0");
                    if (retVal != 0)
                    {
                        retMsg = "设置pdf原文失败：" + XX_AnySign_Util.GetErrorMessage(asAppCom.AS_GetLastError());
                        return;
                    }

                    //设置签名人信息
                    List<Dictionary<string, object>> signList = (List<Dictionary<string, object>>)param["listSignPic"];
                    // For each entry: signer info, the picture saved to a temp file, the seal
                    // rectangle, then the picture as evidence data.
                    for (int i = 0; i < signList.Count; i++)
                    {
                        retVal = asAppCom.AS_SetSignerInfo((string)signList[i]["xm"], "1", (string)signList[i]["zjhm"]);
                        if (retVal != 0)
                        {
                            retMsg = "设置签名人信息失败：" + XX_AnySign_Util.GetErrorMessage(retVal);
                            return;
                        }

                        //保存印章图片到服务器本地
                        Bitmap bitmapSignPic = (Bitmap)signList[i]["signPic"];
                        string signPicPath = "";
                        // A GUID per picture keeps several signers from overwriting one file.
                        signPicPath = AppDomain.CurrentDomain.BaseDirectory + "/temp/signPic_" + Guid.NewGuid().ToString("N") + ".gif";
                        bitmapSignPic.Save(signPicPath, System.Drawing.Imaging.ImageFormat.Png);

                        //设置印章位置和大小
                        int picVertex_X = (int)signList[i]["buttom_x"];//左下角xy坐标
                        // Integer math left to right: with Height 200, Width 300, buttom_x 120 and
                        // buttom_y 300, the shift is 200/2*72/240 = 30, so Y = 270, upper Y = 270
                        // + 200*72/240 = 330 and upper X = 120 + 300*72/240 = 210.
                        int picVertex_Y = (int)signList[i]["buttom_y"] - (bitmapSignPic.Height / 2 * 72 / 240);//左下角xy坐标
                        // A shifted Y below 10 falls back to the unshifted bottom; e.g. buttom_y
                        // 20 with Height 200 gives -10, so 20 is used.
                        picVertex_Y = picVertex_Y < 10 ? (int)signList[i]["buttom_y"] : picVertex_Y;
                        int picVertex_y = picVertex_Y + bitmapSignPic.Height * 72 / 240; //右上角Y坐标
                        int picVertex_x = picVertex_X + bitmapSignPic.Width * 72 / 240; //右上角X坐标
                        retVal = asAppCom.AS_SetPosXY(picVertex_X, picVertex_Y, picVertex_x, picVertex_y, (int)signList[i]["pageNo"]);
                        if (retVal != 0)
                        {
                            retMsg = "设置签名规则失败：" + XX_AnySign_Util.GetErrorMessage(retVal);
                            return;
                        }

                        //设置签名图片
                        string signPicPath_Base64 = asAppCom.AS_Base64Encode(signPicPath, "GBK");
                        if (signPicPath_Base64 == "")
                        {
                            retMsg = "设置签名图片地址失败：" + XX_AnySign_Util.GetErrorMessage(retVal);
                            return;
                        }
                        string picStrBase64 = asAppCom.AS_ReadFile(signPicPath_Base64);
                        if (picStrBase64 == "")
                        {
                            retMsg = "读取签名图片失败：" + XX_AnySign_Util.GetErrorMessage(retVal);
                            return;
                        }
                        // Serialized and wrapped as {"evidenceData":[...]}, one evidence item per
                        // call.
                        setEvidenceData setSignEvidenceData = new setEvidenceData()
                        {
                            evidenceType = 0,
                            Format = "image/gif",
                            Content = picStrBase64
                        };
                        string evidenceData = JsonConvert.SerializeObject(setSignEvidenceData);
                        evidenceData = "{\"evidenceData\":[" + evidenceData + "]}";
                        retVal = asAppCom.AS_SetSignEvidenceData(evidenceData);
                        if (retVal != 0)
                        {
                            retMsg = "设置签名图片失败：" + XX_AnySign_Util.GetErrorMessage(retVal);
                            return;
                        }
                    }

                    //获取数据加密包
                    string anyStrParamXX = asAppCom.AS_GetBusinessString();
                    if (anyStrParamXX == "")
                    {
                        retMsg = "获取数据加密包失败：" + XX_AnySign_Util.GetErrorMessage(asAppCom.AS_GetLastError());
                        return;
                    }

                    // Connect and response timeouts are both set to 10000.
                    AnySignClientTool cliTool = new AnySignClientTool((string)param["serverIP"], (int)param["serverPort"]);
                    cliTool.setTimeout(10000);
                    cliTool.setRespTimeout(10000);

                    if (cliTool == null)
                    {
                        retMsg = "连接签名服务器失败";
                    }
                    else
                    {
                        // Converted with Encoding.Default, the same code page used to decode
                        // replies in BJCA_SignPdfFile.
                        byte[] anyDataXXBty = System.Text.Encoding.Default.GetBytes(anyStrParamXX);

                        DateTime currentTime = new DateTime();
                        long before_time = DateTimeExtensions.currentTimeMillis(currentTime);
                        ChannelMessage cm = cliTool.anyWriteEncPackage(anyDataXXBty);
                        long updated_time = DateTimeExtensions.currentTimeMillis(currentTime);

                        // On "200" each returned body is written to pdfPathIn in turn, so with
                        // several bodies the last one remains; Project_XX_JYDZQM_SPB uploads that
                        // path.
                        if ("200".Equals(cm.getStatusCode()))
                        {
                            List<MessageBodyReference> mbl = cm.getMessageBodyReferenceList();
                            MessageBodyReference mbbr = null;
                            for (int i = 0; i < mbl.Count; i++)
                            {
                                mbbr = mbl[i];
                                ClientUtil.writeByteArrayToFile((string)param["pdfPathIn"], mbbr.getFileBty());
                            }
                        }
                        else
                        {
                            // Any other status is reported with its code.
                            retMsg = "错误代码：" + cm.getStatusCode();
                        }
                    }
                });
            }
            catch (Exception e)
            {
                // An exception thrown inside the delegate reaches this catch through
                // Dispatcher.Invoke and is logged and returned as the message.
                MyLog.Log(e);
                retMsg = e.Message;
            }

            return retMsg;
        }
    }
}
