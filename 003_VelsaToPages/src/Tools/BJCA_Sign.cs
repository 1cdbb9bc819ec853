/*
 * Lets a user pick PDF files, sign them in one batch through a remote signing client and a key
 * device, and check a signed PDF. On load the window builds one ESSPDFClient from the saved
 * address setting, and every later request reuses it. Batch signing runs in two rounds. First the
 * server turns each file, plus the user's certificate and seal, into a digest. Then the key signs
 * each digest locally, and the server returns signed PDFs, which are written to TempDir before the
 * folder is opened. SignFileAll reads listSignFiles and reports only through winProgress, so
 * btnSignAll_click must set both before the dialog opens.
 */
using BelreMex;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using static VelsaTo.Common.Models.Project.XX_BJCA;
using VelsaTo.Notify;
using MahApps.Metro.Controls;
using Microsoft.Win32;
using Newtonsoft.Json;
using O2S.Components.PDFRender4NET;
using PDFClientLoginLib;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Forms.Integration;
using System.Windows.Input;

namespace VelsaTo.Pages.Tools
{
    /// <summary>
    /// BJCA_Sign.xaml 的交互逻辑
    /// </summary>
    public partial class BJCA_Sign : MetroWindow
    {
        /// <summary>
        /// Files the user picked; the list box shows this list directly, so each handler that
        /// changes it rebinds the list box afterwards.
        /// </summary>
        public List<MyFileInfo> listFiles = new List<MyFileInfo>();
        /// <summary>
        /// Files for the batch run; btnSignAll_click assigns it the same list object as listFiles,
        /// not a copy.
        /// </summary>
        public List<MyFileInfo> listSignFiles = new List<MyFileInfo>();
        /// <summary>
        /// Created in MetroWindow_Loaded; the signing and verify handlers call it without a null
        /// check, so they rely on Loaded having run.
        /// </summary>
        ESSPDFClient essPDFClientTool = null;
        /// <summary>
        /// Progress dialog for the current batch; SignFileAll closes it by setting DialogResult
        /// through its dispatcher.
        /// </summary>
        WinProgress winProgress = null;
        /// <summary>
        /// Output folder for signed files under the application base directory; SignFileAll creates
        /// it if it is missing before writing.
        /// </summary>
        string TempDir = AppDomain.CurrentDomain.BaseDirectory + "temp/bjca_sign/";
        public BJCA_Sign()
        {
            InitializeComponent();
        }

        private void MetroWindow_Loaded(object sender, RoutedEventArgs e)
        {
            // A null or empty setting falls back to a built-in address, and port 8888 is used
            // either way.
            string strEssIP = MySetting.Get(new VelsaTo.Common.Models.CommonSetting()).XX_BJCA_ESS_IP;
            essPDFClientTool = new ESSPDFClient(string.IsNullOrEmpty(strEssIP) ? "203.0.113.10" : strEssIP, 8888);
            // Both timeouts are set to 5000 before any request is sent.
            essPDFClientTool.setTimeout(5000);
            essPDFClientTool.setRespTimeout(5000);
        }

        private void btnRemoveImg_Click(object sender, RoutedEventArgs e)
        {
            // Each row's button carries its MyFileInfo in Tag, so the removal matches that exact
            // object.
            MyFileInfo item = (MyFileInfo)((Button)sender).Tag;
            listFiles.Remove(item);

            // A plain List raises no change events, so clearing and resetting ItemsSource makes
            // the list box read it again.
            ListBox_FileInfo.ItemsSource = null;
            ListBox_FileInfo.ItemsSource = listFiles;
        }
        private void btnView_Click(object sender, RoutedEventArgs e)
        {
            MyFileInfo item = (MyFileInfo)((Button)sender).Tag;
            string fileName = item.FilePath;

            // Opens the PDF with the program the system associates with its file type.
            Process.Start(fileName);
        }

        private void btnClear_click(object sender, RoutedEventArgs e)
        {
            // The list box is detached before the shared list is emptied, and it stays empty until
            // the next selection rebinds it.
            ListBox_FileInfo.ItemsSource = null;
            listFiles.Clear();
        }

        private void btnSelectFile_click(object sender, RoutedEventArgs e)
        {
            OpenFileDialog openFileDialog = new OpenFileDialog
            {
                Filter = "PDF文件|*.pdf",
                Multiselect = true
            };
            // Selected files are appended, so picking the same file twice adds two entries.
            if (openFileDialog.ShowDialog() == true)
            {
                for (int i = 0; i < openFileDialog.FileNames.Length; i++)
                {
                    listFiles.Add(new MyFileInfo(new FileInfo(openFileDialog.FileNames[i])));
                }
                ListBox_FileInfo.ItemsSource = null;
                ListBox_FileInfo.ItemsSource = listFiles;
            }
        }

        private void btnSign_click(object sender, RoutedEventArgs e)
        {
            try
            {
                // An empty list stops here with a warning, before the key library is touched.
                if (listFiles.Count == 0)
                {
                    VelsaTo.Notify.MessageHelper.instanse.Warning("提示", "请先选择要签章的PDF文件！");
                    return;
                }
                ClientLogin ukeyLoginTool = new ClientLogin();

                // 获取当前登录用户证书 ID [用户接口]
                string _user_cert_id = ukeyLoginTool.GetCertID();
                // A null certificate ID ends the handler with a warning to choose the device and
                // enter the password.
                if (_user_cert_id == null)
                {
                    VelsaTo.Notify.MessageHelper.instanse.Warning("提示", "请选择对应CA设备并输入正确密码进行签章！");
                    return;
                }
            }
            catch (Exception ex)
            {
                // Errors raised by the key library are logged and shown as a signing failure
                // instead of propagating.
                MyLog.Log(ex);
                VelsaTo.Notify.MessageHelper.instanse.Error("签章失败", ex.Message);
            }
        }

        /// <summary>
        /// 多文件签章
        /// </summary>
        private void SignFileAll()
        {
            // Runs as winProgress.Action, so every message goes through winProgress.Dispatcher,
            // and each handled outcome ends by setting DialogResult, which closes the dialog.
            ClientLogin ukeyLoginTool = new ClientLogin();

            // 获取当前登录用户证书 ID [用户接口]
            string _user_cert_id = ukeyLoginTool.GetCertID();
            if (_user_cert_id == null)
            {
                winProgress.Dispatcher.Invoke(new Action(() =>
                {
                    VelsaTo.Notify.MessageHelper.instanse.Warning("提示", "请选择对应CA设备并输入正确密码进行签章！");
                    winProgress.DialogResult = false;
                }));
            }
            else
            {
                // The certificate and seal are fetched once and shared by every file in the batch.
                string user_cert = ukeyLoginTool.GetUserCert(_user_cert_id);
                string user_eseal = ukeyLoginTool.GetUserEseal(_user_cert_id);
                /// 生成摘要
                List<ClientSignMessage> signMsgList = new List<ClientSignMessage>();
                foreach (var item in listSignFiles)
                {
                    // Every file gets the same placement: rule type 2, move type 3, page 1, and a
                    // box from left 200 to right 300 and from bottom 200 to top 300, so 100 by
                    // 100. This matches the 100 by 100 seal size passed below.
                    string moveType = "3";

                    ClientSignMessage clientSignMessage = new ClientSignMessage();
                    clientSignMessage.setRuleType("2");
                    RectangleBean rectangleBean = new RectangleBean();
                    rectangleBean.setPageNo(1);
                    rectangleBean.setLeft(200);
                    rectangleBean.setTop(300);
                    rectangleBean.setRight(300);
                    rectangleBean.setBottom(200);
                    clientSignMessage.setRectangleBean(rectangleBean);
                    clientSignMessage.setMoveType(moveType);
                    // The whole file is read into memory and sent in the request.
                    clientSignMessage.setPdfBty(ClientUtil.readFileToByteArray(item.FilePath));//读取本地文件
                    // The ID is the Base64 of the output name, so report.pdf gives the ID for
                    // "report_已签章.pdf". getSignUniqueId is decoded back when saving, so the ID
                    // also serves as the output file name.
                    clientSignMessage.setFileUniqueId(MyString.StringToBase64(Path.GetFileNameWithoutExtension(item.FilePath) + "_已签章.pdf"));
                    signMsgList.Add(clientSignMessage);
                }
                // First round: the server builds the digests from all the PDFs, the certificate
                // and a seal image size of 100 by 100.
                ChannelMessage messageUpload = essPDFClientTool.genClientSignDigest(signMsgList, user_cert, user_eseal, 100, 100);
                // Status codes are compared as strings; any code other than "200" is turned into a
                // message by BJCA_ErrorCode.
                if (messageUpload.getStatusCode() == "200")
                {
                    string messageUploadJson = Encoding.Default.GetString(messageUpload.getBody());
                    SignDigest md = JsonConvert.DeserializeObject<SignDigest>(messageUploadJson);

                    // Second round: the key signs each hashData locally, and the whole structure
                    // is serialized back with clientSignData filled in.
                    for (int i = 0; i < md.digestMessages.Length; i++)
                    {
                        md.digestMessages[i].clientSignData = ukeyLoginTool.Sign(_user_cert_id, md.digestMessages[i].hashData);
                    }
                    string stringUpload = JsonConvert.SerializeObject(md);
                    ChannelMessage messageDownload = essPDFClientTool.genClientSign(stringUpload);

                    if (messageDownload.getStatusCode() == "200")
                    {
                        List<ClientSignBean> listResult = messageDownload.getClientSignList();
                        // Results are written under their decoded IDs, so two inputs with the same
                        // base name from different folders map to one path, and the later write
                        // replaces the earlier one.
                        if (!Directory.Exists(TempDir)) Directory.CreateDirectory(TempDir);
                        foreach (var resutl in listResult)
                        {
                            ClientUtil.writeByteArrayToFile(TempDir + MyString.Base64ToString(resutl.getSignUniqueId()), resutl.getPdfBty());
                        }
                        // Opens the output folder before the dialog is closed as successful.
                        Process.Start(TempDir);
                    }
                    else
                    {
                        winProgress.Dispatcher.Invoke(new Action(() =>
                        {
                            VelsaTo.Notify.MessageHelper.instanse.Warning("签章失败", BJCA_ErrorCode.GetMsg(messageDownload.getStatusCode()));
                            winProgress.DialogResult = false;
                        }));
                        // Returns so the success result at the end is not set after this failure
                        // has already closed the dialog.
                        return;
                    }
                }
                else
                {
                    winProgress.Dispatcher.Invoke(new Action(() =>
                    {
                        VelsaTo.Notify.MessageHelper.instanse.Warning("生成摘要失败", BJCA_ErrorCode.GetMsg(messageUpload.getStatusCode()));
                        winProgress.DialogResult = false;
                    }));
                    return;
                }
                // Reached only when both rounds returned "200".
                winProgress.Dispatcher.Invoke(new Action(() =>
                {
                    winProgress.DialogResult = true;
                }));

            }
        }

        /// <summary>
        /// 单文件签章
        /// </summary>
        /// <param name="FilePath"></param>
        private void SignFile(string FilePath)
        {
            // Single-file form of the same two-round flow. It signs only digestMessages[0], uses a
            // fresh 32-digit GUID as the ID, and shows warnings directly rather than through a
            // dispatcher.
            ClientLogin ukeyLoginTool = new ClientLogin();

            // 获取当前登录用户证书 ID [用户接口]
            string _user_cert_id = ukeyLoginTool.GetCertID();
            if (_user_cert_id == null)
            {
                VelsaTo.Notify.MessageHelper.instanse.Warning("提示", "请选择对应CA设备并输入正确密码进行签章！");
            }
            else
            {
                byte[] pdfBA = ClientUtil.readFileToByteArray(FilePath);

                string user_cert = ukeyLoginTool.GetUserCert(_user_cert_id);
                string user_eseal = ukeyLoginTool.GetUserEseal(_user_cert_id);
                List<ClientSignMessage> groups = new List<ClientSignMessage>();
                float eSealPicWidth = 100;
                float eSealPicHeight = 100;

                /// 生成摘要
                string moveType = "3";

                ClientSignMessage clientSignMessage = new ClientSignMessage();
                clientSignMessage.setRuleType("2");
                RectangleBean rectangleBean = new RectangleBean();
                rectangleBean.setPageNo(1);
                rectangleBean.setLeft(200);
                rectangleBean.setTop(300);
                rectangleBean.setRight(300);
                rectangleBean.setBottom(200);
                clientSignMessage.setRectangleBean(rectangleBean);
                clientSignMessage.setMoveType(moveType);
                clientSignMessage.setPdfBty(pdfBA);//读取本地文件
                clientSignMessage.setFileUniqueId(Guid.NewGuid().ToString("n"));
                groups.Add(clientSignMessage);
                ChannelMessage messageUpload = essPDFClientTool.genClientSignDigest(groups, user_cert, user_eseal, eSealPicWidth, eSealPicHeight);

                // Logs the first-round status code and text before branching on the code.
                MyLog.Debug("状态码messageUpload：" + messageUpload.getStatusCode());
                MyLog.Debug("状态信息messageUpload：" + messageUpload.getStatusInfo());
                if (messageUpload.getStatusCode() == "200")
                {
                    string messageUploadJson = Encoding.Default.GetString(messageUpload.getBody());
                    SignDigest md = JsonConvert.DeserializeObject<SignDigest>(messageUploadJson);
                    //计算摘要的签名值
                    string s = ukeyLoginTool.Sign(_user_cert_id, md.digestMessages[0].hashData);
                    md.digestMessages[0].clientSignData = s;
                    string stringUpload = JsonConvert.SerializeObject(md);
                    ChannelMessage messageDownload = essPDFClientTool.genClientSign(stringUpload);

                    if (messageDownload.getStatusCode() == "200")
                    {
                        List<ClientSignBean> listResult = messageDownload.getClientSignList();
                        foreach (var resutl in listResult)
                        {
                            ClientUtil.writeByteArrayToFile(@"d:\test\bjca_sign\" + resutl.getSignUniqueId() + ".pdf", resutl.getPdfBty());
                        }
                    }
                }
            }
        }
        private void btnSignAll_click(object sender, RoutedEventArgs e)
        {
            // Assigns the same list object, so SignFileAll works on exactly the files currently
            // shown.
            listSignFiles = listFiles;
            if (listSignFiles.Count == 0)
            {
                VelsaTo.Notify.MessageHelper.instanse.Warning("提示", "请先添加要签章的PDF文件！");
                return;
            }
            // The dialog stays open until SignFileAll sets its DialogResult.
            winProgress = new WinProgress { Message = "正在签章中..." };
            winProgress.Action = SignFileAll;
            winProgress.ShowDialog();

        }

        private void btnPdfVerify_click(object sender, RoutedEventArgs e)
        {
            OpenFileDialog openFileDialog = new OpenFileDialog
            {
                Filter = "PDF文件|*.pdf",
            };
            if (openFileDialog.ShowDialog() == true)
            {
                // Verification is a single request carrying the whole file. On "200" the body is
                // decoded as UTF-8 and shown as returned; otherwise the code and its mapped
                // message are shown.
                byte[] fileBytes = ClientUtil.readFileToByteArray(openFileDialog.FileName);
                ChannelMessage message = essPDFClientTool.pdfVerify(fileBytes);
                string str = System.Text.Encoding.UTF8.GetString(message.getBody());
                if (message.getStatusCode().Equals("200"))
                {
                    System.Windows.MessageBox.Show("验证结果：" + str, "提示");
                }
                else
                {
                    System.Windows.MessageBox.Show(BJCA_ErrorCode.GetMsg(message.getStatusCode()), "错误代码："+message.getStatusCode());
                }
            }
        }
        /// <summary>
        /// Pairs a string Key with an untyped Value.
        /// </summary>
        public class ComboxItemInfo
        {
            public string Key { get; set; }
            public object Value { get; set; }
        }
    }
}
