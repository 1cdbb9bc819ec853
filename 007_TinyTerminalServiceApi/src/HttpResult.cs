using System.Net;

namespace TinyTerminalServiceApi
{
    /// <summary>
    /// Http操作返回控制类
    /// </summary>
    public class HttpResult
    {
        /// <summary>
        /// Cookie字符串
        /// </summary>
        public string Cookie { get; set; }

        /// <summary>
        /// Cookie组，网站验证时常用
        /// </summary>
        public CookieCollection CookieCollection { get; set; }

        /// <summary>
        /// string型返回值
        /// </summary>
        public string Html { get; set; }

        /// <summary>
        /// Byte型返回值，一般为Stream流，如图片返回
        /// </summary>
        public byte[] ResultByte { get; set; }

        /// <summary>
        /// Http头信息
        /// </summary>
        public WebHeaderCollection Header { get; set; }

        /// <summary>
        /// 返回Http状态
        /// </summary>
        public string StatusDescription { get; set; }

        /// <summary>
        /// 返回Http状态码
        /// </summary>
        public HttpStatusCode StatusCode { get; set; }
    }
}
