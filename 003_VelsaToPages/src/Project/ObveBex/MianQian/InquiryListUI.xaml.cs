/*
 * Shows the inquiry questions and answers for one record keyed by StrBUSINESS_ID and StrDJBH, and
 * drives the signing device that asks the questions and collects the answers. InitData must run
 * first: it stores both keys, fills wxdxCB with the inquiry objects and calls InitInquiry.
 * InitInquiry rebuilds newGrid from three GET requests and wires clickable label cells to
 * InquiryAnswerUI. The two button handlers share a pre-check request, then call the MQHelper
 * method that matches DeviceConfig.CardReader. Fetching results posts the device answer back to
 * the server and reloads the grid. Work runs on Task.Run, and every UI change is queued through
 * Dispatcher.BeginInvoke.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Common.Services;
using VelsaTo.Common.Windows;
using VelsaTo.Notify;
using VelsaTo.Pages.Project.ObveBex.MianQian.Serivces;
using VelsaTo.Pages.Tools;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;

namespace VelsaTo.Pages.Project.ObveBex.MianQian
{
    /// <summary>
    /// 问询列表
    /// </summary>
    public partial class InquiryListUI : UserControl
    {
        /// <summary>
        /// Keys of the current record, set by InitData and read by every request in this control,
        /// including the answer-save closures created in InitInquiry.
        /// </summary>
        public string StrDJBH { get; set; }
        public string StrBUSINESS_ID { get; set; }

        /// <summary>
        /// One helper instance, shared by the start and fetch handlers for both device types.
        /// </summary>
        private readonly MQHelper mqHelper = new MQHelper();


        public InquiryListUI()
        {
            InitializeComponent();
        }

        /// <summary>
        /// 问询界面初始化
        /// </summary>
        /// <param name="sBusiness_id"></param>
        /// <param name="sDJBH"></param>
        public void InitData(string sBusiness_id, string sDJBH)
        {
            try
            {
                // Both keys are stored before any request, so InitInquiry and the button handlers
                // all use the same record.
                StrDJBH = sDJBH;
                StrBUSINESS_ID = sBusiness_id;
                DataTable dtWxdx = new DataTable();
                string url = HttpHelper.Origin + ApiUrl.GetWxdx + "?business_id=" + StrBUSINESS_ID + "&djbh=" + StrDJBH;
                ResponseResult rrWxdx = HttpHelper.Get(url);
                if (rrWxdx.State == 0)
                {
                    MyLog.Log("问询对象加载异常:" + rrWxdx.Message);
                    MessageHelper.instanse.Show("异常", "问询对象加载异常:" + rrWxdx.Message, NotificationImage.Error);
                }
                else
                {
                    // The response body is a JSON array of rows. WTNR is shown and XSSX is the
                    // selected value, sent later as wxdx or xssx. WxdxCB_SelectionChanged reads
                    // the second column of each row.
                    dtWxdx = JsonConvert.DeserializeObject(rrWxdx.Result, typeof(DataTable)) as DataTable;

                    // With no rows, the combo box keeps whatever it held, but InitInquiry still
                    // runs below using the current, possibly empty, selection.
                    if (dtWxdx != null && dtWxdx.Rows.Count > 0)
                    {
                        // ItemsSource is cleared before rebinding. Setting SelectedIndex to 0
                        // selects the first object and raises SelectionChanged, and that handler
                        // returns early while the control is not yet loaded.
                        this.wxdxCB.ItemsSource = null;
                        wxdxCB.ItemsSource = dtWxdx.DefaultView;
                        wxdxCB.DisplayMemberPath = "WTNR";
                        wxdxCB.SelectedValuePath = "XSSX";
                        wxdxCB.SelectedIndex = 0;
                    }
                }
                //加载问询列表
                InitInquiry(StrBUSINESS_ID, StrDJBH);
            }
            catch (Exception e)
            {
                // Exceptions from the object request, deserialization or binding end up here.
                // InitInquiry has its own catch, so its failures are reported there instead.
                MyLog.Log("问询界面加载出错:" + e.ToString());
                MessageHelper.instanse.Show("异常", "问询界面加载出错:" + e.Message, NotificationImage.Error);
            }
        }

        /// <summary>
        /// 调用智能面签发起询问决定继续要点登记回答哪些询问对象
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Btn_StartWX_Click(object sender, RoutedEventArgs e)
        {
            // Only exceptions thrown while queuing the tasks reach this catch; exceptions inside
            // the task bodies or the dispatched actions do not.
            try
            {
                // Shows the loading overlay. Each branch below that ends the flow hides it again.
                Task.Run(() =>
                {
                    this.Dispatcher.BeginInvoke(new Action(() => { _loading.Visibility = Visibility.Visible; }));
                });
                //1、调用签字手签板界面 发起问询
                Task.Run(() =>
                {
                    //面签公共前置检查
                    string printCheckURL = HttpHelper.Origin + ApiUrl.ZNMQPrintCheck + "?djbh=" + StrDJBH;
                    // Pre-check for the record. State 0 means the request failed, and Message is
                    // shown. Otherwise the first character of Result decides whether to stop or go
                    // on.
                    ResponseResult printCheckRR = HttpHelper.Get(printCheckURL);
                    //面签检查不通过->异常回调
                    if (printCheckRR.State == 0)
                    {
                        Task.Run(() =>
                        {
                            this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                MyLog.Log("问询前检查异常：" + printCheckRR.Message);
                                MessageHelper.instanse.Show("异常", "问询前检查异常:" + printCheckRR.Message, NotificationImage.Error);
                                _loading.Visibility = Visibility.Hidden;
                            }));
                        });
                    }
                    else
                    {
                        //面签检查返回0在警告提示框 1报错在红色提示框
                        string type = printCheckRR.Result.Substring(0, 1);
                        // A leading "0" or "1" stops the flow and shows the rest of Result, so
                        // Result "1abc" shows "abc". Any other first character goes on to start
                        // the inquiry. Result needs at least one character for Substring(0, 1).
                        if (type == "0" || type == "1")
                        {
                            Task.Run(() =>
                            {
                                this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    MyLog.Log("问询前检查提示：" + printCheckRR.Message);
                                    MessageHelper.instanse.Show("提示", printCheckRR.Result.Substring(1), NotificationImage.Success);
                                    _loading.Visibility = Visibility.Hidden;
                                }));
                            });
                        }
                        else
                        {
                            string strResresult = string.Empty;
                            Task.Run(() =>
                            {
                                // This block is queued to the UI thread because it reads wxdxCB,
                                // so the GetWxxx request and the device call inside it also run on
                                // the UI thread. strResresult, declared outside the block,
                                // receives the device helper's message by ref.
                                this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    //调用问询类型为第二参数，wxdxCB当前选择的问询对象
                                    if (wxdxCB.SelectedValue == null)
                                    {
                                        // With no inquiry object selected, the block returns after
                                        // the message. The overlay is still hidden by the
                                        // separately queued action below.
                                        MessageHelper.instanse.Show("异常", "未选择问询对象", NotificationImage.Error);
                                        return;
                                    }
                                    // SelectedValue is the XSSX column of the chosen row, and it
                                    // is sent as xssx.
                                    string strWxlb = wxdxCB.SelectedValue.ToString();
                                    //获取问询信息
                                    string url2 = HttpHelper.Origin + ApiUrl.GetWxxx
                                                                    + "?djbh=" + StrDJBH
                                                                    + "&Business_id=" + StrBUSINESS_ID
                                                                    + "&xssx=" + strWxlb;
                                    ResponseResult getWXxxRR = HttpHelper.Get(url2);
                                    if (getWXxxRR.State == 0)
                                    {
                                        Task.Run(() =>
                                        {
                                            this.Dispatcher.BeginInvoke(new Action(() =>
                                            {
                                                MyLog.Log("发起问询异常：" + getWXxxRR.Message);
                                                MessageHelper.instanse.Show("异常", "发起问询异常：" + getWXxxRR.Message, NotificationImage.Error);
                                            }));
                                        });
                                    }
                                    else
                                    {
                                        JObject jobj = (JObject)JsonConvert.DeserializeObject(getWXxxRR.Result.ToString());
                                        // A missing key becomes an empty string, so the device
                                        // helper receives text for all four values.
                                        string strPeoplelx = (jobj["peoplelx"] ?? "").ToString();
                                        string strPeople = (jobj["people"] ?? "").ToString();
                                        string strYwlx = (jobj["ywlx"] ?? "").ToString();
                                        string strAnswer = (jobj["ANSWER"] ?? "").ToString();

                                        //发起问询
                                        bool reslut = false;
                                        var dc = SettingsService.Instance.GetSetting<DeviceConfig>();
                                        // CardReader picks the device: AC_MQ and YST_MQ each call
                                        // their own StartWx helper with the same arguments. Any
                                        // other value shows an error and leaves reslut false, so
                                        // the failure message below also appears, with
                                        // strResresult still empty.
                                        switch (dc.CardReader)
                                        {
                                            //传奇
                                            case CardReaderType.AC_MQ:
                                                reslut = mqHelper.AC_StartWx(strPeoplelx, StrDJBH, strPeople, strYwlx, strAnswer, ref strResresult);
                                                break;
                                            //云时通
                                            case CardReaderType.YST_MQ:
                                                reslut = mqHelper.YST_StartWx(strPeoplelx, StrDJBH, strPeople, strYwlx, strAnswer, ref strResresult);
                                                //发起问询后，mqdiv打开推流
                                                if (reslut)
                                                {
                                                    //localhost 替换为 配置的推流ip
                                                    try
                                                    {
                                                        // The screen view opens only after a successful
                                                        // YST_MQ start. Its URL uses XT_MQ_IP from
                                                        // CommonSetting with the fixed port 8004, and it is
                                                        // shown in showMiracast. An address that new Uri
                                                        // rejects throws, and the catch turns that into a
                                                        // message.
                                                        var webPort = 8004;
                                                        var commonSetting = MySetting.Get(new CommonSetting());
                                                        var strMiracastUrl = "http://" + commonSetting.XT_MQ_IP + ":" + webPort + "/MQScreen/index?Width=1280&Height=800&r=11";
                                                        Uri miracastResource = new Uri(strMiracastUrl);
                                                        Task.Run(() =>
                                                        {
                                                            this.Dispatcher.BeginInvoke(new Action(() =>
                                                            {
                                                                showMiracast.Navigate(miracastResource);
                                                                showMiracast.Visibility = Visibility.Visible;
                                                            }));
                                                        });

                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        Task.Run(() =>
                                                        {
                                                            this.Dispatcher.BeginInvoke(new Action(() =>
                                                            {
                                                                MessageHelper.instanse.Show("异常", "云时通打开推流异常:" + ex.ToString(), NotificationImage.Error);
                                                            }));
                                                        });
                                                    }
                                                }
                                                break;
                                            default:
                                                Task.Run(() =>
                                                {
                                                    this.Dispatcher.BeginInvoke(new Action(() =>
                                                    {
                                                        MessageHelper.instanse.Show("异常", "未知的面签设备类型【" + dc.CardReader.ToString() + "】", NotificationImage.Error);
                                                    }));
                                                });
                                                break;
                                        }

                                        // The outcome is reported through a queued message:
                                        // success text on true, and the helper's strResresult on
                                        // false.
                                        if (reslut)
                                        {
                                            Task.Run(() =>
                                            {
                                                this.Dispatcher.BeginInvoke(new Action(() =>
                                                {
                                                    MessageHelper.instanse.Show("提示", "发起问询成功", NotificationImage.Success);
                                                }));
                                            });
                                        }
                                        else
                                        {
                                            Task.Run(() =>
                                            {
                                                this.Dispatcher.BeginInvoke(new Action(() =>
                                                {
                                                    MessageHelper.instanse.Show("异常", strResresult, NotificationImage.Error);
                                                }));
                                            });
                                        }
                                    }
                                }));
                            });
                            // Re-enables Btn_GetEnquiry, which InitInquiry disables, and hides the
                            // overlay. It is queued by its own task, separately from the block
                            // above, so it runs whether or not the start succeeds.
                            Task.Run(() =>
                            {
                                this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    Btn_GetEnquiry.IsEnabled = true;
                                    _loading.Visibility = Visibility.Hidden;
                                }));
                            });
                        }
                    }
                });
            }
            catch (Exception ex)
            {
                MyLog.Log("发起问询出错:" + ex.ToString());
                MessageHelper.instanse.Show("异常", "发起问询出错:" + ex.Message, NotificationImage.Error);
            }
        }

        /// <summary>
        /// 调用智能面签获取回答问询结果
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Btn_GetWXResult_Click(object sender, RoutedEventArgs e)
        {
            // As in Btn_StartWX_Click, only exceptions raised while queuing the tasks reach this
            // catch.
            try
            {
                Task.Run(() =>
                {
                    this.Dispatcher.BeginInvoke(new Action(() => { _loading.Visibility = Visibility.Visible; }));
                });
                //1、获取智能面签回答结果
                Task.Run(() =>
                {
                    //面签公共前置检查
                    string printCheckURL = HttpHelper.Origin + ApiUrl.ZNMQPrintCheck + "?djbh=" + StrDJBH;
                    // Uses the same pre-check and the same "0"/"1" first-character rule as the
                    // start handler. A pass goes on to fetch the device result.
                    ResponseResult printCheckRR = HttpHelper.Get(printCheckURL);
                    //面签检查不通过->异常回调
                    if (printCheckRR.State == 0)
                    {
                        Task.Run(() =>
                        {
                            this.Dispatcher.BeginInvoke(new Action(() =>
                            {
                                MyLog.Log("获取问询结果前检查异常:" + printCheckRR.Message);
                                MessageHelper.instanse.Show("异常", "获取问询结果前检查异常:" + printCheckRR.Message, NotificationImage.Error);
                                _loading.Visibility = Visibility.Hidden;
                            }));
                        });
                    }
                    else
                    {
                        //面签检查返回0在警告提示框 1报错在红色提示框
                        string type = printCheckRR.Result.Substring(0, 1);
                        if (type == "0" || type == "1")
                        {
                            Task.Run(() =>
                            {
                                this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    MyLog.Log("获取问询结果前检查提示:" + printCheckRR.Message);
                                    MessageHelper.instanse.Show("提示", "获取问询结果前检查提示:" + printCheckRR.Result.Substring(1), NotificationImage.Success);
                                    _loading.Visibility = Visibility.Hidden;
                                }));
                            });
                        }
                        else
                        {
                            // Unlike the start handler, the device call here runs on the worker
                            // task, not the UI thread. strResresult receives the helper's output
                            // by ref: it is posted as ANSWERXML on success and appended to the
                            // failure message otherwise.
                            string strResresult = string.Empty;
                            bool bRes = false;
                            //获取问询结果
                            var dc = SettingsService.Instance.GetSetting<DeviceConfig>();
                            switch (dc.CardReader)
                            {
                                //传奇
                                case CardReaderType.AC_MQ:
                                    bRes = mqHelper.AC_GetWxResult(ref strResresult);
                                    break;
                                //云时通
                                case CardReaderType.YST_MQ:
                                    // For YST_MQ, the DJBH is passed to the helper, and the screen
                                    // view opened by the start handler is hidden whatever the
                                    // result.
                                    bRes = mqHelper.YST_GetWxResult(StrDJBH, ref strResresult);
                                    Task.Run(() =>
                                    {
                                        this.Dispatcher.BeginInvoke(new Action(() =>
                                        {
                                            showMiracast.Visibility = Visibility.Hidden;
                                        }));
                                    });
                                    break;
                                // An unknown device type shows an error and leaves bRes false, so
                                // the failure message below is shown too.
                                default:
                                    Task.Run(() =>
                                    {
                                        this.Dispatcher.BeginInvoke(new Action(() =>
                                        {
                                            MessageHelper.instanse.Show("异常", "未知的面签设备类型【" + dc.CardReader.ToString() + "】", NotificationImage.Error);
                                        }));
                                    });
                                    break;
                            }

                            if (bRes)
                            {
                                string getWXResultURL = HttpHelper.Origin + ApiUrl.WriteWxResult;
                                Task.Run(() =>
                                {
                                    this.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        //调用问询类型为第二参数，wxdxCB当前选择的问询对象
                                        string strWxlb = wxdxCB.Text;
                                        // This runs on the UI thread so wxdxCB can be read. Text
                                        // is the displayed object name, not the XSSX value, and it
                                        // is posted as WXDX together with DJBH and the device
                                        // output.
                                        ResponseResult getWXResultRR = HttpHelper.PostToApi(getWXResultURL, new { DJBH = StrDJBH, WXDX = strWxlb, ANSWERXML = strResresult });
                                        if (getWXResultRR.State == 0)
                                        {
                                            Task.Run(() =>
                                            {
                                                this.Dispatcher.BeginInvoke(new Action(() =>
                                                {
                                                    MyLog.Log("写入问询结果异常:" + getWXResultRR.Message);
                                                    MessageHelper.instanse.Show("异常", "写入问询结果异常:" + getWXResultRR.Message, NotificationImage.Error);
                                                }));
                                            });
                                        }
                                        else
                                        {
                                            // After the answer is stored, the grid is rebuilt from
                                            // the server so the new answers show, and newGrid is
                                            // made visible. InitInquiry also disables
                                            // Btn_GetEnquiry again.
                                            Task.Run(() =>
                                            {
                                                this.Dispatcher.BeginInvoke(new Action(() =>
                                                {
                                                    //问询回答结果重新加载
                                                    InitInquiry(StrBUSINESS_ID, StrDJBH);
                                                    newGrid.Visibility = Visibility.Visible;
                                                    MessageHelper.instanse.Show("提示", "获取问询结果成功", NotificationImage.Success);
                                                }));
                                            });
                                        }
                                    }));
                                });

                            }
                            else
                            {
                                Task.Run(() =>
                                {
                                    this.Dispatcher.BeginInvoke(new Action(() =>
                                    {
                                        MessageHelper.instanse.Show("异常", "获取问询结果失败" + strResresult, NotificationImage.Error);
                                    }));
                                });
                            }
                            // Hides the overlay for both outcomes. It is queued separately from
                            // the post above, not after it.
                            Task.Run(() =>
                            {
                                this.Dispatcher.BeginInvoke(new Action(() =>
                                {
                                    _loading.Visibility = Visibility.Hidden;
                                }));
                            });
                        }
                    }
                });
            }
            catch (Exception ex)
            {
                MyLog.Log("获取问询结果出错:" + ex.ToString());
                MessageHelper.instanse.Show("异常", "获取问询结果出错：" + ex.Message, NotificationImage.Error);
            }
        }

        /// <summary>
        /// 加载问询数据
        /// </summary>
        private void InitInquiry(string sBusiness_id, string djbh)
        {
            // Each of the three requests must succeed. On State 0 the method logs, shows the
            // message and returns before touching newGrid, so the previous grid stays in place.
            try
            {
                DataTable dtDAWX = new DataTable();
                //存档回答
                string Wxurl = HttpHelper.Origin + ApiUrl.ZNMQWxxxWxhd + "?djbh=" + djbh + "&wxdx=" + wxdxCB.Text;
                // This request sends wxdxCB.Text, the displayed name, while the two requests below
                // send wxdxCB.SelectedValue.
                ResponseResult rrDAWX = HttpHelper.Get(Wxurl);
                if (rrDAWX.State == 0)
                {
                    MyLog.Log("获取问询回答异常：" + rrDAWX.Message);
                    MessageHelper.instanse.Show("异常", "获取问询回答异常：" + rrDAWX.Message, NotificationImage.Error);
                    return;
                }
                // dtDAWX can be null here; the answer lookup below checks for that before
                // filtering.
                dtDAWX = JsonConvert.DeserializeObject(rrDAWX.Result, typeof(DataTable)) as DataTable;

                DataTable WxlbDT = new DataTable();
                //问询类别
                string geturlwxlb = HttpHelper.Origin + ApiUrl.GetWxlb + "?business_id=" + sBusiness_id + "&wxdx=" + wxdxCB.SelectedValue;
                ResponseResult dataResult = HttpHelper.Get(geturlwxlb);
                if (dataResult.State == 0)
                {
                    MyLog.Log("获取问题列表异常：" + dataResult.Message);
                    MessageHelper.instanse.Show("异常", "获取问题列表异常：" + dataResult.Message, NotificationImage.Error);
                    return;
                }
                // WxlbDT lists the questions. Each row is read for wtnr, WTBH and canmodify, and
                // the row count sets the number of grid rows.
                WxlbDT = JsonConvert.DeserializeObject(dataResult.Result, typeof(DataTable)) as DataTable;

                DataTable dt = new DataTable();
                //问询对象
                string Wxdxurl = HttpHelper.Origin + ApiUrl.GetChildWxdx + "?business_id=" + sBusiness_id + "&wxdx=" + wxdxCB.SelectedValue + "&djbh=" + djbh;
                ResponseResult rr = HttpHelper.Get(Wxdxurl);
                if (rr.State == 0)
                {
                    MyLog.Log("获取问询对象异常：" + rr.Message);
                    MessageHelper.instanse.Show("异常", "获取问询对象异常：" + rr.Message, NotificationImage.Error);
                    return;
                }
                dt = JsonConvert.DeserializeObject(rr.Result, typeof(DataTable)) as DataTable;

                // dt lists the child inquiry objects, and each Wtnr value becomes one column pair,
                // in row order. A null or empty table gives a grid with only the question column.
                List<string> wxdxlist = new List<string>();
                if (dt != null && dt.Rows.Count > 0)
                {
                    foreach (DataRow row in dt.Rows)
                    {
                        wxdxlist.Add(row["Wtnr"].ToString());
                    }
                }

                // Column layout: a 5* question column, then for each object a 1* label column and
                // a 2* answer column. With two objects the widths are 5,1,2,1,2, which gives 5
                // columns.
                List<GridColumnInfoModel> gcms = new List<GridColumnInfoModel>()
                {
                    new GridColumnInfoModel()
                    {
                        Width=5,
                        WidthType=GridUnitType.Star
                    }
                };
                //插入列（每个问询对象（wxdx）问询类型+回答）
                for (int i = 0; i < wxdxlist.Count; i++)
                {
                    gcms.Add(new GridColumnInfoModel()
                    {
                        Width = 1,
                        WidthType = GridUnitType.Star
                    });
                    gcms.Add(new GridColumnInfoModel()
                    {
                        Width = 2,
                        WidthType = GridUnitType.Star
                    });
                }
                // There is one grid row per question. The loop below fills each row with 2n+1
                // cells, one for each column in gcms.
                GridDiyUtil.InitRowColumn(newGrid, WxlbDT.Rows.Count, gcms);

                //回填问题列表
                List<GridDataModel> datamodel = new List<GridDataModel>();
                for (int i = 0; i < WxlbDT.Rows.Count; i++)
                {
                    // j indexes the columns: 0 is the question, odd j is an object's label cell,
                    // and even j above 0 is that object's answer cell. With two objects, j = 1 and
                    // 2 belong to object 0, and j = 3 and 4 to object 1.
                    for (int j = 0; j < wxdxlist.Count * 2 + 1; j++)
                    {
                        GridDataModel girdmodel = new GridDataModel();
                        girdmodel.GridX = i;
                        girdmodel.GridY = j;

                        if (j == 0)
                        {
                            girdmodel.ShowText = WxlbDT.Rows[i]["wtnr"].ToString();
                            girdmodel.ShowType = ShowTypeEnum.Text;
                        }
                        else
                        {
                            //插入回答行
                            if (j % 2 != 0)
                            {
                                // floor(j / 2) maps label columns to objects: j = 1 gives 0 and j
                                // = 3 gives 1. The text is the object name plus 回答, which the
                                // click handler strips again to recover the name.
                                girdmodel.ShowText = wxdxlist[(int)Math.Floor(j / 2d)] + "回答";

                                // Only questions whose canmodify is "1" get a clickable label; the
                                // others show plain text.
                                if (WxlbDT.Rows[i]["canmodify"].ToString().Equals("1"))
                                {
                                    girdmodel.ShowType = ShowTypeEnum.Link;
                                    // The handler treats obj as the clicked Hyperlink, whose Tag
                                    // holds the label text. It uses row to pick the question from
                                    // WxlbDT and col + 1 as the answer cell to the right of the
                                    // label.
                                    girdmodel.ClickEvent = (obj, col, row) =>
                                    {
                                        InquiryAnswerUI inquiryAnswer = new InquiryAnswerUI();
                                        string sWXDX = (obj as Hyperlink).Tag.ToString().Replace("回答", "");
                                        inquiryAnswer.lblQuestion.Text = WxlbDT.Rows[row]["wtnr"].ToString();
                                        // The answer is saved when the dialog closes. RangeText is
                                        // null unless Save was pressed, so closing any other way
                                        // changes nothing.
                                        inquiryAnswer.Closing += (sen, ee) =>
                                        {
                                            //弹窗关闭结果后保存实时保存回答
                                            string txtAnswer = inquiryAnswer.RangeText;
                                            if (txtAnswer != null)
                                            {
                                                // The grid cell is updated first, so an empty answer
                                                // clears the cell on screen, while the return below
                                                // skips saving it.
                                                GridDiyUtil.UpdtaeShowText(newGrid, row, col + 1, txtAnswer);

                                                string wtbh = WxlbDT.Rows[row]["wtbh"].ToString();
                                                string wtnr = txtAnswer;
                                                if (string.IsNullOrEmpty(wtnr))
                                                    return;
                                                //保存问询回答
                                                string questionAnswerStr = string.Format("sDJBH={0}&sWTBH={1}&sWXDX={2}&sWTDA={3}", StrDJBH,
                                                    wtbh, sWXDX, Uri.EscapeDataString(wtnr));
                                                // The answer is escaped with Uri.EscapeDataString so
                                                // that line breaks and & survive the query string. A
                                                // failed save is logged and shown, and the grid
                                                // keeps the new text.
                                                string url = HttpHelper.Origin + ApiUrl.ZNMQWxjgbc + "?" + questionAnswerStr;
                                                ResponseResult getResult = HttpHelper.Get(url);
                                                if (getResult.State == 0)
                                                {
                                                    MyLog.Log("问询结果保存异常：" + getResult.Message);
                                                    MessageHelper.instanse.Show("异常", "问询结果保存异常：" + getResult.Message, NotificationImage.Error);
                                                }
                                            }
                                        };
                                        // Show is non-modal, so the grid stays usable and several
                                        // answer dialogs can be open at once.
                                        inquiryAnswer.Show();
                                    };
                                }
                                else
                                {
                                    girdmodel.ShowType = ShowTypeEnum.Text;
                                }
                            }
                            else
                            {
                                // Answer columns map to objects by floor(j / 2) - 1: j = 2 gives 0
                                // and j = 4 gives 1.
                                string strLxMc = wxdxlist[(int)Math.Floor(j / 2d) - 1];
                                string strWTBH = WxlbDT.Rows[i]["WTBH"].ToString();
                                // The saved answer is looked up by WTBH and WXDX, with single
                                // quotes doubled so names containing ' do not break the Select
                                // filter. If dtDAWX is null, lacks either column, or has no match,
                                // the cell is added with no text or show type set.
                                DataRow[] Rows = (dtDAWX != null && dtDAWX.Columns.Contains("WTBH") && dtDAWX.Columns.Contains("WXDX"))
                                    ? dtDAWX.Select("WTBH='" + strWTBH.Replace("'", "''") + "' and WXDX='" + strLxMc.Replace("'", "''") + "'")
                                    : new DataRow[0];
                                if (Rows.Length > 0)
                                {
                                    girdmodel.ShowText = Rows[0]["WTDA"].ToString();
                                    girdmodel.ShowType = ShowTypeEnum.Text;
                                }
                            }
                        }

                        datamodel.Add(girdmodel);
                    }
                }

                // LoadData runs only when there is at least one cell; borders are added either
                // way.
                if (datamodel.Count > 0)
                    GridDiyUtil.LoadData(newGrid, datamodel);

                GridDiyUtil.AddBorder(newGrid);

                // Every completed rebuild disables Btn_GetEnquiry. The start handler re-enables it
                // after its pre-check passes.
                this.Btn_GetEnquiry.IsEnabled = false;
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
            // Skips selection changes raised before the control is loaded, such as SelectedIndex =
            // 0 in InitData when it runs earlier. InitData loads the grid itself in that case.
            if (!cb.IsLoaded)
                return;
            IList src = e.AddedItems; //被选中行的数据行
            if (this.wxdxCB.ItemsSource != null)
            {
                // Copies the second column of the newly selected row into wxdxCB.Text, which
                // InitInquiry sends when fetching saved answers. This expects at least one item in
                // AddedItems.
                wxdxCB.Text = Convert.ToString(((DataRowView)src[0]).Row.ItemArray[1]);
                //加载问询列表数据

                InitInquiry(StrBUSINESS_ID, StrDJBH);
            }
        }

    }
}
