/*
 * Static helpers that send one blocking HTTP request per call and return the response body as a
 * string. Each call builds a fresh HttpClient through CreateHttpClient and sends either a GET or a
 * POST. A POST carries JSON, an empty JSON body or raw bytes. The call waits on the task's Result
 * and disposes the client, content and response when it leaves. The body is returned whatever the
 * status code, so callers parse the text themselves. Network failures surface as exceptions, which
 * the action classes catch.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
namespace MQSdk
{
    public class HttpMethods
    {
        /// <summary>
        /// Creates the http client.
        /// </summary>
        /// <returns>The http client.</returns>
        /// <param name="url">URL.</param>
        /// <param name="cookies">Cookies.</param>
        public static HttpClient CreateHttpClient(string url, IDictionary<string, string> cookies = null)
        {
            HttpClientHandler handler = new HttpClientHandler();
            // new Uri throws UriFormatException on a relative or malformed url, before any request
            // is sent.
            Uri uri = new Uri(url);
            // Each key becomes one name=value string set on the handler's container for this URI.
            // For example, {"a":"1","b":"2"} adds the cookies a=1 and b=2 to requests sent to that
            // address.
            if (cookies != null)
            {
                string cookie;
                foreach (var key in cookies.Keys)
                {
                    cookie = key + "=" + cookies[key];
                    handler.CookieContainer.SetCookies(uri, cookie);
                }
            }

            HttpClient httpClient;
            if (url.StartsWith("https", StringComparison.OrdinalIgnoreCase))
            {
                httpClient = new HttpClient(handler);
            }
            else
            {
                httpClient = new HttpClient(handler);
            }
            
            return httpClient;
        }

        /// <summary>
        /// Posts the specified URL.
        /// </summary>
        /// <returns>The post.</returns>
        /// <param name="url">URL.</param>
        /// <param name="jsonData">Json data.</param>
        public static string Post(string url, string jsonData)
        {
            using (HttpClient httpClient = CreateHttpClient(url))
            using (var content = new StringContent(jsonData))
            {
                // The content type is set by hand so the body is labelled application/json;
                // StringContent would otherwise default to text/plain.
                content.Headers.ContentType = MediaTypeHeaderValue.Parse("application/json");
                using (var response = httpClient.PostAsync(url, content).Result)
                {
                    // Reading the body blocks on Result, so the whole string is read before the
                    // using blocks dispose the response and client.
                    var r = response.Content.ReadAsStringAsync();
                    return r.Result;
                }
            }
        }

        /// <summary>
        /// Sends a POST with an empty body labelled application/json, for endpoints that take no
        /// payload.
        /// </summary>
        public static string Post(string url)
        {
            using (HttpClient httpClient = CreateHttpClient(url))
            using (var content = new StringContent(""))
            {
                content.Headers.ContentType = MediaTypeHeaderValue.Parse("application/json");
                using (var response = httpClient.PostAsync(url, content).Result)
                {
                    var r = response.Content.ReadAsStringAsync();
                    return r.Result;
                }
            }
        }

        /// <summary>
        /// Sends the bytes as they are, with no content type header set.
        /// </summary>
        public static string Post(string url, byte[] req)
        {
            using (HttpClient httpClient = CreateHttpClient(url))
            using (var content = new ByteArrayContent(req))
            using (var response = httpClient.PostAsync(url, content).Result)
            {
                var r = response.Content.ReadAsStringAsync();
                return r.Result;
            }
        }

        /// <summary>
        /// Sends a GET; any query string must already be part of url, as the result lookups in the
        /// action classes build it.
        /// </summary>
        public static string Get(string url)
        {
            using (HttpClient httpClient = CreateHttpClient(url))
            using (var response = httpClient.GetAsync(url).Result)
            {
                var r = response.Content.ReadAsStringAsync();
                return r.Result;
            }
        }


    }

}
