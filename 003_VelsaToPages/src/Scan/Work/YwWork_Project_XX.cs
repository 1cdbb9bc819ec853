/*
 * Handles the signed upload of a material (clid) under a Djbh. Images are merged into one PDF, the
 * PDF is signed through a CA client device and a remote signing server, and the signed file is
 * uploaded; a local PDF can take the same sign-and-upload path without conversion. It also lists,
 * downloads and opens, and deletes a material's files, and loads the received-material list. Long
 * steps run inside a WinProgress dialog whose Action or Func runs a private worker, and workers
 * reach the UI only through winProgress.Dispatcher. State moves through fields in a fixed order:
 * LoginCA fills the certificate fields, ConvertJPG2PDF fills listSignFilesIn, SignPdfFile fills
 * listSignFilesOut, and UploadPdfFile reads it.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.IO;
using System.Windows.Forms;
using BelreMex;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using static VelsaTo.Common.Models.Project.XX_BJCA;
using VelsaTo.Notify;
using VelsaTo.Pages.Tools;
using VelsaTo.Pages.Upload.Work;
using Newtonsoft.Json;
using O2S.Components.PDFRender4NET;
using PDFClientLoginLib;
using SouthCameraScan;

namespace VelsaTo.Pages.Scan.Work
{
    /// <summary>
    /// 扫描，插入图片数据库表
    /// 扫描时，先修改状态为待上传
    /// </summary>
    public class YwWork_Project_XX
    {
        #region 字段属性
        /// <summary>
        ///djbh东极编号
        /// </summary>
        public string Djbh { get; set; }
        public string LastError { get; private set; }
        public string Token { get; set; }
        /// <summary>
        /// 窗口传过来的材料ID
        /// </summary>
        public string CurClid { get; set; }
        /// <summary>
        ///本次窗口传递过来的参数
        /// </summary>
        public NameValueCollection QueryString { get; set; }
        /// <summary>
        /// 要上传的图片文件集合
        /// </summary>
        private List<ImageInfo> listImage { get; set; }
        /// <summary>
        /// 用于签章的原始文件集合
        /// </summary>
        private List<MyFileInfo> listSignFilesIn { get; set; }
        /// <summary>
        /// 已经盖章文件集合
        /// </summary>
        private List<MyFileInfo> listSignFilesOut { get; set; }
        /// <summary>
        /// 经图片转换成PDF后的文件全路径
        /// </summary>
        private string SaveFilePath_TempPDF { get; set; }
        /// <summary>
        /// The dialog of the current run; workers use its Dispatcher for messages and DialogResult,
        /// so it must exist before any worker runs.
        /// </summary>
        private WinProgress winProgress { get; set; }
        /// <summary>
        /// 签章服务端
        /// </summary>
        private ESSPDFClient essPDFClientTool = null;
        /// <summary>
        ///临时目录，用于存放生成的PDF文件
        /// </summary>
        readonly string TempDir = AppDomain.CurrentDomain.BaseDirectory + @"temp/bjca_sign/upload/";

        #endregion
        #region 文件签章上传
        /// <summary>
        /// 是否发送CA验证请求
        /// </summary>
        bool isNeedCA = true;
        /// <summary>
        /// signCert, sealImg and CertID are filled by the first successful LoginCA and reused by
        /// every later signing on this instance.
        /// </summary>
        public string signCert { get; set; }
        public string sealImg { get; set; }
        public string CertID { get; set; }
        private ClientLogin CAClient { get; set; }
        /// <summary>
        /// 登录CA
        /// </summary>
        /// <returns>true成功</returns>
        private bool LoginCA()
        {
            #region 开启CA验证
            // The CA client is created once, and after a successful login later calls return true
            // at once without prompting. A cancelled selection (null CertID) clears CAClient, so
            // the next call prompts again.
            if (CAClient == null)
            {
                CAClient = new ClientLogin();
                CertID = CAClient.GetCertID();//调用客户端的GetCertID证书选择界面
                if (CertID == null)
                {
                    CAClient = null;
                    MessageHelper.instanse.Warning("提示", "请选择对应CA设备并输入正确密码进行签章！");
                    return false;
                }
                signCert = CAClient.GetUserCert(CertID);
                sealImg = CAClient.GetUserEseal(CertID);
            }
            #endregion
            return true;
        }
        /// <summary>
        /// 判断是否需要CA认证
        /// </summary>
        /// <returns></returns>
        private bool IsNeedCA()
        {
            // Sets isNeedCA from whether the key-info request succeeded; State 0 counts as no CA
            // required.
            string url = HttpHelper.Origin + ApiUrl.GetUser_KeyInfo;//获取CA证书
            ResponseResult result = HttpHelper.PostToApi(url, new { userId = CurrentUserInfo.instance.AppUser.Id });
            //如果CA为空，则默认不需要验证
            if (result.State == 0)
            {
                MyLog.Log(LastError);
                isNeedCA = false;
                return false;
            }
            isNeedCA = true;
            return true;
        }
        /// <summary>
        /// 上传文件（含签章）
        /// </summary>
        /// <param name="listImage">要签章的图片集合</param>
        /// <param name="clid">材料ID</param>
        /// <returns>true成功</returns>
        public bool UploadFileWithSign(List<ImageInfo> listImage, string clid)
        {
            // An empty list is rejected before any CA prompt appears.
            if (listImage.Count == 0)
            {
                MessageHelper.instanse.Warning("提示", "请先拍摄需要签章的图片！");
                return false;
            }
            // The worker takes no arguments and reads CurClid and listImage from fields, so both
            // must be set before it runs.
            CurClid = clid;
            this.listImage = listImage;

            if (!LoginCA())
            {
                return false;
            }

            #region thread            
            // The method group binds to the parameterless overload, which the progress window runs
            // as its Action.
            Action action = UploadFileWithSign;
            winProgress = new WinProgress()
            {
                Message = "正在上传签章，请稍等...",
                Action = action
            };
            // The worker sets DialogResult true only after convert, sign and upload all succeed.
            bool? dRet = winProgress.ShowDialog();
            if (dRet == true)
            {
                return true;
            }
            // Worker failures have already shown their own warnings; LastError here is whatever
            // the progress window recorded, shown only when non-empty.
            LastError = winProgress.LastError;
            if (!string.IsNullOrEmpty(LastError))
                MessageHelper.instanse.Warning("提示", LastError);
            return false;
            #endregion

        }
        /// <summary>
        /// 获取材料文件目录
        /// </summary>
        /// <param name="Clid">材料ID</param>
        /// <returns></returns>
        public List<UploadFileInfo> GetFilesInfo(string Clid)
        {
            var files = new List<UploadFileInfo>();
            try
            {
                // Expects a JSON table; the mapping reads columns MODIFY_TIME, ID, XH, FileSize
                // and lower-case file_path.
                string strURL = HttpHelper.Origin + ApiUrl.GetSJCL_FileInfoList;
                ResponseResult result = HttpHelper.PostToApi(strURL, new { clid = Clid });
                // Returns null on failure and an empty list when the table has no rows, so callers
                // must check for null.
                if (result.State == 0)
                {
                    LastError = result.Message;
                    MyLog.Log(LastError);
                    return null;
                }
                //"MODIFY_TIME|ID|XH|FileSize|File_Path|file_path"

                var dt = JsonConvert.DeserializeObject<DataTable>(result.Result);

                for (int i = 0; i < dt.Rows.Count; i++)
                {
                    var file = new UploadFileInfo()
                    {
                        Clid = Clid,
                        Createtime = dt.Rows[i]["MODIFY_TIME"].ToString(),
                        Id = dt.Rows[i]["ID"].ToString(),
                        XH = dt.Rows[i]["XH"].ToString(),
                        Size = MyString.ToInt(dt.Rows[i]["FileSize"]),
                        File_Path = dt.Rows[i]["file_path"].ToString()
                    };
                    files.Add(file);
                }
                return files;
            }
            catch (Exception ex)
            {
                MyLog.Log(ex.Message);
                LastError = ex.Message;
                return null;
            }
        }
        /// <summary>
        /// Runs the three steps in order and stops at the first failure, each step showing its own
        /// warning. BeginInvoke posts DialogResult to the dialog's thread, which closes it with
        /// true or false.
        /// </summary>
        private void UploadFileWithSign()
        {
            //获取上传文件
            if (ConvertJPG2PDF())
            {
                //签章
                if (SignPdfFile())
                {
                    if (UploadPdfFile())
                    {
                        winProgress.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            winProgress.DialogResult = true;
                        }));
                        return;
                    }
                }
            }
            winProgress.Dispatcher.BeginInvoke(new Action(() =>
            {
                winProgress.DialogResult = false;
            }));
        }
        /// <summary>
        /// jpg转PDF
        /// </summary>
        /// <returns></returns>
        private bool ConvertJPG2PDF()
        {
            try
            {
                listSignFilesIn = new List<MyFileInfo>();
                // All images go into one PDF with a fresh GUID name under TempDir/CurClid, so
                // repeated runs never overwrite an earlier PDF.
                string pdfPath = TempDir + CurClid + "/" + Guid.NewGuid().ToString("N") + ".PDF";
                MyIO.CreateDirectory(Path.GetDirectoryName(pdfPath));
                // A4 with zero margins leaves the whole page for the image.
                var document = new iTextSharp.text.Document(iTextSharp.text.PageSize.A4, 0f, 0f, 0f, 0f);
                using (FileStream pdfStream = new FileStream(pdfPath, FileMode.Create, FileAccess.Write, FileShare.None))
                {
                    iTextSharp.text.pdf.PdfWriter.GetInstance(document, pdfStream);
                    document.Open();
                    for (int i = 0; i < listImage.Count; i++)
                    {
                        // FileShare.ReadWrite lets the image be read even while another handle has
                        // it open for writing.
                        using (FileStream imgStream = new FileStream(listImage[i].FilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                        {
                            var image = iTextSharp.text.Image.GetInstance(imgStream);
                            //横向图片旋转
                            if (image.Height < image.Width)
                            {
                                image.RotationDegrees = 90f;
                            }
                            if (image.Height > iTextSharp.text.PageSize.A4.Height)
                            {
                                image.ScaleToFit(iTextSharp.text.PageSize.A4.Width, iTextSharp.text.PageSize.A4.Height);
                            }
                            else if (image.Width > iTextSharp.text.PageSize.A4.Width)
                            {
                                image.ScaleToFit(iTextSharp.text.PageSize.A4.Width, iTextSharp.text.PageSize.A4.Height);
                            }
                            image.Alignment = iTextSharp.text.Image.MIDDLE_ALIGN | iTextSharp.text.Image.TEXTWRAP;
                            document.Add(image);
                        }
                    }
                    document.Close();
                }
                // listSignFilesIn gets the single generated PDF only after the document has been
                // closed and written.
                listSignFilesIn.Add(new MyFileInfo(pdfPath));
                return true;
            }
            catch (Exception ex)
            {
                // Invoke shows the error on the dialog's thread and waits; the exception is not
                // rethrown.
                winProgress.Dispatcher.Invoke(new Action(() =>
                {
                    MessageHelper.instanse.Warning("生成PDF失败", ex.Message);
                    MyLog.Log(ex);
                }));
                return false;
            }
        }
        /// <summary>
        /// 签章
        /// </summary>
        /// <returns>true成功</returns>
        private bool SignPdfFile()
        {
            #region 确认服务器地址
            // The signing server address is fetched again on every signing run.
            if (!GetBJCA_SERVER())
            {
                return false;
            }
            #endregion


            //单文档配置
            List<ClientSignMessage> clientSignMessageList = new List<ClientSignMessage>();
            //批量文档配置
            foreach (MyFileInfo fileInfo in listSignFilesIn)
            {
                string moveType = "3";
                ClientSignMessage clientSignMessage = new ClientSignMessage();
                clientSignMessage.setRuleType("2");

                RectangleBean rect = new RectangleBean();
                rect.setPageNo(1);
                rect.setLeft(200);
                rect.setTop(300);
                rect.setRight(300);
                rect.setBottom(200);

                clientSignMessage.setRectangleBean(rect);
                clientSignMessage.setMoveType(moveType);
                clientSignMessage.setPdfBty(ClientUtil.readFileToByteArray(fileInfo.FilePath));
                // The unique ID carries the output name: for p.PDF it is the Base64 of p_已签章.pdf,
                // which comes back from the server and is decoded later to name the signed file.
                clientSignMessage.setFileUniqueId(MyString.StringToBase64(Path.GetFileNameWithoutExtension(fileInfo.FilePath) + "_已签章.pdf"));
                clientSignMessageList.Add(clientSignMessage);
            }
            #region 文件签章

            // The port text is converted with MyString.ToInt, and both timeouts are set to 5000
            // before the first exchange.
            this.essPDFClientTool = new ESSPDFClient(BJCA_SERVER_IP, MyString.ToInt(BJCA_SERVER_PORT));
            this.essPDFClientTool.setTimeout(5000);
            this.essPDFClientTool.setRespTimeout(5000);
            // Signing takes two exchanges. First the server returns digests built from signCert
            // and sealImg. Each hashData is then signed locally by CAClient with CertID, and the
            // signed digests are sent back to obtain the finished PDFs. Status codes are compared
            // as the string "200".
            ChannelMessage messageUpload = essPDFClientTool.genClientSignDigest(clientSignMessageList, signCert, sealImg, 100, 100);
            //通讯成功返回
            if ("200" == messageUpload.getStatusCode())
            {
                // The body is decoded with the system default encoding before JSON parsing.
                var temp = System.Text.Encoding.Default.GetString(messageUpload.getBody());
                var signDigest = JsonConvert.DeserializeObject<SignDigest>(temp);
                for (int i = 0; i < signDigest.digestMessages.Length; i++)
                {
                    signDigest.digestMessages[i].clientSignData = CAClient.Sign(this.CertID, signDigest.digestMessages[i].hashData);
                }
                var str = JsonConvert.SerializeObject(signDigest);
                ChannelMessage messageDownload = this.essPDFClientTool.genClientSign(str);
                //获取合成文件成功返回
                if ("200" == messageDownload.getStatusCode())
                {

                    List<ClientSignBean> mwsbList = messageDownload.getClientSignList();
                    if (!Directory.Exists(TempDir))
                    {
                        Directory.CreateDirectory(TempDir);
                    }
                    listSignFilesOut = new List<MyFileInfo>();
                    foreach (ClientSignBean mwsb in mwsbList)
                    {
                        // The output name is the decoded unique ID reduced to a file name and
                        // placed under TempDir/CurClid, e.g. TempDir/<clid>/p_已签章.pdf.
                        string filePathOut = TempDir + CurClid + "/" + Path.GetFileName(MyString.Base64ToString(mwsb.getSignUniqueId()));
                        MyIO.CreateDirectory(Path.GetDirectoryName(filePathOut));
                        ClientUtil.writeByteArrayToFile(filePathOut, mwsb.getPdfBty());
                        // Only files present after writing are queued for upload; the method still
                        // returns true even if none were written.
                        if (File.Exists(filePathOut))
                            listSignFilesOut.Add(new MyFileInfo(filePathOut));
                    }
                    return true;
                }
                winProgress.Dispatcher.Invoke(new Action(() =>
                {
                    // BJCA_ErrorCode turns the status code into message text.
                    MessageHelper.instanse.Warning("签章失败", BJCA_ErrorCode.GetMsg(messageDownload.getStatusCode()));
                }));
                return false;
            }
            //通讯失败
            winProgress.Dispatcher.Invoke(new Action(() =>
            {
                MessageHelper.instanse.Warning("生成摘要失败", BJCA_ErrorCode.GetMsg(messageUpload.getStatusCode()));
            }));
            #endregion
            return false;
        }
        /// <summary>
        /// Signs and uploads a PDF chosen by the user, skipping image conversion. Cancelling the
        /// file dialog, picking a file over the limit or failing CA login returns false before
        /// signing starts.
        /// </summary>
        public bool UploadLocalPdf(string clid)
        {
            OpenFileDialog dlg = new OpenFileDialog();
            dlg.Filter = "PDF文件|*.pdf";
            CurClid = clid;
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                FileInfo fileInfo = new FileInfo(dlg.FileName);
                // The limit is 50 × 1024 × 1024 = 52,428,800 bytes, and a file of exactly that
                // size is allowed.
                if (fileInfo.Length > (1024 * 1024 * 50))
                {
                    MessageHelper.instanse.Show("提示", "上传的文件不能超过50M!", default(NotificationImage));
                    return false;
                }
                listSignFilesIn = new List<MyFileInfo>() { new MyFileInfo(dlg.FileName) };
                if (!LoginCA())
                {
                    return false;
                }
                #region thread            
                // Func binds to the private parameterless overload, whose bool return reports
                // whether signing and upload succeeded.
                winProgress = new WinProgress()
                {
                    Message = "正在上传签章，请稍等...",
                    Func = UploadLocalPdf
                };
                bool? dRet = winProgress.ShowDialog();
                if (dRet == true)
                {
                    return true;
                }
                #endregion

            }
            return false;
        }
        /// <summary>
        /// Works on the listSignFilesIn set by the public overload, and on success shows a
        /// confirmation on the dialog's thread.
        /// </summary>
        private bool UploadLocalPdf()
        {
            //签章
            if (SignPdfFile())
            {
                if (UploadPdfFile())
                {
                    winProgress.Dispatcher.Invoke(new Action(() =>
                    {
                        MessageHelper.instanse.Show("提示", "上传成功！", default(NotificationImage));
                    }));
                    return true;
                }
            }
            return false;
        }
        #region 签章服务器
        private string BJCA_SERVER_IP { get; set; }
        private string BJCA_SERVER_PORT { get; set; }
        /// <returns>true成功</returns>
        private bool GetBJCA_SERVER()
        {
            // Posts an empty body; the reply text holds the server address with a colon between
            // its parts.
            string strURL = HttpHelper.Origin + ApiUrl.XX_BJCA_SERVER;
            ResponseResult result = HttpHelper.PostToApi(strURL, "");
            if (result.State == 0)
            {
                LastError = result.Message;
                MyLog.Log(LastError);
                winProgress.Dispatcher.Invoke(new Action(() =>
                {
                    MessageHelper.instanse.Warning("提示", "获取签章服务器IP失败！" + LastError);
                }));
                return false;
            }
            // The parts before and after ':' become the IP and the port text.
            BJCA_SERVER_IP = MyString.strLeft(result.Result, ":");
            BJCA_SERVER_PORT = MyString.strRight(result.Result, ":");
            return true;
        }
        #endregion
        /// <summary>
        /// 上传到服务器
        /// </summary>
        /// <returns></returns>
        private bool UploadPdfFile()
        {
            // Uploads in order and stops at the first failure; nothing here removes files already
            // sent.
            bool bFlag = true;
            //上传签章文件
            foreach (MyFileInfo fileInfo in this.listSignFilesOut)
            {
                // djbh, clid and the local path go in the query string, and the same path is
                // handed to HttpPostUploadFile for the content.
                string url = HttpHelper.Origin + ApiUrl.SaveSJCL_UploadFile + "?djbh=" + Djbh + "&clid=" + CurClid + "&FilePath=" + fileInfo.FilePath;
                string msg = HttpHelper.HttpPostUploadFile(url, fileInfo.FilePath);
                if (!string.IsNullOrEmpty(msg))
                {
                    MyLog.Log(msg);
                    winProgress.Dispatcher.Invoke(new Action(() =>
                    {
                        MessageHelper.instanse.Warning("提示", "文件上传失败！" + msg);
                    }));
                    bFlag = false;
                    break;
                }
            }
            return bFlag;
        }
        #endregion

        #region 档案材料
        /// <summary>
        /// 获取收件材料
        /// </summary>
        /// <returns></returns>
        public DataView GetSJCL()
        {
            // ywlx falls back to 0 when the window passed none or an empty value; wjlx is always
            // 1.
            string strUrl = HttpHelper.Origin + ApiUrl.GetSJCL + "?" + "djbh=" + Djbh + "&wjlx=1&ywlx=" + (string.IsNullOrEmpty(QueryString["ywlx"]) ? "0" : QueryString["ywlx"]);
            ResponseResult result = HttpHelper.Get(strUrl);
            if (result.State == 0)
            {
                //加载出错
                throw new ApplicationException("收件材料加载出错：" + result.Message);
            }
            string strResult = result.Result;
            //加载出错
            StringReader strReader = new StringReader(strResult);
            DataSet dsR = new DataSet();

            // A short non-XML reply is taken as the server's error text. A reply like "no data" (7
            // characters, no leading '<') throws, while anything starting with '<' or of 20 or
            // more characters goes on to ReadXml.
            if (!strResult.StartsWith("<") && strResult.Length < 20)
            {
                throw new ApplicationException("收件材料加载出错：" + strResult);
            }

            dsR.ReadXml(strReader, XmlReadMode.Auto);
            strReader.Close();
            strReader.Dispose();

            //报件材料
            DataTable dtclR = dsR.Tables[0];
            dtclR.AcceptChanges();
            return dtclR.DefaultView;
        }
        /// <summary>
        /// 下载并打开文件
        /// </summary>
        /// <param name="fileInfo"></param>
        public void GetFileAndOpen(UploadFileInfo fileInfo)
        {
            #region 
            string strFileURL = HttpHelper.Origin + ApiUrl.GetScanFile;
            // Downloads are cached per Djbh and material under temp/收件材料, so an existing file is
            // opened at once without asking or downloading again.
            string dir = AppDomain.CurrentDomain.BaseDirectory + @"temp/收件材料/" + Djbh + "/" + fileInfo.Clid + "/";
            if (!Directory.Exists(dir))
                Directory.CreateDirectory(dir);
            string filePath = dir + Path.GetFileName(fileInfo.Name);
            if (!File.Exists(filePath))
            {
                // The default button is Cancel, so pressing Enter does not start a download.
                if (MessageBox.Show("是否下载当前文件并查看？",
                    "提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.OK)
                {
                    #region thread
                    winProgress = new WinProgress()
                    {
                        Message = "文件下载中，请稍等...",
                    };
                    Action action = () =>
                    {
                        // Runs as the dialog's Action: on failure it posts DialogResult false and
                        // a warning, and on success DialogResult true.
                        bool bFlag = HttpHelper.GetFile(strFileURL, "imgid=" + fileInfo.Id, filePath);
                        if (!bFlag)
                        {
                            winProgress.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                winProgress.DialogResult = false;
                                MessageHelper.instanse.Warning("下载失败", HttpHelper.LastError);
                            }));
                        }
                        else
                            winProgress.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                winProgress.DialogResult = true;
                            }));
                    };
                    winProgress.Action = action;
                    bool? dRet = winProgress.ShowDialog();
                    // Only an explicit false stops here; any other result opens the file with its
                    // associated program.
                    if (dRet == false)
                        return;
                    #endregion
                    System.Diagnostics.Process.Start(filePath);
                }
            }
            else
            {
                System.Diagnostics.Process.Start(filePath);
            }
            #endregion
        }

        public bool DelFile(UploadFileInfo fileInfo)
        {
            string strURL = HttpHelper.Origin + ApiUrl.DelScanFile;
            ResponseResult result = HttpHelper.PostToApi(strURL, new { imgid = fileInfo.Id });
            // Same rule as the other deletes: a non-zero State with an empty Result means success,
            // and otherwise LastError holds the reason.
            if (result.State == 0)
            {
                MyLog.Log("删除文件失败：" + result.Message);
                LastError = "删除文件失败：" + result.Message;
                return false;
            }
            string strResult = result.Result;

            if (!string.IsNullOrEmpty(strResult))
            {
                MyLog.Log("删除文件失败：" + strResult);
                LastError = "删除文件失败：" + strResult;
                return false;
            }
            return true;
        }
        #endregion
    }
}
