using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Web;

/// <summary>
/// The tests' HTTP server on 127.0.0.1, on a free port: each request goes to handler(context, body as sent), whose text is
/// the reply (null answers 404); the handler may set the reply's status and headers on the context.
/// </summary>
public sealed class Loopback : IDisposable
{
    readonly HttpListener listener = new HttpListener();
    public readonly int Port = FreePort();
    public string Url => "http://127.0.0.1:" + Port;
    /// <summary>The last request's query and body, URL-decoded.</summary>
    public string LastQuery { get; private set; }
    public string LastBody { get; private set; }

    public Loopback(Func<HttpListenerContext, string, string> handler)
    {
        listener.Prefixes.Add(Url + "/");
        listener.Start();
        new Thread(() =>
        {
            try
            {
                while (true)
                {
                    var ctx = listener.GetContext();
                    string body = new StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd();
                    LastQuery = HttpUtility.UrlDecode(ctx.Request.Url.Query);
                    LastBody = HttpUtility.UrlDecode(body);
                    string reply = handler(ctx, body);
                    if (reply == null) ctx.Response.StatusCode = 404;
                    byte[] bytes = Encoding.UTF8.GetBytes(reply ?? "");
                    ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
                    ctx.Response.Close();
                }
            }
            catch (Exception) { } // closed
        }) { IsBackground = true }.Start();
    }

    public static int FreePort()
    {
        var probe = new TcpListener(IPAddress.Loopback, 0);
        probe.Start();
        int port = ((IPEndPoint)probe.LocalEndpoint).Port;
        probe.Stop();
        return port;
    }

    public void Dispose() => listener.Close();
}
