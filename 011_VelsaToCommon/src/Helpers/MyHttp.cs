/*
 * Sends a GET request through RestSharp to a caller-given URL, adding the fixed cache headers and
 * any caller headers, and reduces the response to a pass/fail flag.
 */
using Newtonsoft.Json;
using RestSharp;
using System.Collections.Generic;

namespace VelsaTo.Common.Helpers
{
    public class MyHttp
    {
        /// <summary>
        /// Shared by all callers and written only on a 403, so after a later successful call it
        /// still holds the earlier message.
        /// </summary>
        public static string LastError { get; private set; }

        public static bool Get_String(string url, Dictionary<string, string> header = null)
        {
            var client = new RestClient(url);
            var request = new RestRequest(Method.GET);
            request.AddHeader("Authorization", "no-cache");
            request.AddHeader("Cache-Control", "no-cache");
            if (header != null)
            {
                foreach (var item in header)
                {
                    request.AddHeader(item.Key, item.Value);
                }
            }
            // Only a 403 Forbidden status returns false; every other status code returns true, and
            // the response body is not used.
            IRestResponse resp = client.Execute(request);
            // 根据HTTP状态码判断
            if (resp.StatusCode == System.Net.HttpStatusCode.Forbidden)
            {
                LastError = "无权访问";
                return false;
            }
            else if (resp.StatusCode == System.Net.HttpStatusCode.OK)
            {
            }
            return true;
        }
    }
}
