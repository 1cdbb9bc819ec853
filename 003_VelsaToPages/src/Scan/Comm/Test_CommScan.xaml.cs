/*
 * Previews a camera through ScanCamera_Comm, using the settings key "CameraConfig_CommScan". On
 * load it hosts the camera's control, lists the capture devices and restores the saved device and
 * resolution. The two combo box handlers form a chain: picking a device refills the resolutions,
 * and picking a resolution reopens the camera, except on the first, restoring pass. ResizeVideo
 * fits the hosted control inside border_camera in physical pixels and allows for a 90 or 270
 * degree rotation. For one named device model, TALNOTIX_ShowToDevice also routes the device and
 * streams frames to it on a timer while the camera is connected.
 */
using AForge.Video.DirectShow;
using VelsaTo.Camera;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Notify;
using VelsaTo.Server.Project.TALNOTIX;
using System;
using System.Drawing;
using System.Timers;
using System.Windows;

namespace VelsaTo.Pages.Scan.Comm
{
    /// <summary>
    /// Comm_(高/Y/自)拍仪
    /// </summary>
    public partial class Test_CommScan : Window
    {
        public Test_CommScan()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Created once by TALNOTIX_ShowToDevice and then reused; its ticks send preview frames to
        /// the device.
        /// </summary>
        private TimerTask timerTask;

        /// <summary>
        /// The argument is the same settings key that InitCamera, cbxCamera_SelectionChanged and
        /// the settings window use with MySetting.
        /// </summary>
        private ScanCamera_Comm camera = new ScanCamera_Comm("CameraConfig_CommScan");
        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            // The control must be hosted before InitCamera runs, because ResizeVideo sizes
            // CameraHost.Child.
            this.CameraHost.Child = camera.GetCameraControl();//控件添加进去
            InitCamera();
        }

        private void InitCamera()
        {
            camera.Init();
            string camName = "";
            var configCamera = MySetting.Get<CameraConfig_Comm>(new CameraConfig_Comm(), "CameraConfig_CommScan", "Camera");
            if (camera.GetVideoDevices().Count != 0)
            {
                foreach (FilterInfo videoDevice in camera.GetVideoDevices())
                {
                    cbxCamera.Items.Add(videoDevice.Name);
                    // The saved device is matched by name, not by index, so it is still found if
                    // the device order changes.
                    if (videoDevice.Name == configCamera.Name[0])
                    {
                        camName = configCamera.Name[0];
                    }
                }
            }
            else
            {
                cbxCamera.Items.Add("未找到设备！");
            }
            // Setting the selection raises cbxCamera_SelectionChanged, which starts the chain that
            // restores the saved resolution. With no name match, the first entry is used.
            if (!string.IsNullOrEmpty(camName))
            {
                cbxCamera.SelectedItem = camName;
            }
            else
            {
                cbxCamera.SelectedIndex = 0;
            }
            ResizeVideo();//根据摄像头的别一来调整高宽比例
        }

        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            camera.Dispose();
        }

        private void btnPower_Click(object sender, RoutedEventArgs e)
        {
            // TALNOTIX_ShowToDevice runs before camera.Power, so it sees camera.isConnected as it
            // was before this click. When connected, it stops the timer and calls Home; otherwise
            // it routes the device and starts streaming.
            ResizeVideo();
            TALNOTIX_ShowToDevice();
            camera.Power();
        }

        /// <summary>
        /// Stays true until the first usable resolution selection. That selection only records the
        /// saved index, without resizing or opening the camera.
        /// </summary>
        private bool isFirstResolutionSelected = true;

        /// <summary>
        /// 当前摄像头分辨率列表
        /// </summary>
        /// <param name="videoDevice"></param>
        private void EnumeratedSupportedFrameSizes(VideoCaptureDevice videoDevice)
        {
            // No item is selected here; the caller chooses the index afterwards. On failure the
            // error is shown and logged, and the list stays empty.
            cbxResolution.Items.Clear();
            try
            {
                VideoCapabilities[] videoCapabilities = videoDevice.VideoCapabilities;
                foreach (VideoCapabilities capabilty in videoCapabilities)
                {
                    cbxResolution.Items.Add(string.Format("{0} x {1}", capabilty.FrameSize.Width, capabilty.FrameSize.Height));
                }
                if (videoCapabilities.Length == 0)
                {
                    cbxResolution.Items.Add("Not supported");
                }
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("异常", "加载摄像头分辨率异常！");
                MyLog.Log(ex);
                return;
            }
        }

        private void cbxCamera_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            if (camera.GetVideoDevices().Count != 0)
            {
                // The current device is closed before a new VideoCaptureDevice replaces it.
                // CameraIndex follows the combo box position, and ResizeVideo uses it to read the
                // rotation.
                camera.Close();
                camera.SetVideoDevice(new VideoCaptureDevice(camera.GetVideoDevices()[cbxCamera.SelectedIndex].MonikerString));
                EnumeratedSupportedFrameSizes(camera.GetVideoDevice() as VideoCaptureDevice);
                camera.CameraIndex = cbxCamera.SelectedIndex;

                // The saved resolution index is applied only on the first pass, which raises
                // cbxResolution_SelectionChanged and clears the flag there. Later device changes
                // leave no resolution selected until the user picks one.
                if (isFirstResolutionSelected)
                {
                    var configCamera = MySetting.Get<CameraConfig_Comm>(new CameraConfig_Comm(), "CameraConfig_CommScan", "Camera");
                    cbxResolution.SelectedIndex = configCamera.ResultionIndex[0];
                }
            }
        }

        private void cbxResolution_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            // Returns when the camera reports no capabilities or when nothing is selected, which
            // covers the -1 raised by Items.Clear.
            if (camera.videoCapabilities == null || camera.videoCapabilities.Length == 0 || cbxResolution.SelectedIndex == -1)
            {
                return;
            }
            // The camera is closed and the new index stored every time. On the restoring pass the
            // camera stays closed; later passes resize, notify the device and reopen it.
            camera.Close();
            camera.ResultionIndex = cbxResolution.SelectedIndex;
            if (isFirstResolutionSelected)
            {
                isFirstResolutionSelected = false;
            }
            else
            {
                ResizeVideo();
                TALNOTIX_ShowToDevice(true);
                camera.Open();
            }
        }

        private void ResizeVideo()
        {
            try
            {
                if (camera.GetVideoDevice() == null)
                {
                    return;
                }

                // Uses the stored resolution index. If that index is out of range, the exception
                // goes to the catch below.
                VideoCapabilities temp = (camera.GetVideoDevice() as VideoCaptureDevice).VideoCapabilities[(camera.ResultionIndex)];

                //得到设备的Dpi
                Graphics currentGraphics = Graphics.FromHwnd(CameraHost.Handle);

                // Converts device-independent units to physical pixels: at 144 dpi the factor is
                // 1.5, so a 600-unit-wide border is 900 pixels.
                double dpiTemp = currentGraphics.DpiX / 96f;

                //画面是否旋转了90或270度
                //CameraRotate 顺时针
                if (camera.config.CameraRotate[camera.CameraIndex] == 摄像头旋转._90度 || camera.config.CameraRotate[camera.CameraIndex] == 摄像头旋转._270)
                {
                    int bakValue = 0;
                    int bakValue2 = 0;
                    double transWide = 1;

                    bakValue = (int)(border_camera.ActualWidth * dpiTemp);
                    // For 90 or 270 degrees the frame's width and height are swapped: the frame
                    // height is fitted to the border width. Example: a 1920x1080 frame in a
                    // 1000-pixel-wide border gives a scale of about 0.926 and a height of 1777.
                    transWide = bakValue / (double)temp.FrameSize.Height;
                    bakValue2 = (int)(temp.FrameSize.Width * transWide);

                    if (bakValue2 > border_camera.ActualHeight * dpiTemp)
                    {
                        bakValue2 = (int)(border_camera.ActualHeight * dpiTemp);
                        transWide = bakValue2 / (double)temp.FrameSize.Width;
                        bakValue = (int)(temp.FrameSize.Height * transWide);
                    }

                    this.CameraHost.Child.Width = bakValue;
                    this.CameraHost.Child.Height = bakValue2;
                }
                else
                {
                    int bakValue = 0;
                    int bakValue2 = 0;
                    double transWide = 1;

                    //border_camera是wpf控件的概念，使用物理大小求。
                    bakValue = (int)(border_camera.ActualWidth * dpiTemp);
                    // Fits the frame to the border width first, then to the border height if the
                    // height overflows. At 96 dpi, a 1280x960 frame in an 800x450 border first
                    // gives 800x600. Since 600 exceeds 450, the scale becomes 0.46875 and the size
                    // 600x450.
                    transWide = bakValue / (double)temp.FrameSize.Width;
                    bakValue2 = (int)(temp.FrameSize.Height * transWide);

                    if (bakValue2 > border_camera.ActualHeight * dpiTemp)
                    {
                        bakValue2 = (int)(border_camera.ActualHeight * dpiTemp);
                        transWide = bakValue2 / (double)temp.FrameSize.Height;
                        bakValue = (int)(temp.FrameSize.Width * transWide);
                    }

                    this.CameraHost.Child.Width = bakValue;
                    this.CameraHost.Child.Height = bakValue2;
                }
            }
            catch (Exception)
            {
                // Any failure, such as a resolution index outside the capability array, resets the
                // index to 0 and leaves the size unchanged.
                camera.ResultionIndex = 0;
            }
        }



        private void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            // The settings window indexes into a device list, so it is not opened when there are
            // no devices.
            if (camera.GetVideoDevices().Count == 0)
            {
                MessageHelper.instanse.Info("提示", "请先连接高拍仪设备！");
                return;
            }
            FormConfig_Comm frm = new FormConfig_Comm() { Name = "CameraConfig_CommScan" };
            frm.videoDevices = camera.GetVideoDevices();
            // The settings window saves its own changes; this window reads nothing back after
            // ShowDialog returns.
            frm.ShowDialog();
        }

        #region ixlato
        private void TALNOTIX_ShowToDevice(bool isToOpen = false)
        {
            MyLog.Log("ShowToDevice");
            //--暂不支持Y拍仪 
            string scancamera_ = this.cbxCamera.Text;
            // Only a camera whose list text matches this one model name, ignoring case, is
            // mirrored to the device; any other returns at once.
            if (scancamera_.ToUpperInvariant() != "TCF281-Col".ToUpperInvariant())
            {
                return;
            }

            //--关闭
            if (!isToOpen && camera.isConnected)
            {
                // With isToOpen false and the camera connected, the call acts as a switch-off:
                // streaming stops and the device is sent Home.
                timerTask?.Stop();
                TALNOTIXApiService.Home();//执行关闭动作
                return;
            }

            // Switches the device to its document camera route before streaming starts or resumes.
            TALNOTIXApiService.Route(TinyTerminalServiceApi.DataMode.RouteType.DocCamera);
            // A timer that already exists is reused (restarted if stopped) rather than replaced,
            // which avoids subscribing IsVisibleChanged again.
            if (timerTask != null)
            {
                if (timerTask.IsStop) timerTask.Start();
                return;
            }

            timerTask = new TimerTask();

            var window = GetWindow(this);
            // Subscribed only once, when the timer is first created. Hiding the window stops
            // streaming and sends the device Home; showing it does nothing.
            window.IsVisibleChanged += (se, e) =>
            {
                if ((bool)e.NewValue) { }
                else
                {
                    timerTask?.Stop();
                    TALNOTIXApiService.Home();//执行关闭动作
                }
            };

            // Starts ticking with an interval argument of 300. Each tick checks isConnected, then
            // queues the frame grab on the UI dispatcher, so GetPhoto and VideoShow run on the UI
            // thread rather than in the timer callback.
            timerTask.Start((obj, se) =>
            {
                //--有连接才播放
                if (camera.isConnected)
                {
                    Bitmap img = null;
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        img = camera.GetPhoto();
                        // A null frame is only logged, and that tick sends nothing.
                        if (img == null)
                        {
                            MyLog.Log("有赋值内容，但img是空的");
                        }
                        else
                        {
                            TALNOTIXApiService.VideoShow(img);
                        }
                    }));
                }
            }, 300);
        }

        private Window GetWindow(DependencyObject parent)
        {
            var win = Window.GetWindow(parent);
            // Walks up the logical Parent chain until Window.GetWindow finds a window. The cast
            // requires each parent on the way to be a FrameworkElement.
            return win == null ? GetWindow(((FrameworkElement)parent).Parent) : win;
        }
        #endregion

    }
}
