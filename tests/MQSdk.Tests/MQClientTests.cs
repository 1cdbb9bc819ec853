/*
 * Fakes the device terminal that MQClient talks to, on the fixed loopback ports 8004 (HTTP
 * commands) and 8018 (WebSocket pushes). Terminal is a class fixture, so one instance serves every
 * test in MQClientTests. Its constructor starts both servers and then calls
 * MQClient.Instane.Start, and it waits up to five seconds for the WebSocket to open. Each HTTP
 * command gets a Code 200 reply. Then, if Push is set, it is sent as a text frame on the latest
 * WebSocket, which is how a test makes an action complete.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using MQDomain;
using MQSdk;
using Newtonsoft.Json;
using Xunit;

namespace MQSdk.Tests
{
    /// <summary>
    /// A terminal on 127.0.0.1 at the ports MQClient.Start fixes: HTTP commands on 8004 and
    /// WebSocket push on 8018 (a minimal handshake and text frames over TcpListener).
    /// </summary>
    public class Terminal : IDisposable
    {
        readonly HttpListener http = new HttpListener();
        /// <summary>
        /// The port is fixed, not free, because Start connects to 8018.
        /// </summary>
        readonly TcpListener ws = new TcpListener(IPAddress.Loopback, 8018);
        /// <summary>
        /// The most recently upgraded connection; Send writes every push to it, and nothing is ever
        /// read from it after the handshake.
        /// </summary>
        Stream wsStream;
        public readonly ManualResetEventSlim WsOpen = new ManualResetEventSlim();
        public MQMessage Push;          // sent over the WebSocket after a command, when set
        public string LastCommand;
        public string StartResult;

        public Terminal()
        {
            http.Prefixes.Add("http://127.0.0.1:8004/");
            http.Start();
            ws.Start();
            new Thread(ServeHttp) { IsBackground = true }.Start();
            new Thread(ServeWs) { IsBackground = true }.Start();
            // Start runs only after both listeners are up, so its connections find them; its
            // result is kept for a test to check.
            StartResult = MQClient.Instane.Start("127.0.0.1");
            // Wait returns false on timeout instead of throwing, so a WebSocket that never opens
            // shows up later as a failed push.
            WsOpen.Wait(5000);
        }

        void ServeHttp()
        {
            while (http.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = http.GetContext(); } catch { return; }
                // Recorded as path, a space, then the body, e.g. "/mq/action/idcardread {...}".
                using (var r = new StreamReader(ctx.Request.InputStream)) LastCommand = ctx.Request.Url.AbsolutePath + " " + r.ReadToEnd();
                var body = Encoding.UTF8.GetBytes("{\"Code\":200,\"Message\":\"ok\"}");
                ctx.Response.OutputStream.Write(body, 0, body.Length);
                ctx.Response.Close();
                // The push goes out only after the command's response is closed.
                if (Push != null) Send(JsonConvert.SerializeObject(Push));
            }
        }

        void ServeWs()
        {
            while (true)
            {
                TcpClient c;
                try { c = ws.AcceptTcpClient(); } catch { return; }
                var s = c.GetStream();
                string line, key = null;
                // Header lines are read until the blank line that ends the request head.
                while (!string.IsNullOrEmpty(line = ReadLine(s)))
                    if (line.StartsWith("Sec-WebSocket-Key:", StringComparison.OrdinalIgnoreCase)) key = line.Substring(18).Trim();
                if (key == null) { c.Close(); continue; } // the TCP probe of Start
                // The accept value is the base64 SHA-1 of the client key followed by the fixed
                // WebSocket GUID, as the handshake standard requires.
                var accept = Convert.ToBase64String(SHA1.Create().ComputeHash(Encoding.ASCII.GetBytes(key + "258EAFA5-E914-47DA-95CA-C5AB0DC85B11")));
                var hs = Encoding.ASCII.GetBytes("HTTP/1.1 101 Switching Protocols\r\nUpgrade: websocket\r\nConnection: Upgrade\r\nSec-WebSocket-Accept: " + accept + "\r\n\r\n");
                s.Write(hs, 0, hs.Length);
                wsStream = s;
                WsOpen.Set();
            }
        }

        static string ReadLine(Stream s)
        {
            var sb = new StringBuilder();
            int b;
            while ((b = s.ReadByte()) >= 0 && b != '\n') if (b != '\r') sb.Append((char)b);
            return sb.ToString();
        }

        void Send(string text)
        {
            var data = Encoding.UTF8.GetBytes(text);
            var ms = new MemoryStream();
            // 0x81 marks a final text frame; frames from a server carry no mask.
            ms.WriteByte(0x81);
            // Under 126 bytes the length fits in one byte. Otherwise 126 is followed by a 16-bit
            // length, high byte first; 300 bytes gives 7E 01 2C. This covers payloads up to 65535
            // bytes.
            if (data.Length < 126) ms.WriteByte((byte)data.Length);
            else { ms.WriteByte(126); ms.WriteByte((byte)(data.Length >> 8)); ms.WriteByte((byte)data.Length); }
            ms.Write(data, 0, data.Length);
            wsStream.Write(ms.ToArray(), 0, (int)ms.Length);
        }

        public void Dispose()
        {
            // Closing both listeners makes GetContext and AcceptTcpClient throw, which ends the
            // two serve threads.
            http.Close();
            ws.Stop();
        }
    }

    public class MQClientTests : IClassFixture<Terminal>
    {
        readonly Terminal terminal;

        public MQClientTests(Terminal terminal)
        {
            this.terminal = terminal;
        }

        [Fact]
        public void IdCardReadCompletesFromPushedMessage()
        {
            Assert.Equal("200", terminal.StartResult);
            var card = new MQIdCardReadResponse { IdCard = new MQIdCard { Name = "张三", IdCard = "110101199001011234" } };
            terminal.Push = new MQMessage { Flag = MQMessageConst.MSG_IDCARD_READ_COMPLETE, Content = JsonConvert.SerializeObject(card) };
            var action = MQClient.Instane.CreateAction<MQIdCardReadAction>();
            var done = new ManualResetEventSlim();
            MQIdCardReadResponse got = null;
            action.OnComplete += (s, e) => { got = e.Response; done.Set(); };

            // Start returns the HTTP reply; the card arrives separately as the pushed message and
            // fires OnComplete.
            var rsp = action.Start(new MQIdCardReadRequest { DocNo = "C001" });

            Assert.Equal(200, rsp.Code);
            Assert.StartsWith("/mq/action/idcardread {", terminal.LastCommand);
            Assert.Contains("\"DocNo\":\"C001\"", terminal.LastCommand);
            Assert.True(done.Wait(5000));
            Assert.Equal("110101199001011234", got.IdCard.IdCard);
            Assert.Equal("张三", got.IdCard.Name);
        }

        [Fact]
        public void StartAsyncTimesOutWith500WhenNothingIsPushed()
        {
            terminal.Push = null;
            var action = MQClient.Instane.CreateAction<MQIdCardReadAction>();
            // With nothing pushed, a Duration of 1 makes the wait give up with Code 500 and the
            // timeout message.
            var rsp = action.StartAsync(new MQIdCardReadRequest { DocNo = "C001", Duration = 1 }).Result;
            Assert.Equal(500, rsp.Code);
            Assert.Equal("操作超时", rsp.Message);
        }

        [Fact]
        public void StartAsyncAgainCancelsTheEarlierWait()
        {
            terminal.Push = null;
            var action = MQClient.Instane.CreateAction<MQIdCardReadAction>();
            var first = action.StartAsync(new MQIdCardReadRequest { DocNo = "C001", Duration = 3 });
            Thread.Sleep(500);
            // A second StartAsync on the same action ends the first wait with 999, while the
            // second times out with 500.
            var second = action.StartAsync(new MQIdCardReadRequest { DocNo = "C002", Duration = 1 });
            Assert.Equal(999, first.Result.Code);
            Assert.Equal(500, second.Result.Code);
        }

        [Fact]
        public void StartAsyncGives999OnLocalError()
        {
            // Nothing listens on port 1: the command itself fails on this side.
            var action = new MQIdCardReadAction("http://127.0.0.1:1");
            // The failed local connection gives 999, not the 500 of a timeout.
            var rsp = action.StartAsync(new MQIdCardReadRequest { DocNo = "C001" }).Result;
            Assert.Equal(999, rsp.Code);
        }
    }
}
