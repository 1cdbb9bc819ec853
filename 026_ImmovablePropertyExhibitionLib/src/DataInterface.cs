using System;
using System.Configuration;
using System.IO;
using System.Net;
using System.Text;

namespace ImmovablePropertyExhibitionLib
{
    /// <summary>
    /// The business back end: a counter logs in, opens a business session for each customer, records the
    /// evaluation and uploads the session's files. Reached over HTTP at ServerUrl; with no address set, nothing is sent.
    /// </summary>
    public class DataInterface
    {
        public static DataInterface Instance { get; } = new DataInterface();

        /// <summary>Back-end address ("http://host:port/"), from the appSettings key DataInterfaceUrl.</summary>
        public static string ServerUrl = ConfigurationManager.AppSettings["DataInterfaceUrl"];

        public bool IsLogin { get; private set; }
        private string token;
        private string businessId;

        /// <summary>Logs this counter in by its machine name; the reply body is the token.</summary>
        public bool Login()
        {
            token = Post("Login?device=" + Uri.EscapeDataString(Environment.MachineName), "text/plain", new byte[0]);
            return IsLogin = token != null;
        }

        /// <summary>Opens a business session; the reply body is its id. An open session is ended first.</summary>
        public bool StartBusiness()
        {
            if (businessId != null) EndBusiness();
            businessId = Post("StartBusiness", "text/plain", new byte[0]);
            return businessId != null;
        }

        public bool EndBusiness()
        {
            if (businessId == null) return false;
            bool ok = Post("EndBusiness?business=" + businessId, "text/plain", new byte[0]) != null;
            businessId = null;
            return ok;
        }

        /// <summary>Score 1 (bad), 3 (general) or 5 (good) for the open session.</summary>
        public bool EvaluateBusiness(int score)
        {
            return businessId != null && Post("EvaluateBusiness?business=" + businessId + "&score=" + score, "text/plain", new byte[0]) != null;
        }

        public bool UploadBusinessData(FileType type, string mime, string name, Stream data)
        {
            return UploadBusinessData((int)type, mime, name, data);
        }

        /// <summary>Adds a file to the open session; without one, nothing is sent.</summary>
        public bool UploadBusinessData(int type, string mime, string name, Stream data)
        {
            if (businessId == null) return false;
            var bytes = new MemoryStream();
            data.CopyTo(bytes);
            return Post("UploadBusinessData?business=" + businessId + "&type=" + type + "&name=" + Uri.EscapeDataString(name), mime, bytes.ToArray()) != null;
        }

        /// <summary>POSTs body to ServerUrl + path with the login token; the reply body, or null when there is no back end or it fails.</summary>
        private string Post(string path, string mime, byte[] body)
        {
            if (string.IsNullOrEmpty(ServerUrl)) return null;
            try
            {
                using (var client = new WebClient())
                {
                    client.Headers[HttpRequestHeader.ContentType] = mime;
                    if (token != null) client.Headers[HttpRequestHeader.Authorization] = token;
                    return Encoding.UTF8.GetString(client.UploadData(ServerUrl.TrimEnd('/') + "/" + path, "POST", body));
                }
            }
            catch (WebException)
            {
                return null;
            }
        }
    }
}
