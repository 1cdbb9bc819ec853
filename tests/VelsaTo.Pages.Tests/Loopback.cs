using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Web;

namespace VelsaTo.Pages.Tests
{
    /// <summary>HTTP server on 127.0.0.1 (free port) answering handler(path, body); also built into VelsaTo.Pages.Project.Tests.</summary>
    internal sealed class Loopback : IDisposable
    {
        private readonly HttpListener m_listener = new HttpListener();
        public string Url { get; }
        public string LastQuery { get; private set; }
        public string LastBody { get; private set; }

        /// <param name="handler">(path, body as sent) → reply text; null answers 404</param>
        public Loopback(Func<string, string, string> handler)
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            Url = "http://127.0.0.1:" + ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            m_listener.Prefixes.Add(Url + "/");
            m_listener.Start();
            new Thread(() =>
            {
                while (m_listener.IsListening)
                {
                    HttpListenerContext ctx;
                    try { ctx = m_listener.GetContext(); } catch { return; }
                    LastQuery = HttpUtility.UrlDecode(ctx.Request.Url.Query);
                    string body = new StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd();
                    LastBody = HttpUtility.UrlDecode(body);
                    string reply = handler(ctx.Request.Url.AbsolutePath, body);
                    if (reply == null) ctx.Response.StatusCode = 404;
                    byte[] bytes = Encoding.UTF8.GetBytes(reply ?? "");
                    ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
                    ctx.Response.Close();
                }
            }) { IsBackground = true }.Start();
        }

        public void Dispose() => m_listener.Close();
    }
}
