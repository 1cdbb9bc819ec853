/*
 * Lists the people registered under one application number in dataGrid1 and opens a per-person ID
 * comparison window. InitData must be called first. It stores the number in strDJBH, fetches the
 * person list as a DataTable through ZNMQUIHelper, and binds a new collection of UserInfoModel
 * rows to the grid. The details handler then copies the chosen row's fields, plus strDJBH and the
 * row's Sqrbh, into a new OneUserCertificationInfoUI window and shows it.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Notify;
using VelsaTo.Pages.Project.GalneBex.MianQian.Serivces;
using VelsaTo.Pages.Project.GalneBex.MianQian.Models;
using MahApps.Metro.Controls;
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace VelsaTo.Pages.Project.GalneBex.MianQian
{
    /// <summary>
    /// UserCertificationListUI.xaml 的交互逻辑
    /// </summary>
    public partial class UserCertificationListUI : UserControl
    {
        private ZNMQUIHelper znmqUIHelper = new ZNMQUIHelper();
        public string strDJBH { set; get; }
        public UserCertificationListUI()
        {
            InitializeComponent();
        }

        //根据传入的申请编号加载表格
        public void InitData(string sDJBH)
        {
            try
            {
                // The number is stored before the request, so btnDetails_Click passes it on even
                // when the load fails.
                strDJBH = sDJBH;
                ObservableCollection<UserInfoModel> lstUserModelFJ = new ObservableCollection<UserInfoModel>();

                //获取人员列表
                string strParam = string.Format("djbh={0}", sDJBH);
                // For sDJBH "A1" the address ends with the ApiUrl.ZNMQRyxxRylb route followed by
                // "?djbh=A1".
                string strURL = znmqUIHelper.WWDJXTUrl + ApiUrl.ZNMQRyxxRylb + "?" + strParam;
                var dtResult = znmqUIHelper.GetZNMQDTResult(strURL, "人员列表");
                // A failed call (null) or an empty table still reaches the binding below with an
                // empty collection, which clears any earlier rows.
                if (dtResult != null && dtResult.Rows.Count > 0)
                {
                    foreach (DataRow dr in dtResult.Rows)
                    {
                        // int.Parse throws on an empty or non-numeric SerialNumber. The catch then
                        // reports it, and the binding is skipped, so the grid keeps its previous
                        // rows.
                        lstUserModelFJ.Add(new UserInfoModel()
                        {
                            SerialNumber = int.Parse(dr["SerialNumber"].ToString()),
                            UserType = dr["UserType"].ToString(),
                            UserName = dr["UserName"].ToString(),
                            IDType = dr["IDType"].ToString(),
                            IDNumber = dr["IDNumber"].ToString(),
                            UserIDState = dr["UserIDState"].ToString(),
                            UserHTState = dr["UserHTState"].ToString(),
                            Sqrbh = dr["Sqrbh"].ToString()
                        });
                    }
                }
                this.dataGrid1.DataContext = lstUserModelFJ;
            }
            catch (Exception ex)
            {
                MyLog.Log("人员详情界面加载异常:" + ex.Message);
                MessageHelper.instanse.Show("异常", "人员详情界面加载异常：" + ex.Message, NotificationImage.Error);
            }
        }

        //查看个人人证比对
        private void btnDetails_Click(object sender, RoutedEventArgs e)
        {
            // The row is taken from the clicked button's DataContext, or else from the grid's
            // selected item.
            var oneUser = ((sender as FrameworkElement)?.DataContext as UserInfoModel) ?? (dataGrid1.SelectedItem as UserInfoModel);
            // Nothing opens when neither the button nor the grid selection yields a UserInfoModel.
            if (oneUser == null) return;
            OneUserCertificationInfoUI oneUserInfo = new OneUserCertificationInfoUI();
            oneUserInfo.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterOwner;
            oneUserInfo.Title = oneUser.UserName+"-人证比对";
            oneUserInfo.UserName.Text = oneUser.UserName;
            oneUserInfo.IDType.Text = oneUser.IDType;
            oneUserInfo.IDNumber.Text = oneUser.IDNumber;
            oneUserInfo.UserType.Text = oneUser.UserType;
            oneUserInfo.UserIDState.Text = oneUser.UserIDState;
            oneUserInfo.UserHTState.Text = oneUser.UserHTState;
            // strDJBH holds the number from the last InitData call and is null before any call.
            oneUserInfo.DJBH = this.strDJBH;
            oneUserInfo.SQRBH = oneUser.Sqrbh;

            oneUserInfo.BorderThickness = new Thickness(1);
            oneUserInfo.BorderBrush = null;
            oneUserInfo.ResizeMode = ResizeMode.NoResize;
            oneUserInfo.WindowStyle = WindowStyle.ToolWindow;
            oneUserInfo.SetResourceReference(MetroWindow.GlowBrushProperty, "MahApps.Brushes.Accent");
            // Show returns at once, so the list stays usable and several detail windows can be
            // open together.
            oneUserInfo.Show();
        }
    }
}
