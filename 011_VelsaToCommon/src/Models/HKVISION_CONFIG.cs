namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 海康配置
    /// </summary>
    public class HKVISION_CONFIG
    {
        /// <summary>
        /// Both sub-configs are created up front so that callers can read nested fields without
        /// null checks on a new instance.
        /// </summary>
        public HKVISION_CONFIG()
        {
            this.HKVISION_NVR = new HKVISION_NVR();
            this.HKVISION_CVR = new HKVISION_CVR();
        }

        /// <summary>
        /// The NVR section holds both array channels (iChannelNum, iIPDevID) and a single
        /// ChannelNum. The arrays start as null, so code that reads them must check for null first.
        /// </summary>
        public HKVISION_NVR HKVISION_NVR { get; set; }
        public HKVISION_CVR HKVISION_CVR { get; set; }
    }

    /// <summary>
    /// NVR存储服务配置
    /// </summary>
    public class HKVISION_NVR
    {
        /// <summary>
        /// 视频服务IP
        /// </summary>
        public string DeviceIP { get; set; }
        /// <summary>
        /// 默认端口号
        /// </summary>
        public string DevicePort { get; set; } = "8000";
        /// <summary>
        /// 用户名
        /// </summary>
        public string UserName { get; set; }
        /// <summary>
        /// 密码
        /// </summary>
        public string Password { get; set; }

        /// <summary>
        /// 播放通道
        /// </summary>
        public int[] iChannelNum { get; set; }

        /// <summary>
        /// 录像资源NVR(录像机)的IPID
        /// </summary>
        public int[] iIPDevID { get; set; }

        /// <summary>
        /// 流ID
        /// </summary>
        public string StreamID { get; set; }

        /// <summary>
        /// 播放通道(单)
        /// </summary>
        public int ChannelNum { get; set; } = 0;
    }

    /// <summary>
    /// CVR云合成服务配置
    /// </summary>
    public class HKVISION_CVR
    {
        /// <summary>
        /// 视频服务IP
        /// </summary>
        public string DeviceIP { get; set; }
        /// <summary>
        /// 默认端口号
        /// </summary>
        public string DevicePort { get; set; } = "8000";
        /// <summary>
        /// 用户名
        /// </summary>
        public string UserName { get; set; }
        /// <summary>
        /// 密码
        /// </summary>
        public string Password { get; set; }
        /// <summary>
        /// 与播放SDK通信的IP地址，通常为本地地址
        /// </summary>
        public string NetIP { get; set; }
        /// <summary>
        /// 播放通道
        /// </summary>
        public int ChannelNum { get; set; } = 0;
    }
}
