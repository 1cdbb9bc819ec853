// Stand-in for the JIT authentication sample libraries: CSDemoServer.CAuthServer (talks to the JIT
// authentication server) and CSDemoClient.CAuthClient (signs with the USB key). Neither server nor key
// can be had here: the server is unreachable and no key signs.
namespace CSDemoServer
{
    public class CAuthServer
    {
        private readonly string m_strAddress;
        private string m_strError = string.Empty;

        public CAuthServer(string ip, int port, string flag)
        {
            m_strAddress = ip + ":" + port;
        }

        /// <summary>取认证原文：0 成功；服务器不可达返回 -1</summary>
        public int GetRandOriginal(out string original)
        {
            original = null;
            m_strError = "无法连接认证服务器 " + m_strAddress;
            return -1;
        }

        public bool StartPlainAuth(string authInfo, string clientIP)
        {
            m_strError = "无法连接认证服务器 " + m_strAddress;
            return false;
        }

        public string GetErrorCode() => m_strError;

        public string GetResultString() => string.Empty;

        public string GetResult() => string.Empty;

        public string GetAttrValueByName(string name) => string.Empty;
    }
}

namespace CSDemoClient
{
    public class CAuthClient
    {
        /// <summary>用USB Key签名原文：没有Key，返回 -1</summary>
        public int StartAuth(string original, out string authInfo, string certFilter, string pin, string extra, int authMode, bool showDialog)
        {
            authInfo = null;
            return -1;
        }
    }
}
