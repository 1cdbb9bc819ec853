using System.IO;
using System.Net;
using System.Text;

namespace TinyTerminalServiceApi
{
    /// <summary>
    /// One HTTP request.
    /// </summary>
    public class HttpItem
    {
        public string URL { get; set; }
        public string Method { get; set; } = "GET";
        public string Accept { get; set; }
        public string ContentType { get; set; }
        /// <summary>Request body, sent as UTF-8.</summary>
        public string Postdata { get; set; }
    }

    /// <summary>
    /// Sends an HttpItem and gives back the status and body; a failed connection gives a result, not an exception.
    /// </summary>
    public class HttpHelper
    {
        public HttpResult GetHtml(HttpItem item)
        {
            var result = new HttpResult();
            try
            {
                var request = (HttpWebRequest)WebRequest.Create(item.URL);
                request.Method = item.Method;
                request.Accept = item.Accept;
                request.ContentType = item.ContentType;
                if (item.Postdata != null && item.Method.ToUpper() != "GET")
                {
                    byte[] body = Encoding.UTF8.GetBytes(item.Postdata);
                    request.ContentLength = body.Length;
                    using (Stream s = request.GetRequestStream()) s.Write(body, 0, body.Length);
                }
                using (var response = (HttpWebResponse)request.GetResponse()) Fill(result, response);
            }
            catch (WebException ex)
            {
                // A reply with an error status is read like any other; no reply leaves StatusCode 0.
                if (ex.Response is HttpWebResponse response) using (response) Fill(result, response);
                else result.Html = ex.Message;
            }
            return result;
        }

        private static void Fill(HttpResult result, HttpWebResponse response)
        {
            result.StatusCode = response.StatusCode;
            result.StatusDescription = response.StatusDescription;
            result.Header = response.Headers;
            result.CookieCollection = response.Cookies;
            using (var reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8)) result.Html = reader.ReadToEnd();
        }
    }
}
