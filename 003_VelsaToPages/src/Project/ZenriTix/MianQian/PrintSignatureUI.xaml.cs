/*
 * Lists the signature materials of one business number, sends them to a face-to-face signing
 * device, collects the signing results, and lets the operator view, download, upload and CA-sign
 * the PDF of the selected row. InitData must run first: it stores the business number in StrDJBH,
 * which every later call uses, and binds the material list to the grid through its DataContext.
 * Each button then reads the row at the grid's SelectedIndex out of that ObservableCollection.
 * After an upload or a returned result, the list is reloaded and the WCBSMS text from the
 * business-info endpoint is passed to sendMessage. Most UI changes are posted through
 * Dispatcher.BeginInvoke, often from inside Task.Run.
 */
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.IO;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Common.Models.MianQian;
using VelsaTo.Common.Services;
using VelsaTo.Notify;
using VelsaTo.Pages.Project.ZenriTix.MianQian.Serivces;
using Microsoft.WindowsAPICodePack.Dialogs;
using VelsaTo.Common;
using Newtonsoft.Json;
using TinyTerminalServiceApi;
using HttpHelper = VelsaTo.Common.Helpers.HttpHelper;
using ResponseResult = VelsaTo.Common.Helpers.ResponseResult;
using DataGrid = System.Windows.Controls.DataGrid;
using MessageBox = System.Windows.MessageBox;


namespace VelsaTo.Pages.Project.ZenriTix.MianQian
{
    public partial class PrintSignatureUI : UserControl
    {
        /// <summary>
        /// Builds the control from its XAML; no data is loaded until InitData is called.
        /// </summary>
        public PrintSignatureUI()
        {
            // Creates the named elements used below: list, PushTip, _loading, CAShowPDF,
            // showMiracast and Btn_PrintSign.
            InitializeComponent();
        }

        /// <summary>
        /// 传进来的业务编号
        /// </summary>
        public string StrDJBH { get; set; }

        /// <summary>
        /// 消息发送委托
        /// </summary>
        /// <param name="value"></param>
        public delegate void SendMessage(string value);

        //后台委托
        public SendMessage sendMessage;

        /// <summary>
        /// 是否执行操作
        /// </summary>
        public bool isOp = false;

        /// <summary>
        /// Holds the material table from the latest successful InitData call; each call replaces
        /// it.
        /// </summary>
        private DataTable dataTable = new DataTable();
        /// <summary>
        /// Starts signing and fetches signing results on the device, for both the Rtx/RawCamera
        /// path and the Yst path.
        /// </summary>
        private readonly MQHelper mqHelper = new MQHelper();
        /// <summary>
        /// Last return value of CAShowPDF.LoadFile; the code treats 1 as a successful open and
        /// anything else as a failure.
        /// </summary>
        private int result = 1;
        /// <summary>
        /// Last return value of CAShowPDF.Login; 0 is treated as success, and any other value is
        /// turned into text by ShowMessage.
        /// </summary>
        private int isLogin = 0;
        /// <summary>
        /// Downloads a material's PDF by business number and Formid into a folder, and reports the
        /// path or an error through a ref string.
        /// </summary>
        private readonly MianQianDownWorker mianQianDownWorker = new MianQianDownWorker();

        /// <summary>
        /// 初始化数据
        /// </summary>
        /// <param name="sDJBH"></param>
        public void InitData(string sDJBH)
        {
            // Every failure in this method is reported, not thrown, so callers posting InitData
            // through the dispatcher do not need their own handler.
            try
            {
                // Stored first so the other handlers use this business number even if loading
                // fails below.
                this.StrDJBH = sDJBH;
                // A new collection is built on every call, so the grid is rebound rather than
                // updated item by item.
                ObservableCollection<MaterialInfoModel> listData =
                    new ObservableCollection<MaterialInfoModel>();

                // The business number is appended to the query string exactly as given.
                var url = HttpHelper.Origin + ApiUrl.XX_GetQzcllb + "?djbh=" + sDJBH;
                // A blocking GET on the calling thread; throughout this file a State of 0 marks a
                // failed call, with the reason in Message and the payload in Result.
                var result = HttpHelper.Get(url);
                if (result.State == 0)
                {
                    MyLog.Log("获取签章材料异常:" + result.Message);
                    // Task.Run with a BeginInvoke inside only posts the notification to the UI
                    // thread without waiting for it; the same pattern is used for messages
                    // throughout this class.
                    Task.Run(() =>
                    {
                        Dispatcher.BeginInvoke(new Action(() =>
                        {
                            MessageHelper.instanse.Show("异常",
                                "获取签章材料异常：" + result.Message,
                                NotificationImage.Error);
                        }));
                    });

                    // On failure the grid keeps its earlier DataContext, so rows from a previous
                    // load stay visible.
                    return;
                }

                // The JSON payload is read as a table; if it does not deserialize to a DataTable,
                // the as cast yields null.
                dataTable = JsonConvert.DeserializeObject(result.Result,
                    typeof(DataTable)) as DataTable;

                // A null or empty table leaves listData empty, so the grid is bound to zero rows.
                if (dataTable != null && dataTable.Rows.Count > 0)
                {
                    foreach (DataRow row in dataTable.Rows)
                    {
                        // A missing column or a non-numeric SerialNumber throws here; the catch
                        // below logs it and shows the message, and the grid is not rebound.
                        listData.Add(new MaterialInfoModel() { SerialNumber = int.Parse(row["SerialNumber"].ToString()), MaterialName = row["MaterialName"].ToString(), ResultState = row["ResultState"].ToString(), FileType = row["FileType"].ToString(), Formid = row["Formid"].ToString() });
                    }
                }
                // The binding is posted to the dispatcher, so the grid changes only after the
                // current dispatcher work item finishes.
                Task.Run(() =>
                {
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        this.list.DataContext = listData;
                    }));
                });
            }
            catch (Exception ex)
            {
                // The full exception text with its stack goes to the log; the user sees only
                // ex.Message.
                MyLog.Log("签章列表界面加载异常:" + ex.ToString());
                Task.Run(() =>
                {
                    Dispatcher.BeginInvoke(new Action(() =>
                    {
                        MessageHelper.instanse.Show("异常",
                            "签章列表界面加载异常：" + ex.Message,
                            NotificationImage.Error);
                    }));
                });
            }
        }

        /// <summary>
        /// 开始签章
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Btn_StartSign_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // ShowLoading, PushSignMaterials and HideLoading are started as three separate
                // tasks that do not wait for one another, so their timing is left to the thread
                // pool; PushSignMaterials also hides the overlay when it ends.
                Task.Run(new Action(ShowLoading));
                // The continuation runs only when PushSignMaterials throws, because of
                // TaskContinuationOptions.OnlyOnFaulted below.
                Task.Run(new Action(PushSignMaterials)).ContinueWith(t =>
                {
                    // t.Exception is an AggregateException; GetBaseException unwraps it to the
                    // innermost exception so that the log and message show the real cause.
                    Exception pushEx = t.Exception.GetBaseException();
                    MyLog.Log("推送签章材料异常:" + pushEx.ToString());
                    Dispatcher.BeginInvoke(new Action(() =>
                    {
                        this._loading.Visibility = System.Windows.Visibility.Hidden;
                        MessageHelper.instanse.Show("异常",
                            "推送签章材料异常：" + pushEx.Message,
                            NotificationImage.Error);
                    }));
                }, TaskContinuationOptions.OnlyOnFaulted);
                // Posts the hide request right away, without waiting for the push task.
                Task.Run(new Action(HideLoading));
            }
            catch (Exception ex)
            {
                // Catches only exceptions thrown while the tasks are being started; exceptions
                // inside PushSignMaterials reach the continuation above.
                MyLog.Log("推送签章材料异常:" + ex.ToString());
                Task.Run(() =>
                {
                    Dispatcher.BeginInvoke(new Action(() =>
                    {
                        // The inner BeginInvoke is queued behind the current dispatcher item, so
                        // the notification below is shown before the overlay is hidden.
                        Dispatcher.BeginInvoke(new Action(() =>
                        {
                            this._loading.Visibility = System.Windows.Visibility.Hidden;
                        }));

                        MessageHelper.instanse.Show("异常",
                            "推送签章材料异常：" + ex.Message,
                            NotificationImage.Error);
                    }));
                });
            }
        }


        /// <summary>
        /// 云盛通推送面签文件平台签章方法
        /// </summary>
        /// <param name="pdf"></param>
        /// <param name="strResresult"></param>
        /// <returns></returns>
        private bool YST_QzMethod(string pdf,ref string strResresult)
        {
            // Holds the result of YST_StartQz, the value this method returns.
            bool res;
            // Starts as an empty table so the signing call below still gets a table if fetching
            // the settings fails.
            DataTable dataTableQzsz = new DataTable();
            // Asks the web API for the signature settings of the current business number.
            string strURL = HttpHelper.Origin + ApiUrl.XX_GetQzsz + "?djbh=" + this.StrDJBH;
            ResponseResult dataResult_Qzsz = HttpHelper.Get(strURL);
            // A failed fetch is logged and shown but does not stop the method; signing still goes
            // ahead with the empty table.
            if (dataResult_Qzsz.State == 0)
            {
                MyLog.Log("获取签章设置异常：" + dataResult_Qzsz.Message);
                // This Show call is made directly, not through the dispatcher, on whatever thread
                // is running this method.
                MessageHelper.instanse.Show("异常",
                    "获取签章设置异常：" + dataResult_Qzsz.Message,
                    NotificationImage.Error);
            }
            else
            {
                // Replaces the empty table; the as cast can yield null if the payload is not a
                // table.
                dataTableQzsz = JsonConvert.DeserializeObject(dataResult_Qzsz.Result,
                    typeof(DataTable)) as DataTable;
            }


            // Same pattern as above for the personnel list: it starts empty and is replaced only
            // when the GET succeeds.
            DataTable dataTableRylb = new DataTable();
            strURL = HttpHelper.Origin + ApiUrl.XX_GetRylb + "?djbh=" + this.StrDJBH;
            ResponseResult dataResult_Rylb = HttpHelper.Get(strURL);
            if (dataResult_Rylb.State == 0)
            {
                // The log text carries the fixed tag RyxxRylb before the server message, so these
                // entries can be found in the log.
                MyLog.Log("获取人员信息异常：RyxxRylb" + dataResult_Rylb.Message);
                MessageHelper.instanse.Show("异常",
                    "获取人员信息异常：" + dataResult_Rylb.Message,
                    NotificationImage.Error);
            }
            else
            {
                dataTableRylb = JsonConvert.DeserializeObject(dataResult_Rylb.Result,
                    typeof(DataTable)) as DataTable;
            }

            // strResresult is passed by ref, so the caller receives the device's result or error
            // text through it.
            res = mqHelper.YST_StartQz(this.StrDJBH, pdf, dataTableQzsz, dataTableRylb, ref strResresult);

            // Runs whether signing succeeded or not, and makes the embedded browser show the
            // device screen page.
            Task.Run(() =>
            {
                // A random number from 0 to 999 is added as the r parameter, so consecutive
                // navigations usually use different URLs.
                Random rd = new Random();
                PushTip.Dispatcher.BeginInvoke(new Action(() =>
                {
                    // The host is the configured XT_MQ_IP; the port 8004, the path and the width
                    // and height values are fixed in the URL.
                    string url = @"http://" + MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_IP +
                                 ":8004/MQScreen/index?Width=660&Height=420&r=" + rd.Next(0, 1000);

                    Uri uri = new Uri(url);
                    this.showMiracast.Navigate(uri);

                    this.showMiracast.Visibility = Visibility.Visible;
                }));
            });

            return res;
        }

        /// <summary>
        /// 显示签章文件，读取待签章文件
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Btn_ShowPDF_Click(object sender, RoutedEventArgs e)
        {
            // isOp is set at the start of this handler and cleared at its end, so a second click
            // during the same call does nothing; the upload, download and CA-upload handlers use
            // the same flag.
            if (!this.isOp)
            {
                this.isOp = true;
                try
                {
                    string responseResult = string.Empty;
                    // SelectedIndex is -1 when no row is selected; the indexer below then throws,
                    // and the catch reports it.
                    int index = list.SelectedIndex;

                    MaterialInfoModel materialInfoModel = ((ObservableCollection<MaterialInfoModel>)this.list.DataContext)[index];
                    // Only a row whose ResultState is exactly "已完成" can be opened; any other state
                    // shows a hint and stops.
                    if (!materialInfoModel.ResultState.Equals("已完成"))
                    {

                        Task.Run(() =>
                        {
                            this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                MessageHelper.instanse.Show("提示",
                                    "请先完成签章再查看签章文件",
                                    NotificationImage.Information);
                            }));
                        });

                        // Selects the same row again before returning; see ReturnChose for when
                        // this has no effect.
                        this.ReturnChose(index);
                        this.isOp = false;
                        return;
                    }

                    MyLog.Log("查看签章材料-->DJBH" + this.StrDJBH + "；FormID：" + materialInfoModel.Formid);
                    // Files for viewing go to the configured XT_MQ_FILEPATH, not to a folder the
                    // user picks.
                    string fileLocation = MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_FILEPATH;
                    // On success responseResult holds what LoadFile opens next and what PushTip
                    // shows; on failure it holds the reason.
                    bool userCode = mianQianDownWorker.DownloadFile(this.StrDJBH, materialInfoModel.Formid, fileLocation, materialInfoModel.MaterialName, "pdf", ref responseResult);
                    if (userCode)
                    {
                        Task.Run(() =>
                        {
                            this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                this.PushTip.Text = responseResult;
                                MessageHelper.instanse.Show("提示",
                                    "文件下载成功",
                                    NotificationImage.Information);
                            }));
                        });

                        // Opens the downloaded file in the CA viewer control; only a return of 1
                        // counts as success.
                        result = this.CAShowPDF.LoadFile(responseResult);
                        if (result != 1)
                        {
                            this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                MessageHelper.instanse.Show("提示", "打开文档失败!" + responseResult,
                                    NotificationImage.Information);
                            }));
                        }
                        else
                        {
                            // Logs into the CA control with the fixed arguments shown; a return of
                            // 0 means the login succeeded.
                            isLogin = this.CAShowPDF.Login("0", 1, 65535, "", "");
                            if (isLogin == 0)
                            {
                                // Only set after a successful login; the number is passed to the
                                // control as it stands.
                                this.CAShowPDF.CurrAction = 2568;
                            }
                            else
                            {
                                // ShowMessage returns an empty string for code -200, so that code
                                // shows no message; any other nonzero code does.
                                if (!string.IsNullOrEmpty(ShowMessage(isLogin)))
                                {
                                    MessageHelper.instanse.Show("提示",
                                        ShowMessage(isLogin),
                                        NotificationImage.Information);
                                }
                            }
                        }
                    }
                    else
                    {
                        Task.Run(() =>
                        {
                            this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                this.PushTip.Text = "文件下载失败:" + responseResult;
                                MessageHelper.instanse.Warning("文件下载失败",
                                    responseResult);
                            }));
                        });
                    }
                }
                catch (Exception ex)
                {
                    MyLog.Log("显示签章材料异常:" + ex.ToString());
                    Task.Run(() =>
                    {
                        this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            MessageHelper.instanse.Show("异常",
                                "显示签章材料异常：" + ex.Message,
                                NotificationImage.Error);
                        }));
                    });
                }

                // Cleared both after normal completion and after the catch, which lets the next
                // click through.
                this.isOp = false;
            }
        }

        /// <summary>
        /// CA错误码转换为提示信息
        /// </summary>
        /// <param name="code"></param>
        /// <returns></returns>
        string ShowMessage(int code)
        {
            // Starts empty; -200 has an empty case, so it returns "" and callers test for that.
            string customizeError = "";
            switch (code)
            {
                // Codes -211 and -23 share one message about a missing seal on the UKey.
                case -211:
                case -23:
                    customizeError += "CA报错:UKey中不存在印章，请联系相关人员进行处理!";
                    break;
                case -201:
                    customizeError += "CA报错:UKey密码输入错误！";
                    break;
                case -200:
                    break;
                case -281:
                    customizeError += "CA报错:定位的关键字无法找到！";
                    break;
                case -121:
                    customizeError += "CA报错:无效数据错误！";
                    break;
                case -140:
                    customizeError += "CA报错:UKey没有授权，请联系相关人员进行处理！";
                    break;
                // Any unlisted code gives a generic text with the number in it; for example -5
                // gives "CA报错:错误码为【-5】,无法转码请联系相关人员！".
                default:
                    customizeError += "CA报错:错误码为【" + code + "】,无法转码请联系相关人员！";
                    break;
            }
            return customizeError;
        }

        /// <summary>
        /// 上传文件
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Btn_UploadPDF_Click(object sender, RoutedEventArgs e)
        {

            // Guarded by the shared isOp flag; see Btn_ShowPDF_Click.
            if (!this.isOp)
            {
                this.isOp = true;
                try
                {
                    // With no row selected the index is -1 and the indexer below throws into the
                    // catch.
                    int index = this.list.SelectedIndex;

                    // The row is read from the bound collection, not from dataTable, so it matches
                    // what the grid shows.
                    var lastChose = ((ObservableCollection<MaterialInfoModel>)this.list.DataContext)[index];

                    // The material name is the only field of the row sent with the upload,
                    // together with the business number.
                    string materName = lastChose.MaterialName;

                    //创建对话框
                    Microsoft.Win32.OpenFileDialog select = new Microsoft.Win32.OpenFileDialog()
                    {
                        //设置对话框筛选规则
                        Filter = "Text documents (.pdf)|*.pdf|All files (*.*)|*.*"
                    };


                    //判断是不是点击了对话框中的确定按钮
                    if (select.ShowDialog() == true)
                    {
                        //打开对话框中所选中文件（开启路径文件）
                        string selectFile = select.FileName;

                        // The whole file is read into memory and sent as Base64 text inside the
                        // request body.
                        byte[] fileAByte = MyIO.ReadFileAByte(selectFile);
                        var strFile = Convert.ToBase64String(fileAByte);

                        string picUrl = HttpHelper.Origin + ApiUrl.XX_UploadFile;

                        // The last argument is '0' for a plain upload; Btn_UploadCAFile_Click
                        // sends '1' for the file saved from the CA viewer.
                        ResponseResult dataResult =
                            HttpHelper.PostToApi(picUrl, new MianQianUploadFileModel(materName, this.StrDJBH, strFile, '0'));
                        // On failure the tip and the message show the server's Message text.
                        if (dataResult.State == 0)
                        {
                            Task.Run(() =>
                            {
                                this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    PushTip.Text = "文件上传失败" + dataResult.Message;

                                    MessageHelper.instanse.Show("异常",
                                        "文件上传失败:" + dataResult.Message,
                                        NotificationImage.Error);
                                }));
                            });
                        }
                        else
                        {
                            // Set directly, since this branch still runs on the UI thread that
                            // raised the click.
                            PushTip.Text = "文件上传成功";

                            MessageHelper.instanse.Show("提示", "文件上传成功", NotificationImage.Information);
                        }
                    }
                    // Runs whether or not the dialog was confirmed, so the row stays selected
                    // after a cancel too.
                    this.ReturnChose(index);
                    // The list reload is queued and runs after this handler returns; it rebinds
                    // the grid to a new collection.
                    Task.Run(() =>
                    {
                        this.PushTip.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            this.InitData(StrDJBH);
                        }));
                    });

                    // The business-info GET runs inside the dispatcher lambda, so it blocks the UI
                    // thread until the server answers.
                    Task.Run(() =>
                    {
                        this.PushTip.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            string ywxxurl = HttpHelper.Origin + ApiUrl.XX_GetYwxx + "?djbh=" + this.StrDJBH;
                            ResponseResult ywxxTable = HttpHelper.Get(ywxxurl);
                            if (ywxxTable.State == 0)
                            {
                                MyLog.Log("WebAPI“业务信息”接口出错：" + ywxxTable.Message);

                                Task.Run(() =>
                                {
                                    this.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        MessageHelper.instanse.Show("异常", "WebAPI“业务信息”异常：" + ywxxTable.Message,
                                            NotificationImage.Error);
                                    }));
                                });
                            }
                            else
                            {
                                var table = JsonConvert.DeserializeObject(ywxxTable.Result,
                                    typeof(DataTable)) as DataTable;
                                // An empty table, a missing WCBSMS string or an unset
                                // sendMessage sends nothing.
                                string wcbsms = table != null && table.Rows.Count > 0 ? table.Rows[0]["WCBSMS"] as string : null;
                                if (wcbsms != null) this.sendMessage?.Invoke(wcbsms);
                            }
                        }));
                    });
                }
                catch (Exception ex)
                {
                    // Exceptions here include no selected row and file read failures; all are
                    // logged and shown.
                    MyLog.Log("文件上传异常:" + ex.ToString());
                    Task.Run(() =>
                    {
                        this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            MessageHelper.instanse.Show("异常", "文件上传异常：" + ex.Message, NotificationImage.Error);
                        }));
                    });
                }

                this.isOp = false;
            }
        }

        /// <summary>
        /// 下载文件
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Btn_DownloadPDF_Click(object sender, RoutedEventArgs e)
        {
            // Guarded by the shared isOp flag; see Btn_ShowPDF_Click.
            if (!this.isOp)
            {
                this.isOp = true;
                try
                {
                    string responseResult = string.Empty;

                    // A folder picker, not a file picker; the downloaded PDF is written into the
                    // chosen folder.
                    CommonOpenFileDialog dialog = new CommonOpenFileDialog(); //选择文件夹
                    dialog.IsFolderPicker = true;
                    // The dialog's return value is not checked; the chosen path is read from
                    // FileName and tested for empty below.
                    dialog.ShowDialog();
                    string folderPath = dialog.FileName;

                    // The row is read after the dialog closes, so a selection change made
                    // meanwhile is used.
                    int index = this.list.SelectedIndex;
                    var materialInfoModel = ((ObservableCollection<MaterialInfoModel>)(this.list.DataContext))[index];

                    // An empty path goes to the else branch, which reports the folder choice as an
                    // error.
                    if (!string.IsNullOrEmpty(folderPath))
                    {
                        // Uses the same download call as viewing, but into the chosen folder
                        // instead of XT_MQ_FILEPATH.
                        bool userCode = mianQianDownWorker.DownloadFile(this.StrDJBH,
                            materialInfoModel.Formid, folderPath,
                            materialInfoModel.MaterialName, "pdf", ref responseResult);
                        if (userCode)
                        {
                            Task.Run(() =>
                            {
                                this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    this.PushTip.Text = responseResult;
                                    MessageHelper.instanse.Show("提示",
                                        "文件下载成功",
                                        NotificationImage.Information);
                                }));
                            });
                        }
                        else
                        {
                            Task.Run(() =>
                            {
                                this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    this.PushTip.Text = "文件下载失败:" + responseResult;
                                    MessageHelper.instanse.Warning("文件下载失败",
                                        responseResult);
                                }));
                            });
                        }
                    }
                    else
                    {
                        Task.Run(() =>
                        {
                            this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                MessageHelper.instanse.Show("异常",
                                    "选择下载文件目录时异常:" + "当前选择文件路径为" + folderPath,
                                    NotificationImage.Error);
                            }));
                        });
                    }

                    // Selects the row again whichever branch ran.
                    ReturnChose(index);
                }
                catch (Exception ex)
                {
                    MyLog.Log("文件下载异常:" + ex.ToString());
                    Task.Run(() =>
                    {
                        Dispatcher.BeginInvoke(new Action(() =>
                        {
                            MessageHelper.instanse.Show("异常", "文件下载异常：" + ex.Message,
                                NotificationImage.Error);
                        }));
                    });
                }

                this.isOp = false;
            }
        }

        /// <summary>
        /// Selects the row at index again, scrolling it into view first; nothing is done when that
        /// row has no generated container.
        /// </summary>
        void ReturnChose(int index)
        {

            // ContainerFromIndex returns null for a row whose container has not been generated,
            // for example one scrolled out of view under virtualization.
            DataGridRow row = (DataGridRow)this.list.ItemContainerGenerator.ContainerFromIndex(index);

            if (row != null)
            {
                // Layout is updated and the item scrolled into view before the container is
                // fetched again, so the fetch below returns the row currently in use.
                this.list.UpdateLayout();
                this.list.ScrollIntoView(this.list.Items[index]);
                row = (DataGridRow)this.list.ItemContainerGenerator.ContainerFromIndex(index);
                row.IsSelected = true;
            }

        }

        /// <summary>
        /// 取回签章
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Btn_GetSignResult_Click(object sender, RoutedEventArgs e)
        {

            // Unlike the other buttons, this handler is not guarded by isOp.
            try
            {

                // Hides the device screen, sets the tip and shows the overlay as three queued
                // dispatcher items, posted from a task and not waited for.
                Task.Run(() =>
                {
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        this.showMiracast.Visibility = Visibility.Hidden;
                    }));
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        this.PushTip.Text = "开始取回签章";
                    }));
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        this._loading.Visibility = System.Windows.Visibility.Visible;
                    }));
                });

                string strResresult = string.Empty;

                // Uses the same pre-check endpoint as PushSignMaterials, and reads its answer the
                // same way.
                string strURL = HttpHelper.Origin + ApiUrl.XX_ZNMQPrintCheck + "?djbh=" + this.StrDJBH;
                ResponseResult printCheckRR = HttpHelper.Get(strURL);
                // A failed check hides the overlay and stops before any result is fetched.
                if (printCheckRR.State == 0)
                {
                    MyLog.Log("材料签章前检查出错:" + printCheckRR.Message);
                    Task.Run(() =>
                    {
                        this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                this._loading.Visibility = System.Windows.Visibility.Hidden;
                            }));

                            MessageHelper.instanse.Show("异常",
                                "材料签章前检查出错:" + printCheckRR.Message,
                                NotificationImage.Error);
                        }));
                    });

                    return;
                }

                // The first character of Result is a status code and the rest is a message; for
                // "2abc" the code is "2" and "abc" is shown.
                string CheckResult = printCheckRR.Result;
                // An empty Result makes Substring(0, 1) throw; the outer catch reports it and
                // hides the overlay.
                switch (CheckResult.Substring(0, 1))
                {
                    // Codes "0" and "1" show the message text only; no result is fetched.
                    case ("0"):
                    case ("1"):
                        {
                            Task.Run(() =>
                            {
                                this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    MessageHelper.instanse.Show("提示", CheckResult.Substring(1),
                                        NotificationImage.Information);
                                }));
                            });

                            break;
                        }

                    // Code "2" also shows the message text only.
                    case ("2"):
                        {

                            Task.Run(() =>
                            {
                                this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    MessageHelper.instanse.Show("提示", CheckResult.Substring(1),
                                        NotificationImage.Information);
                                }));
                            });

                            break;
                        }
                    // Any other first character fetches the signing result on a pool thread.
                    default:
                        {
                            Task.Run(() =>
                            {
                                // Stays false unless a device branch below reports success, so an
                                // unknown device type ends in the failure branch too.
                                bool isRes = false;
                                // The configured card reader type decides which helper asks the
                                // device for its result.
                                DeviceConfig dc = SettingsService.Instance.GetSetting<DeviceConfig>();

                                switch (dc.CardReader)
                                {
                                    // RawCamera reads the result through RTX_GetQZResult, which
                                    // takes no business number.
                                    case (CardReaderType.RawCamera):
                                        {
                                            isRes = mqHelper.RTX_GetQZResult(ref strResresult);
                                            break;
                                        }
                                    // Yst asks for the result of the current business number.
                                    case (CardReaderType.Yst):
                                        {
                                            isRes = this.mqHelper.YST_GetQZResult(this.StrDJBH, ref strResresult);
                                            break;
                                        }
                                    default:
                                        {
                                            Task.Run(() =>
                                            {

                                            this.Dispatcher.BeginInvoke(new Action(() =>
                                            {
                                                MessageHelper.instanse.Show("异常", $@"未知的面签设备类型【{dc.CardReader}】", NotificationImage.Error);
                                            }));
                                            });

                                                break;
                                        }
                                }

                                // On success the device result text is posted to WriteQzxx
                                // together with the configured XT_MQ_IP and the business number.
                                if (isRes)
                                {
                                    string strURL2 = HttpHelper.Origin + ApiUrl.XX_WriteQzxx;
                                    ResponseResult dataResult = HttpHelper.PostToApi(strURL2,
                                        new MianQianWriteQzxxModel(
                                            MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_IP,
                                            StrDJBH, strResresult));

                                    // On failure the log records dataResult.Result, while the tip
                                    // and the message show dataResult.Message.
                                    if (dataResult.State == 0)
                                    {
                                        Task.Run(() =>
                                        {
                                            Dispatcher.BeginInvoke(new Action(() =>
                                            {
                                                MyLog.Log("调用WriteQzxx接口出错：" + dataResult.Result);
                                                Dispatcher.BeginInvoke(new Action(() =>
                                                {
                                                    PushTip.Text = dataResult.Message;
                                                }));
                                                MessageHelper.instanse.Show("异常",
                                                    dataResult.Message, NotificationImage.Error);
                                            }));
                                        });
                                    }
                                    else
                                    {
                                        // On success the tip is set, the server's Result text is
                                        // shown, and the material list is reloaded.
                                        Task.Run(() =>
                                        {
                                            Dispatcher.BeginInvoke(new Action(() =>
                                            {
                                                this.Dispatcher.BeginInvoke(new Action(() =>
                                                {
                                                    this.PushTip.Text = "获取签章结果成功";
                                                }));
                                                MessageHelper.instanse.Show("提示",
                                                    dataResult.Result, NotificationImage.Information);
                                                this.InitData(StrDJBH);
                                            }));
                                        });
                                        // Queued as its own task; the business-info GET then runs
                                        // on the UI thread inside the posted lambda.
                                        Task.Run(() =>
                                        {
                                            Dispatcher.BeginInvoke(new Action(() =>
                                            {
                                                string ywxxurl =
                                                    HttpHelper.Origin + ApiUrl.XX_GetYwxx + "?djbh=" +
                                                    StrDJBH;
                                                ResponseResult ywxxTable = HttpHelper.Get(ywxxurl);
                                                if (ywxxTable.State == 0)
                                                {
                                                    MyLog.Log("获取签章结果后获取业务信息异常：" + ywxxTable.Message);
                                                    Task.Run(() =>
                                                    {
                                                        Dispatcher.BeginInvoke(new Action(() =>
                                                        {
                                                            Dispatcher.BeginInvoke(new Action(() =>
                                                            {

                                                                // This tip text uses dataResult.Message from
                                                                // WriteQzxx, while the message below uses the
                                                                // business-info error.
                                                                this.PushTip.Text =
                                                                    "获取签章结果后获取业务信息异常:" + dataResult.Message;
                                                            })
                                                            );

                                                            MessageHelper.instanse.Show("异常",
                                                                "获取签章结果后获取业务信息异常：" + ywxxTable.Message,
                                                                NotificationImage.Error);
                                                        }));
                                                    });
                                                }
                                                else
                                                {
                                                    var table = JsonConvert.DeserializeObject(
                                                            ywxxTable.Result,
                                                            typeof(DataTable)) as
                                                        DataTable;
                                                    // An empty business table, a missing WCBSMS string
                                                    // or an unset sendMessage sends nothing.
                                                    string wcbsms = table != null && table.Rows.Count > 0 ? table.Rows[0]["WCBSMS"] as string : null;
                                                    if (wcbsms != null) this.sendMessage?.Invoke(wcbsms);
                                                }
                                            }));
                                        });
                                    }
                                }
                                else
                                {
                                    // The failure text asks the operator to wait until the device
                                    // has submitted the file and then try again.
                                    Task.Run(() =>
                                    {
                                        this.Dispatcher.BeginInvoke(new Action(() =>
                                        {

                                            this.PushTip.Text = "取回签章材料失败:" + strResresult + "-请等待面签设备文件提交后再获取结果";
                                            MessageHelper.instanse.Show("提示",
                                                strResresult + "-请等待面签设备文件提交后再获取结果",
                                                NotificationImage.Error);
                                        }));
                                    });
                                }
                            });

                            // Queued next to the result task without waiting for it, so the
                            // overlay can be hidden while the result is still being fetched.
                            Task.Run(() =>
                            {
                                this.PushTip.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    this._loading.Visibility = System.Windows.Visibility.Hidden;
                                }));
                            });

                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                // Catches exceptions thrown on the UI thread part of this handler, such as an
                // empty check result; exceptions inside the pool tasks are not caught here.
                MyLog.Log("取回签章材料异常:" + ex.ToString());
                Task.Run(() =>
                {
                    Dispatcher.BeginInvoke(new Action(() =>
                    {
                        PushTip.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            this._loading.Visibility = System.Windows.Visibility.Hidden;

                        }));

                        MessageHelper.instanse.Show("异常",
                            "取回签章材料异常：" + ex.Message,
                            NotificationImage.Error);
                    }));
                });
            }
        }

        /// <summary>
        /// 显示签章文件
        /// </summary>
        /// <param name="Formid"></param>
        /// <param name="MaterialName"></param>
        private void ShowPDF(string Formid, string MaterialName)
        {
            // Does the same as the viewing part of Btn_ShowPDF_Click, without its completion check
            // or the isOp flag.
            string responseResult = string.Empty;
            MyLog.Log("查看签章材料-->DJBH" + this.StrDJBH + "；FormID：" + Formid);
            string fileLocation = MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_FILEPATH;
            // Downloads into XT_MQ_FILEPATH; on success responseResult is the value passed to
            // LoadFile.
            bool userCode = mianQianDownWorker.DownloadFile(this.StrDJBH, Formid, fileLocation, MaterialName,
                "pdf", ref responseResult);
            if (userCode)
            {
                Task.Run(() =>
                {
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        this.PushTip.Text = responseResult;
                        MessageHelper.instanse.Show("提示",
                            "文件下载成功",
                            NotificationImage.Information);
                    }));
                });


                // Only a return of 1 counts as a successful open.
                result = this.CAShowPDF.LoadFile(responseResult);
                if (result != 1)
                {
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        MessageHelper.instanse.Show("提示", "打开文档失败!" + responseResult,
                            NotificationImage.Information);
                    }));
                }
                else
                {
                    // Login and the CurrAction value are the same as in Btn_ShowPDF_Click; a
                    // nonzero code is turned into text by ShowMessage.
                    isLogin = this.CAShowPDF.Login("0", 1, 65535, "", "");
                    if (isLogin == 0)
                    {
                        this.CAShowPDF.CurrAction = 2568;
                    }
                    else
                    {
                        if (!string.IsNullOrEmpty(ShowMessage(isLogin)))
                        {
                            MessageHelper.instanse.Show("提示",
                                ShowMessage(isLogin),
                                NotificationImage.Information);
                        }
                    }
                }
            }
            else
            {
                Task.Run(() =>
                {
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        this.PushTip.Text = "文件下载失败:" + responseResult;
                        MessageHelper.instanse.Warning("文件下载失败",
                            responseResult);
                    }));
                });
            }
        }

        /// <summary>
        /// 上传签章后的文件
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Btn_UploadCAFile_Click(object sender, RoutedEventArgs e)
        {

            // Guarded by the shared isOp flag; see Btn_ShowPDF_Click.
            if (!this.isOp)
            {
                this.isOp = true;

                // After the save and upload steps, ShowPDF downloads and shows the row's PDF
                // again, even when saving failed; an exception skips that step.
                try
                {
                    //读取FilePath下的PDF文件
                    int index = list.SelectedIndex;

                    // With no row selected the index is -1 and this throws into the catch.
                    var lastChose = ((ObservableCollection<MaterialInfoModel>)this.list.DataContext)[index];

                    string materName = lastChose.MaterialName;

                    // The file is saved under XT_MQ_FILEPATH, in a subfolder named after the
                    // business number.
                    string fileLocation = MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_FILEPATH;
                    string materNameFile = materName + ".pdf";
                    // For example, a folder "D:\mq", business number "A1" and material "X" give
                    // "D:\mq\A1\X.pdf".
                    string fileSaveLocation = Path.Combine(fileLocation, this.StrDJBH, materNameFile);

                    // SaveTo writes the viewer's current document in PDF format; a return of 0 is
                    // treated as a failed save.
                    int sign = this.CAShowPDF.SaveTo(fileSaveLocation, "pdf", 1);
                    if (sign == 0)
                    {
                        MessageHelper.instanse.Show("异常",
                            "电子签章文件保存失败.请重试",
                            NotificationImage.Error);
                    }
                    else
                    {
                        // After a save that did not return 0, the control's current action is set
                        // to 1.
                        this.CAShowPDF.CurrAction = 1;

                        // When the saved file is not found, nothing is uploaded and no message is
                        // shown.
                        if (File.Exists(fileSaveLocation))
                        {
                            // The saved file is read whole and sent as Base64, as in
                            // Btn_UploadPDF_Click.
                            byte[] fileAByte = MyIO.ReadFileAByte(fileSaveLocation);
                            var strFile = Convert.ToBase64String(fileAByte);

                            string picUrl = HttpHelper.Origin + ApiUrl.XX_UploadFile;

                            ResponseResult dataResult =
                                HttpHelper.PostToApi(picUrl, new MianQianUploadFileModel(materName, this.StrDJBH, strFile, '1'));
                            if (dataResult.State == 0)
                            {
                                Task.Run(() =>
                                {
                                    Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        PushTip.Text = "电子签章文件上传失败" + dataResult.Message;

                                        MessageHelper.instanse.Show("异常",
                                            "电子签章文件上传失败:" + dataResult.Message,
                                            NotificationImage.Error);
                                    }));
                                });
                            }
                            else
                            {
                                // Set directly, since this runs on the UI thread that raised the
                                // click.
                                PushTip.Text = "电子签章文件上传成功";

                                MessageHelper.instanse.Show("提示", "电子签章文件上传成功", NotificationImage.Information);
                            }
                            // Selects the row again and then queues a list reload, so the
                            // selection is made on the items shown before the reload.
                            this.ReturnChose(index);
                            Task.Run(() =>
                            {
                                this.PushTip.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    this.InitData(StrDJBH);
                                }));
                            });

                            // The business-info GET runs on the UI thread inside the posted
                            // lambda, and only WCBSMS text that is present is passed on.
                            Task.Run(() =>
                            {
                                this.PushTip.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    string ywxxurl = HttpHelper.Origin + ApiUrl.XX_GetYwxx + "?djbh=" + StrDJBH;
                                    ResponseResult ywxxTable = HttpHelper.Get(ywxxurl);
                                    if (ywxxTable.State == 0)
                                    {
                                        MyLog.Log("WebAPI“业务信息”接口出错：" + ywxxTable.Message);

                                        Task.Run(() =>
                                        {
                                            this.Dispatcher.BeginInvoke(new Action(() =>
                                            {
                                                MessageHelper.instanse.Show("异常",
                                                    "WebAPI“业务信息”异常：" + ywxxTable.Message,
                                                    NotificationImage.Error);
                                            }));
                                        });
                                    }
                                    else
                                    {
                                        var table = JsonConvert.DeserializeObject(ywxxTable.Result,
                                            typeof(DataTable)) as DataTable;

                                        // An empty table, a missing WCBSMS string or an unset
                                        // sendMessage sends nothing.
                                        string wcbsms = table != null && table.Rows.Count > 0 ? table.Rows[0]["WCBSMS"] as string : null;
                                        if (wcbsms != null) this.sendMessage?.Invoke(wcbsms);
                                    }
                                }));
                            });
                        }
                    }

                    //显示签章后的pdf文件。
                    this.ShowPDF(lastChose.Formid, lastChose.MaterialName);
                }
                catch(Exception ex)
                {
                    MyLog.Log("电子签章文件上传异常:" + ex.ToString());
                    Task.Run(() =>
                    {
                        Dispatcher.BeginInvoke(new Action(() =>
                        {
                            MessageHelper.instanse.Show("异常", "电子签章文件上传异常：" + ex.Message,NotificationImage.Error);
                        }));
                    });

                }

                // Cleared after success and after the catch, which lets the next click through.
                this.isOp = false;
            }
        }

        /// <summary>
        /// Only posts the change, so the overlay appears when the dispatcher runs it.
        /// </summary>
        private void ShowLoading()
        {
            this.Dispatcher.BeginInvoke(new Action(() =>
            {
                this._loading.Visibility = System.Windows.Visibility.Visible;
            }));
        }

        /// <summary>
        /// Runs on a pool thread started by Btn_StartSign_Click; any exception it throws reaches
        /// that handler's OnlyOnFaulted continuation.
        /// </summary>
        private void PushSignMaterials()
        {
            // The pre-check answer starts with a status code character followed by a message, as
            // in Btn_GetSignResult_Click.
            string strURL = HttpHelper.Origin + ApiUrl.XX_ZNMQPrintCheck + "?djbh=" + this.StrDJBH;
            ResponseResult printCheckRR = HttpHelper.Get(strURL);
            // A failed check hides the overlay and returns before the final reload step at the end
            // of this method.
            if (printCheckRR.State == 0)
            {
                Task.Run(() =>
                {
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        MyLog.Log("材料签章前检查异常：" + printCheckRR.Message);

                        this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            this._loading.Visibility = System.Windows.Visibility.Hidden;
                        }));

                        MessageHelper.instanse.Show("异常",
                            "材料签章前检查异常：" + printCheckRR.Message,
                            NotificationImage.Error);
                    }));
                });

                return;
            }

            string CheckResult = printCheckRR.Result;
            // An empty Result makes Substring(0, 1) throw, which ends the task as faulted.
            switch (CheckResult.Substring(0, 1))
            {
                // Codes "0" and "1" show the message text and push nothing.
                case ("0"):
                case ("1"):
                    {
                        Task.Run(() =>
                        {
                            this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                MessageHelper.instanse.Show("提示", CheckResult.Substring(1),
                                    NotificationImage.Information);
                            }));
                        });

                        break;
                    }
                // Code "2" shows the message text and pushes nothing.
                case ("2"):
                    {
                        Task.Run(() =>
                        {
                            this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                MessageHelper.instanse.Show("提示",
                                    CheckResult.Substring(1),
                                    NotificationImage.Information);
                            }));
                        });

                        break;
                    }
                // Code "3" asks for confirmation in a blocking WinForms message box shown from
                // this pool thread; Cancel pushes nothing.
                case ("3"):
                    {

                        // The text after the status code becomes the question shown in the box.
                        if (System.Windows.Forms.MessageBox.Show(CheckResult.Substring(1),
                            "签章检查反馈", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question)
                            == System.Windows.Forms.DialogResult.OK)
                        {
                            // GetMQxx returns the data that is passed as the document argument to
                            // the signing call.
                            strURL = HttpHelper.Origin + ApiUrl.XX_GetMQxx + "?djbh=" + this.StrDJBH;
                            ResponseResult dataResult = HttpHelper.Get(strURL);
                            if (dataResult.State == 0)
                            {

                                Task.Run(() =>
                                {
                                    this.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        this.PushTip.Text = "推送前获取签章信息失败";

                                        MyLog.Log("推送前获取签章信息失败:" + dataResult.Message);
                                        MessageHelper.instanse.Show("提示",
                                            "推送前获取签章信息失败" + dataResult.Message,
                                            NotificationImage.Information);
                                    }));
                                });

                                // This return leaves PushSignMaterials entirely, so the final
                                // reload and overlay hiding are skipped.
                                return;
                            }

                            string strResresult = string.Empty;
                            bool isRes = false;
                            DeviceConfig dc = SettingsService.Instance.GetSetting<DeviceConfig>();

                            // In this branch Rtx uses RTX_StartQz and Yst uses YST_QzMethod; any
                            // other type shows an error and leaves isRes false.
                            switch (dc.CardReader)
                            {
                                case (CardReaderType.Rtx):
                                    {
                                        isRes = mqHelper.RTX_StartQz(dataResult.Result, ref strResresult);
                                        break;
                                    }
                                case (CardReaderType.Yst):
                                    {
                                        isRes = this.YST_QzMethod(dataResult.Result, ref strResresult);
                                        break;
                                    }
                                default:
                                    {
                                        // Shown directly from the pool thread, not through the
                                        // dispatcher.
                                        MessageHelper.instanse.Show("异常",
                                            $@"未知的面签设备类型【{dc.CardReader}】", NotificationImage.Error);
                                        break;
                                    }
                            }

                            // Success only sets the tip and shows a message; the final step below
                            // reloads the list.
                            if (isRes)
                            {
                                Task.Run(() =>
                                {
                                    this.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        this.PushTip.Text = "面签材料推送签章成功";
                                        MessageHelper.instanse.Show("提示",
                                            "面签材料推送签章成功",
                                            NotificationImage.Information);
                                    }));
                                });
                            }
                            else
                            {
                                Task.Run(() =>
                                {
                                    this.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        this.PushTip.Text = "面签材料推送签章失败:" + strResresult;

                                        MyLog.Log("面签材料推送签章失败:" + strResresult);
                                        MessageHelper.instanse.Show("提示",
                                            "面签材料推送签章失败:" + strResresult,
                                            NotificationImage.Information);

                                        // On failure the overlay is hidden here as well as in the
                                        // final step.
                                        this._loading.Visibility = System.Windows.Visibility.Hidden;
                                    }));
                                });
                            }

                        }

                        break;
                    }
                // Any other status code pushes without asking; the whole fetch and push run in a
                // lambda posted to the UI thread.
                default:
                    {
                        Task.Run(() =>
                        {
                            this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                // Assigns the captured strURL, so the GET runs on the UI thread
                                // once the lambda is executed.
                                strURL = HttpHelper.Origin + ApiUrl.XX_GetMQxx + "?djbh=" + StrDJBH;
                                ResponseResult dataResult = HttpHelper.Get(strURL);
                                if (dataResult.State == 0)
                                {

                                    Task.Run(() =>
                                    {
                                        this.Dispatcher.BeginInvoke(new Action(() =>
                                        {
                                            this.PushTip.Text = "签章推送出错";

                                            MyLog.Log("签章推送出错:" + dataResult.Message);
                                            MessageHelper.instanse.Show("提示",
                                                "签章推送出错:" + dataResult.Message,
                                                NotificationImage.Information);

                                            this._loading.Visibility = System.Windows.Visibility.Hidden;
                                        }));
                                    });

                                    // Leaves only the posted lambda; the final step of
                                    // PushSignMaterials still runs.
                                    return;
                                }

                                string strResresult = string.Empty;
                                bool isRes = false;
                                DeviceConfig dc = SettingsService.Instance.GetSetting<DeviceConfig>();

                                // In this branch RawCamera, not Rtx, uses RTX_StartQz; Yst uses
                                // YST_QzMethod, and any other type shows an error.
                                switch (dc.CardReader)
                                {
                                    case (CardReaderType.RawCamera):
                                        isRes = mqHelper.RTX_StartQz(dataResult.Result, ref strResresult);
                                        break;
                                    case (CardReaderType.Yst):
                                        isRes = this.YST_QzMethod(dataResult.Result, ref strResresult);
                                        break;
                                    default:
                                        MessageHelper.instanse.Show("异常",
                                            $@"未知的面签设备类型【{dc.CardReader}】", NotificationImage.Error);
                                        break;
                                }

                                if (isRes)
                                {
                                    Task.Run(() =>
                                    {
                                        this.Dispatcher.BeginInvoke(new Action(() =>
                                        {
                                            this.PushTip.Text = "面签材料推送签章成功";

                                            MessageHelper.instanse.Show("提示", "面签材料推送签章成功",
                                                NotificationImage.Information);
                                        }));
                                    });
                                }
                                else
                                {
                                    Task.Run(() =>
                                    {
                                        this.Dispatcher.BeginInvoke(new Action(() =>
                                        {
                                            // The tip adds dataResult.Message from GetMQxx, while
                                            // the log and the message use strResresult from the
                                            // device call.
                                            this.PushTip.Text = "面签材料推送签章失败" + dataResult.Message;

                                            MyLog.Log("面签材料推送失败:" + strResresult);
                                            MessageHelper.instanse.Show("异常",
                                                "面签材料推送失败:" + strResresult, NotificationImage.Error);
                                        }));
                                    });
                                }
                            }));
                        });
                        break;
                    }
            }

            // Runs after every branch except the early returns above; in the default branch the
            // push is posted by another task, so the order of the two is not fixed.
            Task.Run(() =>
            {
                this.Dispatcher.BeginInvoke(new Action(() =>
                {
                    // Reloads the list so the grid shows the new ResultState values.
                    this.InitData(StrDJBH);
                }));

                this.Dispatcher.BeginInvoke(new Action(() =>
                {
                    // The start button is relabelled "重新签章" once a push attempt has been made.
                    this.Btn_PrintSign.Content = "重新签章";
                }));


                this.Dispatcher.BeginInvoke(new Action(() =>
                {
                    this._loading.Visibility = System.Windows.Visibility.Hidden;
                }));
            });
        }

        /// <summary>
        /// Only posts the change; used by Btn_StartSign_Click, which starts it without waiting for
        /// the push.
        /// </summary>
        private void HideLoading()
        {
            this.Dispatcher.BeginInvoke(new Action(() =>
            {
                this._loading.Visibility = System.Windows.Visibility.Hidden;
            }));
        }
    }
}
