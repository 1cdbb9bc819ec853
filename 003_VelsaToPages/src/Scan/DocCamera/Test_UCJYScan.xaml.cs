/*
 * Hosts a document-camera preview in a test window and routes button and combo-box actions to one
 * `ScanCamera_Doccamera` instance that the window creates and owns. On load, the camera's control
 * is placed into `CameraHost` once. The handlers then call power, reload and switch on the camera.
 * Changing the mode combo box writes the chosen size into `camera.config` and restarts the camera
 * with that config. Closing the window disposes the camera.
 */
using eloamComLib;
using VelsaTo.Camera;
using VelsaTo.Camera.Config;
using VelsaTo.Common;
using VelsaTo.Notify;
using System;
using System.Windows;
using System.Windows.Controls;
namespace VelsaTo.Pages.Scan.DocCamera
{
    /// <summary>
    /// Test_UCJYScan.xaml 的交互逻辑
    /// </summary>
    public partial class Test_UCJYScan : Window
    {
        /// <summary>
        /// Created when the window is built, shared by every handler, and disposed in
        /// `Window_Closing`.
        /// </summary>
        private ScanCamera_Doccamera camera = new ScanCamera_Doccamera();
        /// <summary>
        /// Stops a repeated Loaded event from attaching the control again; it is set only after the
        /// host has been filled without an exception.
        /// </summary>
        private bool isLoad = false;

        public Test_UCJYScan()
        {
            InitializeComponent();
            // The items hold the exact enum names, because the selection handler parses `Content`
            // back with `Enum.Parse`, so renaming the item text would make that parse throw.
            foreach (string size in Enum.GetNames(typeof(图片尺寸))) cbx_CameraMode.Items.Add(new ComboBoxItem { Content = size }); // 拍照模式：按名称切换
        }

        #region 按钮事件
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                if (isLoad) return;
                if (CameraHost.Child == null)
                    CameraHost.Child = camera.GetCameraControl();
                isLoad = true;
            }
            catch (Exception ex)
            {
                // A COM failure is reported as a missing driver, and any failure closes the
                // window, so no half-loaded preview stays open.
                if (ex is System.Runtime.InteropServices.COMException)
                {
                    MessageBox.Show("请安装捷宇驱动程序！" + ex.Message);
                }
                else
                {
                    MessageBox.Show(ex.Message);
                }
                this.Close();
            }
        }
        /// <summary>
        /// 开启摄像头
        /// </summary>
        private void btnPower_Click(object sender, RoutedEventArgs e)
        {
            camera.Power();
        }
        /// <summary>
        /// 重新加载摄像头
        /// </summary>
        private void btnReload_Click(object sender, RoutedEventArgs e)
        {
            camera.Restart(null);
        }
        /// <summary>
        /// 切换摄像头前后
        /// </summary>
        private void btnSwitch_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The wait cursor and the disabled button are reset both after success and in the
                // catch, so a failed switch leaves the button usable.
                this.Cursor = System.Windows.Input.Cursors.Wait;
                btnSwitch.IsEnabled = false;
                camera.Switch();
                this.Cursor = System.Windows.Input.Cursors.Arrow;
                btnSwitch.IsEnabled = true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log("[错误]:切换摄像头异常", ex);
                this.Cursor = System.Windows.Input.Cursors.Arrow;
                btnSwitch.IsEnabled = true;
            }
        }
        /// <summary>
        /// 设置摄像头参数
        /// </summary>
        private void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                FormConfig_DocCamera f = new FormConfig_DocCamera();
                f.ShowDialog();
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log("打开捷宇高拍仪属性设置异常", ex);
            }
        }
        private void cbx_CameraMode_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                // If no item is selected, the `as` cast yields null, and the resulting exception
                // is shown and logged by the catch below.
                camera.config.ImageSize = (图片尺寸)Enum.Parse(typeof(图片尺寸), (cbx_CameraMode.SelectedItem as ComboBoxItem).Content.ToString());
                // Passes the updated config, unlike the reload button, which passes null, so the
                // new image size is applied by the restart.
                camera.Restart(camera.config);
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log("[错误]:切换拍照模式异常（捷宇）", ex);
            }
        }

        #endregion

        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            camera.Dispose();
        }
    }
}
