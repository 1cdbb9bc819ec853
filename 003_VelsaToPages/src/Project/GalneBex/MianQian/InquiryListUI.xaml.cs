/*
 * Builds the inquiry tab for one registration number. InitData fills the respondent combo box and
 * the prompt panel from web API calls, then InitInquiry lays out a grid with one row per question
 * and a label/answer column pair per respondent. Starting an inquiry posts the chosen respondent
 * type to the QZService endpoint and swaps the grid for a browser view; fetching results swaps
 * back and rebuilds the grid. Editable answer labels open InquiryAnswerUI, and text saved there is
 * written into the grid and posted to the server.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Common.Windows;
using VelsaTo.Notify;
using VelsaTo.Pages.Project.GalneBex.MianQian.Serivces;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using O2S.Components.PDFRender4NET;
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;

namespace VelsaTo.Pages.Project.GalneBex.MianQian
{
    /// <summary>
    /// InquiryListUI.xaml 的交互逻辑
    /// </summary>
    public partial class InquiryListUI : UserControl
    {
        private ZNMQUIHelper znmqUIHelper = new ZNMQUIHelper();
        /// <summary>
        /// Kept from InitData so the get-results button can rebuild the grid for the same business
        /// without being passed the id again.
        /// </summary>
        private string sBusiness_id1 = string.Empty;

        public InquiryListUI()
        {
            InitializeComponent();
        }
        /// <summary>
        /// 初始化数据
        /// </summary>
        /// <param name="sBusiness_id"></param>
        /// <param name="sDJBH"></param>
        public void InitData(string sBusiness_id, string sDJBH)
        {
            try
            {
                DJBH.Text = sDJBH;
                sBusiness_id1 = sBusiness_id;
                DataTable dt = new DataTable();//被询对象
                // String.Format with "{0}" returns its argument unchanged, so this is just
                // "business_id=" followed by the id.
                string paramList1 = String.Format("{0}", "business_id=" + sBusiness_id);
                String url1 = znmqUIHelper.WWDJXTUrl + ApiUrl.ZNMQWxxxWxdx+ "?" + paramList1;
                dt = znmqUIHelper.GetZNMQDTResult(url1, "问询对象");
                if (dt != null && dt.Rows.Count > 0)
                {
                    // Display and value paths both use WTNR, so the value later sent as rylx is
                    // the respondent text the user sees; the first item is preselected.
                    wxdxCB.ItemsSource = dt.DefaultView;
                    wxdxCB.DisplayMemberPath = "WTNR";
                    wxdxCB.SelectedValuePath = "WTNR";
                    wxdxCB.SelectedIndex = 0;
                }

                DataTable wxtsDT = new DataTable();//问询提示
                string paramList2 = String.Format("{0}", "djbh=" + sDJBH);
                String url2 = znmqUIHelper.WWDJXTUrl + ApiUrl.ZNMQWxxxWxts + "?" + paramList2;
                var wxtsResult = HttpHelper.Get(url2);
                // State 0 marks a failed call; the prompt panel is then hidden rather than left
                // blank, and the grid below still loads.
                if (wxtsResult.State == 0)
                {
                    MyLog.Log("WebAPI“问询提示”接口出错：" + wxtsResult.Message);
                    wxts.Visibility = Visibility.Collapsed;
                }
                else
                {
                    wxtsDT = JsonConvert.DeserializeObject(wxtsResult.Result, typeof(DataTable)) as DataTable;
                    if (wxtsDT != null && wxtsDT.Rows.Count > 0)
                    {
                        // Only the first row fills the prompt fields; any further rows are
                        // ignored.
                        bwxr.Text = wxtsDT.Rows[0]["被问询人"].ToString();
                        dyr.Text = wxtsDT.Rows[0]["抵押人"].ToString();
                        zwr.Text = wxtsDT.Rows[0]["债务人"].ToString();
                        dyqr.Text = wxtsDT.Rows[0]["抵押权人"].ToString();
                        zl.Text = wxtsDT.Rows[0]["坐落"].ToString();
                        zqse.Text = wxtsDT.Rows[0]["债权金额"].ToString();
                        zqksrq.Text = wxtsDT.Rows[0]["债务起始时间"].ToString();
                        zqjsrq.Text = wxtsDT.Rows[0]["债务结束时间"].ToString();
                    }
                    else
                    {
                        wxts.Visibility = Visibility.Collapsed;
                    }
                }

                // Runs whatever the prompt panel's outcome, but an exception anywhere above skips
                // it, so no grid is built.
                InitInquiry(sBusiness_id, sDJBH);
            }
            catch (Exception ex)
            {
                MyLog.Log("调用“问询对象”接口出错:" + ex.Message);
                MessageHelper.instanse.Show("异常", "问询界面加载异常：" + ex.Message, NotificationImage.ERROR);
            }
        }
        /// <summary>
        /// 发起问询按钮
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Button_StartEnquiry_Click(object sender, RoutedEventArgs e)
        {
            string url = string.Empty;

            try
            {
                string device = znmqUIHelper.Device;
                // With nothing selected SelectedValue is null, so the exception lands in the catch
                // below and nothing is sent.
                string rylx = wxdxCB.SelectedValue.ToString();
                string rymc = CurrentUserInfo.instance.AppUser.UserName.ToString();
                string paramList = String.Format("{0}", "djbh=" + DJBH.Text + "&rylx=" + rylx + "&rymc=" + rymc + "&device=" + device);
                url = znmqUIHelper.QZService + ApiUrl.ZNMQStartWX + "?" + paramList;
                ResponseResult result = znmqUIHelper.GetQZFW(url, "发起问询");
                // Without a result no message is shown, yet the view still switches to the browser
                // below.
                if (result != null)
                {
                    JObject json = JsonConvert.DeserializeObject(result.Result) as JObject;
                    MessageHelper.instanse.Show("提示", json["message"].ToString(), NotificationImage.INFO);
                }
                // The grid is hidden while the browser view is shown; Button_GetResult_Click
                // reverses both.
                Btn_Enquiry.Content = "重新问询";
                newGrid.Visibility = Visibility.Collapsed;

                //展示随动平板
                string paramList1 = "deviceId=" + znmqUIHelper.Device + "&r=" + new System.Random().Next().ToString();
                // The random r value makes each URL distinct, so every start navigates to a fresh
                // address rather than the one already loaded.
                string url1 = znmqUIHelper.MQService + ApiUrl.MQTPShow + "?" + paramList1;
                Uri uri = new Uri(url1);
                showMiracast.Navigate(uri);
                showMiracast.Visibility = Visibility.Visible;


            }
            catch (Exception ex)
            {
                MyLog.Log("调用“发起问询”接口出错:" + ex.Message);
                MessageHelper.instanse.Show("异常", "发起询问异常:" + ex.Message, NotificationImage.ERROR);
            }
        }
        /// <summary>
        /// 获取问询按钮
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Button_GetResult_Click(object sender, RoutedEventArgs e)
        {
            string url = string.Empty;
            try
            {
                string paramList = String.Format("{0}", "djbh=" + DJBH.Text);
                url = znmqUIHelper.QZService + ApiUrl.ZNMQGetWXResult + "?" + paramList;
                ResponseResult result = znmqUIHelper.GetQZFW(url, "获取问询结果");
                if (result != null)
                {
                    JObject json = JsonConvert.DeserializeObject(result.Result) as JObject;
                    MessageHelper.instanse.Show("提示", json["message"].ToString(), NotificationImage.INFO);
                }
                // The grid is rebuilt from the server before it is made visible again, so answers
                // gathered in the meantime appear.
                InitInquiry(sBusiness_id1, DJBH.Text);
                newGrid.Visibility = Visibility.Visible;
                showMiracast.Visibility = Visibility.Collapsed;
            }
            catch (Exception ex)
            {
                MyLog.Log("调用“获取问询结果”接口出错:" + ex.Message);
                MessageHelper.instanse.Show("异常", "获取问询结果异常：" + ex.Message, NotificationImage.ERROR);
            }
        }
        /// <summary>
        /// 加载问询列表
        /// </summary>
        /// <param name="sBusiness_id"></param>
        /// <param name="djbh"></param>
        private void InitInquiry(string sBusiness_id, string djbh)
        {
            try
            {
                string paramList = String.Format("{0}", "djbh=" + djbh);
                String url = znmqUIHelper.WWDJXTUrl + ApiUrl.ZNMQWxxxWxhd + "?" + paramList;
                DataTable dt = znmqUIHelper.GetZNMQDTResult(url, "问询回答");
                // Without the answers table there is nothing to fill answer cells with, so the
                // existing grid is left as it was.
                if (dt == null)
                    return;

                /*问询列表*/
                DataTable WxlbDT = new DataTable();
                string paramList3 = String.Format("{0}", "business_id=" + sBusiness_id);
                String url3 = znmqUIHelper.WWDJXTUrl + ApiUrl.ZNMQWxxxWxlb + "?" + paramList3;
                var wxlbResult = HttpHelper.Get(url3);
                // A failed question-list call stops here with an error notice, since the grid's
                // rows come only from that list.
                if (wxlbResult.State == 0)
                {
                    MyLog.Log("调用“问询列表”接口出错：" + wxlbResult.Message);
                    MessageHelper.instanse.Show("异常", "调用“问询列表”接口异常：" + wxlbResult.Message + "或问询列表未配置", NotificationImage.ERROR);
                    return;
                }
                WxlbDT = JsonConvert.DeserializeObject(wxlbResult.Result, typeof(DataTable)) as DataTable;


                /*问询对象*/
                DataTable wxdxDT = new DataTable();
                string paramList2 = String.Format("{0}", "business_id=" + sBusiness_id);
                String url2 = znmqUIHelper.WWDJXTUrl + ApiUrl.ZNMQWxxxWxdx + "?" + paramList2;
                // The respondent list is fetched again rather than read from the combo box; its
                // order fixes the order of the column pairs.
                wxdxDT = znmqUIHelper.GetZNMQDTResult(url2, "问询对象");
                List<string> wxdxList = new List<string>();
                if (wxdxDT != null && wxdxDT.Rows.Count > 0)
                {
                    foreach (DataRow row in wxdxDT.Rows)
                    {
                        // DataTable falls back to a case-insensitive column match when no exact
                        // one exists, so "Wtnr" reads the same column bound as "WTNR" in InitData.
                        wxdxList.Add(row["Wtnr"].ToString());
                    }
                }

                // Column 0 (5*) holds the question; each respondent adds a 1* label column and a
                // 2* answer column. With two respondents the widths are 5*,1*,2*,1*,2*, five
                // columns in all.
                List<GridColumnInfoModel> cols = new List<GridColumnInfoModel>();
                cols.Add(new GridColumnInfoModel { Width = 5, WidthType = GridUnitType.Star });
                for (int i = 0; i < wxdxList.Count; i++)
                {
                    cols.Add(new GridColumnInfoModel { Width = 1, WidthType = GridUnitType.Star });
                    cols.Add(new GridColumnInfoModel { Width = 2, WidthType = GridUnitType.Star });
                }
                GridDiyUtil.InitRowColumn(newGrid, WxlbDT.Rows.Count, cols);
                List<GridDataModel> data = new List<GridDataModel>();
                for (int gridx = 0; gridx < WxlbDT.Rows.Count; gridx++)
                {
                    // gridy runs from 0 to 2n inclusive, matching the 2n+1 columns laid out above.
                    for (int gridy = 0; gridy <= wxdxList.Count * 2; gridy++)
                    {
                        GridDataModel model = new GridDataModel { GridX = gridx, GridY = gridy };
                        if (gridy == 0)
                        {
                            model.ShowText = WxlbDT.Rows[gridx]["wtnr"].ToString();
                            model.ShowType = ShowTypeEnum.TEXT_INFO;
                        }
                        else
                        {
                            // Odd columns are labels for respondent gridy/2 rounded down, even
                            // columns above 0 are answers for gridy/2 − 1: with two respondents,
                            // columns 1 and 2 belong to respondent 0, and columns 3 and 4 to
                            // respondent 1.
                            if (gridy % 2 != 0)
                            {
                                model.ShowText = wxdxList[(int)Math.Floor((double)gridy / 2)] + "回答";
                                //处理问询结果回答点击链接事件
                                if (WxlbDT.Rows[gridx]["canmodify"].ToString().Equals("1"))
                                {
                                    // Only rows whose canmodify is "1" get this clickable style
                                    // and handler; other labels stay plain text.
                                    model.ShowType = ShowTypeEnum.COLOR_INFO;
                                    // row and col come from the clicked cell, not from the loop
                                    // variables, so the handler indexes WxlbDT by the row actually
                                    // clicked.
                                    model.ClickEvent = (obj, col, row) =>
                                    {
                                        InquiryAnswerUI inquiryAnswerUI = new InquiryAnswerUI();

                                        // The respondent name is taken from the link's Tag with
                                        // the "回答" suffix removed and is saved as sWXDX.
                                        string sWXDX = (obj as Hyperlink).Tag.ToString().Replace("回答", "");

                                        inquiryAnswerUI.lblQuestion.Text = WxlbDT.Rows[row]["wtnr"].ToString();


                                        // The window is shown without blocking, so all the work
                                        // happens when it closes; a null RangeText means it closed
                                        // without saving and nothing changes.
                                        inquiryAnswerUI.Closing += (sen, ee) =>
                                        {
                                            var rangeText = inquiryAnswerUI.RangeText;
                                            if (rangeText == null)
                                                return;
                                            else
                                            {
                                                // col + 1 is the answer cell beside the clicked
                                                // label. It is updated before the empty check, so an
                                                // empty save clears the cell on screen but posts
                                                // nothing.
                                                GridDiyUtil.UpdtaeShowText(newGrid, row, col + 1, rangeText);
                                                string wtbh = WxlbDT.Rows[row]["wtbh"].ToString();
                                                string wtda = rangeText;
                                                if (string.IsNullOrEmpty(wtda)) return;
                                                // The answer text is escaped before it goes into
                                                // the query string.
                                                string paramList5 = String.Format("{0}", "sDJBH=" + DJBH.Text + "&sWTBH=" + wtbh + "&sWXDX=" + sWXDX + "&sWTDA=" + Uri.EscapeDataString(wtda));
                                                String url5 = znmqUIHelper.WWDJXTUrl + ApiUrl.ZNMQWxjgbc + "?" + paramList5;
                                                znmqUIHelper.GetZNMQStringResult(url5, "问询结果保存");
                                            }
                                        };

                                        inquiryAnswerUI.Show();
                                    };
                                }
                                else
                                {
                                    model.ShowType = ShowTypeEnum.TEXT_INFO;
                                }
                            }
                            else
                            {
                                // An even column pairs with the label at gridy − 1, hence the − 1
                                // on the index: column 4 reads respondent 1.
                                string wxdx = wxdxList[(int)Math.Floor((double)gridy / 2) - 1];
                                string wtbh = WxlbDT.Rows[gridx]["WTBH"].ToString();
                                // Single quotes are doubled so a number or name containing an
                                // apostrophe keeps the filter expression valid; an answers table
                                // without WTBH and WXDX columns yields no match.
                                DataRow[] rows = (dt.Columns.Contains("WTBH") && dt.Columns.Contains("WXDX"))
                                    ? dt.Select("WTBH='" + wtbh.Replace("'", "''") + "' and WXDX='" + wxdx.Replace("'", "''") + "'")
                                    : new DataRow[0];
                                // With no stored answer the cell keeps its grid position but
                                // carries no text or show type.
                                if (rows.Length != 0)
                                {
                                    model.ShowText = rows[0]["WTDA"].ToString();
                                    model.ShowType = ShowTypeEnum.TEXT_INFO;
                                }
                            }
                        }

                        data.Add(model);
                    }
                }
                // LoadData is skipped when no cells were built, while borders are still drawn on
                // the laid-out grid.
                if (data.Count > 0)
                    GridDiyUtil.LoadData(newGrid, data);
                GridDiyUtil.AddBorder(newGrid, 1d);
            }
            catch (Exception ex)
            {
                MyLog.Log("加载问题列表界面出错:" + ex.Message);
                MessageHelper.instanse.Show("异常", "加载问题列表异常：" + ex.Message, NotificationImage.ERROR);
            }
        }
    }
}
