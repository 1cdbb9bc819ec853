/*
 * A test window that puts the camera's view control inside a WPF host and wires each button to one
 * call on a single ScanCamera_Eloam instance. That instance is created with the window, attached
 * and initialised in Window_Loaded, used by the button handlers, and disposed when the window
 * closes.
 */
using System;
using System.Windows;
using System.Windows.Input;
using VelsaTo.Camera;
using VelsaTo.Common;
using eloamComLib;
using VelsaTo.Notify;

namespace VelsaTo.Pages.Scan.Eloam
{


    /// <summary>
    /// Test_EloamScan.xaml 的交互逻辑
    /// </summary>
    public partial class Test_EloamScan : Window
    {
        private ScanCamera_Eloam camera = new ScanCamera_Eloam();
        private bool isLoad = false;
        public Test_EloamScan()
        {
            InitializeComponent();
        }

        private void btnPower_Click(object sender, RoutedEventArgs e)
        {
            this.camera.Power();
        }

        private void btnReload_Click(object sender, RoutedEventArgs e)
        {
            this.camera.Restart(null);
        }

        private void btnSwitch_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The wait cursor and the disabled button cover the whole Switch call. The catch
                // repeats the restore so a failing Switch does not leave the button disabled or
                // the cursor busy.
                this.Cursor = Cursors.Wait;
                this.btnSwitch.IsEnabled = false;
                this.camera.Switch();
                this.Cursor = Cursors.Arrow;
                this.btnSwitch.IsEnabled = true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log("[错误]:切换良田摄像头异常", ex);
                this.Cursor = Cursors.Arrow;
                this.btnSwitch.IsEnabled = true;
            }
        }

        private void btnSelected_Click(object sender, RoutedEventArgs e)
        {
            // The Tag string holds the last state that was sent. "2" switches to state 1, and
            // anything else, including a null Tag on the first click, switches to state 2. Nothing
            // happens while the camera is not connected.
            if (camera.IsConnected())
            {
                if (btnSelected.Tag?.ToString() == "2")
                {
                    camera.eloamView.SetState(1);
                    btnSelected.Tag = "1";
                }
                else
                {
                    camera.eloamView.SetState(2);
                    btnSelected.Tag = "2";
                }
            }
        }

        private void btnProperty_Click(object sender, RoutedEventArgs e)
        {
            camera.ShowProperty();
        }

        private void btnSetting_Click(object sender, RoutedEventArgs e)
        {

            // An empty device array stops here with a message, so the config dialog is opened only
            // when at least one device is present.
            var device = (EloamDevice[])camera.GetVideoDevices();
            if (device.Length == 0)
            {
                MessageHelper.instanse.Info("提示","请先连接高拍仪设备！");
                return;
            }

            FormConfig_Eloam formConfig = new FormConfig_Eloam();
            formConfig.eloamDevice = device;
            formConfig.ShowDialog();
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            if (isLoad) return;
            // The view control is parented in the host between BeginInit and EndInit, and only
            // then get its background colour set and the camera initialised.
            this.camera.eloamView.BeginInit();
            this.CameraHost.Child = this.camera.eloamView;
            this.camera.eloamView.EndInit();
            this.camera.eloamView.SetBkColor(this.camera.RGB(244, 244, 244));
            this.camera.Init();
        }

        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            this.camera.Dispose();
        }
    }
}
