/*
 * Tests the ADBListener singleton against two fakes: a tablet on a loopback TCP port and a
 * business back end served by Loopback. The first use of Listener runs Start once for the whole
 * process. Start sets up both fakes, points DataInterface.ServerUrl and ADBListener.InstancePort
 * at them, and then reads Instance. The tablet thread records each frame in Frames and answers
 * from Replies. Send resets both under the Frames lock, runs a command and checks the frame count.
 * PdfTests goes through the same Send and Listener, so every test shares this static state.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Newtonsoft.Json.Linq;
using Xunit;

namespace ImmovablePropertyExhibitionLib.Tests
{
    /// <summary>
    /// ADBListener talks to the tablet app over TCP on 127.0.0.1:InstancePort (no adb here: its commands fail and are
    /// passed over). The test is the tablet app on a loopback port, and the business back end on a loopback HTTP port.
    /// </summary>
    public class ADBListenerTests
    {
        /// <summary>
        /// Each frame the tablet received since the last Send. The tablet thread writes it under
        /// its own lock.
        /// </summary>
        static readonly List<JObject> Frames = new List<JObject>();
        /// <summary>
        /// Path and query of every back-end request. It is never cleared, so the tests look for any
        /// matching entry rather than a position.
        /// </summary>
        static readonly List<string> BackEnd = new List<string>();
        /// <summary>The tablet's reply "data" for the next frames in turn; once empty, frames get no reply.</summary>
        static readonly Queue<string> Replies = new Queue<string>();
        /// <summary>
        /// Lazy gives one setup of the fakes and one listener for every test in the process,
        /// whichever test touches Listener first.
        /// </summary>
        static readonly Lazy<ADBListener> Connected = new Lazy<ADBListener>(Start);
        internal static ADBListener Listener => Connected.Value;

        static ADBListener Start()
        {
            var tablet = new TcpListener(IPAddress.Loopback, 0);
            tablet.Start();
            // Accepts a single connection and serves it for the rest of the run.
            new Thread(() => Tablet(tablet.AcceptTcpClient().GetStream())) { IsBackground = true }.Start();
            // Every back-end call is answered "id1", which later shows up as business=id1 in the
            // EndBusiness and EvaluateBusiness queries.
            var http = new Loopback((c, body) => { lock (BackEnd) BackEnd.Add(c.Request.Url.PathAndQuery); return "id1"; });
            DataInterface.ServerUrl = http.Url + "/";
            // Both ServerUrl and InstancePort are assigned before Instance is first read.
            ADBListener.InstancePort = ((IPEndPoint)tablet.LocalEndpoint).Port;
            return ADBListener.Instance;
        }

        static byte[] ReadN(Stream s, int n)
        {
            var b = new byte[n];
            // Keeps reading until n bytes arrive. A return of 0 or less throws
            // EndOfStreamException, an IOException, which ends Tablet's loop quietly.
            for (int p = 0; p < n;) { int m = s.Read(b, p, n - p); if (m <= 0) throw new EndOfStreamException(); p += m; }
            return b;
        }

        /// <summary>Reads frames (0xFF, 4-byte length high byte first, JSON) and answers each the same way.</summary>
        static void Tablet(Stream s)
        {
            try
            {
                while (true)
                {
                    // Each frame must start with the 0xFF marker byte.
                    Assert.Equal(0xFF, ReadN(s, 1)[0]);
                    byte[] len = ReadN(s, 4);
                    var frame = JObject.Parse(Encoding.UTF8.GetString(ReadN(s, len[0] << 24 | len[1] << 16 | len[2] << 8 | len[3])));
                    string reply;
                    // Recording the frame and taking its reply under one lock keeps Frames and
                    // Replies consistent with what Send set up.
                    lock (Frames) { Frames.Add(frame); reply = Replies.Count > 0 ? Replies.Dequeue() : null; }
                    // With no queued reply the frame goes unanswered, as for commands that expect
                    // none.
                    if (reply == null) continue;
                    // The answer echoes the frame's type and carries code 1, mode 0 and the queued
                    // text as data.
                    byte[] json = Encoding.UTF8.GetBytes(new JObject { ["code"] = 1, ["data"] = reply, ["type"] = frame["type"], ["mode"] = 0 }.ToString());
                    s.WriteByte(0xFF);
                    // Length is written high byte first, the same layout the frame reader decodes.
                    s.Write(new[] { (byte)(json.Length >> 24), (byte)(json.Length >> 16), (byte)(json.Length >> 8), (byte)json.Length }, 0, 4);
                    s.Write(json, 0, json.Length);
                }
            }
            catch (IOException) { }
        }

        internal static JObject Send(Action command, params string[] replies)
        {
            // Clearing both queues first keeps a reply or frame left over from an earlier test
            // from being counted.
            lock (Frames) { Frames.Clear(); Replies.Clear(); foreach (string r in replies) Replies.Enqueue(r); }
            // The command must finish sending before Send returns, because the count is checked
            // right after. N replies mean exactly N frames, and a command given none must send
            // exactly one; e.g. Draw with two replies gives two frames.
            command();
            // One frame a reply (or the one frame of a command given no reply); the last is returned.
            lock (Frames) { Assert.Equal(Math.Max(1, replies.Length), Frames.Count); return Frames[Frames.Count - 1]; }
        }

        [Fact]
        public void RouteGo_SendsPathAndOpensBusiness()
        {
            // Setting RouteGo sends the route path as the frame's data and calls StartBusiness on
            // the back end. Returning Home sends "/" and ends the business under the id the back
            // end gave.
            JObject f = Send(() => Listener.RouteGo = RouteGoType.ReadCard, "");
            Assert.Equal((int)DataType.RouteGo, (int)f["type"]);
            Assert.Equal("/ReadCard", (string)f["data"]);
            Assert.Equal(RouteGoType.ReadCard, Listener.RouteGo);
            lock (BackEnd) Assert.Contains(BackEnd, p => p.StartsWith("/StartBusiness"));

            f = Send(() => Listener.RouteGo = RouteGoType.Home, "");
            Assert.Equal("/", (string)f["data"]);
            lock (BackEnd) Assert.Contains(BackEnd, p => p.StartsWith("/EndBusiness?business=id1"));
        }

        [Fact]
        public void Say_SendsSpeakFrame()
        {
            JObject f = Send(() => Listener.Say("请刷身份证"), "");
            Assert.Equal((int)DataType.Speak, (int)f["type"]);
            Assert.Equal("请刷身份证", (string)f["data"]);
        }

        [Fact]
        public void ServiceEvaluation_ParsesReplyAndScoresBusiness()
        {
            // The listener is first routed to the evaluation page, and then the evaluation is
            // read.
            Send(() => Listener.RouteGo = RouteGoType.ServiceEvaluation, "");
            ServiceEvaluationType result = ServiceEvaluationType.None;
            // The reply is a JSON array: element 0 gives Good, and element 1 becomes Reasons. The
            // asserts also require the back end to be told score=5 for business id1.
            JObject f = Send(() => result = Listener.ServiceEvaluation, "[0,\"办事快\"]");
            Assert.Equal((int)DataType.ServiceEvaluation, (int)f["type"]);
            Assert.Equal(ServiceEvaluationType.Good, result);
            Assert.Equal("办事快", Listener.Reasons);
            lock (BackEnd) Assert.Contains(BackEnd, p => p.StartsWith("/EvaluateBusiness?business=id1&score=5"));

            // A reply that is not JSON leaves the result at None.
            Send(() => result = Listener.ServiceEvaluation, "not json");
            Assert.Equal(ServiceEvaluationType.None, result);
        }

        [Fact]
        public void ScreenView_StreamPortNotListening_TurnsOff()
        {
            // The tablet answers the start; nothing listens on the stream port (InstancePort + 1).
            Listener.ScreenViewCallback = b => { };
            // Polls up to 50 × 100 ms, five seconds in all, for the listener to turn ScreenView
            // back off.
            Send(() => Listener.ScreenView = true, "");
            for (int i = 0; i < 50 && Listener.ScreenView; i++) Thread.Sleep(100);
            Assert.False(Listener.ScreenView);
        }
    }

    /// <summary>
    /// Checks that Draw places the signature bitmap on the PDF page where the tablet reports the
    /// tap.
    /// </summary>
    public class PdfTests
    {
        [Fact]
        public void Draw_StampsSignatureWhereTapped()
        {
            string dir = Path.Combine(Path.GetTempPath(), "ipel-pdf-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                var blank = new PdfSharp.Pdf.PdfDocument();
                blank.AddPage();
                blank.Save(Path.Combine(dir, "in.pdf"));
                // PDF is loaded from a one-page blank document saved by PdfSharp.
                var pdf = new PDF(Path.Combine(dir, "in.pdf"));
                var sign = new Bitmap(200, 100);
                using (var g = Graphics.FromImage(sign)) { g.Clear(Color.White); g.FillEllipse(Brushes.Black, 10, 10, 180, 80); }
                // The tablet answers the handshake, then notice 15 with the tap: the middle of a 1080 x 1920 screen.
                JObject notice = ADBListenerTests.Send(() => Assert.True(ADBListenerTests.Listener.Draw(pdf, sign)), "", "{\"x\":540,\"y\":960,\"w\":1080,\"h\":1920}");
                // The notice is the second frame, and its data is itself a JSON string with id 15.
                Assert.Equal(15, (int)JObject.Parse((string)notice["data"])["id"]);
                pdf.Save(Path.Combine(dir, "out.pdf"));
                // The blank page is 595 × 842 pt, so the tap at (540/1080, 960/1920) is its
                // centre, (297.5, 421) from the top. The 200 × 100 bitmap keeps its 2:1 ratio,
                // giving 59.5 × 29.75. Its left edge is 297.5 − 29.75 = 267.75, and its bottom is
                // 842 − 421 − 14.875 = 406.125.
                var page = PdfSharp.Pdf.IO.PdfReader.Open(Path.Combine(dir, "out.pdf"), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).Pages[0];
                // Exactly one XObject means the stamp image is the only one added to the page.
                Assert.Single(page.Resources.Elements.GetDictionary("/XObject").Elements);
                // A 59.5 x 29.75 stamp (a tenth of the 595 pt page wide) centred on (297.5, 421) from the top: 406.125 from the bottom.
                Assert.Contains("59.5 0 0 29.75 267.75 406.125 cm", Encoding.ASCII.GetString(page.Contents.CreateSingleContent().Stream.UnfilteredValue));
            }
            finally { Directory.Delete(dir, true); }
        }
    }

    public class ToolsAndFolkTests
    {
        [Fact]
        public void ToBitmap_Rgb565()
        {
            // Red 0xF800 then blue 0x001F, low byte first.
            Bitmap bmp = Tools.ToBitmap(new byte[] { 0x00, 0xF8, 0x1F, 0x00 }, 2, 1);
            // In RGB565 0xF800 sets all five red bits and 0x001F all five blue bits. Scaled to
            // eight bits, these exceed 240 (31 shifted left by three is 248) while the other
            // channels stay 0.
            Color red = bmp.GetPixel(0, 0), blue = bmp.GetPixel(1, 0);
            Assert.True(red.R > 240 && red.G == 0 && red.B == 0, red.ToString());
            Assert.True(blue.R == 0 && blue.G == 0 && blue.B > 240, blue.ToString());
        }

        [Fact]
        public void Folk_CodeAndNameBothWays()
        {
            // Folk maps a code to a name, or a name to a code when the second argument is true;
            // the asserts pin one code and two name inputs.
            Assert.Equal("蒙古族", HDReadCard.Folk("2"));
            Assert.Equal("2", HDReadCard.Folk("蒙古", true));
            Assert.Equal("1", HDReadCard.Folk("蒙古族", true));
        }
    }
}
