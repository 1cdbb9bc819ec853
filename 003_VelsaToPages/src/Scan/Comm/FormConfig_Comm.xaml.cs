/*
 * Edits and saves the camera settings stored under the key in Name: which capture device is the
 * main camera and which is the secondary camera, the resolution index for each, and the rotation.
 * Whoever opens the window must set videoDevices first. Window_Loaded then reads the saved config
 * through MySetting, and BindData fills both camera lists. Selecting a camera creates a
 * VideoCaptureDevice for it and refills the matching resolution list, so BindData can choose a
 * resolution straight after choosing a camera. btnSave_Click copies every selection back into
 * config and writes it with MySetting.Save.
 */
using AForge.Video.DirectShow;
using VelsaTo.Camera;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Notify;
using System;
using System.Windows;
using System.Windows.Controls;

namespace VelsaTo.Pages.Scan.Comm
{
    /// <summary>
    /// FormConfig_Comm.xaml 的交互逻辑
    /// </summary>
    public partial class FormConfig_Comm : System.Windows.Window
    {
        /// <summary>
        /// Settings key passed to both MySetting.Get and MySetting.Save, so it must be assigned
        /// before the window loads.
        /// </summary>
        public string Name { get; set; } = "";
        public FormConfig_Comm()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Must be set before Loaded, because BindData and both selection handlers count and index
        /// into it.
        /// </summary>
        public FilterInfoCollection videoDevices;
        public VideoCaptureDevice videoDevice_M;
        /// <summary>
        /// Holds the capability list from the latest EnumeratedSupportedFrameSizes call, whichever
        /// combo box that call filled.
        /// </summary>
        VideoCapabilities[] videoCapabilities_M;
        public VideoCaptureDevice videoDevice_S;

        public CameraConfig_Comm config;

        private void BindData()
        {
            if (videoDevices.Count != 0)
            {
                foreach (FilterInfo videoDevice in videoDevices)
                {
                    cbxCamera.Items.Add(videoDevice.Name);
                    cbxCamera_S.Items.Add(videoDevice.Name);
                }

                // Setting SelectedIndex raises cbxCamera_SelectionChanged at once, which refills
                // cbxResolution, so the saved resolution index is checked against the new list. An
                // index past the end falls back to the last entry: a saved 5 with three sizes
                // gives 2.
                if (videoDevices.Count > config.CameraIndex[0])
                {
                    cbxCamera.SelectedIndex = config.CameraIndex[0];
                    if (cbxResolution.Items.Count > config.ResultionIndex[0])
                    {
                        cbxResolution.SelectedIndex = config.ResultionIndex[0];
                    } 
                    else
                    {
                        cbxResolution.SelectedIndex = cbxResolution.Items.Count - 1;
                    }
                }
                else
                {
                    // A saved device index past the list falls back to the first device, whose
                    // handler leaves its first resolution selected.
                    cbxCamera.SelectedIndex = 0;
                }

                if (videoDevices.Count > config.CameraIndex[1])
                {
                    cbxCamera_S.SelectedIndex = config.CameraIndex[1];
                    if (cbxResolution_S.Items.Count > config.ResultionIndex[1])
                    {
                        cbxResolution_S.SelectedIndex = config.ResultionIndex[1];
                    }
                    else
                    {
                        cbxResolution_S.SelectedIndex = cbxResolution_S.Items.Count - 1;
                    }
                }
                else
                {
                    cbxCamera_S.SelectedIndex = 0;
                }
            }
            else
            {
                // Only the secondary list gets this placeholder and nothing is selected, so a save
                // here stores -1 and "NULL" for both cameras.
                cbxCamera_S.Items.Add("未找到设备！");
            }


            // The rotation is shown from, and saved to, the main camera's slot, because the camera
            // pages look it up by device index; slot 0 is used when that index has no slot.
            cbxRotate.SelectedItem = config.CameraRotate[RotateSlot].ToString();
        }

        // The main camera's slot in CameraRotate, or slot 0 when that index has no slot.
        private int RotateSlot => cbxCamera.SelectedIndex > 0 && cbxCamera.SelectedIndex < config.CameraRotate.Length ? cbxCamera.SelectedIndex : 0;

        /// <summary>
        /// Index 0 of each config array is the main camera and index 1 is the secondary camera.
        /// </summary>
        private void btnSave_Click(object sender, RoutedEventArgs e)
        {
            //主摄
            config.CameraIndex[0] = cbxCamera.SelectedIndex;
            config.ResultionIndex[0] = cbxResolution.SelectedIndex;
            // "NULL" is stored as the name when no main camera is selected (index -1), for example
            // when there are no devices.
            config.Name[0] = cbxCamera.SelectedIndex == -1 ? "NULL" : videoDevices[cbxCamera.SelectedIndex].Name;

            //辅摄
            config.CameraIndex[1] = cbxCamera_S.SelectedIndex;
            config.ResultionIndex[1] = cbxResolution_S.SelectedIndex;
            config.Name[1] = cbxCamera_S.SelectedIndex == -1 ? "NULL" : videoDevices[cbxCamera_S.SelectedIndex].Name;

            //旋转
            config.CameraRotate[RotateSlot] = (摄像头旋转)Enum.Parse(typeof(摄像头旋转), cbxRotate.SelectedItem.ToString());

            // MySetting.Save reports its result as a bool, and the user gets either a warning or a
            // success notice, while the window stays open.
            if (!MySetting.Save(config, Name, "Camera"))
            {
                MessageHelper.instanse.Warning("提示", "保存失败!");
            }
            else
            {
                MessageHelper.instanse.Show("提示", "保存成功!", NotificationImage.Success);
            }
        }

        /// <summary>
        /// Index -1, raised when the list is cleared or empty, is ignored, so only a real device
        /// gets a new VideoCaptureDevice.
        /// </summary>
        private void cbxCamera_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
        {
            if (videoDevices.Count != 0 && cbxCamera.SelectedIndex != -1)
            {
                videoDevice_M = new VideoCaptureDevice(videoDevices[cbxCamera.SelectedIndex].MonikerString);
                EnumeratedSupportedFrameSizes(videoDevice_M, cbxResolution);
            }
        }
        /// <summary>
        /// 当前摄像头分辨率列表
        /// </summary>
        /// <param name="videoDevice"></param>
        private void EnumeratedSupportedFrameSizes(VideoCaptureDevice videoDevice, System.Windows.Controls.ComboBox cbx)
        {
            // Clearing first keeps entries from piling up across camera changes. If reading
            // VideoCapabilities throws, the method returns quietly with the list empty and nothing
            // selected.
            cbx.Items.Clear();
            try
            {
                videoCapabilities_M = videoDevice.VideoCapabilities;
                foreach (VideoCapabilities capabilty in videoCapabilities_M)
                {
                    cbx.Items.Add(string.Format("{0} x {1}", capabilty.FrameSize.Width, capabilty.FrameSize.Height));
                }
                // A device with no capabilities gets one "Not supported" entry, so index 0 is
                // selectable in either case.
                if (videoCapabilities_M.Length == 0)
                {
                    cbx.Items.Add("Not supported");
                }
                cbx.SelectedIndex = 0;
            }
            catch
            {
                return;
            }
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            // The config must be loaded before BindData, which reads its camera, resolution and
            // rotation arrays; a new CameraConfig_Comm is passed to MySetting.Get as the default.
            config = MySetting.Get<CameraConfig_Comm>(new CameraConfig_Comm(), Name, "Camera");
            BindData();
        }

        private void cbxCamera_S_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (videoDevices.Count != 0 && cbxCamera_S.SelectedIndex != -1)
            {
                videoDevice_S = new VideoCaptureDevice(videoDevices[cbxCamera_S.SelectedIndex].MonikerString);
                EnumeratedSupportedFrameSizes(videoDevice_S, cbxResolution_S);
            }
        }
    }
}
