/*
 * Lists the signing materials for the record key held in StrDJBH and runs a signing workflow
 * against a web API and a locally configured signing device. InitData fetches the material list
 * and binds it to the grid. The start-sign and get-result handlers run their HTTP checks on a
 * worker task, then branch on the DeviceConfig.CardReader setting to call into mqHelper. The view,
 * upload and download handlers act on the selected grid row and share the isOp flag so they cannot
 * overlap. Background work hands UI updates back through Dispatcher.BeginInvoke, and InitData must
 * run first so that StrDJBH and the grid's DataContext are set.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Common.Models.MianQian;
using VelsaTo.Common.Services;
using VelsaTo.Notify;
using VelsaTo.Pages.Project.ObveBex.MianQian.Serivces;
using Newtonsoft.Json;
using Microsoft.WindowsAPICodePack.Dialogs;
using Microsoft.Win32;
using MQSdk;
using Newtonsoft.Json.Linq;
using SolvaBex;
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.IO;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms;



namespace VelsaTo.Pages.Project.ObveBex.MianQian;

/// <summary>
/// PrintSignatureUI.xaml 的交互逻辑
/// </summary>
public partial class PrintSignatureUI : System.Windows.Controls.UserControl
{
    public delegate void SendMessage(string value);
    /// <summary>
    /// Invoked with the WCBSMS text from the first row of the GetYwxx business-info table after an
    /// upload or a successful result retrieval. When no handler is attached, the ?.Invoke calls do
    /// nothing.
    /// </summary>
    public SendMessage sendMessage;

    public string StrDJBH { get; set; }//流水号

    /// <summary>
    /// Set at the start of the view, upload and download handlers and cleared at their end. The
    /// modal dialogs in those handlers keep the UI message loop running, so a second click can
    /// arrive mid-handler; while the flag is set, that click is ignored.
    /// </summary>
    public bool isOp = false;   //防止重复操作
    /// <summary>
    /// Holds the last table that InitData deserialized and is replaced on every call. YST_QzMethod
    /// declares a local with the same name, which hides this field inside that method.
    /// </summary>
    private DataTable dataTable = new DataTable();
    private readonly MQHelper mqHelper = new MQHelper();
    /// <summary>
    /// Last return value of CAShowPDF.LoadFile; ShowPDF treats only 1 as a successfully opened
    /// document.
    /// </summary>
    int result = 1;
    /// <summary>
    /// Last return code of CAShowPDF.Login. A 0 leads ShowPDF to set CurrAction, and any other
    /// value is turned into a notice by ShowMessage.
    /// </summary>
    int isLogin = 0;
    /// <summary>
    /// Shared downloader used by ShowPDF, which saves into the configured folder, and by
    /// Btn_DownloadPDF_Click, which saves into a folder the user picks.
    /// </summary>
    private readonly MianQianDownWorker mianQianDownWorker = new MianQianDownWorker();

    public PrintSignatureUI()
    {

        InitializeComponent();
    }

    /// <summary>
    /// Stores the key, GETs GetQzcllb for it, deserializes the JSON into a DataTable and maps each
    /// row into a new collection bound to list.DataContext. The HTTP call is synchronous on the
    /// calling thread; callers inside this class queue it on the dispatcher, so it runs on the UI
    /// thread.
    /// </summary>
    public void InitData(string sDJBH)
    {
        try
        {
            this.StrDJBH = sDJBH;
            ObservableCollection<MaterialInfoModel> listData = new ObservableCollection<MaterialInfoModel>();

            #region Http接口获取签章材料列表
            string queryUrl = HttpHelper.Origin + ApiUrl.GetQzcllb + "?djbh=" + StrDJBH;
            ResponseResult dataResult = HttpHelper.Get(queryUrl);
            // A State of 0 means the call failed. The method returns early, so the grid keeps
            // whatever it was last bound to.
            if (dataResult.State == 0)
            {
                MyLog.Log("获取签章材料异常:" + dataResult.Message);
                // Wrapping BeginInvoke in Task.Run only queues the notice from a pool thread; the
                // notice itself still runs on the UI thread once the dispatcher reaches it.
                Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                {
                    MessageHelper.instanse.Show("异常", "获取签章材料异常:" + dataResult.Message, NotificationImage.Error);
                })));
                return;
            }
            #endregion
            // A null table or an empty table leaves listData empty, so the grid is cleared rather
            // than left stale.
            dataTable = JsonConvert.DeserializeObject(dataResult.Result, typeof(DataTable)) as DataTable;

            if (dataTable != null && dataTable.Rows.Count > 0)
            {
                foreach (DataRow dr in dataTable.Rows)
                {
                    // Every listed column must exist in the row, or the indexer throws and the
                    // whole load ends in the catch below with the old binding kept. SerialNumber
                    // must also parse as an int: a value such as "1a" throws FormatException.
                    MaterialInfoModel material = new MaterialInfoModel
                    {
                        SerialNumber = int.Parse(dr["SerialNumber"].ToString()),
                        MaterialName = dr["MaterialName"].ToString(),
                        ResultState = dr["ResultState"].ToString(),
                        FileType = dr["FileType"].ToString(),
                        Formid = dr["Formid"].ToString()
                    };

                    listData.Add(material);
                }
            }
            // Each call binds a brand-new collection, so the previous items are dropped and the
            // grid's selection resets. That is why the row handlers call ReturnChose before they
            // reload.
            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
            {
                list.DataContext = listData;
            })));
        }
        catch (Exception ex)
        {
            MyLog.Log("签章列表界面加载异常:" + ex.ToString());
            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
            {
                MessageHelper.instanse.Show("异常", "签章列表界面加载异常：" + ex.Message, NotificationImage.Error);
            })));
        }
    }

    /// <summary>
    /// 推送材料至签章平台
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void Btn_StartSign_Click(object sender, RoutedEventArgs e)
    {
        // Shows the loading overlay, then on a worker task GETs ZNMQPrintCheck and reads the first
        // character of the result as a code. Codes 0, 1 and 2 only show the rest of the text. Code
        // 3 asks OK/Cancel before pushing. Any other code pushes straight away. The list is
        // reloaded afterwards in every case that does not fault.
        try
        {
            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
            {
                _loading.Visibility = Visibility.Visible;
            })));

            // Faults thrown directly in this task body reach the OnlyOnFaulted continuation below.
            // Exceptions inside the dispatcher callbacks it queues do not.
            Task.Run(() =>
            {
                #region 调用WebAPI的“ZNMQPrintCheck”接口进行签章检查
                string strURL = HttpHelper.Origin + ApiUrl.ZNMQPrintCheck + "?djbh=" + StrDJBH;
                ResponseResult dataResult = HttpHelper.Get(strURL);
                // On failure this path hides the overlay itself and returns, so the refresh block
                // at the end of the task is skipped.
                if (dataResult.State == 0)
                {
                    Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        MyLog.Log("材料签章前检查出错：" + dataResult.Message);
                        this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            _loading.Visibility = Visibility.Collapsed;
                        }));
                        MessageHelper.instanse.Show("异常", "材料签章前检查异常：" + dataResult.Message, NotificationImage.Error);
                    })));
                    return;
                }
                string CheckResult = dataResult.Result;
                #endregion

                // Example: a result of "3Please confirm" gives Result "3" and shows "Please
                // confirm" in the dialog. An empty result makes Substring throw, which faults the
                // task.
                string Result = CheckResult.Substring(0, 1);
                if (Result == "0" || Result == "1" || Result == "2")//已经推送或无需推送满足下面检查
                {
                    Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        MessageHelper.instanse.Show("提示", CheckResult.Substring(1), NotificationImage.Info);
                    })));
                }
                else if (Result == "3")
                {
                    Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        // The push for code 3 runs inside this dispatcher callback, so the HTTP
                        // calls and the device call happen on the UI thread after the user presses
                        // OK. The refresh at the end of the worker is queued without waiting for
                        // this dialog, so it can run before the user answers.
                        if (System.Windows.Forms.MessageBox.Show(CheckResult.Substring(1), "签章检查反馈", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.OK)
                        {
                            #region 调用WebAPI的“GetMQxx”接口获取密签信息
                            // Reassigns the strURL local captured from the worker task, reusing it
                            // for the GetMQxx request.
                            strURL = HttpHelper.Origin + ApiUrl.GetMQxx + "?djbh=" + StrDJBH;
                            ResponseResult dataResult1 = HttpHelper.Get(strURL);
                            if (dataResult1.State == 0)
                            {
                                Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    this.PushTip.Text = "推送前获取签章信息失败";
                                    MyLog.Log("推送前获取签章信息失败:" + dataResult1.Message);
                                    MessageHelper.instanse.Show("提示", "推送前获取签章信息失败：" + dataResult1.Message, NotificationImage.Info);
                                })));
                                return;
                            }
                            #endregion

                            #region 面签材料推送签章操作
                            string strResresult = string.Empty;

                            // The GetMQxx payload must be a JSON object with a "pdf" member.
                            // Otherwise the cast or ToString throws here, inside the dispatcher
                            // callback, where neither the worker continuation nor the outer catch
                            // sees it.
                            JObject folder = (JObject)JsonConvert.DeserializeObject(dataResult1.Result.ToString());
                            string pdf = folder["pdf"].ToString();

                            #region 判断设备类型
                            bool flag = false;
                            // The device kind is read from settings on every push. An unknown kind
                            // leaves flag false, so the failure branch below runs with an empty
                            // strResresult.
                            var dc = SettingsService.Instance.GetSetting<DeviceConfig>();
                            switch (dc.CardReader)
                            {
                                case CardReaderType.GOOGLE:
                                    flag = mqHelper.AC_StartQz(pdf, ref strResresult);
                                    break;
                                case CardReaderType.YST:
                                    // YST_QzMethod also makes its own HTTP calls and navigates
                                    // showMiracast as a side effect.
                                    flag = YST_QzMethod(pdf, ref strResresult);
                                    break;
                                default:
                                    MessageHelper.instanse.Show("异常", "未知的面签设备类型【" + dc.CardReader.ToString() + "】", NotificationImage.Error);
                                    break;
                            }
                            #endregion

                            if (flag == true)
                            {
                                Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    this.PushTip.Text = "面签材料推送签章成功";
                                    MessageHelper.instanse.Show("提示", "面签材料推送签章成功", NotificationImage.Info);
                                })));
                            }
                            else
                            {
                                Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    this.PushTip.Text = "面签材料推送签章失败:" + strResresult;
                                    MyLog.Log("面签材料推送签章失败:" + strResresult);
                                    MessageHelper.instanse.Show("提示", "面签材料推送签章失败:" + strResresult, NotificationImage.Info);
                                    // Only the failure branch hides the overlay here. On success,
                                    // the refresh block queued by the worker hides it.
                                    _loading.Visibility = Visibility.Collapsed;
                                })));
                            }
                            #endregion
                        }
                    })));
                }
                else//调用GetMQxx接口获取pdf信息
                {
                    // Any code other than 0 to 3 pushes without asking. The steps match the code-3
                    // branch, but here a failed push shows an error notice and leaves the overlay
                    // to the refresh block.
                    Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        #region 调用WebAPI的“GetMQxx”接口获取密签信息
                        strURL = HttpHelper.Origin + ApiUrl.GetMQxx + "?djbh=" + StrDJBH;
                        ResponseResult dataResult1 = HttpHelper.Get(strURL);
                        if (dataResult1.State == 0)
                        {

                            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                this.PushTip.Text = "签章推送出错";
                                MyLog.Log("面签材料推送签章失败:" + dataResult1.Message);
                                MessageHelper.instanse.Show("提示", "签章推送出错" + dataResult1.Message, NotificationImage.Info);
                                _loading.Visibility = Visibility.Collapsed;
                            })));

                            return;
                        }
                        #endregion
                        #region 面签材料推送签章操作
                        string strResresult = string.Empty;

                        JObject folder = (JObject)JsonConvert.DeserializeObject(dataResult1.Result.ToString());
                        string pdf = folder["pdf"].ToString();

                        #region 判断设备类型
                        bool flag = false;
                        var dc = SettingsService.Instance.GetSetting<DeviceConfig>();
                        switch (dc.CardReader)
                        {
                            case CardReaderType.GOOGLE:
                                flag = mqHelper.AC_StartQz(pdf, ref strResresult);
                                break;
                            case CardReaderType.YST:
                                flag = YST_QzMethod(pdf, ref strResresult);
                                break;
                            default:
                                MessageHelper.instanse.Show("异常", "未知的面签设备类型【" + dc.CardReader.ToString() + "】", NotificationImage.Error);
                                break;
                        }
                        #endregion

                        if (flag == true)
                        {
                            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                this.PushTip.Text = "面签材料推送签章成功";
                                MessageHelper.instanse.Show("提示", "面签材料推送签章成功", NotificationImage.Info);
                            })));
                        }
                        else
                        {
                            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                this.PushTip.Text = "面签材料推送签章失败" + strResresult;
                                MyLog.Log("面签材料推送失败:" + strResresult);
                                MessageHelper.instanse.Show("异常", "面签材料推送失败:" + strResresult, NotificationImage.Error);
                            })));
                        }
                        #endregion
                    })));
                }

                #region 刷新页面并显示按钮
                // Three separate BeginInvoke calls at the same priority run in the order queued:
                // reload the list, relabel the button, then hide the overlay.
                Task.Run(() =>
                {
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        InitData(StrDJBH);
                    }));
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        Btn_PrintSign.Content = "重新签章";
                    }));
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        _loading.Visibility = Visibility.Collapsed;
                    }));
                });
                #endregion

            }).ContinueWith(t =>
            {
                // The continuation only runs when the task faulted, so t.Exception is non-null.
                // GetBaseException unwraps the AggregateException down to the original error for
                // the log and the notice.
                Exception taskEx = t.Exception.GetBaseException();
                MyLog.Log("推送签章材料异常:" + taskEx.ToString());
                this.Dispatcher.BeginInvoke(new Action(() =>
                {
                    _loading.Visibility = Visibility.Collapsed;
                    MessageHelper.instanse.Show("异常", "推送签章材料异常：" + taskEx.Message, NotificationImage.Error);
                }));
            }, TaskContinuationOptions.OnlyOnFaulted);
        }
        catch (Exception ex)
        {
            // Reached only by exceptions thrown while starting the tasks; work inside them is
            // reported by the continuation.
            MyLog.Log("推送签章材料异常:" + ex.ToString());
            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
            {
                this.Dispatcher.BeginInvoke(new Action(() =>
                {
                    _loading.Visibility = Visibility.Collapsed;
                }));
                MessageHelper.instanse.Show("异常", "推送签章材料异常：" + ex.Message, NotificationImage.Error);
            })));
        }
    }

    /// <summary>
    /// Fetches the signing settings (GetQzsz) and the person list (GetRylb) as DataTables, then
    /// hands them with the key and pdf to mqHelper.YST_StartQz, which fills strResresult and
    /// returns the outcome. Afterwards it shows the device screen page in showMiracast, whatever
    /// the outcome.
    /// </summary>
    private bool YST_QzMethod(string pdf, ref string strResresult)
    {
        #region 调用WebAPI的“GetQzsz”接口获取签章设置信息
        DataTable dataTable = new DataTable();
        string qzszurl = HttpHelper.Origin + ApiUrl.GetQzsz + "?djbh=" + StrDJBH;
        ResponseResult dataResult = HttpHelper.Get(qzszurl);
        // A failed fetch is only reported; the method goes on and passes the empty table to
        // YST_StartQz. The notice is shown directly because the caller already runs on the UI
        // thread.
        if (dataResult.State == 0)
        {
            MyLog.Log("获取签章设置异常：" + dataResult.Message);
            MessageHelper.instanse.Show("异常", "获取签章设置异常：" + dataResult.Message, NotificationImage.Error);
        }
        else
        {
            dataTable = JsonConvert.DeserializeObject(dataResult.Result, typeof(DataTable)) as DataTable;
        }
        #endregion

        #region 调用WebAPI的“GetRylb”接口获取人员信息
        DataTable dataTableRylb = new DataTable();
        string UrlRyxxRylb = HttpHelper.Origin + ApiUrl.GetRylb + "?djbh=" + StrDJBH;
        ResponseResult dataResult2 = HttpHelper.Get(UrlRyxxRylb);
        if (dataResult2.State == 0)
        {
            MyLog.Log("获取人员信息异常：RyxxRylb" + dataResult2.Message);
            MessageHelper.instanse.Show("异常", "获取人员信息异常：" + dataResult2.Message, NotificationImage.Error);
        }
        else
        {
            // A null deserialization result is passed on to YST_StartQz as it is.
            dataTableRylb = JsonConvert.DeserializeObject(dataResult2.Result, typeof(DataTable)) as DataTable;
        }
        #endregion

        #region 签章流程逻辑
        bool flag = mqHelper.YST_StartQz(StrDJBH, pdf, dataTable, dataTableRylb, ref strResresult);
        // Navigation is queued to the dispatcher, so it happens after this method has already
        // returned flag.
        Task.Run(() =>
        {
            Random rd = new Random();
            this.PushTip.Dispatcher.BeginInvoke(new Action(() =>
            {
                // The host comes from the XT_MQ_IP setting. The r query value is a fresh random
                // number from 0 to 999, so successive URLs usually differ, for example ...&r=417
                // and then ...&r=82.
                String url = "http://" + MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_IP + ":8004/MQScreen/index?Width=660&Height=420&r=" + rd.Next(0, 1000);
                Uri uri = new Uri(url);
                showMiracast.Navigate(uri);
                // The browser is made visible here; Btn_GetSignResult_Click collapses it again
                // when result retrieval starts.
                showMiracast.Visibility = Visibility.Visible;
            }));
        });
        #endregion 签章流程逻辑

        return flag;
    }

    /// <summary>
    /// Opens the selected material's signed PDF, but only for rows whose ResultState is exactly
    /// "已完成"; any other state gets a notice and the row is reselected.
    /// </summary>
    private void Btn_ShowPDF_Click(object sender, RoutedEventArgs e)
    {
        if (!isOp)
        {
            isOp = true;
            try
            {
                // SelectedIndex is -1 when no row is selected. The indexer then throws
                // ArgumentOutOfRangeException, which the catch below reports.
                int index = this.list.SelectedIndex;
                MaterialInfoModel rowSelected = ((ObservableCollection<MaterialInfoModel>)this.list.DataContext)[index];

                if (!rowSelected.ResultState.Equals("已完成"))
                {
                    Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        MessageHelper.instanse.Show("提示", "请先完成签章再查看签章文件", NotificationImage.Info);
                    })));
                    ReturnChose(index);
                    // This reset is needed because the return skips the reset at the end of the
                    // block.
                    isOp = false;
                    return;

                }
                ShowPDF(rowSelected.Formid, rowSelected.MaterialName);
            }
            catch (Exception ex)
            {
                MyLog.Log("显示签章材料异常:" + ex.ToString());

                Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                {
                    MessageHelper.instanse.Show("异常", "显示签章材料异常：" + ex.Message, NotificationImage.Error);
                })));
            }
            isOp = false;

        }
    }

    /// <summary>
    /// 显示签章材料
    /// </summary>
    private void ShowPDF(string Formid, string MaterialName)
    {
        #region 文件下载操作
        // Downloads the material into the XT_MQ_FILEPATH folder, then on success opens the
        // downloaded file in CAShowPDF and logs in to it. The whole sequence runs synchronously on
        // the caller's thread, which is the UI thread in every handler here.
        string responseResult = string.Empty;
        MyLog.Log("查看签章材料-->DJBH" + StrDJBH + "；FormID：" + Formid);
        string folderPath = MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_FILEPATH;
        // On success responseResult carries what LoadFile opens and what PushTip shows; on failure
        // it carries the error text.
        bool response = mianQianDownWorker.DownloadFile(StrDJBH, Formid, folderPath, MaterialName, "pdf", ref responseResult);
        if (response == true)
        {
            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
            {
                this.PushTip.Text = responseResult;
                MessageHelper.instanse.Show("提示", "文件下载成功", NotificationImage.Info);
            })));

            #region HWPostil显示PDF文件
            result = CAShowPDF.LoadFile(responseResult);
            // Any return other than 1 counts as a failed open; the notice is queued and no login
            // is attempted.
            if (result != 1)
            {
                this.Dispatcher.BeginInvoke(new Action(() =>
                {
                    MessageHelper.instanse.Show("提示", "打开文档失败!" + responseResult, NotificationImage.Info);
                })); return;
            }
            else
            {
                
                // The login arguments are fixed literals. A return of 0 is the only code treated
                // as success.
                isLogin = CAShowPDF.Login("0", 1, 65535, "", "");
                if (isLogin == 0)
                {
                    CAShowPDF.CurrAction = 2568;
                }
                else
                {
                    // ShowMessage returns an empty string only for -200, so that code ends
                    // silently. For example, -201 shows the password text, and an unlisted code
                    // such as -5 shows the generic text containing -5.
                    if (ShowMessage(isLogin) != "")
                    {
                        MessageHelper.instanse.Show("提示", ShowMessage(isLogin), NotificationImage.Info);
                        return;
                    }
                }

            }
            #endregion
        }
        else
        {
            // A failed download skips the viewer entirely and shows a warning with the
            // downloader's message.
            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
            {
                this.PushTip.Text = "文件下载失败:" + responseResult;
                MessageHelper.instanse.Warning("文件下载失败", responseResult);
            })));
        }
        #endregion
    }



    /// <summary>
    /// Maps a CAShowPDF login code to notice text. -211 and -23 share one message, and -200 maps to
    /// an empty string, which ShowPDF uses as its signal to show nothing.
    /// </summary>
    private string ShowMessage(int code)
    {
        string message = "";
        switch (code)
        {
            case -200: break;
            case -201: message += "CA报错:UKey密码输入错误！"; break;
            case -211: message += "CA报错:UKey中不存在印章，请联系相关人员进行处理!"; break;
            case -23: message += "CA报错:UKey中不存在印章，请联系相关人员进行处理!"; break;
            case -140: message += "CA报错:UKey没有授权，请联系相关人员进行处理！"; break;
            case -121: message += "CA报错:无效数据错误！"; break;
            case -281: message += "CA报错:定位的关键字无法找到！"; break;
            // Unlisted codes embed the number itself, so the notice still identifies the code.
            default: message += "CA报错:错误码为【" + code + "】,无法转码请联系相关人员！"; break;
        }
        return message;
    }

    /// <summary>
    /// 上传PDF至后台
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void Btn_UploadPDF_Click(object sender, RoutedEventArgs e)
    {
        // Lets the user pick a local PDF for the selected row and uploads it as Base64 with
        // UploadType '0'. It then reselects the row, queues a list reload and the business-info
        // message, and finally opens the row's PDF through ShowPDF.
        if (!isOp)
        {
            isOp = true;

            try
            {
                int index = this.list.SelectedIndex;
                // Throws when no row is selected (index -1) or before InitData has bound a
                // collection; both cases end in the catch.
                MaterialInfoModel rowSelected = ((ObservableCollection<MaterialInfoModel>)this.list.DataContext)[index];
                string Materialname = rowSelected.MaterialName;

                #region 添加上传PDF弹窗选择
                Microsoft.Win32.OpenFileDialog openFile = new Microsoft.Win32.OpenFileDialog();
                openFile.Filter = "Text documents (.pdf)|*.pdf|All files (*.*)|*.*";
                // ShowDialog returns true only when a file was chosen. Cancel skips the upload,
                // but everything after this block still runs.
                if (openFile.ShowDialog() == true)
                {
                    string pdfPath = openFile.FileName;
                    byte[] pdfByte = MyIO.ReadFileAByte(pdfPath);

                    string strURL = HttpHelper.Origin + ApiUrl.UploadFile;
                    // Base64 grows the payload by about a third, so a 3 MB PDF becomes roughly a 4
                    // MB string in the request body.
                    string base64Str = Convert.ToBase64String(pdfByte);
                    // CustomerID is sent the record key. UploadType here is the char '0', while
                    // the signed-file upload sends the string "1".
                    ResponseResult dataResult1 = HttpHelper.PostToApi(strURL, new { FormName = Materialname, CustomerID = StrDJBH, BpdfBytes = base64Str, UploadType = '0' });
                    if (dataResult1.State == 0)
                    {
                        Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            this.PushTip.Text = "文件上传失败" + dataResult1.Message;
                            MessageHelper.instanse.Show("异常", "文件上传失败:" + dataResult1.Message, NotificationImage.Error);
                        })));

                    }
                    else
                    {
                        // Set directly because this handler runs on the UI thread.
                        this.PushTip.Text = "文件上传成功";
                        MessageHelper.instanse.Show("提示", "文件上传成功", NotificationImage.Info);
                    }
                }
                #endregion

                #region 返回列表选择

                // Runs before the queued reload below replaces the collection, so it reselects a
                // row in the current list.
                ReturnChose(index);
                #endregion

                #region 刷新列表数据
                // Queued, so it runs after this handler returns. The ShowPDF call below still uses
                // rowSelected taken from the old collection.
                Task.Run(() => PushTip.Dispatcher.BeginInvoke(new Action(() =>
                {
                    InitData(StrDJBH);
                })));
                #endregion

                #region 给OA发送短信
                // The SMS step runs even when the upload failed or the dialog was cancelled. It
                // uses the first row's WCBSMS column; an empty table, a missing message or an
                // unset sendMessage sends nothing.
                Task.Run(() => PushTip.Dispatcher.BeginInvoke(new Action(() =>
                {
                    #region 调用WebAPI的“GetYwxx”接口获取业务信息
                    //获取业务信息
                    string strURL = HttpHelper.Origin + ApiUrl.GetYwxx + "?djbh=" + StrDJBH;
                    ResponseResult dataResult = HttpHelper.Get(strURL);
                    if (dataResult.State == 0)
                    {
                        MyLog.Log("WebAPI“业务信息”接口出错：" + dataResult.Message);
                        Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            MessageHelper.instanse.Show("异常", "WebAPI“业务信息”异常：" + dataResult.Message, NotificationImage.Error);
                        })));
                        return;
                    }
                    #endregion

                    DataTable dtYwxx = JsonConvert.DeserializeObject(dataResult.Result, typeof(DataTable)) as DataTable;
                    string wcbsms = dtYwxx != null && dtYwxx.Rows.Count > 0 ? dtYwxx.Rows[0]["WCBSMS"] as string : null;
                    if (wcbsms != null) sendMessage?.Invoke(wcbsms);
                })));

                #endregion
                // Runs synchronously, before the queued reload and message, and runs whether or
                // not anything was uploaded.
                ShowPDF(rowSelected.Formid, rowSelected.MaterialName);
            }
            catch (Exception ex)
            {
                MyLog.Log("文件上传异常:" + ex.ToString());
                Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                {
                    MessageHelper.instanse.Show("异常", "文件上传异常：" + ex.Message, NotificationImage.Error);
                })));
            }
            isOp = false;
        }
    }


    /// <summary>
    /// 上传电子签章文件
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void Btn_UploadCAFile_Click(object sender, RoutedEventArgs e)
    {
        // Saves the document currently open in CAShowPDF to
        // <XT_MQ_FILEPATH>\<StrDJBH>\<MaterialName>.pdf and uploads that file with UploadType "1".
        // It then reselects the row, queues a reload and the business-info message, and always
        // ends by opening the row's PDF through ShowPDF.
        if (!isOp)
        {
            isOp = true;//锁定

            try
            {
                #region 保存AC7100签章后的文件
                int index = this.list.SelectedIndex;
                MaterialInfoModel rowSelected = ((ObservableCollection<MaterialInfoModel>)this.list.DataContext)[index];
                string Materialname = rowSelected.MaterialName;
                string folderPath = MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_FILEPATH;
                string filename = Materialname + ".pdf";
                // Example: a root of C:\mq, a key of A1 and a material named Form give
                // C:\mq\A1\Form.pdf.
                string Path = System.IO.Path.Combine(folderPath, StrDJBH, filename);
                int SaveToPath = CAShowPDF.SaveTo(Path, "pdf", 1);
                // A SaveTo return of 0 is treated as failure: no upload, reselect, reload or
                // message happens, but ShowPDF at the end still runs.
                if (SaveToPath == 0)
                {
                    MessageHelper.instanse.Show("异常", "电子签章文件保存失败.请重试", NotificationImage.Error);
                }
                else
                {
                    CAShowPDF.CurrAction = 1;
                    #endregion

                    // If the file is missing after the save, the upload and the follow-up steps
                    // are skipped without a notice.
                    if (System.IO.File.Exists(Path))
                    {
                        byte[] pdfByte = MyIO.ReadFileAByte(Path);

                        string strURL = HttpHelper.Origin + ApiUrl.UploadFile;
                        string base64Str = Convert.ToBase64String(pdfByte);
                        ResponseResult dataResult1 = HttpHelper.PostToApi(strURL, new { FormName = Materialname, CustomerID = StrDJBH, BpdfBytes = base64Str, UploadType = "1" });
                        if (dataResult1.State == 0)
                        {
                            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                PushTip.Text = "电子签章文件上传失败" + dataResult1.Message;
                                MessageHelper.instanse.Show("异常", "电子签章文件上传失败:" + dataResult1.Message, NotificationImage.Error);
                            })));
                        }
                        else
                        {
                            PushTip.Text = "电子签章文件上传成功";
                            MessageHelper.instanse.Show("提示", "电子签章文件上传成功", NotificationImage.Info);
                        }

                        #region 返回列表选择

                        ReturnChose(index);
                        #endregion

                        #region 刷新列表数据
                        // Queued to the dispatcher, so the reload and the message below run after
                        // this handler has finished, including the synchronous ShowPDF call.
                        Task.Run(() => PushTip.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            InitData(StrDJBH);
                        })));
                        #endregion
                        #region 给建委OA发送短信
                        Task.Run(() => PushTip.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            #region 调用WebAPI的“GetYwxx”接口获取业务信息
                            string strYwxxURL = HttpHelper.Origin + ApiUrl.GetYwxx + "?djbh=" + StrDJBH;
                            ResponseResult dataResult = HttpHelper.Get(strYwxxURL);
                            if (dataResult.State == 0)
                            {
                                MyLog.Log("WebAPI“业务信息”接口出错：" + dataResult.Message);
                                Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    MessageHelper.instanse.Show("异常", "WebAPI“业务信息”异常：" + dataResult.Message, NotificationImage.Error);
                                })));
                                return;
                            }
                            #endregion

                            DataTable dtYwxx = JsonConvert.DeserializeObject(dataResult.Result, typeof(DataTable)) as DataTable;
                            // As in the upload handler, a DBNull or missing WCBSMS value becomes
                            // null through the as string cast, and nothing is sent.
                            string wcbsms = dtYwxx != null && dtYwxx.Rows.Count > 0 ? dtYwxx.Rows[0]["WCBSMS"] as string : null;
                            if (wcbsms != null) sendMessage?.Invoke(wcbsms);
                        })));
                        #endregion
                    }
                }
                // Outside the save checks, so it runs even after a failed save or a missing file.
                ShowPDF(rowSelected.Formid, rowSelected.MaterialName);
            }
            catch (Exception ex)
            {
                MyLog.Log("电子签章文件上传异常:" + ex.ToString());
                Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                {
                    MessageHelper.instanse.Show("异常", "电子签章文件上传异常：" + ex.Message, NotificationImage.Error);
                })));
            }
            isOp = false;
        }
    }

    /// <summary>
    /// 下载PDF材料至本地
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void Btn_DownloadPDF_Click(object sender, RoutedEventArgs e)
    {
        // Lets the user pick a folder and downloads the selected row's PDF into it, then reselects
        // the row. No reload follows, since nothing on the server changes.
        if (!isOp)
        {
            isOp = true;
            try
            {
                string responseResult = string.Empty;//定义下载文件结果变量

                #region 弹出框选择保存目录
                CommonOpenFileDialog folderDialog = new CommonOpenFileDialog();
                folderDialog.IsFolderPicker = true;
                // The dialog's result is not checked; the empty-path test below is what stops a
                // download when no folder was chosen.
                folderDialog.ShowDialog();
                string folderPath = folderDialog.FileName;
                #endregion

                int index = this.list.SelectedIndex;
                // Runs after the folder dialog, so a missing selection only throws once the user
                // has picked a folder.
                MaterialInfoModel rowSelected = ((ObservableCollection<MaterialInfoModel>)this.list.DataContext)[index];

                if (!String.IsNullOrEmpty(folderPath))
                {
                    #region 文件下载操作
                    bool response = mianQianDownWorker.DownloadFile(StrDJBH, rowSelected.Formid, folderPath, rowSelected.MaterialName, "pdf", ref responseResult);
                    if (response == true)
                    {
                        Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            PushTip.Text = responseResult;
                            MessageHelper.instanse.Show("提示", "文件下载成功", NotificationImage.Info);
                        })));
                    }
                    else
                    {
                        Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            PushTip.Text = "文件下载失败:" + responseResult;
                            MessageHelper.instanse.Warning("文件下载失败", responseResult);
                        })));
                    }
                    #endregion
                }
                else
                {
                    Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        MessageHelper.instanse.Show("异常", "选择下载文件目录时异常:当前选择文件路径为" + folderPath, NotificationImage.Error);
                    })));
                }

                // Runs on success, on failure and on an empty folder path.
                ReturnChose(index);
            }
            catch (Exception ex)
            {
                MyLog.Log("文件下载异常:" + ex.ToString());
                Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                {
                    MessageHelper.instanse.Show("异常", "文件下载异常：" + ex.Message, NotificationImage.Error);
                })));
            }
            isOp = false;
        }

    }

    /// <summary>
    /// 返回列表选择
    /// </summary>
    private void ReturnChose(int index)
    {
        // ContainerFromIndex returns null for rows not yet realized, including index -1. Such rows
        // are left unselected, so this only restores selection for rows the grid has already
        // generated.
        DataGridRow dgRow = (DataGridRow)list.ItemContainerGenerator.ContainerFromIndex(index);
        if (dgRow != null)
        {
            list.UpdateLayout();
            list.ScrollIntoView(list.Items[index]);
            // The container is fetched again after UpdateLayout and ScrollIntoView, because layout
            // can realize a different container for that index.
            dgRow = (DataGridRow)list.ItemContainerGenerator.ContainerFromIndex(index);
            dgRow.IsSelected = true;
        }
    }

    /// <summary>
    /// 取回签章
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void Btn_GetSignResult_Click(object sender, RoutedEventArgs e)
    {
        // Hides the device screen, shows the overlay, then on a worker task runs ZNMQPrintCheck.
        // Codes 0, 1 and 2 only show the text. Any other code, with no confirmation here, asks the
        // device helper for the result and on success posts it to the device-specific WriteQzxx
        // endpoint.
        try
        {
            #region 显示推送签章动画
            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
            {
                this.showMiracast.Visibility = Visibility.Collapsed;
                this.PushTip.Text = "开始取回签章";
                this._loading.Visibility = Visibility.Visible;
            })));
            #endregion

            #region 判断设备类型
            Task.Run(() =>
            {
                string strResresult = string.Empty;

                #region 推送前签章增加材料检查
                string strURL = HttpHelper.Origin + ApiUrl.ZNMQPrintCheck + "?djbh=" + StrDJBH;
                //只有文件齐全才让推送
                ResponseResult printCheckRR = HttpHelper.Get(strURL);
                // On failure the overlay is hidden here and the task returns, skipping the overlay
                // step at its end.
                if (printCheckRR.State == 0)
                {
                    MyLog.Log("材料签章前检查出错:" + printCheckRR.Message);
                    Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            _loading.Visibility = Visibility.Collapsed;
                        }));
                        MessageHelper.instanse.Show("异常", "材料签章前检查出错:" + printCheckRR.Message, NotificationImage.Error);
                    })));
                    return;
                }
                string CheckResult = printCheckRR.Result;
                #endregion

                // Same reading as in the start handler: for "0Already pushed" the notice shows
                // "Already pushed". An empty result throws and faults the task.
                String Result = CheckResult.Substring(0, 1);
                if (Result == "0" || Result == "1" || Result == "2")//已经推送或无需推送满足下面检查
                {
                    Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        MessageHelper.instanse.Show("提示", CheckResult.Substring(1), NotificationImage.Info);
                    })));
                }
                else
                {
                    bool flag = false;
                    var dc = SettingsService.Instance.GetSetting<DeviceConfig>();
                    // The helper fills strResresult with the retrieved result text, or with
                    // failure text when it returns false. Only the YST path is given the record
                    // key.
                    switch (dc.CardReader)
                    {
                        case CardReaderType.GOOGLE:
                            flag = mqHelper.AC_GetQZResult(ref strResresult);
                            break;
                        case CardReaderType.YST:
                            flag = mqHelper.YST_GetQZResult(StrDJBH, ref strResresult);
                            break;
                        default:
                            // An unknown kind leaves flag false, so the failure notice below also
                            // runs.
                            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                MessageHelper.instanse.Show("异常", "未知的面签设备类型【" + dc.CardReader.ToString() + "】", NotificationImage.Error);
                            })));
                            break;
                    }

                    if (flag == true)    //获取认证pdf可以获取pdf的认证后数据，
                    {
                        #region 调用WebAPI的“WriteQzxx”接口将取回签章成功状态写入OA台账
                        string strWriteQzxx = string.Empty;
                        ResponseResult dataResult1 = null;
                        // Both device kinds post the same body, DJBH and qzjgnr set to the
                        // retrieved text; only the endpoint differs.
                        switch (dc.CardReader)
                        {
                            case CardReaderType.GOOGLE:
                                strWriteQzxx = HttpHelper.Origin + ApiUrl.AC_WriteQzxx;
                                dataResult1 = HttpHelper.PostToApi(strWriteQzxx, new { DJBH = StrDJBH, qzjgnr = strResresult });
                                break;
                            case CardReaderType.YST:
                                strWriteQzxx = HttpHelper.Origin + ApiUrl.YST_WriteQzxx;
                                dataResult1 = HttpHelper.PostToApi(strWriteQzxx, new { DJBH = StrDJBH, qzjgnr = strResresult });
                                break;
                            default:
                                MessageHelper.instanse.Show("异常", "未知的面签设备类型【" + dc.CardReader.ToString() + "】", NotificationImage.Error);
                                break;
                        }

                        // dataResult1 is read here from the worker thread; the notices are queued
                        // to the dispatcher.
                        if (dataResult1.State == 0)
                        {
                            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                MyLog.Log("调用WriteQzxx接口出错：" + dataResult1.Result);
                                this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    this.PushTip.Text = dataResult1.Message;
                                }));
                                MessageHelper.instanse.Show("异常", dataResult1.Message, NotificationImage.Error);
                            })));
                        }
                        else
                        {
                            // On success the reload runs inside this callback. The business-info
                            // request below is queued separately, so the two callbacks are not
                            // tied to each other.
                            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    this.PushTip.Text = "获取签章结果成功";
                                }));
                                MessageHelper.instanse.Show("提示", dataResult1.Result, NotificationImage.Info);

                                InitData(StrDJBH);
                            })));

                            #region 调用WebAPI的“GetYwxx”接口获取业务信息
                            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                string strYwxxURL = HttpHelper.Origin + ApiUrl.GetYwxx + "?djbh=" + StrDJBH;
                                ResponseResult dataResult = HttpHelper.Get(strYwxxURL);
                                if (dataResult.State == 0)
                                {
                                    MyLog.Log("获取签章结果后获取业务信息异常：" + dataResult.Message);
                                    Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        this.Dispatcher.BeginInvoke(new Action(() =>
                                        {
                                            this.PushTip.Text = "获取签章结果后获取业务信息异常:" + dataResult1.Message;
                                        }));
                                        MessageHelper.instanse.Show("异常", "获取签章结果后获取业务信息异常：" + dataResult.Message, NotificationImage.Error);
                                    })));
                                    return;
                                }

                                DataTable dtYwxx = JsonConvert.DeserializeObject(dataResult.Result, typeof(DataTable)) as DataTable;

                                // Only the first row's WCBSMS value is used; a null table, an
                                // empty table or a non-string value sends nothing.
                                string wcbsms = dtYwxx != null && dtYwxx.Rows.Count > 0 ? dtYwxx.Rows[0]["WCBSMS"] as string : null;
                                if (wcbsms != null) sendMessage?.Invoke(wcbsms);
                            })));
                            #endregion
                        }
                        #endregion
                    }
                    else
                    {
                        Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            // Failure keeps the grid as it is and tells the user to retry after
                            // the device has submitted its file.
                            PushTip.Text = "取回签章材料失败:" + strResresult + "-请等待面签设备文件提交后再获取结果";
                            MessageHelper.instanse.Show("提示", strResresult + "-请等待面签设备文件提交后再获取结果", NotificationImage.Error);
                        })));
                    }
                }

                // Hides the overlay on every path that reaches the end of the task, including
                // codes 0 to 2 and a failed retrieval.
                Task.Run(() => PushTip.Dispatcher.BeginInvoke(new Action(() =>
                {
                    _loading.Visibility = Visibility.Collapsed;
                })));
            }).ContinueWith(t =>
            {
                // Only faulted tasks get here, so t.Exception is set. The innermost exception is
                // logged and shown, and the overlay is hidden.
                Exception taskEx = t.Exception.GetBaseException();
                MyLog.Log("取回签章材料异常:" + taskEx.ToString());
                this.Dispatcher.BeginInvoke(new Action(() =>
                {
                    _loading.Visibility = Visibility.Collapsed;
                    MessageHelper.instanse.Show("异常", "取回签章材料异常：" + taskEx.Message, NotificationImage.Error);
                }));
            }, TaskContinuationOptions.OnlyOnFaulted);
            #endregion

        }
        catch (Exception ex)
        {
            // Only exceptions raised while starting the tasks land here; failures inside them go
            // to the continuation above.
            MyLog.Log("取回签章材料异常:" + ex.ToString());
            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
            {
                PushTip.Dispatcher.BeginInvoke(new Action(() =>
                {
                    _loading.Visibility = Visibility.Collapsed;
                }));
                MessageHelper.instanse.Show("异常", "取回签章材料异常：" + ex.Message, NotificationImage.Error);
            })));

        }
    }
}
