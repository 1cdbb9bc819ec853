using System.Windows.Forms;

namespace VelsaTo.Camera
{
    /// <summary>
    /// 摄像头基类：当前摄像头、分辨率、连接状态；各型号实现打开、关闭、拍照
    /// </summary>
    public abstract class ScanCamera
    {
        /// <summary>
        /// 当前摄像头序号
        /// </summary>
        public int CameraIndex { get; set; }
        /// <summary>
        /// 分辨率序号，-1 为按配置文件
        /// </summary>
        public int ResultionIndex { get; set; } = -1;
        /// <summary>
        /// 是否已打开
        /// </summary>
        public bool isConnected { get; set; }
        /// <summary>
        /// Dispose 之后为 true
        /// </summary>
        public bool isDispose { get; protected set; }

        public abstract bool Init();
        public abstract bool Open();
        public abstract bool Close();
        public abstract bool Dispose();
        public abstract bool Restart(object config = null);
        public abstract bool TakePhoto(string filePath);
        public abstract Control GetCameraControl();

        /// <summary>
        /// 打开设置
        /// </summary>
        public virtual void SetProperty() { }

        /// <summary>
        /// 主、副摄像头的序号，Switch 在两者间切换
        /// </summary>
        protected virtual int[] SwitchIndex => new[] { 0, 1 };

        /// <summary>
        /// 切换主/副摄像头
        /// </summary>
        public virtual bool Switch()
        {
            Close();
            CameraIndex = CameraIndex == SwitchIndex[0] ? SwitchIndex[1] : SwitchIndex[0];
            return Open();
        }

        /// <summary>
        /// 开关摄像头
        /// </summary>
        public bool Power() => isConnected ? Close() : Open();
    }

    /// <summary>
    /// 摄像头旋转（顺时针）；下划线、度数等名称是各页面的写法
    /// </summary>
    public enum 摄像头旋转
    {
        不旋转 = 0,
        顺时针90 = 1,
        上下180 = 2,
        逆时针90 = 3,
        _90 = 顺时针90, _90度 = 顺时针90, Rotate90 = 顺时针90, 旋转90度 = 顺时针90, 右旋90度 = 顺时针90, 顺时针90度 = 顺时针90,
        _180度 = 上下180,
        _270 = 逆时针90, Rotate270 = 逆时针90, 旋转270度 = 逆时针90, 左旋90度 = 逆时针90, 逆时针90度 = 逆时针90,
    }

    /// <summary>
    /// 捷宇高拍仪副摄像头类型
    /// </summary>
    public enum 捷宇摄像头类型_副
    {
        单目,
        人脸识别,
    }

    /// <summary>
    /// 捷宇高拍仪的图片模式，按序号交给 bSetMode
    /// </summary>
    public enum 图片尺寸
    {
        模式0, 模式1, 模式2, 模式3, 模式4, 模式5,
    }

    /// <summary>
    /// 捷宇高拍仪保存格式：彩色 JPG、黑白 TIF、灰度
    /// </summary>
    public enum 保存格式
    {
        彩色,
        黑白,
        灰度,
    }
}
