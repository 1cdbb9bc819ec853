namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 大华配置
    /// </summary>
    public class DAHUATECH_CONFIG
    {
        /// <summary>
        /// Built in the constructor so that EVS is never null on a fresh instance. A deserialiser
        /// that sets it to null can still leave it null.
        /// </summary>
        public DAHUA_EVS EVS { get; set; }

        public DAHUATECH_CONFIG()
        {
            this.EVS = new DAHUA_EVS();
        }
    }

    /// <summary>
    /// DevicePort is kept as a string and defaults to "8000". ChannelNum defaults to 0.
    /// </summary>
    public class DAHUA_EVS
    {
        /// <summary>
        /// EVS服务IP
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
