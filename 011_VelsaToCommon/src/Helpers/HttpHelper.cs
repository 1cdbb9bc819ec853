/*
 * Wraps HttpWebRequest for the back-end and device services. Every request is built by Create,
 * which sets the timeouts and the Token header. It gets an optional body from WriteBody and is
 * read by Read, which turns an HTTP error reply into its text and status instead of an exception.
 * Send then throws for a status of 400 or more. The public methods differ only in how they report
 * that or any other failure: a ResponseResult with State 0, null, the error text, or false.
 * Failures also update the shared LastError.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Web;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace VelsaTo.Common.Helpers
{
    /// <summary>
    /// 后台服务与设备服务的HTTP访问；每次请求带上 Token 头
    /// </summary>
    public static class HttpHelper
    {
        /// <summary>后台服务地址（如 http://host:port）</summary>
        public static string Origin { get; set; } = string.Empty;
        /// <summary>
        /// Sent as a Token header on every request while it is not empty.
        /// </summary>
        public static string Token { get; set; } = string.Empty;
        /// <summary>检测用户是否可用的接口</summary>
        public static string TestAPIUrl { get; set; } = string.Empty;
        /// <summary>
        /// Overwritten by each failure and not cleared on success.
        /// </summary>
        public static string LastError { get; set; } = string.Empty;

        private static HttpWebRequest Create(string url, string method, int iTimeoutSeconds = 100)
        {
            var request = (HttpWebRequest)WebRequest.Create(url);
            request.Method = method;
            // Converts seconds to milliseconds for both limits, e.g. the default 100 gives 100000
            // ms.
            request.Timeout = request.ReadWriteTimeout = iTimeoutSeconds * 1000;
            if (!string.IsNullOrEmpty(Token)) request.Headers["Token"] = Token;
            return request;
        }

        private static void WriteBody(HttpWebRequest request, byte[] body, string contentType)
        {
            request.ContentType = contentType;
            // ContentLength has to be set before the request stream is opened.
            request.ContentLength = body.Length;
            using (var stream = request.GetRequestStream())
                stream.Write(body, 0, body.Length);
        }

        /// <summary>执行请求并读取应答文本；HTTP错误时返回应答内容和状态码</summary>
        private static string Read(HttpWebRequest request, out HttpStatusCode status)
        {
            HttpWebResponse response;
            try
            {
                response = (HttpWebResponse)request.GetResponse();
            }
            catch (WebException ex) when (ex.Response is HttpWebResponse)
            {
                // Only WebExceptions that carry an HTTP reply are caught; timeouts and connection
                // failures still throw.
                response = (HttpWebResponse)ex.Response;
            }
            using (response)
            using (var reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8))
            {
                status = response.StatusCode;
                return reader.ReadToEnd();
            }
        }

        private static string Send(string url, string method, byte[] body = null, string contentType = null)
        {
            var request = Create(url, method);
            if (body != null) WriteBody(request, body, contentType);
            string text = Read(request, out HttpStatusCode status);
            // E.g. a 404 with body "not found" throws WebException "[404] not found".
            if ((int)status >= 400) throw new WebException(string.Format("[{0}] {1}", (int)status, text));
            return text;
        }

        /// <summary>后台接口应答 {State, Message, Result}；失败（网络错误、State≤0）时 State 为 0</summary>
        private static ResponseResult ToResult(Func<string> call)
        {
            try
            {
                // Calling inside the try turns network errors, error statuses and unparsable JSON
                // alike into State 0.
                JObject jo = JObject.Parse(call());
                JToken result = jo["Result"];
                // A string Result is kept raw and an object or array becomes compact JSON, e.g.
                // {"Result":{"a":1}} gives {"a":1}; a missing or null Result gives null.
                var rr = new ResponseResult
                {
                    State = jo.Value<int?>("State") ?? 0,
                    Message = jo.Value<string>("Message"),
                    Result = result == null || result.Type == JTokenType.Null ? null : result.Type == JTokenType.String ? (string)result : result.ToString(Formatting.None)
                };
                // A negative State is folded into 0, so callers only need to check for 0.
                if (rr.State < 0) rr.State = 0;
                if (rr.State == 0) LastError = rr.Message;
                return rr;
            }
            catch (Exception ex)
            {
                LastError = ex.Message;
                MyLog.Log("访问接口出现异常", ex);
                return new ResponseResult { State = 0, Message = ex.Message };
            }
        }

        public static ResponseResult Get(string url) => ToResult(() => Send(url, "GET"));

        /// <summary>
        /// A string is sent as it stands and anything else is serialized, so a JSON string is not
        /// quoted a second time.
        /// </summary>
        public static ResponseResult PostToApi(string url, object data) =>
            ToResult(() => Send(url, "POST", Encoding.UTF8.GetBytes(data as string ?? JsonConvert.SerializeObject(data)), "application/json;charset=utf-8"));

        /// <summary>POST JSON，返回应答文本；出错返回 null（见 LastError）</summary>
        public static string HttpPostToApi(string url, object data)
        {
            try
            {
                return Send(url, "POST", Encoding.UTF8.GetBytes(data as string ?? JsonConvert.SerializeObject(data)), "application/json;charset=utf-8");
            }
            catch (Exception ex)
            {
                LastError = ex.Message;
                MyLog.Log("POST[" + url + "]出现异常", ex);
                return null;
            }
        }

        public static string Get_String(string url)
        {
            try
            {
                return Send(url, "GET");
            }
            catch (Exception ex)
            {
                LastError = ex.Message;
                MyLog.Log("GET[" + url + "]出现异常", ex);
                return null;
            }
        }

        /// <summary>表单POST；返回应答文本（空为成功），出错返回错误信息</summary>
        public static string HttpPost(string url, string content)
        {
            try
            {
                // A null content sends an empty body.
                return Send(url, "POST", Encoding.UTF8.GetBytes(content ?? ""), "application/x-www-form-urlencoded");
            }
            catch (Exception ex)
            {
                LastError = ex.Message;
                return ex.Message;
            }
        }

        /// <summary>
        /// 通用请求：有表单参数时以表单提交，否则提交 body；method 为空时有内容用 POST，否则 GET
        /// </summary>
        public static bool HttpRequestAsync(string url, ref string strResult, List<KeyValuePair<string, string>> postData = null,
            string body = "", string contentType = "application/x-www-form-urlencoded", string method = null)
        {
            try
            {
                byte[] data = null;
                // Pairs are URL-encoded and joined by &, e.g. (name, "a b") and (id, "1") give
                // name=a+b&id=1.
                if (postData != null)
                    data = Encoding.UTF8.GetBytes(string.Join("&", postData.Select(kv => HttpUtility.UrlEncode(kv.Key) + "=" + HttpUtility.UrlEncode(kv.Value))));
                else if (!string.IsNullOrEmpty(body))
                    data = Encoding.UTF8.GetBytes(body);
                if (string.IsNullOrEmpty(method)) method = data == null ? "GET" : "POST";
                // GET never sends a body, even when data was given.
                if (method.ToUpper() == "GET") data = null;
                // strResult receives the reply on success and the error text on failure.
                strResult = Send(url, method.ToUpper(), data, string.IsNullOrEmpty(contentType) ? "application/x-www-form-urlencoded" : contentType);
                return true;
            }
            catch (Exception ex)
            {
                LastError = strResult = ex.Message;
                return false;
            }
        }

        /// <summary>GET url?query，iTimeout 秒超时</summary>
        public static bool HttpGet_Plain(string url, Dictionary<string, string> headers, string query, ref string strResponse, int iTimeout)
        {
            try
            {
                // Unlike GetFile, this always appends with "?", even when url already has a query.
                var request = Create(string.IsNullOrEmpty(query) ? url : url + "?" + query, "GET", iTimeout);
                if (headers != null)
                    foreach (var item in headers) request.Headers[item.Key] = item.Value;
                // Read is used instead of Send, so an error status returns its body and false
                // rather than throwing, and any status other than 200 counts as failure.
                strResponse = Read(request, out HttpStatusCode status);
                return status == HttpStatusCode.OK;
            }
            catch (Exception ex)
            {
                LastError = strResponse = ex.Message;
                return false;
            }
        }

        /// <summary>GET url?query 下载到 strFilePath</summary>
        public static bool GetFile(string url, string query, string strFilePath)
        {
            // E.g. "/f?id=1" with query "t=2" gives "/f?id=1&t=2"; a url without "?" gets "?"
            // instead.
            return HttpGetDownloadFile(string.IsNullOrEmpty(query) ? url : url + (url.Contains("?") ? "&" : "?") + query, strFilePath);
        }

        public static bool HttpGetDownloadFile(string url, string strFilePath)
        {
            try
            {
                var request = Create(url, "GET");
                // GetResponse throws on an error status, so the target file is only created after
                // a successful reply.
                using (var response = (HttpWebResponse)request.GetResponse())
                using (var stream = response.GetResponseStream())
                {
                    string dir = Path.GetDirectoryName(strFilePath);
                    // A bare file name has no folder and is written in the current directory.
                    if (!string.IsNullOrEmpty(dir)) Directory.CreateDirectory(dir);
                    using (var file = File.Create(strFilePath))
                        stream.CopyTo(file);
                }
                return true;
            }
            catch (Exception ex)
            {
                LastError = ex.Message;
                MyLog.Log("下载文件[" + url + "]出现异常", ex);
                return false;
            }
        }

        /// <summary>multipart 上传：表单字段 + 文件（文件取自路径，或给出的字节）</summary>
        private static string PostMultipart(string url, IEnumerable<KeyValuePair<string, string>> fields, string strFilePath, byte[] fileBytes = null)
        {
            // The boundary ends in the hex of the current tick count.
            string boundary = "----VelsaTo" + DateTime.Now.Ticks.ToString("x");
            using (var ms = new MemoryStream())
            {
                void Put(string s) { var b = Encoding.UTF8.GetBytes(s); ms.Write(b, 0, b.Length); }
                foreach (var kv in fields ?? Enumerable.Empty<KeyValuePair<string, string>>())
                    Put(string.Format("--{0}\r\nContent-Disposition: form-data; name=\"{1}\"\r\n\r\n{2}\r\n", boundary, kv.Key, kv.Value));
                // The file part is written when bytes or a path are given; with bytes, the path
                // only supplies the file name, which is empty when the path is null.
                if (fileBytes != null || !string.IsNullOrEmpty(strFilePath))
                {
                    byte[] bytes = fileBytes ?? File.ReadAllBytes(strFilePath);
                    // The file always goes in a form field named file.
                    Put(string.Format("--{0}\r\nContent-Disposition: form-data; name=\"file\"; filename=\"{1}\"\r\nContent-Type: application/octet-stream\r\n\r\n", boundary, Path.GetFileName(strFilePath)));
                    ms.Write(bytes, 0, bytes.Length);
                    Put("\r\n");
                }
                // The closing boundary ends with two dashes.
                Put("--" + boundary + "--\r\n");
                return Send(url, "POST", ms.ToArray(), "multipart/form-data; boundary=" + boundary);
            }
        }

        /// <summary>上传文件；返回应答文本，出错返回错误信息</summary>
        public static string HttpPostUploadFile(string url, string strFilePath)
        {
            try
            {
                return PostMultipart(url, null, strFilePath);
            }
            catch (Exception ex)
            {
                LastError = ex.Message;
                MyLog.Log("上传文件[" + strFilePath + "]出现异常", ex);
                return ex.Message;
            }
        }

        /// <summary>上传图片及其信息（a=1&amp;b=2 形式）；返回应答文本（空为成功），出错返回错误信息</summary>
        public static string HttpPostUpLoadImageInfoWithFile(string url, string strPostData, string strFilePath)
        {
            try
            {
                // Segments without '=' have a null key and are skipped; repeated keys are joined
                // by commas, e.g. "a=1&a=2" sends a as "1,2".
                var fields = HttpUtility.ParseQueryString(strPostData ?? "");
                return PostMultipart(url, fields.AllKeys.Where(k => k != null).Select(k => new KeyValuePair<string, string>(k, fields[k])), strFilePath);
            }
            catch (Exception ex)
            {
                LastError = ex.Message;
                MyLog.Log("上传文件[" + strFilePath + "]出现异常", ex);
                return ex.Message;
            }
        }

        /// <summary>上传数据及文件；返回应答文本，出错返回 null</summary>
        public static string HttpPostDataAndFile(string url, Dictionary<string, string> data, string strFilePath, byte[] fileBytes = null)
        {
            try
            {
                return PostMultipart(url, data, strFilePath, fileBytes);
            }
            catch (Exception ex)
            {
                LastError = ex.Message;
                MyLog.Log("上传数据[" + url + "]出现异常", ex);
                return null;
            }
        }

        /// <summary>当前用户是否被禁止：true 禁止（403 或接口拒绝），false 可用，null 无法连接</summary>
        public static bool? IsForbidden()
        {
            string strMsg = string.Empty;
            return IsForbidden(ref strMsg);
        }

        public static bool? IsForbidden(ref string strMsg)
        {
            try
            {
                // Read is called directly so a 403 arrives as a status rather than an exception; a
                // connection failure or a body that is not JSON ends in the catch and gives null.
                string text = Read(Create(TestAPIUrl, "GET"), out HttpStatusCode status);
                if (status == HttpStatusCode.Forbidden)
                {
                    strMsg = LastError = "无权访问";
                    return true;
                }
                JObject jo = JObject.Parse(text);
                // A State above 0 means allowed; a missing or lower State counts as forbidden,
                // with the reply's Message, or the whole text when there is no Message.
                if ((jo.Value<int?>("State") ?? 0) > 0) return false;
                strMsg = LastError = jo.Value<string>("Message") ?? text;
                return true;
            }
            catch (Exception ex)
            {
                strMsg = LastError = ex.Message;
                return null;
            }
        }
    }
}
