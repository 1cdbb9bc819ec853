/*
 * Loads the people registered under one document number from an HTTP endpoint and lists them in a
 * data grid, with a button on each row that opens a comparison window for that person. InitData
 * stores the number, fetches and converts the rows, and replaces the grid's DataContext. Each
 * comparison window gets the same number and calls back through its ChangeTextEvent, which runs
 * InitData again so the list is reloaded.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models.MianQian;
using VelsaTo.Notify;
using MahApps.Metro.Controls;
using Newtonsoft.Json;
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Drawing;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace VelsaTo.Pages.Project.ObveBex.MianQian
{
    /// <summary>
    /// UserCertificationListUI.xaml 的交互逻辑
    /// </summary>
    public partial class UserCertificationListUI : UserControl
    {
        /// <summary>
        /// Kept so that the reload callback and every comparison window reuse the number given to
        /// the last InitData call.
        /// </summary>
        public string StrDJBH { get; set; }

        public UserCertificationListUI()
        {
            InitializeComponent();
        }

        public void InitData(string sDJBH)
        {
            try
            {
                this.StrDJBH = sDJBH;

                // A new collection is built on each call and then swapped in, so a reload never
                // merges with the rows already shown.
                ObservableCollection<UserInfoModel> ItemsSource = new ObservableCollection<UserInfoModel>();
                // Starts as an empty table, so a failed request leaves the grid showing no rows.
                DataTable ss = new DataTable();

                string exUrl = HttpHelper.Origin + ApiUrl.GetRylb + "?djbh=" + this.StrDJBH;
                ResponseResult exResult = HttpHelper.Get(exUrl);
                // A State of 0 counts as failure: it is logged and shown, and the method goes on
                // with the empty table.
                if (exResult.State == 0)
                {
                    MyLog.Log("获取人员信息异常:" + exResult.Message);
                    MessageHelper.instanse.Show("异常", "获取人员信息异常:" + exResult.Message, NotificationImage.Error);
                }
                else
                {
                    // The "as" cast gives null when the result is not a DataTable, and the check
                    // below covers that case.
                    ss = JsonConvert.DeserializeObject(exResult.Result, typeof(DataTable)) as DataTable;
                }

                if (ss != null && ss.Rows.Count > 0)
                {
                    foreach (DataRow row in ss.Rows)
                    {
                        ItemsSource.Add(new UserInfoModel
                        {
                            SerialNumber = int.Parse((row["SerialNumber"] ?? "0").ToString()),
                            UserType = (string)row["UserType"],
                            UserName = (string)row["UserName"],
                            IDType = (string)row["IDType"],
                            IDNumber = (string)row["IDNumber"],
                            UserIDState = (string)row["UserIDState"],
                            Sqrbh = (string)row["Sqrbh"]
                        });
                    }
                }

                // If anything above throws, this line is skipped and the grid keeps its earlier
                // rows.
                this.dataGrid.DataContext = ItemsSource;
            }
            catch (Exception ex)
            {
                MyLog.Log("人员详情界面加载异常:" + ex.ToString());
                MessageHelper.instanse.Show("异常", "人员详情界面加载异常：" + ex.Message, NotificationImage.Error);
            }
        }

        /// <summary>
        /// 功能设置关闭后回调
        /// </summary>
        private void FuncSettingClosed()
        {
            // Runs only through the ChangeTextEvent of a comparison window opened below.
            InitData(this.StrDJBH);
        }

        private void Btn_ShowDetails_Click(object sender, RoutedEventArgs e)
        {
            // The row is read from the clicked button's DataContext, so neither the selection nor
            // the sort order matters.
            UserInfoModel model = (sender as FrameworkElement)?.DataContext as UserInfoModel;
            if (model == null) return;

            // Opened with Show rather than ShowDialog, so several of these windows can be open at
            // once.
            OneUserCertificationInfoUI SettingUI = new OneUserCertificationInfoUI
            {
                WindowStartupLocation = WindowStartupLocation.CenterOwner,
                Title = model.UserName + "-人证比对"
            };

            SettingUI.UserName.Text = model.UserName;
            SettingUI.IDType.Text = model.IDType;
            SettingUI.IDNumber.Text = model.IDNumber;
            SettingUI.UserType.Text = model.UserType;
            SettingUI.UserIDState.Text = model.UserIDState;
            SettingUI.DJBH = this.StrDJBH;
            SettingUI.SQRBH = model.Sqrbh;

            SettingUI.BorderThickness = new Thickness(1);
            SettingUI.BorderBrush = null;
            SettingUI.ResizeMode = ResizeMode.NoResize;
            SettingUI.WindowStyle = WindowStyle.ToolWindow;
            // A resource reference, rather than a fixed brush, lets the glow follow later changes
            // to the accent resource.
            SettingUI.SetResourceReference(MetroWindow.GlowBrushProperty, "MahApps.Brushes.Accent");

            // Hooked up before Show, so every window opened here can trigger a reload of this
            // list.
            SettingUI.ChangeTextEvent += new OneUserCertificationInfoUI.ChangeTextHandler(FuncSettingClosed);
            SettingUI.Show();
        }
    }
}
