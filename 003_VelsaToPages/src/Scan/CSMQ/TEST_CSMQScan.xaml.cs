/*
 * Test window for the CSMQ scan camera. Window_Loaded hosts the camera's AxEloamView and
 * initializes it, disabling the grid on failure. The buttons drive one shared ScanCamera_CSMQ, and
 * closing the window disposes it.
 */
using VelsaTo.Camera;
using VelsaTo.Common;
using VelsaTo.Notify;
using System;
using System.Windows;

namespace VelsaTo.Pages.Scan.CSMQ
{
    /// <summary>
    /// TEST_CSMQScan.xaml 的交互逻辑
    /// </summary>
    public partial class TEST_CSMQScan : Window
    {
        /// <summary>
        /// One camera object lives for the whole window, and every handler and the settings form
        /// share it.
        /// </summary>
        ScanCamera_CSMQ camera = new ScanCamera_CSMQ();
        bool isLoad = false;

        public TEST_CSMQScan()
        {
            InitializeComponent();

        }

        private void btnPower_Click(object sender, RoutedEventArgs e)
        {
            camera.Power();
        }

        private void btnReload_Click(object sender, RoutedEventArgs e)
        {
            camera.Restart(null);
        }

        private void btnSwitch_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The wait cursor and disabled button block repeated clicks while Switch runs, and
                // both are restored on success and in the catch.
                this.Cursor = System.Windows.Input.Cursors.Wait;
                btnSwitch.IsEnabled = false;

                camera.Switch();
                this.Cursor = System.Windows.Input.Cursors.Arrow;
                btnSwitch.IsEnabled = true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log("[错误]:切换良田摄像头异常", ex);

                this.Cursor = System.Windows.Input.Cursors.Arrow;
                btnSwitch.IsEnabled = true;
            }
        }

        private void btnSelected_Click(object sender, RoutedEventArgs e)
        {
            if (camera.IsConnected())
            {
                // Tag records the last state sent: "2" means true was applied, so this click sends
                // false and stores "1". A null Tag counts as not "2", so the first click sends
                // true.
                if (btnSelected.Tag?.ToString() == "2")
                {
                    camera.axEloamView.SetState(camera.CameraIndex, false);
                    btnSelected.Tag = "1";
                }
                else
                {
                    camera.axEloamView.SetState(camera.CameraIndex, true);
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
            // The form gets the camera's view so it can list resolutions, and ShowDialog blocks
            // until it closes.
            FormConfig_CSMQ form = new FormConfig_CSMQ(camera.axEloamView);
            form.ShowDialog();
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            if (isLoad) return;
            ((System.ComponentModel.ISupportInitialize)(camera.axEloamView)).BeginInit();
            // The view is assigned between BeginInit and EndInit so its initialization completes
            // once it is hosted.
            this.CameraHost.Child = camera.axEloamView;
            ((System.ComponentModel.ISupportInitialize)(camera.axEloamView)).EndInit();

            if (!camera.Init())
            {
                this.grid.IsEnabled = false;
            }
        }

        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            camera.Dispose();
        }
    }
}
