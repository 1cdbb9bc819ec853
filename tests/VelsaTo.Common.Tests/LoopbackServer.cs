using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace VelsaTo.Common.Tests
{
    /// <summary>HTTP server on 127.0.0.1 (free port): answers each request with handler(method, path, body) → (status, text).</summary>
    public sealed class LoopbackServer : IDisposable
    {
        private readonly HttpListener m_listener = new HttpListener();
        public string Url { get; }
        public string LastToken { get; private set; }

        public LoopbackServer(Func<string, string, string, Tuple<int, string>> handler)
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            Url = "http://127.0.0.1:" + port;
            m_listener.Prefixes.Add(Url + "/");
            m_listener.Start();
            new Thread(() =>
            {
                while (m_listener.IsListening)
                {
                    HttpListenerContext ctx;
                    try { ctx = m_listener.GetContext(); } catch { return; }
                    string body = new StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd();
                    LastToken = ctx.Request.Headers["Token"];
                    var answer = handler(ctx.Request.HttpMethod, ctx.Request.Url.AbsolutePath, body);
                    byte[] bytes = Encoding.UTF8.GetBytes(answer.Item2);
                    ctx.Response.StatusCode = answer.Item1;
                    ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
                    ctx.Response.Close();
                }
            }) { IsBackground = true }.Start();
        }

        public void Dispose() => m_listener.Close();
    }
}
