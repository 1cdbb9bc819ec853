/*
 * Fills two ID card panels and a live photo for the record identified by YW.Djbh, and uploads that
 * photo through YW. On load it hosts the camera control, builds the camera list from saved
 * settings, sets the photo path, and fetches saved card data and photo in the background. If no
 * saved photo is shown, it powers on the camera. Choosing a camera lists its frame sizes and
 * restores the saved resolution the first time. Later resolution changes reopen the camera. Taking
 * a photo writes the file and starts the upload, which checks its size and sends it as Base64 on a
 * worker task, then returns to the UI thread through the Dispatcher.
 */
using AForge.Video.DirectShow;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Notify;
using VelsaTo.Pages.Project.GardeRix;
using VelsaTo.Pages.Scan.Work;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using VelsaTo.Camera;
using Newtonsoft.Json;

namespace VelsaTo.Pages.Scan.Comm
{
    /// <summary>
    /// CommScan_Project_TALNOTIX_XXCJ.xaml 的交互逻辑
    /// </summary>
    public partial class CommScan_Project_TALNOTIX_XXCJ : UserControl
    {
        #region 变量
        /// <summary>
        /// Folder under the application base directory; UserControl_Loaded appends YW.Djbh and
        /// ".jpg" to it to form LivingImgPath.
        /// </summary>
        private string strTempFolder = AppDomain.CurrentDomain.BaseDirectory + @"temp/talnotix/xxcj/";//生成的图片临时目录

        public YwWork_Project_TALNOTIX YW;
        public ScanWork_Project work;
        private ScanCamera_Comm camera = new ScanCamera_Comm("");
        #endregion

        /// <summary>
        /// Stays empty until UserControl_Loaded sets it, so an upload before then fails the
        /// File.Exists check and only warns.
        /// </summary>
        private string LivingImgPath = "";
        /// <summary>
        /// True until the first valid resolution selection, which only stores the index; every
        /// later selection also resizes the view and reopens the camera.
        /// </summary>
        private bool isFirstResolutionSelected = true;

        public CommScan_Project_TALNOTIX_XXCJ()
        {
            InitializeComponent();
        }

        private void btnReadKey_1_Click(object sender, RoutedEventArgs e)
        {
            // Slot 1 fills the *_1 controls; a null result means failure, and the reason is read
            // from YW.LastError.
            SFZXX info = YW.GetIDCardInfo(1);
            if (info == null)
            {
                MessageHelper.instanse.Warning("失败", YW.LastError); return;
            }
            else
            {
                tb_Address_1.Text = info.dz;
                tb_Sex_1.Text = info.xb;
                tb_Nation_1.Text = info.mz;
                tb_Licensing_1.Text = info.fzjg;
                tb_IDNum_1.Text = info.sfzh;
                tb_Name_1.Text = info.mc;
                tb_Birth_1.Text = info.birth;
                img_1.Source = MyImage.GetBitmapImage(info.photopath);
            }
        }

        private void btnReadKey_2_Click(object sender, RoutedEventArgs e)
        {
            // Same as the first reader button, but slot 2 fills the *_2 controls.
            SFZXX info = YW.GetIDCardInfo(2);
            if (info == null)
            {
                MessageHelper.instanse.Warning("读取失败", YW.LastError); return;
            }
            else
            {
                tb_Address_2.Text = info.dz;
                tb_Sex_2.Text = info.xb;
                tb_Nation_2.Text = info.mz;
                tb_Licensing_2.Text = info.fzjg;
                tb_IDNum_2.Text = info.sfzh;
                tb_Name_2.Text = info.mc;
                tb_Birth_2.Text = info.birth;
                img_2.Source = MyImage.GetBitmapImage(info.photopath);
            }
        }

        private void btnTakePhoto_Click(object sender, RoutedEventArgs e)
        {
            if (!this.camera.isConnected)
            {
                MessageHelper.instanse.Info("提示", "请先打开摄像头再拍照！");
            }
            else
            {
                // Cleared first so that a failed shot leaves an empty preview rather than the
                // previous photo.
                this.pictureBox_view.Source = null;

                // Every shot writes to the same path and replaces the earlier photo for this Djbh.
                if (camera.TakePhoto(LivingImgPath))
                {
                    this.pictureBox_view.Source = MyImage.GetBitmapImage(this.LivingImgPath);

                    // A successful shot is uploaded at once; null arguments are fine because the
                    // upload handler does not read them.
                    btnUpload_Click(null, null);
                }
                else
                {
                    MessageHelper.instanse.Warning("提示", "拍摄失败！" + camera.LastError);
                }
            }
        }

        private void btnPower_Click(object sender, RoutedEventArgs e)
        {
            // Sizes the host control for the current resolution before the camera is toggled.
            ResizeVideo();
            this.camera.Power();
        }

        private void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            // With no video device the settings dialog is not opened.
            if (camera.GetVideoDevices().Count == 0)
            {
                MessageHelper.instanse.Info("提示", "请先连接高拍仪设备！"); return;
            }
            FormConfig_Comm formConfig_Comm = new FormConfig_Comm();
            formConfig_Comm.Name = "CameraConfig_Comm"; // 本页摄像头（配置名为空）读写的 Camera/CameraConfig_Comm.json
            formConfig_Comm.videoDevices = camera.GetVideoDevices();
            formConfig_Comm.ShowDialog();
        }

        private void btnDeleteImg_Click(object sender, RoutedEventArgs e)
        {

        }

        #region 上传图片
        private void btnUpload_Click(object sender, RoutedEventArgs e)
        {
            if (!File.Exists(LivingImgPath))
            {
                MessageHelper.instanse.Warning("提示", "请先拍摄照片再上传！");
                return;
            }

            var file = new FileInfo(this.LivingImgPath);
            // Size in KB, rounded up. For example, 102,400 bytes gives exactly 100 and passes,
            // while 102,500 bytes gives 100.1, rounds to 101, and is rejected.
            decimal size = Math.Ceiling(Convert.ToDecimal(file.Length) / 1024);
            if (size > 100)
            {
                MessageHelper.instanse.Warning("提示", "请重新调整分辨率拍摄，上传图片不能超过100KB!");
                return;
            }
            // The photo button is disabled during the upload and restored in the ContinueWith
            // below. Errors are caught inside the task, so that continuation always runs.
            btnTakePhoto.IsEnabled = false;
            btnTakePhoto.Content = "上传中...";
            Task.Factory.StartNew(() =>
            {
                try
                {
                    // Sends the whole file as Base64; a false result shows YW.LastError.
                    if (YW.Upload_LivingImage(MyImage.ByteToBase64(File.ReadAllBytes(this.LivingImgPath))))
                    {
                        this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            MessageHelper.instanse.Info("提示", "上传成功！");
                        }));
                    }
                    else
                    {
                        this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            MessageHelper.instanse.Warning("上传失败", "服务器错误：" + YW.LastError);
                        }));
                    }
                }
                catch (Exception ex)
                {
                    // Catching here keeps the task from faulting; the message is shown on the UI
                    // thread and the exception is logged.
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        MessageHelper.instanse.Warning("异常", ex.Message);
                    }));
                    MyLog.Log(ex);
                }
            }).ContinueWith((m) =>
            {
                // The continuation runs off the UI thread, so the button is reset through its
                // Dispatcher.
                btnTakePhoto.Dispatcher.BeginInvoke(new Action(() =>
                {
                    btnTakePhoto.IsEnabled = true;
                    btnTakePhoto.Content = "拍照";
                }));
            });
        }
        #endregion

        #region 切换摄像头事件
        private void cbxCamera_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Returns when there are no devices, so selecting the "not found" placeholder does
            // nothing.
            if (camera.GetVideoDevices().Count == 0) return;
            // The current device is closed before a new one is set.
            camera.Close();
            // SelectedIndex indexes the device list directly; InitCamera adds the combo items in
            // the same order as that list.
            camera.SetVideoDevice(new VideoCaptureDevice(camera.GetVideoDevices()[cbxCamera.SelectedIndex].MonikerString));
            // This refills cbxResolution. Clearing it can raise its SelectionChanged with index
            // -1, which that handler's guard ignores.
            EnumeratedSupportedFrameSizes(camera.GetVideoDevice());
            camera.CameraIndex = cbxCamera.SelectedIndex;
            if (isFirstResolutionSelected)
            {
                // Only on the first pick is the first saved resolution index restored. Setting it
                // raises cbxResolution_SelectionChanged, which, when its guard passes, uses up the
                // first-selection flag without opening the camera.
                CameraConfig_Comm info = MySetting.Get<CameraConfig_Comm>(new CameraConfig_Comm(), "Camera");
                cbxResolution.SelectedIndex = info.ResultionIndex[0];
            }
        }

        //列出分辨率
        private void EnumeratedSupportedFrameSizes(VideoCaptureDevice videoDevice)
        {
            cbxResolution.Items.Clear();

            try
            {
                VideoCapabilities[] videoCapabilities = videoDevice.VideoCapabilities;

                foreach (VideoCapabilities capabilty in videoCapabilities)
                {
                    cbxResolution.Items.Add(string.Format("{0} x {1}", capabilty.FrameSize.Width, capabilty.FrameSize.Height));
                }

                // A device with no capabilities gets a single "Not supported" entry.
                if (videoCapabilities.Length == 0)
                {
                    cbxResolution.Items.Add("Not supported");
                }
            }
            catch (Exception r)
            {
                MessageHelper.instanse.Error("异常", "加载摄像头分辨率异常！");
                MyLog.Log(r);
            }
        }


        private void cbxResolution_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Acts only when the camera has capabilities and an item is selected.
            if (camera.videoCapabilities != null && camera.videoCapabilities.Length != 0 && cbxResolution.SelectedIndex != -1)
            {
                // The camera is closed before its resolution index changes.
                camera.Close();
                camera.ResultionIndex = cbxResolution.SelectedIndex;
                if (isFirstResolutionSelected == true)
                {
                    isFirstResolutionSelected = false;
                }
                else
                {
                    ResizeVideo();
                    camera.Open();
                }
            }
        }
        #endregion

        #region 调整摄像头视频
        //调整摄像头视频
        private void ResizeVideo()
        {
            try
            {
                if (camera.GetVideoDevice() == null) return;

                // Compares height/width ratios to fit the frame inside the border. For a 800x600
                // border (0.75) and a 1280x720 frame (0.5625), 0.75 > 0.5625, so the width fills
                // 800 and the height becomes 720 × 800/1280 = 450, at DPI factor 1.
                double videoDoubleRate = border_camera.ActualHeight / border_camera.ActualWidth;
                VideoCapabilities videoCapabilities = camera.GetVideoDevice().VideoCapabilities[camera.ResultionIndex];
                double rate = (double)videoCapabilities.FrameSize.Height / videoCapabilities.FrameSize.Width;

                Graphics g = Graphics.FromHwnd(CameraHost.Handle);
                // The host child is sized in device pixels, so WPF units are scaled by DPI/96. At
                // 144 DPI the factor is 1.5.
                float dpiXXX = g.DpiX / 96.0f;

                if (videoDoubleRate > rate)
                {
                    CameraHost.Child.Width = (int)(border_camera.ActualWidth * dpiXXX);
                    CameraHost.Child.Height = (int)(videoCapabilities.FrameSize.Height * ((border_camera.ActualWidth * dpiXXX) / videoCapabilities.FrameSize.Width));
                }
                else
                {
                    CameraHost.Child.Height = (int)(border_camera.ActualHeight * dpiXXX);
                    CameraHost.Child.Width = (int)(videoCapabilities.FrameSize.Width * ((border_camera.ActualHeight * dpiXXX) / videoCapabilities.FrameSize.Height));
                }
            }
            catch (Exception)
            {
                // Any failure, such as a saved index beyond the device's capabilities, resets the
                // index to 0 without resizing.
                this.camera.ResultionIndex = 0;
            }
        }
        #endregion

        private bool isLoad = false;

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // Loaded can fire again; this guard keeps the camera and combo box setup from running
            // twice.
            if(isLoad)return;
            CameraHost.Child = camera.GetCameraControl();
            InitCamera();

            LivingImgPath = strTempFolder + YW.Djbh + ".jpg";

            isLoad = true;
            Task.Factory.StartNew(() =>
            {
                try
                {
                    // Expects the keys "imgBASE64" and "YW_FZ_LZR", the latter a JSON table. A
                    // missing key throws and is only logged.
                    Dictionary<string, object> dictBase64 = YW.Download_Info(YW.Djbh);
                    string imgBASE64 = (string)dictBase64["imgBASE64"];
                    DataTable dtIDCard = JsonConvert.DeserializeObject<DataTable>(dictBase64["YW_FZ_LZR"].ToString());

                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {

                        this.pictureBox_view.Source = MyImage.Base64ToBitmapImage(imgBASE64);
                        // When no saved photo image results, the camera is powered on for a new
                        // shot.
                        if (this.pictureBox_view.Source == null)
                        {
                            btnPower_Click(sender, e);
                        }

                        // Only the first row is used: columns ending in 1 fill the first panel and
                        // those ending in 2 fill the second.
                        if (dtIDCard.Rows.Count > 0)
                        {
                            this.tb_Address_1.Text = dtIDCard.Rows[0]["lzrdz1"].ToString();
                            this.tb_Sex_1.Text = dtIDCard.Rows[0]["lzrxb1"].ToString();
                            this.tb_Nation_1.Text = dtIDCard.Rows[0]["lzrmz1"].ToString();
                            this.tb_Licensing_1.Text = dtIDCard.Rows[0]["lzrfzjg1"].ToString();
                            this.tb_IDNum_1.Text = dtIDCard.Rows[0]["lzrsfzh1"].ToString();
                            this.tb_Name_1.Text = dtIDCard.Rows[0]["lzr1"].ToString();
                            this.tb_Birth_1.Text = dtIDCard.Rows[0]["lzrcsrq1"].ToString();
                            this.img_1.Source = MyImage.Base64ToBitmapImage(dtIDCard.Rows[0]["lzrimg1"].ToString());

                            this.tb_Address_2.Text = dtIDCard.Rows[0]["lzrdz2"].ToString();
                            this.tb_Sex_2.Text = dtIDCard.Rows[0]["lzrxb2"].ToString();
                            this.tb_Nation_2.Text = dtIDCard.Rows[0]["lzrmz2"].ToString();
                            this.tb_Licensing_2.Text = dtIDCard.Rows[0]["lzrfzjg2"].ToString();
                            this.tb_IDNum_2.Text = dtIDCard.Rows[0]["lzrsfzh2"].ToString();
                            this.tb_Name_2.Text = dtIDCard.Rows[0]["lzr2"].ToString();
                            this.tb_Birth_2.Text = dtIDCard.Rows[0]["lzrcsrq2"].ToString();
                            this.img_2.Source = MyImage.Base64ToBitmapImage(dtIDCard.Rows[0]["lzrimg2"].ToString());
                        }
                    }));

                }
                catch (Exception ex)
                {
                    // Failures are logged only; the form stays blank and no message is shown.
                    MyLog.Log(ex);
                }
            });
        }

        #region 加载设备列表
        //加载设备列表
        private void InitCamera()
        {
            this.camera.Init();
            string cameraName = "";
            // The first entry of Name is the saved camera name, compared with each device name.
            CameraConfig_Comm d = MySetting.Get<CameraConfig_Comm>(new CameraConfig_Comm(), "Camera");
            if (camera.GetVideoDevices().Count != 0)
            {
                foreach (FilterInfo device in camera.GetVideoDevices())
                {
                    cbxCamera.Items.Add(device.Name);
                    if (device.Name == d.Name[0])
                    {
                        cameraName = d.Name[0];
                    }
                }
            }
            else
            {
                cbxCamera.Items.Add("未找到设备！");
            }

            if (!string.IsNullOrEmpty(cameraName))
            {
                // Setting the selection raises cbxCamera_SelectionChanged, which opens the device
                // and lists its resolutions. With no devices, index 0 selects the placeholder, and
                // that handler returns early.
                cbxCamera.SelectedItem = cameraName;
            }
            else
            {
                cbxCamera.SelectedIndex = 0;
            }

        }
        #endregion


        private void UserControl_Unloaded(object sender, RoutedEventArgs e)
        {
            // The camera is released when the control leaves the visual tree.
            camera.Dispose();
        }

        private void tb_Input_Click(object sender, RoutedEventArgs e)
        {
            // The input dialog gets the same YW instance and is shown modally.
            var wd = new TALNOTIX_IDCardInput { Yw = this.YW };
            wd.ShowDialog();
        }
    }
}
