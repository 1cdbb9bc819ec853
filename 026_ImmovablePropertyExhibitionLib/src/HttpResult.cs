using System.Net;
using System.Security.Cryptography.X509Certificates;

namespace ImmovablePropertyExhibitionLib {
    /// <summary>
    /// Http返回参数类
    /// </summary>
    public class HttpResult {
        /// <summary>
        /// Http请求返回的Cookie
        /// </summary>
        public string Cookie { get; set; }
        /// <summary>
        /// Cookie对象集合
        /// </summary>
        public CookieCollection CookieCollection { get; set; }
        /// <summary>
        /// 返回的String类型数据 只有ResultType.String时才返回数据，其它情况为空
        /// </summary>
        public string Html { get; set; }
        /// <summary>
        /// Raw response body as bytes. It is null until assigned, so check before use.
        /// </summary>
        public byte[] ResultByte { get; set; }
        /// <summary>
        /// header对象
        /// </summary>
        public WebHeaderCollection Header { get; set; }
        /// <summary>
        /// Http状态码 描述
        /// </summary>
        public string StatusDescription { get; set; }
        /// <summary>
        /// Http状态码
        /// </summary>
        public HttpStatusCode StatusCode { get; set; }
    }
}
