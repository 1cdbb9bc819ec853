/*
 * Integration tests for LocalServer, the HTTP listener that web pages call on localhost with
 * cmd=... queries. The static Port initializer picks a free port and saves it with the path name
 * before the first instance starts the server. Each test's constructor starts the server and
 * Dispose stops it. Replies are JSON envelopes with success and lasterror, or msg, optionally
 * wrapped as JSONP. Device behaviour depends on the saved DeviceConfig, so tests that change it
 * restore the defaults in finally. A fake terminal service and fake back ends run on Loopback
 * servers.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using JWT;
using JWT.Algorithms;
using JWT.Serializers;
using Newtonsoft.Json.Linq;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Common.Services;
using Xunit;

namespace VelsaTo.Server.Tests
{
    /// <summary>
    /// Each test starts LocalServer through its own StartServer/StopServer, on a free port saved in ServerSetting before the
    /// server is first used, and calls it over HTTP as a web page does.
    /// </summary>
    public class LocalServerTests : IDisposable
    {
        /// <summary>
        /// The static initializer runs Configure once, before any constructor starts the server.
        /// </summary>
        static readonly int Port = Configure();
        /// <summary>
        /// The path segment must match the PathName saved in Configure.
        /// </summary>
        static string Url => "http://localhost:" + Port + "/selvomex/";

        static int Configure()
        {
            int port = Loopback.FreePort();
            SettingsService.Instance.SaveSettings(new ServerSetting { Port = port.ToString(), PathName = "selvomex" });
            // The default readers (华视 ID-card reader, ePass2001 key): neither is attached here.
            SettingsService.Instance.SaveSettings(new DeviceConfig());
            return port;
        }

        public LocalServerTests()
        {
            Assert.True(LocalServer.Instance.StartServer(), LocalServer.Instance.LastError);
        }

        public void Dispose()
        {
            LocalServer.Instance.StopServer();
        }

        /// <summary>
        /// Returns the status and body for any HTTP status: a WebException that carries a response
        /// is turned into that response, while one without a response propagates. The 60 s timeout
        /// leaves room for slow device paths.
        /// </summary>
        static (int status, string body) Call(string query, string method = "GET")
        {
            var request = (HttpWebRequest)WebRequest.Create(Url + query);
            request.Method = method;
            request.Timeout = 60000;
            HttpWebResponse response;
            try { response = (HttpWebResponse)request.GetResponse(); }
            catch (WebException ex) when (ex.Response is HttpWebResponse) { response = (HttpWebResponse)ex.Response; }
            using (response)
                return ((int)response.StatusCode, new StreamReader(response.GetResponseStream(), Encoding.UTF8).ReadToEnd());
        }

        /// <summary>
        /// Requires a 200 before parsing, so a failing status fails the test here rather than in
        /// the JSON parse.
        /// </summary>
        static JObject CallJson(string query)
        {
            var (status, body) = Call(query);
            Assert.Equal(200, status);
            return JObject.Parse(body);
        }

        [Fact]
        public void UserInfo_SavedFromToken_ReadBack_AndDeleted()
        {
            // Removes any saved user file so users from earlier runs can't affect the read-back.
            File.Delete(AppDomain.CurrentDomain.BaseDirectory + "/userinfo.json");
            var user = new ApplicationUser { Id = 9, UserName = "lisi" };
            string token = new JwtEncoder(new HMACSHA256Algorithm(), new JsonNetSerializer(), new JwtBase64UrlEncoder()).Encode(user, "YOUR_TOKEN_SECRET");

            Assert.True((bool)CallJson("?cmd=saveuserinfo&token=" + token)["msg"]);
            // getuserinfo returns, as a JSON string, an object keyed by user name.
            JObject users = JObject.Parse((string)CallJson("?cmd=getuserinfo")["user"]);
            Assert.Equal(9, (int)users["lisi"]["Id"]);

            // deluserinfo removes the user named in parameter.
            Assert.True((bool)CallJson("?cmd=deluserinfo&parameter=lisi")["msg"]);
            Assert.Null(JObject.Parse((string)CallJson("?cmd=getuserinfo")["user"])["lisi"]);
        }

        [Fact]
        public void Envelope_MissingCmd_UnknownCmdAsJsonp_AndOptions()
        {
            JObject missing = CallJson("?origin=http://127.0.0.1:1");
            Assert.Equal(0, (int)missing["success"]);
            Assert.Equal("没有检测到传入的命令", (string)missing["lasterror"]);

            var (status, body) = Call("?cmd=nosuch&callback=cb");
            Assert.Equal(200, status);
            Assert.StartsWith("cb(", body);
            // Strips "cb(" and the closing ")": the substring starts at 3 and drops 4 characters
            // in all.
            JObject unknown = JObject.Parse(body.Substring(3, body.Length - 4));
            Assert.Equal(0, (int)unknown["success"]);
            Assert.Contains("未能找到命令【nosuch】的处理程序", (string)unknown["lasterror"]);
            // A callback that is no script name is not written into the answer: the plain JSON comes back.
            Assert.Equal(0, (int)JObject.Parse(Call("?cmd=nosuch&callback=my%20cb").body)["success"]);

            // An OPTIONS request gets 200 with an empty body.
            Assert.Equal((200, ""), Call("", "OPTIONS"));
        }

        [Fact]
        public void Read001AndRead002_WithNoReaderAttached_AnswerTheTaskError()
        {
            // The default readers aren't attached, so each task fails with its own bracketed
            // prefix.
            JObject card = CallJson("?cmd=read001&type=&param=0");
            Assert.Equal(0, (int)card["success"]);
            Assert.StartsWith("【身份证读卡】", (string)card["lasterror"]);

            JObject key = CallJson("?cmd=read002&parameter=");
            Assert.Equal(0, (int)key["success"]);
            Assert.StartsWith("【加密狗读取】", (string)key["lasterror"]);
        }

        /// <summary>
        /// iKey1000 reads through the WPF dispatcher and ePass1000ND through FT_ND_API.dll, neither of which is here: each
        /// stops there, short of its "请检查是否插key".
        /// </summary>
        [Theory]
        [InlineData(KeyReaderType.ikey1000, "【加密狗读取】任务执行出现异常：Could not load file or assembly 'PresentationFramework")]
        [InlineData(KeyReaderType.epass1000nd, "读取失败：读key出现异常：FT_ND_API.dll")]
        [InlineData(KeyReaderType.JITCA_吉大正元, "读取失败：读取CA出现异常，获取原文认证信息失败!")]
        [InlineData(KeyReaderType.河北CA, "读取失败：【CA信息：控件授权（Licence）无效】")]
        public void Read002_WithEachKeyReaderType_AnswersThatReadersNoKeyError(KeyReaderType type, string error)
        {
            // The server reads the saved DeviceConfig, so the key reader type is switched per case
            // and reset in finally.
            SettingsService.Instance.SaveSettings(new DeviceConfig { KeyReader = type });
            // The JIT authentication server's address comes from the back end.
            using (var backEnd = new Loopback((c, body) => c.Request.Url.AbsolutePath != ApiUrl.TH_JITCA_SERVER ? null
                : "{\"State\":1,\"Result\":{\"IP\":\"127.0.0.1\",\"PORT\":\"1\",\"FLAG\":\"0\"}}"))
            try
            {
                JObject key = CallJson("?cmd=read002&parameter=&origin=" + backEnd.Url);
                Assert.Equal(0, (int)key["success"]);
                Assert.StartsWith(error, (string)key["lasterror"]);
            }
            finally
            {
                SettingsService.Instance.SaveSettings(new DeviceConfig());
            }
        }

        [Fact]
        public void Project_RoutesByProcCmdToTheProjectHandler()
        {
            // GetMianQianConfig returns CS_MQ_IP and CS_MQ_DEVICEID as data.ip and data.deviceId.
            MySetting.Save(new CommonSetting { CS_MQ_IP = "127.0.0.1:8090", CS_MQ_DEVICEID = "D-1" });
            JObject config = CallJson("?cmd=project&proc_cmd=GetMianQianConfig");
            Assert.True((bool)config["msg"]);
            Assert.Equal("127.0.0.1:8090", (string)config["data"]["ip"]);
            Assert.Equal("D-1", (string)config["data"]["deviceId"]);

            JObject unknown = CallJson("?cmd=project&proc_cmd=nosuch");
            Assert.Equal(0, (int)unknown["success"]);
            Assert.Contains("未能找到项目命令【nosuch】", (string)unknown["lasterror"]);
        }

        [Fact]
        public void StartBmf_StartsTheProgramSetInBaseSetting_OnTheBuildCode()
        {
            string dir = Path.Combine(Path.GetTempPath(), "bmf-" + Guid.NewGuid().ToString("n"));
            Directory.CreateDirectory(dir);
            string program = Path.Combine(dir, "bmf.sh"), output = Path.Combine(dir, "out.txt");
            try
            {
                SettingsService.Instance.SaveSettings(new BaseSetting { BMFStartPath = Path.Combine(dir, "none.sh") });
                // A start path that doesn't exist gives this message rather than an error
                // envelope.
                Assert.Equal("没有找到启动文件，请在助手重新设置BMF启动路径！", (string)CallJson("?cmd=startbmf&buildcode=B-1")["msg"]);

                // The script writes its first argument to out.txt, which shows the build code was
                // passed as the first argument.
                File.WriteAllText(program, "#!/bin/sh\necho \"$1\" > \"" + output + "\"\n");
                Process.Start("chmod", "+x \"" + program + "\"").WaitForExit();
                SettingsService.Instance.SaveSettings(new BaseSetting { BMFStartPath = program });
                Assert.True((bool)CallJson("?cmd=startbmf&buildcode=B-1")["msg"]);
                // The program isn't waited for, so the file is polled for up to 50 × 100 ms = 5 s.
                for (int i = 0; i < 50 && !File.Exists(output); i++) Thread.Sleep(100);
                Assert.Equal("B-1", File.ReadAllText(output).Trim());
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }

        [Fact]
        public void TalnotixPdfSign_UploadsThePdfTheTerminalSigned_AndNothingOnATerminalError()
        {
            // The back end answers the Test probe, serves the PDF for djbh D-7, and records what
            // is posted to SavePDF; other paths get null.
            string pdf = "%PDF-1.4 test document\n%%EOF\n", uploaded = null, sent = null;
            using (var backEnd = new Loopback((c, body) =>
            {
                string path = c.Request.Url.PathAndQuery;
                if (path == "/api/ClientAPI/Test") return "{\"State\":1}";
                if (path == ApiUrl.TALNOTIX_DZQM_GetPDF + "?djbh=D-7") return pdf;
                if (path != ApiUrl.TALNOTIX_DZQM_SavePDF + "?djbh=D-7") return null;
                uploaded = body;
                return "{\"success\":1}";
            }))
            using (new Terminal())
            {
                // The terminal's own folder, so the signed file goes with it.
                string signed = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TinyTerminalService", "signed.pdf");
                File.WriteAllText(signed, "%PDF-1.4 signed document\n%%EOF\n");
                // The fake terminal decodes the base64 PDF it was sent and answers Result 0, with
                // Body a JSON array whose PdfNewPath names the signed file; the server must upload
                // that file, not the original.
                Terminal.Sign = request =>
                {
                    sent = Encoding.UTF8.GetString(Convert.FromBase64String((string)request["Body"]["pdf"]));
                    return new JObject { ["Result"] = 0, ["Body"] = new JArray(new JObject { ["PdfNewPath"] = signed }).ToString() }.ToString();
                };
                JObject result = CallJson("?cmd=talnotix_pdfsign&djbh=D-7&origin=http://127.0.0.1:" + backEnd.Port);
                Assert.Equal("{\"success\":1}", (string)result["msg"]);
                Assert.Equal(pdf, sent);
                Assert.Contains("%PDF-1.4 signed document\n%%EOF\n", uploaded);
                Assert.DoesNotContain("test document", uploaded);

                uploaded = null;
                // Result 1 makes the terminal's Body text the msg, and nothing is uploaded.
                Terminal.Sign = request => new JObject { ["Result"] = 1, ["Body"] = "用户取消签字" }.ToString();
                result = CallJson("?cmd=talnotix_pdfsign&djbh=D-7&origin=http://127.0.0.1:" + backEnd.Port);
                Assert.Equal("用户取消签字", (string)result["msg"]);
                Assert.Null(uploaded);
            }
        }

        [Fact]
        public void Read001AndRead003_With汇利斯通_ReadTheCardOnTheTerminal_Read003SavesItToTheBackEnd()
        {
            string saved = null;
            Directory.CreateDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "temp", "photo"));
            SettingsService.Instance.SaveSettings(new DeviceConfig { CardReader = CardReaderType.汇利斯通 });
            try
            {
                using (new Terminal())
                {
                    JObject card = CallJson("?cmd=read001&type=&param=0");
                    Assert.Equal(1, (int)card["success"]);
                    Assert.Equal("张三", (string)card["message"]["mc"]);
                    Assert.Equal("110105194912310021", (string)card["message"]["sfzh"]);
                    // qsrq and zzrq are the two halves of the terminal's Expire value.
                    Assert.Equal("20200101", (string)card["message"]["qsrq"]);
                    Assert.Equal("20300101", (string)card["message"]["zzrq"]);
                    Assert.True(File.Exists((string)card["message"]["photopath"]));
                    // Calls records "Type Mode" for each request, so this shows the card was read
                    // through DevicePower ReadIdCard.
                    Assert.Contains("DevicePower ReadIdCard", Terminal.Calls);

                    using (var backEnd = new Loopback((c, body) =>
                    {
                        if (c.Request.Url.PathAndQuery == "/api/ClientAPI/Test") return "{\"State\":1}";
                        if (c.Request.Url.PathAndQuery != ApiUrl.SaveSFZXX) return null;
                        saved = body;
                        return "{\"success\":1,\"lasterror\":\"\",\"key\":\"K-1\"}";
                    }))
                    {
                        // read003 reads the card again and posts it to SaveSFZXX, returning the
                        // back end's key.
                        JObject stored = CallJson("?cmd=read003&type=&param=0&djbh=D-9&origin=http://127.0.0.1:" + backEnd.Port);
                        Assert.Equal(1, (int)stored["success"]);
                        Assert.Equal("K-1", (string)stored["message"]["key"]);
                        Assert.Contains("110105194912310021", saved);
                    }
                }
            }
            finally
            {
                SettingsService.Instance.SaveSettings(new DeviceConfig());
            }
        }

        [Fact]
        public void Read001_With安成_ReadsTheCardFromTheDeviceServiceAtXT_MQ_IP()
        {
            SettingsService.Instance.SaveSettings(new DeviceConfig { CardReader = CardReaderType.安成 });
            // The TYPE=0 request is acknowledged and any other gets the card at once, so no
            // waiting polls happen.
            using (var device = new Loopback((c, body) => body.Contains("TYPE=0")
                ? "{\"STATE\":\"00\"}"
                : "{\"STATE\":\"00\",\"NAME\":\"李四\",\"IDC\":\"430100199001010011\",\"CARD_PHOTO\":\"AQID\",\"STARTANDENDDATE\":\"20200101-20400101\"}"))
            try
            {
                MySetting.Save(new CommonSetting { XT_MQ_IP = "http://127.0.0.1:" + device.Port + "/ac" });
                JObject card = CallJson("?cmd=read001&type=&param=0");
                Assert.Equal(1, (int)card["success"]);
                Assert.Equal("李四", (string)card["message"]["mc"]);
                Assert.Equal("20400101", (string)card["message"]["zzrq"]);
                Assert.Equal(new byte[] { 1, 2, 3 }, File.ReadAllBytes((string)card["message"]["photopath"]));
            }
            finally
            {
                SettingsService.Instance.SaveSettings(new DeviceConfig());
            }
        }

        /// <summary>
        /// The self-service terminal's local service on 127.0.0.1, installed where the client looks for it (the program's
        /// folder: the runner's here) while a test uses it. The client reads the port once, so one terminal serves all tests.
        /// </summary>
        sealed class Terminal : IDisposable
        {
            /// <summary>
            /// Shared by all tests and locked, since the handler adds to it while test code reads
            /// it.
            /// </summary>
            public static readonly List<string> Calls = new List<string>();
            /// <summary>The whole reply to a SignaturePDF request.</summary>
            public static Func<JObject, string> Sign;
            /// <summary>
            /// Static, so the whole run uses one port, which fits a client that reads the port only
            /// once.
            /// </summary>
            static readonly Loopback Service = new Loopback((c, body) =>
            {
                JObject request = JObject.Parse(body);
                lock (Calls) Calls.Add(((string)request["Type"] + " " + (string)request["Mode"]).Trim());
                if ((string)request["Type"] == "SignaturePDF") return Sign(request);
                // Modes other than ReadIdCard get Body "/"; ReadIdCard gets a card record whose
                // photo is a generated PNG.
                string reply = (string)request["Mode"] != "ReadIdCard" ? "/" : new JObject
                {
                    ["Name"] = "张三", ["Sex"] = "男", ["Folk"] = "汉", ["BirthDay"] = "19491231", ["ID"] = "110105194912310021",
                    ["Address"] = "北京市", ["Agency"] = "公安局", ["Expire"] = "20200101-20300101", ["photo"] = Png()
                }.ToString();
                return new JObject { ["Result"] = 0, ["State"] = 0, ["Body"] = reply }.ToString();
            });
            static readonly string Dir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TinyTerminalService");

            public Terminal()
            {
                Directory.CreateDirectory(Dir);
                string exe = Path.Combine(Dir, "TinyTerminalService.exe");
                // The exe is only a shell stub made executable, so the client finds a program in
                // the folder.
                File.WriteAllText(exe, "#!/bin/sh\n");
                Process.Start("chmod", "+x \"" + exe + "\"").WaitForExit();
                // config.ini tells the client, under [HttpApi] PORT, where the fake service
                // listens.
                File.WriteAllText(Path.Combine(Dir, "config.ini"), "[HttpApi]\nPORT=" + Service.Port + "\n");
            }

            /// <summary>
            /// Deletes the whole folder, including any signed.pdf a test put there.
            /// </summary>
            public void Dispose() { Directory.Delete(Dir, true); }

            /// <summary>
            /// A 2×2 PNG encoded as base64, used as the card photo.
            /// </summary>
            static string Png()
            {
                using (var bmp = new System.Drawing.Bitmap(2, 2))
                using (var ms = new MemoryStream())
                {
                    bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                    return Convert.ToBase64String(ms.ToArray());
                }
            }
        }
    }
}
