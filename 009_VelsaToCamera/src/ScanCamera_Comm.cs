/*
 * Drives a DirectShow USB camera through AForge. Open picks the device at CameraIndex from the
 * enumerated list, reuses the capture object when it already points at that device, applies an
 * optional resolution and starts capture. Each captured frame is copied, rotated as the config
 * says and stored as the latest frame under a lock. The preview and TakePhoto both work from
 * copies of that frame, so neither shares a bitmap that the next frame disposes. Close unhooks the
 * frame handler and waits for capture to stop.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using AForge.Video;
using AForge.Video.DirectShow;
using VelsaTo.Common.Helpers;

namespace VelsaTo.Camera
{
    /// <summary>
    /// 通用USB摄像头（DirectShow）；配置文件 config/Camera/&lt;配置名&gt;.json
    /// </summary>
    public class ScanCamera_Comm : ScanCamera
    {
        private readonly string m_strConfigName;
        private FilterInfoCollection m_devices;
        private VideoCaptureDevice m_device;
        /// <summary>
        /// Latest rotated frame; it is only swapped under m_lock, and the bitmap it replaces is
        /// disposed once it is out of the field.
        /// </summary>
        private Bitmap m_frame;
        private readonly object m_lock = new object();
        private readonly PictureBox m_view = new PictureBox { BackColor = Color.Black, SizeMode = PictureBoxSizeMode.Zoom };

        /// <summary>
        /// 摄像头配置
        /// </summary>
        public CameraConfig_Comm config;
        /// <summary>
        /// 当前设备支持的分辨率
        /// </summary>
        public VideoCapabilities[] videoCapabilities;
        /// <summary>
        /// Set by Open and TakePhoto when they fail and never cleared on success, so it can hold an
        /// older message.
        /// </summary>
        public string LastError { get; private set; }

        /// <param name="configName">配置文件名，空则用 CameraConfig_Comm</param>
        public ScanCamera_Comm(string configName)
        {
            m_strConfigName = configName;
            config = LoadConfig();
        }

        private CameraConfig_Comm LoadConfig() => string.IsNullOrEmpty(m_strConfigName)
            ? MySetting.Get(new CameraConfig_Comm(), "Camera")
            : MySetting.Get(new CameraConfig_Comm(), m_strConfigName, "Camera");

        /// <summary>
        /// 视频输入设备列表
        /// </summary>
        public FilterInfoCollection GetVideoDevices() => m_devices ?? (m_devices = new FilterInfoCollection(FilterCategory.VideoInputDevice));

        public VideoCaptureDevice GetVideoDevice() => m_device;

        public void SetVideoDevice(VideoCaptureDevice device)
        {
            m_device = device;
            videoCapabilities = device?.VideoCapabilities;
        }

        public override Control GetCameraControl() => m_view;

        public override bool Init()
        {
            m_devices = null;
            return GetVideoDevices().Count > 0;
        }

        public override bool Open()
        {
            FilterInfoCollection devices = GetVideoDevices();
            if (CameraIndex < 0 || CameraIndex >= devices.Count)
            {
                LastError = "未找到摄像头！";
                return false;
            }
            // A null device gives null, which never equals the moniker, so the first Open always
            // creates the capture object.
            if (m_device?.Source != devices[CameraIndex].MonikerString)
            {
                SetVideoDevice(new VideoCaptureDevice(devices[CameraIndex].MonikerString));
            }
            // The default -1 keeps the device's own resolution.
            if (ResultionIndex >= 0 && ResultionIndex < videoCapabilities.Length)
            {
                m_device.VideoResolution = videoCapabilities[ResultionIndex];
            }
            // Removing the handler before adding it keeps a single subscription when Open runs
            // again, so frames are not handled twice.
            m_device.NewFrame -= Device_NewFrame;
            m_device.NewFrame += Device_NewFrame;
            m_device.Start();
            isConnected = m_device.IsRunning;
            if (!isConnected) LastError = "打开摄像头失败！";
            return isConnected;
        }

        public override bool Close()
        {
            if (m_device != null)
            {
                m_device.NewFrame -= Device_NewFrame;
                m_device.SignalToStop();
                // Blocks until the capture thread has ended, so no frame arrives after Close
                // returns.
                m_device.WaitForStop();
            }
            isConnected = false;
            return true;
        }

        public override bool Dispose()
        {
            Close();
            isDispose = true;
            return true;
        }

        public override bool Restart(object config = null)
        {
            // A config of any type other than CameraConfig_Comm throws here; null calls LoadConfig
            // again.
            this.config = (CameraConfig_Comm)config ?? LoadConfig();
            Close();
            return Open();
        }

        /// <summary>
        /// With CameraIndex {2, 0}, Switch goes from 2 to 0, and from any other index to 2.
        /// </summary>
        protected override int[] SwitchIndex => config.CameraIndex;

        /// <summary>
        /// 新画面：按配置旋转后显示，并留作拍照
        /// </summary>
        private void Device_NewFrame(object sender, NewFrameEventArgs eventArgs)
        {
            // The copy keeps the stored frame independent of the event's bitmap once the handler
            // returns.
            Bitmap frame = (Bitmap)eventArgs.Frame.Clone();
            frame.RotateFlip(config.GetRotateFlip(CameraIndex));
            Bitmap old;
            lock (m_lock)
            {
                old = m_frame;
                m_frame = frame;
            }
            if (m_view.IsHandleCreated)
            {
                m_view.BeginInvoke(new Action(() =>
                {
                    Image shown = m_view.Image;
                    // The UI thread takes its own copy, shows it and only then disposes the image
                    // it replaced.
                    m_view.Image = GetPhoto();
                    shown?.Dispose();
                }));
            }
            old?.Dispose();
        }

        /// <summary>
        /// 当前画面的拷贝，未取得画面时为 null
        /// </summary>
        public Bitmap GetPhoto()
        {
            lock (m_lock)
            {
                // The caller owns the returned copy and must dispose it.
                return m_frame == null ? null : (Bitmap)m_frame.Clone();
            }
        }

        public override bool TakePhoto(string filePath)
        {
            Bitmap img = GetPhoto();
            if (!isConnected || img == null)
            {
                LastError = "摄像头未取得画面！";
                return false;
            }
            Directory.CreateDirectory(Path.GetDirectoryName(filePath));
            using (img)
            {
                // Always saved as JPEG, whatever the file extension.
                img.Save(filePath, ImageFormat.Jpeg);
            }
            return true;
        }
    }
}
