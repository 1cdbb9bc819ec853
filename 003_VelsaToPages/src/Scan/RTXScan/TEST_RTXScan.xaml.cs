/*
 * A test window that lists camera resolutions in a combo box and, when the photo button is
 * clicked, asks the helper to start a scan with a fixed JSON material list, then reports the
 * outcome as a notification.
 */
using VelsaTo.Common;
using VelsaTo.Notify;
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

namespace VelsaTo.Pages.Scan.RTXScan {
    /// <summary>
    /// TEST_RTXScan.xaml 的交互逻辑
    /// </summary>
    public partial class TEST_RTXScan : Window {
        /// <summary>
        /// One helper instance is created with the window and used for every button click.
        /// </summary>
        private VelsaTo.Pages.Project.ZenriTix.MianQian.Serivces.MQHelper mqHelper = new Project.ZenriTix.MianQian.Serivces.MQHelper();
        bool isLoad = false;
        public TEST_RTXScan() {
            InitializeComponent();
            // Binding a dictionary makes each combo box item a key/value pair of index and
            // resolution text.
            Dictionary<int, string> xx = new Dictionary<int, string>();
            xx.Add(0, "1280 x 960");
            xx.Add(1, "2592 x 1944");
            xx.Add(2, "2048 x 1536");
            xx.Add(3, "1920 x 1080");
            xx.Add(4, "1600 x 1200");
            xx.Add(5, "1280 x 720");
            xx.Add(6, "1024 x 768");
            xx.Add(7, "800 x 600");
            xx.Add(8, "640 x 480");
            xx.Add(9, "320 x 240");
            ComboBox_FBL.ItemsSource = xx;
            // SelectedIndex counts bound items, not dictionary keys.
            ComboBox_FBL.SelectedIndex = 5;
        }
        private void BtnTakePhoto_Click(object sender, RoutedEventArgs e) {
            try {
                string mes = string.Empty;
                // 开启拍照
                var s1 = mqHelper.RTX_StartScan("{\"material\":[\" 测试高拍 \"]}", ref mes);
                // On false, mes holds the helper's error text, and returning skips the success
                // notice.
                if(s1 == false) {
                    MessageHelper.instanse.Show("异常", "拍照出现异常：" + mes, NotificationImage.Error);
                    return;
                } else {
                    MessageHelper.instanse.Show("提示", "发起扫描成功", NotificationImage.Success);
                }
            } catch(Exception ex) {
                // Exceptions are logged and shown here rather than left to reach the WPF
                // dispatcher.
                MyLog.Log("取回签章结果出错(睿拓信):" + ex.Message);
                MessageHelper.instanse.Show("提示", "拍照出错：" + ex.Message, NotificationImage.Error);
            }
        }
    }
}
