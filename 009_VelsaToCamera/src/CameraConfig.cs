/*
 * Holds camera settings: each array is indexed per camera, with [0] the main camera and [1] the
 * secondary one. The defaults are devices 0 and 1, resolution 0, empty names and no rotation.
 * CameraConfig_Comm turns a rotation into a RotateFlipType by its number, so 逆时针90 (3) becomes
 * Rotate270FlipNone, and an index past the end of the array gives no rotation. The other classes
 * add model-specific options on top of the same arrays.
 */
using System.Drawing;

namespace VelsaTo.Camera
{
    /// <summary>
    /// 摄像头配置（config/Camera/&lt;名称&gt;.json）：[0] 主摄像头，[1] 副摄像头
    /// </summary>
    public class CameraConfig
    {
        /// <summary>
        /// Device indexes of the two cameras; ScanCamera_Comm switches between exactly these two
        /// values.
        /// </summary>
        public int[] CameraIndex { get; set; } = { 0, 1 };
        public int[] ResultionIndex { get; set; } = { 0, 0 };
        public string[] Name { get; set; } = { "", "" };
        public 摄像头旋转[] CameraRotate { get; set; } = { 摄像头旋转.不旋转, 摄像头旋转.不旋转 };
    }

    /// <summary>
    /// 通用摄像头配置
    /// </summary>
    public class CameraConfig_Comm : CameraConfig
    {
        /// <summary>
        /// 该摄像头画面的旋转
        /// </summary>
        public RotateFlipType GetRotateFlip(int index) => index < CameraRotate.Length ? (RotateFlipType)CameraRotate[index] : RotateFlipType.RotateNoneFlipNone;
    }
}

namespace VelsaTo.Camera.Config
{
    /// <summary>
    /// 捷宇高拍仪配置
    /// </summary>
    public class CameraConfig_Doccamera : CameraConfig
    {
        public 捷宇摄像头类型_副 CameraType_S { get; set; }
        public 图片尺寸 ImageSize { get; set; }
        public 保存格式 SaveType { get; set; }
        /// <summary>
        /// 比对前做活体检测
        /// </summary>
        public bool LivingDetection { get; set; }
        public bool AutoSkew { get; set; }
        public bool DelHB { get; set; }
        public bool RemoveBG { get; set; }
        public bool SetBrightness { get; set; }
        public short BrightnessPercent { get; set; }
        public bool SetImgQuality { get; set; }
        public short ImgQualityPercent { get; set; }
        public bool SetContrast { get; set; }
        public short ContrastPercent { get; set; }
        public bool SetExposure { get; set; }
        public short ExposurePercent { get; set; }

        /// <summary>
        /// 主(0)/副(1)摄像头的旋转，交给控件的开始预览
        /// </summary>
        public short GetCamRotate(int index) => (short)CameraRotate[index];
    }

    /// <summary>
    /// 银天大拍（EloamView 控件）配置
    /// </summary>
    public class CameraConfig_CSMQ : CameraConfig
    {
        /// <summary>
        /// A single rotation kept beside the inherited CameraRotate array.
        /// </summary>
        public 摄像头旋转 MainCameraRotate { get; set; }
        public bool AutoSkew { get; set; }
    }

    /// <summary>
    /// 良田摄像头配置，项与银天大拍相同，另存一个文件
    /// </summary>
    public class CameraConfig_Eloam : CameraConfig_CSMQ
    {
    }
}
