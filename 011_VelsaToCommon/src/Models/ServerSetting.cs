namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 服务端配置
    /// </summary>
    public class ServerSetting : ConfigBase
    {
        /// <summary>
        /// 是否启动服务
        /// </summary>
        private bool m_bStartServer = true;
        /// <summary>
        /// 路径名称
        /// </summary>
        private string m_strPathName = "selvomex";
        /// <summary>
        /// 端口号
        /// </summary>
        private string m_strPort = "9999";

        /// <summary>
        /// The service is on by default and uses path "selvomex" and port "9999". Port is kept as a
        /// string.
        /// </summary>
        public bool StartServer
        {
            get { return m_bStartServer; }
            set { m_bStartServer = value; }
        }
        /// <summary>
        /// 路径名字
        /// </summary>
        public string PathName
        {
            get { return m_strPathName; }
            set { m_strPathName = value; }
        }
        /// <summary>
        /// 端口号
        /// </summary>
        public string Port
        {
            get { return m_strPort; }
            set { m_strPort = value; }
        }
    }
}
