using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Threading;
using Newtonsoft.Json.Linq;
using TinyTerminalServiceApi;
using TinyTerminalServiceApi.DataMode;
using Xunit;

namespace TinyTerminalServiceApi.Tests
{
    /// <summary>
    /// The client looks for the terminal service in the program's folder (here the test runner's):
    /// the test installs a do-nothing TinyTerminalService.exe and a config.ini naming its own port, and plays the service on 127.0.0.1.
    /// </summary>
    public class TinyTerminalServiceApiTests : IDisposable
    {
        static readonly string ServiceDir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TinyTerminalService");
        readonly Loopback server;
        readonly List<JObject> requests = new List<JObject>();
        /// <summary>Status and body of each reply in turn; the last one repeats.</summary>
        readonly Queue<(int, string)> replies = new Queue<(int, string)>();

        public TinyTerminalServiceApiTests()
        {
            Directory.CreateDirectory(ServiceDir);
            // The service program: one that exits at once.
            Process.Start("ln", "-sf /bin/true \"" + Path.Combine(ServiceDir, "TinyTerminalService.exe") + "\"").WaitForExit();
            server = new Loopback(Serve);
        }

        public void Dispose()
        {
            server.Dispose();
            // Each constructor started the service program; let those starts finish before it is removed.
            Thread.Sleep(200);
            Directory.Delete(ServiceDir, true);
        }

        string Serve(HttpListenerContext c, string body)
        {
            (int status, string reply) r;
            lock (requests)
            {
                requests.Add(c.Request.Url.AbsolutePath == "/api/Run" ? JObject.Parse(body) : null);
                r = replies.Count > 1 ? replies.Dequeue() : replies.Peek();
            }
            c.Response.StatusCode = r.status;
            return r.reply;
        }

        TinyTerminalServiceApi NewApi(int apiPort)
        {
            File.WriteAllText(Path.Combine(ServiceDir, "config.ini"), "[HttpApi]\nPORT=" + apiPort + "\n");
            return new TinyTerminalServiceApi();
        }

        [Fact]
        public void Route_SendsRouteCommandAndReadsResult()
        {
            replies.Enqueue((200, "{\"Result\":0,\"State\":0,\"Mime\":\"text/plain\",\"Body\":null}"));
            ResponseResult r = NewApi(server.Port).Route(RouteType.ReadCard);
            Assert.Equal(ResponseStatus.Success, r.Status);
            Assert.Equal("操作成功", r.Message);
            Assert.Single(requests);
            Assert.Equal("Route", (string)requests[0]["Type"]);
            Assert.Equal("/ReadCard", (string)requests[0]["Mode"]);
        }

        [Fact]
        public void TTS_ServiceFailureGivesItsMessage()
        {
            replies.Enqueue((200, "{\"Result\":1,\"State\":0,\"Body\":\"no voice\"}"));
            ResponseResult r = NewApi(server.Port).TTS("请刷卡");
            Assert.Equal(ResponseStatus.Failure, r.Status);
            Assert.Equal("no voice", r.Message);
            Assert.Equal("TTS", (string)requests[0]["Type"]);
            Assert.Equal("请刷卡", (string)requests[0]["Body"]);
        }

        [Fact]
        public void ApiRun_RetriesUpToThreeTimes()
        {
            replies.Enqueue((500, ""));
            replies.Enqueue((500, ""));
            replies.Enqueue((200, "{\"Result\":0,\"Body\":\"ok\"}"));
            Assert.Equal(ResponseStatus.Success, NewApi(server.Port).TTS("x").Status);
            Assert.Equal(3, requests.Count);

            requests.Clear();
            replies.Clear();
            replies.Enqueue((500, ""));
            ResponseResult r = NewApi(server.Port).TTS("x");
            Assert.Equal(ResponseStatus.Failure, r.Status);
            Assert.Equal(3, requests.Count);
        }

        [Fact]
        public void ApiRun_RefusedConnectionGivesFailure()
        {
            ResponseResult r = NewApi(Loopback.FreePort()).Route(RouteType.Home);
            Assert.Equal(ResponseStatus.Failure, r.Status);
            Assert.Equal("httpResult.StatusCode not OK", r.Message);
        }

        [Fact]
        public void Constructor_ThrowsWithoutConfigIni()
        {
            // The service is installed but has no config.ini: reading the port fails, so there is no client.
            Assert.Throws<IniParser.Exceptions.ParsingException>(() => new TinyTerminalServiceApi());
        }
    }
}
