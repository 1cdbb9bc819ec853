/*
 * Wraps a video view control behind the ScanCamera base class, with settings read from the
 * "Camera" section of the stored configuration. Init selects the first configured camera index and
 * initialises the device. Open starts that index's video and sets its resolution, and applies
 * rotation and deskew only for the first configured camera. TakePhoto writes a scan to a file.
 * Restart reloads or replaces the configuration and reopens without calling Init again, and
 * Dispose closes the video before releasing the device.
 */
using System.Windows.Forms;
using System.IO;
using AxEloamViewLib;
using VelsaTo.Camera.Config;
using VelsaTo.Notify;
using VelsaTo.Common.Helpers;

namespace VelsaTo.Camera
{
    /// <summary>
    /// 银天大拍摄像头
    /// </summary>
    public class ScanCamera_CSMQ : ScanCamera
    {
        
        /// <summary>
        /// 摄像头控件
        /// </summary>
        public AxEloamView axEloamView { get; set; }
        /// <summary>
        /// 摄像头配置文件
        /// </summary>
        public CameraConfig_CSMQ config { get; set; }

        /// <summary>
        /// 初始化摄像头类
        /// </summary>
        public ScanCamera_CSMQ()
        {
            config = MySetting.Get<CameraConfig_CSMQ>(new CameraConfig_CSMQ(), "Camera");
            axEloamView = new AxEloamView();
        }

        /// <summary>
        /// 关闭摄像头
        /// </summary>
        /// <returns></returns>
        public override bool Close()
        {
            // CloseVideo's result is inverted into isConnected. A failed close therefore leaves
            // the camera marked connected, and Close returns false.
            isConnected = !axEloamView.CloseVideo(CameraIndex);
            return !isConnected;
        }
        /// <summary>
        /// 释放摄像头资源
        /// </summary>
        /// <returns></returns>
        public override bool Dispose()
        {
            Close();
            return axEloamView.DeInitDev();
        }
        public override Control GetCameraControl()
        {
            return axEloamView;
        }
        public override bool Init()
        {
            // Init must run before Open, because this sets the index that Open, TakePhoto and
            // ShowProperty use.
            CameraIndex = config.CameraIndex[0];
            return axEloamView.InitDev();
        }
        public override bool Open()
        {
            isConnected = axEloamView.OpenVideo(CameraIndex);
            if (isConnected)
            {
                // A ResultionIndex of -1 means "use the configured value for this camera index".
                // For example, with CameraIndex 1 the call reads config.ResultionIndex[1].
                axEloamView.SetResolution(CameraIndex, ResultionIndex == -1 ? config.ResultionIndex[CameraIndex] : ResultionIndex);
                if (CameraIndex == config.CameraIndex[0])
                {
                    摄像头旋转 c_rotate = config.MainCameraRotate;
                    // Clockwise 90 maps to rotation code 0, counterclockwise 90 to 2, and 180 to
                    // 1. Any other setting makes no rotate call.
                    if (c_rotate == 摄像头旋转.顺时针90)
                    {
                        axEloamView.VideoRotate(CameraIndex, 0);
                    }
                    if (c_rotate == 摄像头旋转.逆时针90)
                    {
                        axEloamView.VideoRotate(CameraIndex, 2);
                    }
                    if (c_rotate == 摄像头旋转.上下180)
                    {
                        axEloamView.VideoRotate(CameraIndex, 1);
                    }
                    if (config.AutoSkew)
                    {
                        axEloamView.Deskew(CameraIndex, true);
                    }
                }
                
            }
            else
            {
                MessageHelper.instanse.Error("提示", "打开设备失败，请设置正确参数！");
            }
            return isConnected;
        }
        /// <summary>
        /// 判断是否已经连接
        /// </summary>
        /// <returns></returns>
        public bool IsConnected()
        {
            return isConnected;
        }
        /// <summary>
        /// 重启摄像头
        /// </summary>
        /// <param name="config">配置文件</param>
        /// <returns></returns>
        public override bool Restart(object config = null)
        {
            if (config != null)
            {
                // The parameter shadows the property, hence this.config. A non-null argument of
                // another type makes the cast throw.
                this.config = (CameraConfig_CSMQ)config;
            }
            else
            {
                this.config = MySetting.Get<CameraConfig_CSMQ>(new CameraConfig_CSMQ(), "Camera");
            }
            Close();
            return Open();
        }
        public override bool TakePhoto(string filePath)
        {
            string dirpath = Path.GetDirectoryName(filePath);
            //拍照前，判断文件夹是否存在
            if (!Directory.Exists(dirpath))
            {
                Directory.CreateDirectory(dirpath);//不存在则创建
            }
            // The scan result is returned as is; unlike the Doccamera class, nothing checks
            // afterwards that the file exists.
            return axEloamView.Scan(CameraIndex, filePath, 0);
        }
        protected override int[] SwitchIndex => config.CameraIndex;
        /// <summary>
        /// 配置摄像头属性
        /// </summary>
        public void ShowProperty()
        {
            if (!axEloamView.ShowProperty(CameraIndex))
            {
                MessageHelper.instanse.Error("提示", "请检查摄像头是否连接正常！");
            }
        }
    }
}
