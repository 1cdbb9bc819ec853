/*
 * Drives a WPF panel for one registration number. It loads that record's material list from a web
 * API into a grid, pushes every row of the list out for signing, opens one signed file in a
 * document viewer, and pulls back all signed files before passing a completion message to the
 * host. InitData must run first: it stores the number in sDJBHParam and fills the shared dataTable
 * that the push and fetch handlers loop over. Both batch handlers run on pool threads, start one
 * task per table row, block on Task.WaitAll, and send every control update back through the
 * Dispatcher. After each batch, InitData is queued again so the grid shows the new states.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Notify;
using VelsaTo.Pages.Project.GalneBex.MianQian.Models;
using VelsaTo.Pages.Project.GalneBex.MianQian.Serivces;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;

namespace VelsaTo.Pages.Project.GalneBex.MianQian
{
    public partial class PrintSignatureUI : UserControl
    {
        /// <summary>
        /// 消息委托传递消息 给外部调用接口界面
        /// </summary>
        /// <param name="value"></param>
        public delegate void SendMessage(string value);

        /// <summary>
        /// Public hook the hosting screen assigns to receive text from this control; only the
        /// fetch-all flow invokes it, with the business-info message.
        /// </summary>
        public SendMessage sendMessage;

        /// <summary>
        /// Re-entry guard for btnToShow_Click: while it is true, further clicks do nothing, and
        /// every exit path of that handler sets it back to false.
        /// </summary>
        public bool isOp = false;

        /// <summary>
        /// Supplies the base addresses (WWDJXTUrl, QZService, MQService) and the Device value that
        /// every request URL in this control is built from.
        /// </summary>
        ZNMQUIHelper znmqUIHelper = new ZNMQUIHelper();

        /// <summary>
        /// 人员ID(由界面接收前置传递)
        /// </summary>
        public string ryid = Common.Models.CurrentUserInfo.instance.AppUser.Id.ToString();

        /// <summary>
        /// 人员名称(由界面接收前置传递)
        /// </summary>
        public string rymc = Common.Models.CurrentUserInfo.instance.AppUser.UserName.ToString();

        /// <summary>
        /// 登记业务业务编号
        /// </summary>
        public string sDJBHParam = string.Empty;
        /// <summary>
        /// Holds the last material list deserialized by InitData, and the push and fetch handlers
        /// iterate its rows. A failed list request returns before this is replaced, so the previous
        /// rows stay in use; a null deserialization result makes both batch loops skip.
        /// </summary>
        DataTable dataTable = new DataTable();

        /// <summary>
        /// Shared worker whose only use here is DoClear when the hosting window closes;
        /// btnToShow_Click downloads through its own local instance instead.
        /// </summary>
        MianQianDownWorker down = new MianQianDownWorker();

        public PrintSignatureUI()
        {
            InitializeComponent();
            // The window lookup waits for Loaded because the control has no hosting window before
            // it is placed in the visual tree; the Closed subscription then ties cleanup to that
            // window's lifetime.
            Loaded += (sent, eg) =>
            {
                var window = GetWindow(this);
                window.Closed += (se, e) =>
                {
                    down.DoClear();
                };
            };
        }
        /// <summary>
        /// 获取当前界面ParentWindow
        /// </summary>
        /// <returns></returns>
        private System.Windows.Window GetWindow(DependencyObject parent)
        {
            // When Window.GetWindow finds no window for this element, the search climbs to the
            // element's logical Parent and tries again, returning the first window found; the cast
            // needs every step to be a FrameworkElement.
            Window window = Window.GetWindow(parent);
            if (window == null)
            {
                return GetWindow(((FrameworkElement)parent).Parent);
            }
            return window;
        }
        /// <summary>
        /// 初始化界面
        /// </summary>
        /// <param name="sDJBH"></param>
        public void InitData(string sDJBH)
        {
            try
            {
                // Stored before the request, so the push, show and fetch handlers use this number
                // even when the list request below fails.
                sDJBHParam = sDJBH;

                ObservableCollection<MaterialInfoModel> listData = new ObservableCollection<MaterialInfoModel>();
                string strParams = $"djbh={sDJBH}";
                string requestUrl = znmqUIHelper.WWDJXTUrl + ApiUrl.ZNMQQzxxCllb + "?" + strParams;

                // State 0 marks a failed call: the error is logged and shown, and the method
                // returns without changing the grid's DataContext.
                ResponseResult dataResult = HttpHelper.Get(requestUrl);
                if (dataResult.State == 0)
                {
                    MyLog.Log("调用“签章材料列表”接口出错：" + dataResult.Message);
                    //在异步线程中调用UI控件线程,所以要加上Alert::
                    _ = Task.Run(() => {
                        // Task.Run only moves the queueing onto a pool thread; BeginInvoke is what
                        // runs the notification on the UI thread, the pattern used for every UI
                        // update in this control.
                        this.Dispatcher.BeginInvoke(new Action(() => {
                            MessageHelper.instanse.Show("异常", "调用“签章材料列表”接口异常：" + dataResult.Message + "或签章材料列表未配置", NotificationImage.Error);
                        }), null);
                    });

                    return;
                }
                // The rows must carry SerialNumber, MaterialName, ResultState, CAState and Formid
                // for the mapping below; the push and fetch tasks also read qlrbh/Qlrbh and fguid
                // from these same rows.
                dataTable = JsonConvert.DeserializeObject(dataResult.Result, typeof(DataTable)) as DataTable;
                if (dataTable != null && dataTable.Rows.Count > 0)
                {
                    foreach (DataRow dr in dataTable.Rows)
                    {
                        // int.Parse throws on an empty or non-numeric SerialNumber, which lands in
                        // the catch: no binding is queued, so the grid keeps its old list even
                        // though dataTable has already been replaced.
                        listData.Add(new MaterialInfoModel
                        {
                            SerialNumber = int.Parse(dr["SerialNumber"].ToString()),
                            MaterialName = dr["MaterialName"].ToString(),
                            ResultState = dr["ResultState"].ToString(),
                            CAState = dr["CAState"].ToString(),
                            Formid = dr["Formid"].ToString()
                        });
                    }
                }
                // A new collection is bound on every successful call, so a table with no rows
                // clears the grid rather than leaving stale entries.
                _ = Task.Run(() => {
                    this.Dispatcher.BeginInvoke(new Action(() => {
                        list.DataContext = listData;
                    }), null);
                });
            }
            catch (Exception ex)
            {
                // Catches failures from the request, the deserialization or the row mapping; they
                // are logged and shown, and the grid binding is left as it was.
                MyLog.Log("签章列表界面加载异常:" + ex.Message);
                _ = Task.Run(() => {
                    this.Dispatcher.BeginInvoke(new Action(() => {
                        MessageHelper.instanse.Show("异常", "签章列表界面加载异常：" + ex.Message, NotificationImage.Error);
                    }), null);
                });
            }
        }
        /// <summary>
        /// 推送签章
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnToStartSign_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Collapses the PDF panel and lets showMiracastPanel take its natural size (NaN is
                // Auto in WPF), the reverse of the panel swap in btnToShow_Click.
                showPdfPanel.Width = 0;
                showPdfPanel.Height = 0;
                showMiracastPanel.Width = double.NaN;
                showMiracastPanel.Height = double.NaN;
                // The whole push flow runs on a pool thread so the blocking HTTP calls and
                // Task.WaitAll do not freeze the UI; every control access below is marshalled back
                // through the Dispatcher. Exceptions thrown inside this lambda are caught within
                // it; the surrounding try only covers scheduling.
                _ = Task.Run(() => {
                    try
                    {
                    _ = Task.Run(() => {
                        PushTip.Dispatcher.BeginInvoke(new Action(() => {
                            _loading.Visibility = Visibility.Visible;
                        }), null);
                    });

                    string strParams = $"djbh={sDJBHParam}";
                    string requestUrl = znmqUIHelper.WWDJXTUrl + ApiUrl.ZNMQPrintCheck + "?" + strParams;

                    // The ZNMQPrintCheck reply chooses the branch below; a failed call (State 0)
                    // ends the whole push after hiding the loading indicator.
                    ResponseResult dataResult = HttpHelper.Get(requestUrl);
                    if (dataResult.State == 0)
                    {
                        MyLog.Log("WebAPI“检查签章结果”接口出错：" + dataResult.Message);
                        //在异步线程中调用UI控件线程,所以要加上Alert：
                        _ = Task.Run(() => {
                            this.Dispatcher.BeginInvoke(new Action(() => {
                                MessageHelper.instanse.Show("异常", "WebAPI“检查签章结果”异常：" + dataResult.Message, NotificationImage.Error);
                                _loading.Visibility = Visibility.Collapsed;
                            }), null);
                        });

                        return;
                    }
                    string CheckResult = dataResult.Result;
                    // The first character of Result is a code and the rest is message text.
                    // Example: "1Some items unsigned" gives iResult "1" and shows "Some items
                    // unsigned". An empty Result makes Substring throw, and the inner catch
                    // reports it.
                    string iResult = CheckResult.Substring(0, 1);
                    // Code 0 only shows the message: nothing is pushed and ShowPDF is not called,
                    // though the mirror refresh, list reload and button relabel below still run.
                    if (iResult == "0")
                    {
                        _ = Task.Run(() => {
                            this.Dispatcher.BeginInvoke(new Action(() => {
                                MessageHelper.instanse.Show("提示", CheckResult.Substring(1), NotificationImage.Info);
                            }), null);
                        });
                    }
                    else if (iResult == "1")
                    {
                        // Code 1 asks for confirmation in a Windows Forms OK/Cancel box shown from
                        // this pool thread, which waits until it is answered; Cancel skips both
                        // the push and ShowPDF.
                        if (System.Windows.Forms.MessageBox.Show(CheckResult.Substring(1), "签章检查反馈", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.OK)
                        {
                            //批量签章
                            if (dataTable != null && dataTable.Rows.Count > 0)
                            {
                                // One task is started per table row, so the sign requests run
                                // concurrently rather than one after another.
                                List<Task<bool>> tasks1 = new List<Task<bool>>();
                                foreach (DataRow dr in dataTable.Rows)
                                {
                                    tasks1.Add(SendPrintToSign(dr));
                                }
                                // WaitAll blocks this pool thread until every row task ends; if
                                // any task throws, it rethrows as an AggregateException, which the
                                // inner catch unwraps.
                                Task[] ts = tasks1.ToArray();
                                //阻塞异步线程
                                Task.WaitAll(ts);
                                //任务完成提示
                                _ = Task.Run(() => {
                                    PushTip.Dispatcher.BeginInvoke(new Action(() => {
                                        PushTip.Content = "推送签章完成";
                                    }), null);
                                });
                            }
                            // Runs after the whole batch has finished, and also when the table has
                            // no rows.
                            ShowPDF();
                        }
                    }
                    else
                    {
                        //批量签章
                        if (dataTable != null && dataTable.Rows.Count > 0)
                        {
                            // Any code other than "0" or "1" pushes at once without confirmation,
                            // in the same batch as the confirmed path above.
                            List<Task<bool>> tasks1 = new List<Task<bool>>();
                            foreach (DataRow dr in dataTable.Rows)
                            {
                                tasks1.Add(SendPrintToSign(dr));
                            }
                            Task[] ts = tasks1.ToArray();
                            //阻塞异步线程
                            Task.WaitAll(ts);
                            //任务完成提示
                            _ = Task.Run(() => {
                                PushTip.Dispatcher.BeginInvoke(new Action(() => {
                                    PushTip.Content = "推送签章完成";
                                }), null);
                            });
                        }
                        ShowPDF();
                    }
                    _ = Task.Run(() => {
                        PushTip.Dispatcher.BeginInvoke(new Action(() => {
                            // r carries a new random number on each call, giving every navigation
                            // of showMiracast a distinct URL.
                            string prarms = "deviceId=" + znmqUIHelper.Device + "&r=" + new Random().Next().ToString();
                            string url = znmqUIHelper.MQService + ApiUrl.MQTPShow + "?" + prarms;
                            Uri uri = new Uri(url);
                            showMiracast.Navigate(uri);
                        }), null);
                    });
                    _ = Task.Run(() => {
                        PushTip.Dispatcher.BeginInvoke(new Action(() => {
                            // InitData is queued onto the UI thread, so its list request runs
                            // there, and the grid is rebuilt with the ResultState values after the
                            // push.
                            InitData(sDJBHParam);
                        }), null);
                    });
                    _ = Task.Run(() => {
                        PushTip.Dispatcher.BeginInvoke(new Action(() => {
                            Btn_PrintSign.Content = "重新签章";
                        }), null);
                    });
                    _ = Task.Run(() => {
                        // Each of these closing UI updates is queued from its own Task.Run, so the
                        // Dispatcher may receive them in any order relative to each other.
                        PushTip.Dispatcher.BeginInvoke(new Action(() => {
                            _loading.Visibility = Visibility.Collapsed;
                        }), null);
                    });
                    }
                    catch (Exception ex)
                    {
                        // GetBaseException unwraps the AggregateException from Task.WaitAll so the
                        // innermost message is logged and shown; the list is then reloaded and the
                        // loading indicator hidden.
                        MyLog.Log("推送签章材料异常:" + ex.GetBaseException().Message);
                        this.Dispatcher.BeginInvoke(new Action(() => {
                            MessageHelper.instanse.Show("异常", "推送签章材料异常：" + ex.GetBaseException().Message, NotificationImage.Error);
                            InitData(sDJBHParam);
                            _loading.Visibility = Visibility.Collapsed;
                        }), null);
                    }
                });
            }
            catch (Exception ex)
            {
                // Only failures in the panel resizing or in starting the pool task reach this
                // catch; everything inside the task is handled by the inner catch.
                MyLog.Log("推送签章材料异常:" + ex.Message);
                _ = Task.Run(() => {
                    this.Dispatcher.BeginInvoke(new Action(() => {
                        MessageHelper.instanse.Show("异常", "推送签章材料异常：" + ex.Message, NotificationImage.Error);
                    }), null);
                });

            }
        }
        /// <summary>
        /// 推送材料给操作员签章
        /// </summary>
        /// <param name="dr">材料信息</param>
        /// <returns></returns>
        private Task<bool> SendPrintToSign(DataRow dr)
        {
            // Read before the task starts; it is reused for the progress label, the notifications
            // and the clmc query value.
            string fileName = dr["MaterialName"].ToString();

            // StartNew runs the work on a pool thread; dr is passed as state, but the body reads
            // it through the closure rather than through ob.
            Task<bool> task = Task.Factory.StartNew(ob =>
            {
                _ = Task.Run(() => {
                    PushTip.Dispatcher.BeginInvoke(new Action(() => {
                        PushTip.Content = fileName + " 开始推送签章";
                    }), null);
                });
                

                //签章
                string strParams = $"djbh={sDJBHParam}&QLRBH={dr["qlrbh"].ToString()}&formid={dr["Formid"].ToString()}&clmc={fileName}&viewtype={"5"}&device={znmqUIHelper.Device}&ryid={ryid}&rymc={rymc}&sqrbh={dr["Qlrbh"].ToString()}";
                // The query carries the registration number, the row's qlrbh (sent as both QLRBH
                // and sqrbh) and Formid, the material name, the device, and the current user's
                // ryid and rymc; viewtype is a fixed literal.
                string requestUrl = znmqUIHelper.QZService + ApiUrl.ZNMQSendPrintToSign + "?" + strParams;

                string tempJson = HttpHelper.Get_String(requestUrl);
                // A reply that is not a JSON object makes the parse or the field reads below
                // throw, which faults this task and surfaces through the caller's Task.WaitAll.
                JObject jo = JsonConvert.DeserializeObject(tempJson) as JObject;
                // Two reply shapes are handled: a reply carrying "Status" counts as failed when it
                // is not 1 and as success when it is 1, and otherwise "success" equal to 1 counts
                // as success. Anything else is
                // reported through "lasterror", which throws if that field is missing.
                if (jo["Status"] != null && !IsSuccess((int)jo["Status"]))
                {
                    //在异步线程中调用UI控件线程,所以要加上Alert::
                    _ = Task.Run(() => {
                        this.Dispatcher.BeginInvoke(new Action(() => {
                            // The failure text shown is the reply's Message field.
                            MessageHelper.instanse.Show("异常", (string)jo["Message"], NotificationImage.Error);
                        }), null);
                    });
                }
                else if (jo["Status"] != null || (jo["success"] != null && IsSuccess((int)jo["success"])))
                {
                    _ = Task.Run(() => {
                        this.Dispatcher.BeginInvoke(new Action(() => {
                            // With several rows running at once, the label ends up showing
                            // whichever file's success was queued last.
                            PushTip.Content = fileName + " 推送签章成功";
                            MessageHelper.instanse.Show("提示", fileName + "推送签章成功", NotificationImage.Info);
                        }), null);
                    });
                }
                else
                {
                    // A reply with neither Status nor a success of 1 reaches here, and lasterror
                    // is read for both the log and the queued notification.
                    MyLog.Log("调用“签章”接口出错：" + jo["lasterror"].ToString());
                    _ = Task.Run(() => {
                        this.Dispatcher.BeginInvoke(new Action(() => {
                            MessageHelper.instanse.Show("异常", "前置服务-推送签章:" + jo["lasterror"].ToString(), NotificationImage.Error);
                        }), null);
                    });
                }
                // Always true: the outcome is only shown to the user and never reported back to
                // the batch.
                return true;
            }, dr);
            return task;

        }

        /// <summary>
        /// iStatus是否为1（1时为成功）
        /// </summary>
        /// <param name="iStatus"></param>
        /// <returns></returns>
        private static bool IsSuccess(int iStatus)
        {
            // Used by every reply check here: only 1 counts as success, so 0, -1 or 2 all fail.
            return iStatus == 1;
        }
        /// <summary>
        /// Per-row fetch task for Btn_OutFetchAll_Click, built like SendPrintToSign: a progress
        /// label, one GET to FetchPrintWithSign, a notification, and a result of true whatever the
        /// reply said.
        /// </summary>
        private Task<bool> FetchPrint(DataRow dr)
        {
            string fileName = dr["MaterialName"].ToString();

            Task<bool> task = Task.Factory.StartNew(ob =>
            {
                _ = Task.Run(() => {
                    PushTip.Dispatcher.BeginInvoke(new Action(() => {
                        PushTip.Content = fileName + " 开始取回签章";
                    }), null);
                });

                // Needs an fguid column in the row; a table without one makes the DataRow indexer
                // throw, which faults the task.
                string strParams = $"djbh={sDJBHParam}&formid={dr["Formid"].ToString()}&fguid={dr["fguid"].ToString()}&ryid={ryid}&rymc={rymc}";
                string requestUrl = znmqUIHelper.QZService + ApiUrl.FetchPrintWithSign + "?" + strParams;

                string tempJson = HttpHelper.Get_String(requestUrl);
                JObject jo = JsonConvert.DeserializeObject(tempJson) as JObject;

                // The reply must hold an integer success field; a missing field makes the cast
                // throw, and the task faults.
                int i = (int)jo["success"];
                if (IsSuccess(i))
                {

                    _ = Task.Run(() => {
                        this.Dispatcher.BeginInvoke(new Action(() => {
                            MessageHelper.instanse.Show("提示", fileName + "取回签章成功", NotificationImage.Info);
                        }), null);
                    });
                }
                else
                {
                    MyLog.Log("调用“取回签章”接口出错：" + jo["lasterror"].ToString());
                    _ = Task.Run(() => {
                        this.Dispatcher.BeginInvoke(new Action(() => {
                            MessageHelper.instanse.Show("异常", "前置服务“" + fileName + "”取回签章异常:" + jo["lasterror"].ToString(), NotificationImage.Error);
                        }), null);
                    });
                }
                _ = Task.Run(() => {
                    PushTip.Dispatcher.BeginInvoke(new Action(() => {
                        // Queued whatever the outcome, so "finished" here does not mean the fetch
                        // succeeded.
                        PushTip.Content = fileName + " 取回签章完成";
                    }), null);
                });

                return true;
            }, dr);
            return task;
        }
        /// <summary>
        /// Asks the signing service to show the record's PDF list on the configured device. It runs
        /// synchronously on the push thread after a batch and reports only failures.
        /// </summary>
        private void ShowPDF()
        {
            string strParams = $"djbh={sDJBHParam}&device={znmqUIHelper.Device}&speak={""}&optype={"1"}&hjmc={"0"}";
            string requestUrl = znmqUIHelper.QZService + ApiUrl.ZNMQShowPDFList + "?" + strParams;

            string tempJson = HttpHelper.Get_String(requestUrl);
            JObject jo = JsonConvert.DeserializeObject(tempJson) as JObject;
            // A success value other than 1 is logged and shown; nothing is returned, so the push
            // flow continues either way.
            int i = (int)jo["success"];
            if (!IsSuccess(i))
            {
                MyLog.Log("调用ShowPDFList接口出错：" + jo["lasterror"].ToString());
                _ = Task.Run(() => {
                    this.Dispatcher.BeginInvoke(new Action(() => {
                        MessageHelper.instanse.Show("异常", "前置服务ShowPDFList异常:" + jo["lasterror"].ToString(), NotificationImage.Error);
                    }), null);
                });
            }
        }
        /// <summary>
        /// 显示签章
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnToShow_Click(object sender, RoutedEventArgs e)
        {
            if (isOp == false)
            {
                isOp = true;
                try
                {

                    int index = list.SelectedIndex;
                    // SelectedIndex is -1 when no row is selected, and the indexer then throws
                    // into the catch; DataContext must be the collection bound by InitData.
                    MaterialInfoModel info = ((ObservableCollection<MaterialInfoModel>)list.DataContext)[index];
                    // Only rows whose ResultState is exactly "已完成" can be opened; any other state
                    // shows the notice and keeps the current view.
                    if (!info.ResultState.Equals("已完成"))
                    {
                        // This handler runs on the UI thread, so the window does not respond
                        // during the two-second pause before the notice is queued.
                        System.Threading.Thread.Sleep(2000);
                        _ = Task.Run(() => {
                            this.Dispatcher.BeginInvoke(new Action(() => {
                                MessageHelper.instanse.Show("提示", "请先完成签章再查看签章文件", NotificationImage.Info);
                            }), null);
                        });
                        returnChose(index);
                        isOp = false;
                        return;
                    }
                    // Shows the PDF panel at its natural size and collapses the mirror panel, the
                    // reverse of the push handler's swap.
                    showPdfPanel.Width = double.NaN;
                    showPdfPanel.Height = double.NaN;
                    showMiracastPanel.Width = 0;
                    showMiracastPanel.Height = 0;

                    MianQianDownWorker down = new MianQianDownWorker();
                    MyLog.Log($"查看签章材料-->DJBH{sDJBHParam}；FormID：{info.Formid}");
                    // DownloadFile takes the registration number and the row's Formid and returns
                    // the local path that ucDoc then opens.
                    string filePath = down.DownloadFile(sDJBHParam, info.Formid);
                    ucDoc.OpenWordFile(filePath);
                    returnChose(index);
                }
                catch (Exception ex)
                {
                    MyLog.Log("显示签章材料异常:" + ex.Message);
                    _ = Task.Run(() => {
                        this.Dispatcher.BeginInvoke(new Action(() => {
                            MessageHelper.instanse.Show("异常", "显示签章材料异常：" + ex.Message, NotificationImage.Error);
                        }), null);
                    });
                }
                // Reached after a successful view and after a caught exception, so the guard is
                // cleared on both paths.
                isOp = false;
            }
        }
        private void returnChose(int index)
        {
            // ContainerFromIndex returns null when no row container exists for the index, as with
            // virtualized off-screen rows, and then nothing is selected.
            var list_row = (DataGridRow)list.ItemContainerGenerator.ContainerFromIndex(index);
            if (list_row != null)
            {
                list.UpdateLayout();
                list.ScrollIntoView(list.Items[index]);
                // After the layout update and scroll, the container is fetched again before it is
                // marked selected, rather than reusing the one looked up first.
                list_row = (DataGridRow)list.ItemContainerGenerator.ContainerFromIndex(index);
                list_row.IsSelected = true;
            }
        }
        /// <summary>
        /// 取回全部签章
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Btn_OutFetchAll_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The fetch flow runs on a pool thread like the push flow: blocking calls stay off
                // the UI thread and control updates go through the Dispatcher.
                _ = Task.Run(() => {
                    try
                    {
                    _ = Task.Run(() => {
                        PushTip.Dispatcher.BeginInvoke(new Action(() => {
                            _loading.Visibility = Visibility.Visible;
                        }), null);
                    });
                    _ = Task.Run(() => {
                        PushTip.Dispatcher.BeginInvoke(new Action(() => {
                            PushTip.Content = "开始取回签章";
                        }), null);
                    });

                    #region 检查并提示，是否所有PDF文件都已经进行了签章操作（其他材料也包含在内）

                    string strParams = $"djbh={sDJBHParam}&optype={"1"}";
                    // A failed GetPDFListSignZT call skips both the archive request and the batch
                    // fetch, but the list reload and business-info step below still run.
                    string requestUrl = znmqUIHelper.QZService + ApiUrl.GetPDFListSignZT + "?" + strParams;

                    string tempJson = HttpHelper.Get_String(requestUrl);
                    JObject jo = JsonConvert.DeserializeObject(tempJson) as JObject;
                    int i = (int)jo["success"];
                    if (!IsSuccess(i))
                    {
                        MyLog.Log("调用GetPDFListSignZT接口出错：" + jo["lasterror"].ToString());
                        _ = Task.Run(() => {
                            this.Dispatcher.BeginInvoke(new Action(() => {
                                MessageHelper.instanse.Show("异常", "前置服务GetPDFListSignZT异常:" + jo["lasterror"].ToString(), NotificationImage.Error);
                            }), null);
                        });
                    }
                    else
                    {
                        //jsonresult字段里的内容
                        JObject jresult = JsonConvert.DeserializeObject(jo["jsonresult"].ToString()) as JObject;
                        // jsonresult holds a nested JSON string; wcbs false only shows its ms text
                        // as a hint and does not stop the fetch.
                        bool wcbs = (bool)jresult["wcbs"];
                        if (!wcbs)
                        {
                            //未完成标识提示
                            _ = Task.Run(() => {
                                this.Dispatcher.BeginInvoke(new Action(() => {
                                    MessageHelper.instanse.Show("提示", jresult["ms"].ToString(), NotificationImage.Info);
                                }), null);
                            });
                        }
                        #endregion

                        #region 取回签章，文件进行归档；当前业务信息更新为已办结
                        //PDF文件进行存储
                        string strParams1 = $"djbh={sDJBHParam}";
                        string requestUrl1 = znmqUIHelper.QZService + ApiUrl.GetMQTraceFile + "?" + strParams1;

                        string tempJson1 = HttpHelper.Get_String(requestUrl1);
                        JObject jo1 = JsonConvert.DeserializeObject(tempJson1) as JObject;
                        int j1 = (int)jo1["success"];
                        // A GetMQTraceFile failure is reported but does not stop the batch fetch
                        // that follows.
                        if (!IsSuccess(j1))
                        {
                            MyLog.Log("调用“取回签章痕迹”接口出错：" + jo1["lasterror"].ToString());
                            _ = Task.Run(() => {
                                this.Dispatcher.BeginInvoke(new Action(() => {
                                    MessageHelper.instanse.Show("异常", "前置服务GetMQTraceFile异常:" + jo1["lasterror"].ToString(), NotificationImage.Error);
                                }), null);
                            });
                        }
                        //批量取回
                        if (dataTable != null && dataTable.Rows.Count > 0)
                        {
                            // Same concurrent pattern as the push: one FetchPrint task per row,
                            // then WaitAll blocks this thread until all are done.
                            List<Task<bool>> tasks1 = new List<Task<bool>>();
                            foreach (DataRow dr in dataTable.Rows)
                            {
                                tasks1.Add(FetchPrint(dr));
                            }
                            Task[] ts = tasks1.ToArray();
                            //阻塞异步线程
                            Task.WaitAll(ts);
                            //任务完成提示
                            _ = Task.Run(() => {
                                PushTip.Dispatcher.BeginInvoke(new Action(() => {
                                    PushTip.Content = "签章全部获取";
                                }), null);
                            });
                        }
                        #endregion

                    }
                    _ = Task.Run(() => {
                        PushTip.Dispatcher.BeginInvoke(new Action(() => {
                            // Reloads the grid on the UI thread so the ResultState values after
                            // the fetch are shown.
                            InitData(sDJBHParam);
                        }), null);
                    });
                    #region 名牌办结短信

                    _ = Task.Run(() => {
                        PushTip.Dispatcher.BeginInvoke(new Action(() => {
                            // This whole block, including the blocking business-info GET and the
                            // DataTable parse, runs on the UI thread; its return only leaves this
                            // queued action.
                            string strParams2 = $"djbh={sDJBHParam}";
                            string requestUrl2 = znmqUIHelper.WWDJXTUrl + ApiUrl.ZNMQIndexYwxx + "?" + strParams2;

                            ResponseResult dataResult = HttpHelper.Get(requestUrl2);
                            if (dataResult.State == 0)
                            {
                                MyLog.Log("WebAPI“业务信息”接口出错：" + dataResult.Message);
                                //在异步线程中调用UI控件线程,所以要加上Alert：
                                _ = Task.Run(() => {
                                    this.Dispatcher.BeginInvoke(new Action(() => {
                                        MessageHelper.instanse.Show("异常", "WebAPI“业务信息”异常：" + dataResult.Message, NotificationImage.Error);
                                    }), null);
                                });

                                return;
                            }
                            DataTable ywdt = JsonConvert.DeserializeObject(dataResult.Result, typeof(DataTable)) as DataTable;
                            // Hands the completion message from the first row to the host through
                            // sendMessage; an empty table, a missing message or an unset
                            // sendMessage sends nothing.
                            string wcbsms = ywdt != null && ywdt.Rows.Count > 0 ? ywdt.Rows[0]["WCBSMS"] as string : null;
                            if (wcbsms != null) sendMessage?.Invoke(wcbsms);
                        }), null);
                    });

                    #endregion
                    _ = Task.Run(() => {
                        PushTip.Dispatcher.BeginInvoke(new Action(() => {
                            // Queued separately, so the indicator may be hidden before or after
                            // the business-info action above has run.
                            _loading.Visibility = Visibility.Collapsed;
                        }), null);
                    });
                    }
                    catch (Exception ex)
                    {
                        // Unlike the push handler's catch, this one does not reload the list; it
                        // only logs, shows the error and hides the indicator.
                        MyLog.Log("取回签章材料异常:" + ex.GetBaseException().Message);
                        this.Dispatcher.BeginInvoke(new Action(() => {
                            MessageHelper.instanse.Show("异常", "取回签章材料异常：" + ex.GetBaseException().Message, NotificationImage.Error);
                            _loading.Visibility = Visibility.Collapsed;
                        }), null);
                    }
                });
            }
            catch (Exception ex)
            {
                // Only failures in starting the pool task reach this catch; errors inside it are
                // handled by the inner catch.
                MyLog.Log("取回签章材料异常:" + ex.Message);
                _ = Task.Run(() => {
                    this.Dispatcher.BeginInvoke(new Action(() => {
                        MessageHelper.instanse.Show("异常", "取回签章材料异常：" + ex.Message, NotificationImage.Error);
                    }), null);
                });
            }
        }
    }
}
