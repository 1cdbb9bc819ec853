/*
 * Drives a WPF panel for one registration number (djbh) and business id. InitData loads the
 * parties to question into wxdxCB, then InitInquiry fetches the question list, the child parties
 * and the saved answers and builds newGrid with one question cell plus a label cell and an answer
 * cell per party. The two buttons work on background tasks. Each first calls a print-check
 * endpoint whose first result character decides whether to go on, then starts the inquiry on, or
 * reads its result from, the device chosen by DeviceConfig.CardReader through MQHelper. Control
 * changes made from those tasks are posted to the UI thread with Dispatcher.BeginInvoke. Starting
 * an inquiry enables Btn_GetEnquiry, a successful grid build disables it, and a fetched result is
 * posted to the server before the grid is rebuilt.
 */
using VelsaTo.Pages.Project.ZenriTix.MianQian.Serivces;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Common.Services;
using VelsaTo.Common.Windows;
using VelsaTo.Notify;
using VelsaTo.Pages.Tools;
using Newtonsoft.Json;
using System;
using System.Data;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;

namespace VelsaTo.Pages.Project.ZenriTix.MianQian
{
    /// <summary>
    /// InquiryListUI.xaml 的交互逻辑
    /// </summary>
    public partial class InquiryListUI : UserControl
    {
        /// <summary>
        /// Registration number set by InitData; most requests here send it as djbh, and a fetched
        /// result is written under it.
        /// </summary>
        public string StrDJBH
        {
            get;
            set;
        }

        /// <summary>
        /// Business id set by InitData; it goes with the party lookup, the start request and the
        /// question and child-party lookups, but not with the print check.
        /// </summary>
        public string StrBUSINESS_ID
        {
            get;
            set;
        }

        /// <summary>
        /// 面签插件操作
        /// </summary>
        private readonly MQHelper mqHelper = new MQHelper();

        /// <summary>
        /// 初始化问询列表
        /// </summary>
        public InquiryListUI()
        {
            InitializeComponent();
        }

        /// <summary>
        /// 初始化界面数据
        /// </summary>
        /// <param name="sBusiness_id">权证机构</param>
        /// <param name="sDJBH">登记编号</param>
        public void InitData(string sBusiness_id, string sDJBH)
        {
            try
            {
                // Both values are stored first so that later button clicks, reloads and answer
                // saves reuse them.
                StrDJBH = sDJBH;
                StrBUSINESS_ID = sBusiness_id;
                // Example: business id B and djbh D give
                // '<Origin><XX_GetWxdx>?business_id=B&djbh=D'; the values are appended as they
                // are, without escaping.
                string getXQDXURL = HttpHelper.Origin + ApiUrl.XX_GetWxdx + "?business_id=" + StrBUSINESS_ID + "&djbh=" + StrDJBH;
                DataTable WxdxDT = new DataTable();
                ResponseResult getXQDXRR = HttpHelper.Get(getXQDXURL);
                // A State of 0 marks a failed call here, as in every request of this class; this
                // failure is reported but loading still goes on to InitInquiry below.
                if (getXQDXRR.State == 0)
                {
                    MyLog.Log("问询对象加载异常:" + getXQDXRR.Message);
                    MessageHelper.instanse.Show("异常", "问询对象加载异常:" + getXQDXRR.Message, NotificationImage.Error);
                }
                else
                {
                    WxdxDT = JsonConvert.DeserializeObject(getXQDXRR.Result, typeof(DataTable)) as DataTable;
                    // With no rows, or a result that does not parse to a table, the combo box
                    // keeps whatever it held before.
                    if (WxdxDT != null && WxdxDT.Rows.Count > 0)
                    {
                        // Each row shows its WTNR text while SelectedValue yields its WXDX, and
                        // index 0 makes the first party the one the grid is built for. If the
                        // control is already loaded, that selection also raises
                        // WxdxCB_SelectionChanged, which rebuilds the grid as well.
                        wxdxCB.ItemsSource = null;
                        wxdxCB.ItemsSource = WxdxDT.DefaultView;
                        wxdxCB.DisplayMemberPath = "WTNR";
                        wxdxCB.SelectedValuePath = "WXDX";
                        wxdxCB.SelectedIndex = 0;
                    }
                }

                // Runs even when the party lookup failed, so the grid is built from whatever
                // wxdxCB currently holds.
                InitInquiry(StrBUSINESS_ID, StrDJBH);
            }
            catch (Exception ex)
            {
                MyLog.Log("问询界面加载出错:" + ex.ToString());
                MessageHelper.instanse.Show("异常", "问询界面加载出错:" + ex.Message, NotificationImage.Error);
            }
        }

        /// <summary>
        /// 发起问询
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Btn_StartWX_Click(object sender, RoutedEventArgs e)
        {
            // The catch only sees exceptions raised while queuing the tasks; the queued work runs
            // later on pool threads and on the UI thread.
            try
            {
                // Shows the spinner through the dispatcher; the print check below runs on its own
                // pool task so the UI thread does not wait for it.
                Task.Run(() => 
                    { 
                        this.Dispatcher.BeginInvoke(new Action(() => 
                            { _loading.Visibility = Visibility.Visible; }), null); 
                    });
                Task.Run(delegate
                {
                    string printCheckURL = HttpHelper.Origin + ApiUrl.XX_ZNMQPrintCheck + "?djbh=" + StrDJBH;
                    // Declared here so the device call inside the UI-thread block can fill it by
                    // ref and the failure message can show it.
                    string strResresult = string.Empty;
                    ResponseResult printCheckRR = HttpHelper.Get(printCheckURL);
                    // Each early exit hides the spinner itself, since the last block that hides it
                    // is not queued after a return.
                    if (printCheckRR.State == 0)
                    {
                        Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            MyLog.Log("问询前检查异常：" + printCheckRR.Message);
                            MessageHelper.instanse.Show("异常", "问询前检查异常:" + printCheckRR.Message, NotificationImage.Error);
                            _loading.Visibility = Visibility.Collapsed;
                        }), null));
                        return;
                    }
                    // Only the first character of Result is checked: '0' or '1' stops here and
                    // shows the rest of the text, e.g. Result '1abc' shows 'abc'; any other first
                    // character lets the inquiry start.
                    string printCheckResult = printCheckRR.Result.Substring(0, 1);
                    if (printCheckResult == "0" || printCheckResult == "1")
                    {
                        Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            MyLog.Log("问询前检查提示：" + printCheckRR.Message);
                            MessageHelper.instanse.Show("提示", printCheckRR.Result.Substring(1), NotificationImage.Success);
                            _loading.Visibility = Visibility.Collapsed;
                        }), null));
                        return;
                    }
                    // This block runs on the UI thread because it reads wxdxCB.SelectedValue, so
                    // the start request and the device call also run on the UI thread.
                    Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        // Stops with a message if no party is selected; the block queued after this
                        // one still hides the spinner.
                        if (wxdxCB.SelectedValue == null)
                        {
                            MessageHelper.instanse.Show("异常", "未选择问询对象", NotificationImage.Error);
                            return;
                        }
                        string Wxdx = wxdxCB.SelectedValue.ToString();
                        // The selected WXDX value is sent as the xssx parameter, and the body
                        // returned on success is handed to the device call.
                        string startWXURL = HttpHelper.Origin + ApiUrl.XX_GetWxxx + "?djbh=" + StrDJBH + "&Business_id=" + StrBUSINESS_ID + "&xssx=" + Wxdx;
                        MyLog.Log("发起问询1：" + startWXURL);
                        ResponseResult startWXRR = HttpHelper.Get(startWXURL);
                        if (startWXRR.State == 0)
                        {
                            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                MyLog.Log("发起问询异常：" + startWXRR.Message);
                                MessageHelper.instanse.Show("异常", "发起问询异常：" + startWXRR.Message, NotificationImage.Error);
                            }), null));
                        }
                        else
                        {
                            bool bResult = false;
                            // The card reader type in DeviceConfig picks which MQHelper call
                            // starts the inquiry; strResresult is passed by ref for its message.
                            DeviceConfig dc = SettingsService.Instance.GetSetting<DeviceConfig>();
                            switch (dc.CardReader)
                            {
                                case CardReaderType.Ruantai_153:
                                    bResult = mqHelper.RTX_StartWx(startWXRR.Result.ToString(), ref strResresult);
                                    break;
                                case CardReaderType.Yunshitong_CMO:
                                    bResult = mqHelper.YST_StartWx(startWXRR.Result.ToString(), ref strResresult);
                                    if (bResult)
                                    {
                                        try
                                        {
                                            var mqXmlConfig = MySetting.Get(new CommonSetting(), string.Empty);
                                            string miracastUrl = "http://" + mqXmlConfig.XT_MQ_IP + ":8004/MQScreen/index?Width=1280&Height=800&r=11";
                                            Uri u = new Uri(miracastUrl);

                                            Task.Run(() =>
                                            {
                                                this.Dispatcher.BeginInvoke(new Action(() =>
                                                {
                                                    showMiracast.Navigate(u);
                                                    showMiracast.Visibility = Visibility.Visible;
                                                }), null);
                                            });
                                        }
                                        catch (Exception ex)
                                        {
                                            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                                            {
                                                MessageHelper.instanse.Show("异常", "云时通打开推流异常:" + ex.ToString(), NotificationImage.Error);
                                            }), null));
                                        }
                                    }
                                    break;
                                // For an unknown type bResult stays false, so the failure branch
                                // below also runs and shows strResresult, which is still empty.
                                default:
                                    Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        MessageHelper.instanse.Show("异常", "未知的面签设备类型【" + dc.CardReader + "】", NotificationImage.Error);
                                    }), null));
                                    break;
                            }
                            // Outcome messages are posted through their own tasks, so they may
                            // appear after the spinner has been hidden.
                            if (bResult)
                            {
                                Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    MessageHelper.instanse.Show("提示", "发起问询成功", NotificationImage.Success);
                                }), null));
                            }
                            else
                            {
                                Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    MessageHelper.instanse.Show("异常", strResresult, NotificationImage.Error);
                                }), null));
                            }
                        }
                    }), null));
                    // Queued after the UI-thread block above, this re-enables the result button
                    // and hides the spinner whether or not the inquiry started.
                    Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        Btn_GetEnquiry.IsEnabled = true;
                        _loading.Visibility = Visibility.Collapsed;
                    }), null));
                });
            }
            catch (Exception ex)
            {
                MyLog.Log("发起问询出错:" + ex.ToString());
                MessageHelper.instanse.Show("异常", "发起问询出错:" + ex.Message, NotificationImage.Error);
            }
        }

        /// <summary>
        /// 获取问询结果
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Btn_GetWXResult_Click(object sender, RoutedEventArgs e)
        {
            // Same spinner, print-check rule and exception scope as Btn_StartWX_Click: State 0 or
            // a first result character of '0' or '1' stops with a message and hides the spinner.
            try
            {
                Task.Run(() =>
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    { _loading.Visibility = Visibility.Visible; }), null));
                Task.Run(delegate
                {
                    string printCheckURL = HttpHelper.Origin + ApiUrl.XX_ZNMQPrintCheck + "?djbh=" + StrDJBH;
                    ResponseResult printCheckRR = HttpHelper.Get(printCheckURL);
                    if (printCheckRR.State == 0)
                    {
                        Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            MyLog.Log("获取问询结果前检查异常:" + printCheckRR.Message);
                            MessageHelper.instanse.Show("异常", "获取问询结果前检查异常:" + printCheckRR.Message, NotificationImage.Error);
                            _loading.Visibility = Visibility.Collapsed;
                        }), null));
                        return;
                    }
                    string printCheckResult = printCheckRR.Result.Substring(0, 1);
                    if (printCheckResult == "0" || printCheckResult == "1")
                    {
                        Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            MyLog.Log("获取问询结果前检查提示:" + printCheckRR.Message);
                            MessageHelper.instanse.Show("提示", "获取问询结果前检查提示:" + printCheckRR.Result.Substring(1), NotificationImage.Success);
                            _loading.Visibility = Visibility.Collapsed;

                        }), null));
                        return;
                    }

                    // Unlike the start path, the device call runs here on the pool thread, since
                    // it reads only StrDJBH and no controls.
                    string strResresult = string.Empty;
                    bool bResult = false;
                    DeviceConfig dc = SettingsService.Instance.GetSetting<DeviceConfig>();
                    switch (dc.CardReader)
                    {
                        case CardReaderType.Ruantai_153:
                            bResult = mqHelper.RTX_GetWxResult(ref strResresult);
                            break;
                        case CardReaderType.Yunshitong_CMO:
                            bResult = mqHelper.YST_GetWxResult(StrDJBH, ref strResresult);

                            // The screen view opened when the inquiry started is hidden as soon as
                            // the result is requested, even if fetching it fails.
                            Task.Run(() =>
                            {
                                this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    showMiracast.Visibility = Visibility.Collapsed;
                                }), null);
                            });

                            break;
                        default:
                            Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                MessageHelper.instanse.Show("异常", "未知的面签设备类型【" + dc.CardReader + "】", NotificationImage.Error);
                            }), null));
                            break;
                    }


                    if (bResult)
                    {
                        // The write is posted to the UI thread because it reads wxdxCB.Text; the
                        // POST sends djbh, the party text as wxdx and the device output as txjg.
                        string getWXResultURL = HttpHelper.Origin + ApiUrl.XX_WriteWxResult;
                        Task.Run(() =>
                        {
                            this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                ResponseResult getWXResultRR = HttpHelper.PostToApi(getWXResultURL, (object)new
                                {
                                    djbh = StrDJBH,
                                    wxdx = wxdxCB.Text,
                                    txjg = strResresult
                                });
                                if (getWXResultRR.State == 0)
                                {
                                    Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        MyLog.Log("写入问询结果异常:" + getWXResultRR.Message);
                                        MessageHelper.instanse.Show("异常", "写入问询结果异常:" + getWXResultRR.Message, NotificationImage.Error);
                                    }), null));
                                }
                                else
                                {
                                    // After a successful write the grid is rebuilt from the server
                                    // so the new answers show, and that rebuild disables
                                    // Btn_GetEnquiry again.
                                    Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        this.InitInquiry(this.StrBUSINESS_ID, this.StrDJBH);
                                        newGrid.Visibility = Visibility.Visible;
                                        MessageHelper.instanse.Show("提示", "获取问询结果成功", NotificationImage.Success);
                                    }), null));
                                }
                            }));
                        });

                    }
                    else
                    {
                        // The device's strResresult is appended directly after the fixed failure
                        // text.
                        MessageHelper.instanse.Show("异常", "获取问询结果失败" + strResresult, NotificationImage.Error);
                    }
                    // Queued whatever the outcome; the write posted above may still be pending
                    // when this hides the spinner.
                    Task.Run(() => this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        _loading.Visibility = Visibility.Collapsed;
                    }), null));
                });
            }
            catch (Exception ex)
            {
                MyLog.Log("获取问询结果出错:" + ex.ToString());
                MessageHelper.instanse.Show("异常", "获取问询结果出错：" + ex.Message, NotificationImage.Error);
            }
        }

        /// <summary>
        /// 加载问询信息
        /// </summary>
        /// <param name="sBusiness_id">权证机构</param>
        /// <param name="djbh">登记编号</param>
        private void InitInquiry(string sBusiness_id, string djbh)
        {
            try
            {
                // Three requests run in order (answers, question list, child parties); a failed
                // one is reported and returns before the grid is touched, so the grid keeps its
                // old content.
                DataTable WxxxDT = new DataTable();
                // Answers are looked up by the party's display text in wxdxCB.Text, while the two
                // requests below send SelectedValue.
                string getDJWXURL = HttpHelper.Origin + ApiUrl.XX_ZNMQWxxxWxhd + "?djbh=" + djbh + "&wxdx=" + wxdxCB.Text;
                ResponseResult getWxxxRR = HttpHelper.Get(getDJWXURL);
                if (getWxxxRR.State == 0)
                {
                    MyLog.Log("获取问询回答异常：" + getWxxxRR.Message);
                    MessageHelper.instanse.Show("异常", "获取问询回答异常：" + getWxxxRR.Message, NotificationImage.Error);
                    return;
                }
                WxxxDT = JsonConvert.DeserializeObject(getWxxxRR.Result, typeof(DataTable)) as DataTable;

                DataTable WxlbDT = new DataTable();
                // Empty or null answers leave WxxxDT null or without columns, and the lookup below
                // then finds no answers.
                string getWtlbURL = HttpHelper.Origin + ApiUrl.XX_GetWxlb + "?business_id=" + sBusiness_id + "&wxdx=" + wxdxCB.SelectedValue;
                var dataResult = HttpHelper.Get(getWtlbURL);
                if (dataResult.State == 0)
                {
                    MyLog.Log("获取问题列表异常：" + dataResult.Message);
                    MessageHelper.instanse.Show("异常", "获取问题列表异常：" + dataResult.Message, NotificationImage.Error);
                    return;
                }
                // Each question row is read for wtbh, wtnr and canmodify when its grid row is
                // built below.
                WxlbDT = JsonConvert.DeserializeObject(dataResult.Result, typeof(DataTable)) as DataTable;


                DataTable WxxqDT = new DataTable();
                string getWxdxURL = HttpHelper.Origin;
                getWxdxURL += ApiUrl.XX_GetChildWxdx;
                getWxdxURL += "?business_id=" + sBusiness_id + "&wxdx=" + wxdxCB.SelectedValue + "&djbh=" + djbh;
                ResponseResult getWxdxRR = HttpHelper.Get(getWxdxURL);
                if (getWxdxRR.State == 0)
                {
                    MyLog.Log("获取问询对象异常：" + getWxdxRR.Message);
                    MessageHelper.instanse.Show("异常", "获取问询对象异常：" + getWxdxRR.Message, NotificationImage.Error);
                    return;
                }
                WxxqDT = JsonConvert.DeserializeObject(getWxdxRR.Result, typeof(DataTable)) as DataTable;

                // Each child-party row adds its Wtnr text as one label-and-answer column pair;
                // with none, the grid has only the question column.
                System.Collections.Generic.List<string> selectedWXDXs = new System.Collections.Generic.List<string>();
                if (WxxqDT != null && WxxqDT.Rows.Count > 0)
                {
                    foreach (DataRow Wxxq in WxxqDT.Rows)
                    {
                        selectedWXDXs.Add(Wxxq["Wtnr"].ToString());
                    }
                }

                // The question column takes 5 star shares and each party adds a 1-share label and
                // a 2-share answer column; two parties give 5*,1*,2*,1*,2*, so the question column
                // gets 5/11 of the width.
                var columnDefinitions = new System.Collections.Generic.List<GridColumnInfoModel>
                {
                    new GridColumnInfoModel{Width=5,WidthType=GridUnitType.Star},
                };

                for (var cIndex = 0; cIndex < selectedWXDXs.Count; cIndex++)
                {
                    columnDefinitions.Add(new GridColumnInfoModel { Width = 1, WidthType = GridUnitType.Star });
                    columnDefinitions.Add(new GridColumnInfoModel { Width = 2, WidthType = GridUnitType.Star });
                }

                // One grid row per question, with the column layout built above.
                GridDiyUtil.InitRowColumn(this.newGrid, WxlbDT.Rows.Count, columnDefinitions);


                var gridValues = new System.Collections.Generic.List<GridDataModel>();
                for (var row = 0; row < WxlbDT.Rows.Count; row++)
                {
                    // With n parties there are 2n+1 cells per row: index 0 is the question, odd
                    // index 2k+1 is party k's label and even index 2k+2 its answer; e.g. column 3
                    // maps to floor(3/2)=1 and column 4 to floor(4/2)-1=1, both party 1.
                    for (var column = 0; column < selectedWXDXs.Count * 2 + 1; column++)
                    {
                        GridDataModel m = new GridDataModel { GridX = row, GridY = column };

                        //第1列显示问询类别
                        if (column == 0)
                        {
                            // Question cell text is the number, '、', then the text, e.g. wtbh 3
                            // and wtnr Q give '3、Q'.
                            m.ShowText = WxlbDT.Rows[row]["wtbh"].ToString() + "、" + WxlbDT.Rows[row]["wtnr"].ToString();
                            m.ShowType = ShowTypeEnum.None;
                        }
                        else
                        {
                            //偶数列显示文字
                            if (column % 2 != 0)
                            {
                                m.ShowText = selectedWXDXs[(int)Math.Floor(column / 2.0)] + "回答";

                                // Only questions with canmodify '1' get a clickable label; the
                                // others show plain text.
                                if (WxlbDT.Rows[row]["canmodify"].ToString().Equals("1"))
                                {
                                    m.ShowType = ShowTypeEnum.Link;
                                    // The handler uses the row and column passed in rather than
                                    // the loop counters, because a for loop's counter is shared by
                                    // all iterations and would hold its final value by the time
                                    // the link is clicked.
                                    m.ClickEvent = new Action<object, int, int>((obj, col, rows) =>
                                    {
                                        InquiryAnswerUI queryAnswerUI = new InquiryAnswerUI();
                                        //上面点击 收文机构回答  然后去掉(回答) 得到收文机构
                                        string sWXDX = (obj as Hyperlink).Tag.ToString().Replace("回答", "");
                                        //获取左侧问询大类，用于返回问题的title
                                        queryAnswerUI.lblQuestion.Text = WxlbDT.Rows[rows]["wtnr"].ToString();

                                        // The answer is read and saved while the dialog is
                                        // closing; a null RangeText leaves both the grid and the
                                        // server unchanged.
                                        queryAnswerUI.Closing += new System.ComponentModel.CancelEventHandler((sen, ee) =>
                                        {
                                            string txtcontent = queryAnswerUI.RangeText;
                                            if (txtcontent != null)
                                            {
                                                //更新当前页面右侧回答
                                                GridDiyUtil.UpdtaeShowText(this.newGrid, rows, col + 1, txtcontent);

                                                // The cell to the right of the label is updated
                                                // before the empty check, so clearing an answer
                                                // changes the display but sends nothing to the
                                                // server.
                                                string sWTBH = WxlbDT.Rows[rows]["wtbh"].ToString();
                                                string sWTDA = txtcontent;
                                                if (string.IsNullOrEmpty(sWTDA))
                                                {
                                                    return;
                                                }

                                                // The answer text is escaped before it goes into the URL,
                                                // so '&' or '=' in it stays part of the value.
                                                string param_str = System.String.Format("sDJBH={0}&sWTBH={1}&sWXDX={2}&sWTDA={3}", StrDJBH, sWTBH, sWXDX, Uri.EscapeDataString(sWTDA));
                                                // A failed save is reported, but the grid keeps the
                                                // new text.
                                                string url = HttpHelper.Origin + ApiUrl.XX_ZNMQWxjgbc + "?" + param_str;
                                                ResponseResult getWXResultRR = HttpHelper.Get(url);
                                                if (getWXResultRR.State == 0)
                                                {
                                                    MyLog.Log("问询结果保存异常：" + getWXResultRR.Message);
                                                    MessageHelper.instanse.Show("异常", "问询结果保存异常：" + getWXResultRR.Message, NotificationImage.Error);
                                                    return;
                                                }
                                            }
                                        });
                                        queryAnswerUI.Show();
                                    });
                                }
                                else
                                {
                                    m.ShowType = ShowTypeEnum.None;
                                }
                            }
                            else
                            {
                                string columnName = selectedWXDXs[(int)Math.Floor(column / 2.0) - 1];
                                string questCode = WxlbDT.Rows[row]["WTBH"].ToString();

                                DataRow[] resultDirs;
                                // The filter runs only when the answer table has both WTBH and
                                // WXDX columns; otherwise, or with no match, the answer cell stays
                                // without text. With several matches the first one is shown.
                                resultDirs = (WxxxDT != null && WxxxDT.Columns.Contains("WTBH") && WxxxDT.Columns.Contains("WXDX"))
                                    ? WxxxDT.Select("WTBH='" + questCode + "' and WXDX='" + columnName + "'")
                                    : new DataRow[0];
                                if (resultDirs.Length > 0)
                                {
                                    m.ShowText = resultDirs[0]["WTDA"].ToString();
                                    m.ShowType = ShowTypeEnum.None;
                                }
                            }
                        }
                        gridValues.Add(m);
                    }
                }

                // Cells are loaded only when at least one question row produced them; the border
                // is added either way.
                if (gridValues.Count > 0) GridDiyUtil.LoadData(this.newGrid, gridValues);
                //给表格设置边框
                GridDiyUtil.AddBorder(this.newGrid, 1);

                Btn_GetEnquiry.IsEnabled = false;
            }
            catch (Exception ex)
            {
                MyLog.Log("加载问题列表界面出错:" + ex.ToString());
                MessageHelper.instanse.Show("异常", "加载问题列表异常：" + ex.Message, NotificationImage.Error);
            }
        }

        private void WxdxCB_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            var cb = (ComboBox)sender;

            // Changes raised before the control is loaded, for example while InitData binds the
            // list, are ignored, and InitData builds the grid on its own.
            if (!cb.IsLoaded) return;
            var o = e.AddedItems;
            if (wxdxCB.ItemsSource != null)
            {
                // Sets Text from column index 1 of the newly added row, because InitInquiry reads
                // wxdxCB.Text for the answer lookup, then rebuilds the grid for the new party.
                wxdxCB.Text = Convert.ToString(((DataRowView)((object[])o)[0]).Row.ItemArray[1]);
                InitInquiry(StrBUSINESS_ID, StrDJBH);
            }
        }
    }
}
