/*
 * Fetches the people listed under a given sDJBH from an HTTP endpoint, shows them in a data grid,
 * and opens a per-person comparison window from each row. InitData stores the value in StrDJBH,
 * requests a JSON table, maps each row to a UserInfoModel and binds the result to the grid. The
 * details window raises ChangeTextEvent, which calls FuncSettingClosed to reload the list with the
 * stored StrDJBH, so InitData must run before any row button is clicked.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models.MianQian;
using VelsaTo.Notify;
using Newtonsoft.Json;
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace VelsaTo.Pages.Project.ZenriTix.MianQian
{
    /// <summary>
    /// UserCertificationListUI.xaml 的交互逻辑
    /// </summary>
    public partial class UserCertificationListUI : UserControl
    {
        /// <summary>
        /// Set by InitData, then reused for reloads and handed to each details window as DJBH.
        /// </summary>
        public string StrDJBH { get; set; }
        public UserCertificationListUI()
        {
            InitializeComponent();
        }

        /// <summary>
        /// 初始化当事人列表
        /// </summary>
        /// <param name="sDJBH"></param>
        public void InitData(string sDJBH)
        {
            try
            {
                StrDJBH = sDJBH;
                ObservableCollection<UserInfoModel> list = new ObservableCollection<UserInfoModel>();
                DataTable dt = new DataTable();
                string url = HttpHelper.Origin + ApiUrl.XX_GetRylb + "?djbh=" + sDJBH;
                ResponseResult response = HttpHelper.Get(url);
                // State 0 counts as failure: the error is logged and shown, dt stays the empty
                // table created above, and the grid is bound to an empty list.
                if (response.State == 0)
                {
                    MyLog.Log("获取人员信息异常:" + response.Message);
                    MessageHelper.instanse.Show("异常", "获取人员信息异常:" + response.Message, NotificationImage.Error);
                }
                else
                {
                    // If Result does not deserialize to a DataTable, the as cast yields null and
                    // the check below skips mapping.
                    dt = JsonConvert.DeserializeObject(response.Result, typeof(DataTable)) as DataTable;
                }
                if (dt != null && dt.Rows.Count > 0)
                {
                    foreach (DataRow item in dt.Rows)
                    {
                        // int.Parse throws on a missing or non-numeric SerialNumber, jumping to
                        // the catch before the grid is rebound, so earlier rows stay visible;
                        // DBNull or non-string text columns become empty strings through as and
                        // ??.
                        list.Add(new UserInfoModel()
                        {
                            SerialNumber = int.Parse(item["SerialNumber"].ToString()),
                            UserType = item["UserType"] as string ?? "",
                            UserName = item["UserName"] as string ?? "",
                            IDType = item["IDType"] as string ?? "",
                            IDNumber = item["IDNumber"] as string ?? "",
                            UserIDState = item["UserIDState"] as string ?? "",
                            Sqrbh=item["Sqrbh"] as string ?? "",
                        });
                    }
                }
                dataGrid.DataContext = list;
            }
            catch (Exception ex)
            {
                MyLog.Log("人员详情界面加载异常:" + ex.ToString());
                MessageHelper.instanse.Show("异常", "人员详情界面加载异常：" + ex.Message, NotificationImage.Error);
            }

        }
        /// <summary>
        /// Handler for the details window's ChangeTextEvent; reloads with the stored value so the
        /// grid shows changes made there.
        /// </summary>
        void FuncSettingClosed()
        {
            InitData(StrDJBH);
        }
        /// <summary>
        /// 显示单个人详情信息
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Btn_ShowDetails_Click(object sender, RoutedEventArgs e)
        {
            // The clicked button sits in a row, and that row's item is read from the button's
            // data context, so neither the selection nor the sort order matters.
            UserInfoModel model = (sender as FrameworkElement)?.DataContext as UserInfoModel;
            // Does nothing when the sender carries no UserInfoModel.
            if (model == null) return;

            OneUserCertificationInfoUI win = new OneUserCertificationInfoUI();
            win.WindowStartupLocation = WindowStartupLocation.CenterOwner;
            win.Title = model.UserName + "-人证比对";
            win.UserName.Text = model.UserName;
            win.IDType.Text = model.IDType;
            win.IDNumber.Text = model.IDNumber;
            win.UserType.Text = model.UserType;
            win.UserIDState.Text = model.UserIDState;
            win.DJBH = this.StrDJBH;
            win.SQRBH = model.Sqrbh;
            win.BorderThickness = new Thickness(1);
            win.BorderBrush = null;
            win.ResizeMode = ResizeMode.NoResize;
            win.WindowStyle = WindowStyle.ToolWindow;
            win.SetResourceReference(MahApps.Metro.Controls.MetroWindow.GlowBrushProperty, "MahApps.Brushes.Accent");
            // Show is modeless, so this list stays usable and refreshes each time the window
            // raises the event.
            win.ChangeTextEvent += new OneUserCertificationInfoUI.ChangeTextHandler(FuncSettingClosed);
            win.Show();
        }
    }
}
