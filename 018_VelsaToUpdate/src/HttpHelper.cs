/*
 * Sends an object as the UTF-8 JSON body of a POST and reads the server's JSON reply back as a
 * ResponseResult.
 */
using Newtonsoft.Json;
using System.Net;
using System.Text;
namespace VelsaTo.Update {
    public static class HttpHelper {
        /// <summary>
        /// POST 对象的 JSON 到接口，返回服务器的 ResponseResult
        /// </summary>
        public static ResponseResult PostToApi(string url, object data) {
            using(WebClient client = new WebClient()) {
                client.Encoding = Encoding.UTF8;
                client.Headers[HttpRequestHeader.ContentType] = "application/json; charset=utf-8";
                // UploadString throws a WebException on a failing HTTP status, so no
                // ResponseResult is returned in that case.
                return JsonConvert.DeserializeObject<ResponseResult>(client.UploadString(url, JsonConvert.SerializeObject(data)));
            }
        }
    }
}
