using VelsaTo.Common.Models;

namespace VelsaTo.Server
{
    public class ServerSetting: ConfigBase
    {
        public bool StartServer
        {
            get { return m_bStartServer; }
            set
            { m_bStartServer = value; }
        }
        public string PathName
        {
            get { return m_strPathName; }
            set
            { m_strPathName = value; }
        }
        /// <summary>
        /// Port is kept as text, so nothing here checks that it is numeric or in range.
        /// </summary>
        public string Port
        {
            get { return m_strPort; }
            set
            { m_strPort = value; }
        }

        /// <summary>
        /// Defaults apply until stored settings replace them: the service starts, answers on path
        /// "selvomex" and listens on port "9999".
        /// </summary>
        private bool m_bStartServer = true;
        private string m_strPathName = "selvomex";
        private string m_strPort = "9999";
    }
}
