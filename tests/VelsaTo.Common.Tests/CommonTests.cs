/*
 * Checks the shared library's settings storage, token handling, HTTP envelope parsing, card and
 * key readers, and file and string helpers. MySetting and SettingsService are saved and read back.
 * A JWT set on CurrentUserInfo is expected to reach HttpHelper's static Token, Origin and
 * TestAPIUrl. The network parts run against Loopback servers whose handlers record the request and
 * choose a reply by path or form field. Because HttpHelper statics and saved settings are shared
 * between tests, each test sets the values it relies on just before its calls.
 */
using System;
using System.IO;
using System.Net;
using System.Threading;
using System.Web;
using JWT;
using JWT.Algorithms;
using JWT.Serializers;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.IDCard;
using VelsaTo.Common.Models;
using VelsaTo.Common.ReadKey;
using VelsaTo.Common.ReadKey.JITCA;
using VelsaTo.Common.Services;
using Xunit;
using static DalteTia.LogModule;

namespace VelsaTo.Common.Tests
{
    public class CommonTests
    {
        /// <summary>
        /// Sets the loopback response's status code and returns the text the handler answers with,
        /// so one expression can give, for example, a 403 with "forbidden".
        /// </summary>
        private static string Reply(HttpListenerContext c, int status, string text) { c.Response.StatusCode = status; return text; }

        [Fact]
        public void MySetting_SavedSettingIsReadBack()
        {
            // Saves under the name "roundtrip" and reads back with the same name into a fresh
            // CommonSetting.
            Assert.True(MySetting.Save(new CommonSetting { XT_MQ_IP = "http://127.0.0.1:9", CS_MQ_IP = "http://127.0.0.1:8" }, "roundtrip"));
            var setting = MySetting.Get(new CommonSetting(), "roundtrip");
            Assert.Equal("http://127.0.0.1:9", setting.XT_MQ_IP);
            // The test expects the value saved through CS_MQ_IP to be readable as
            // CS_MQ_QZServiceIP.
            Assert.Equal("http://127.0.0.1:8", setting.CS_MQ_QZServiceIP);
        }

        [Fact]
        public void SettingsService_WritesDeviceConfigFileThatIsReadBack()
        {
            // The file is deleted first so that File.Exists afterwards proves that this
            // SaveSettings call created it.
            string path = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config", "DeviceConfig.config");
            File.Delete(path);
            Assert.True(SettingsService.Instance.SaveSettings(new DeviceConfig { CardReader = CardReaderType.RTX_SOUTH, RecordType = RecordType.DH_EVS }));
            Assert.True(File.Exists(path));
            var config = SettingsService.Instance.GetSetting<DeviceConfig>();
            // The saved values are RTX_SOUTH and DH_EVS, so these asserts pass only if the enums
            // give those names the same values as 睿拓信 and 大华.
            Assert.Equal(CardReaderType.睿拓信, config.CardReader);
            Assert.Equal(RecordType.大华, config.RecordType);
        }

        [Fact]
        public void CurrentUserInfo_DecodesTokenAndHandsOriginAndTokenToHttpHelper()
        {
            var user = new ApplicationUser { Id = 7, UserName = "zhangsan", TimeStamp = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") };
            // Signed with HS256 using the secret the decoding side checks; the same user signed
            // with "other" below is expected to decode to null.
            string token = new JwtEncoder(new HMACSHA256Algorithm(), new JsonNetSerializer(), new JwtBase64UrlEncoder()).Encode(user, "YOUR_TOKEN_SECRET");
            // Setting Origin and Token on the singleton is expected to update HttpHelper's
            // statics, with TestAPIUrl built as Origin plus "/api/ClientAPI/Test".
            CurrentUserInfo.instance.Origin = "http://127.0.0.1:5";
            CurrentUserInfo.instance.Token = token;
            Assert.Equal("zhangsan", CurrentUserInfo.instance.AppUser.UserName);
            Assert.Equal(token, HttpHelper.Token);
            Assert.Equal("http://127.0.0.1:5", HttpHelper.Origin);
            Assert.Equal("http://127.0.0.1:5/api/ClientAPI/Test", HttpHelper.TestAPIUrl);
            // A token signed with another secret decodes to no user.
            Assert.Null(FunHelper.DeserialiseUser(new JwtEncoder(new HMACSHA256Algorithm(), new JsonNetSerializer(), new JwtBase64UrlEncoder()).Encode(user, "other")));
        }

        [Fact]
        public void HttpHelper_PostToApi_ReadsEnvelope_MapsFailuresToZero_And403IsForbidden()
        {
            // Filled in by the handler so the asserts can see what PostToApi actually sent.
            string lastBody = null, lastToken = null;
            using (var server = new Loopback((c, body) =>
            {
                lastBody = body;
                lastToken = c.Request.Headers["Token"];
                switch (c.Request.Url.AbsolutePath)
                {
                    // Three routes are served: a State 1 envelope with an object Result, a State
                    // -99 error envelope, and a 403 on the path IsForbidden probes; any other path
                    // gets 404.
                    case "/ok": return Reply(c, 200, "{\"State\":1,\"Message\":\"成功\",\"Result\":{\"IP\":\"1.2.3.4\"}}");
                    case "/fail": return Reply(c, 200, "{\"State\":-99,\"Message\":\"服务器错误\",\"Result\":null}");
                    case "/api/ClientAPI/Test": return Reply(c, 403, "forbidden");
                    default: return Reply(c, 404, "");
                }
            }))
            {
                HttpHelper.Token = "tk";
                ResponseResult ok = HttpHelper.PostToApi(server.Url + "/ok", new { djbh = "D1" });
                Assert.Equal(1, ok.State);
                Assert.Equal("成功", ok.Message);
                // Result is a JSON object in the reply, yet it is parsed from ok.Result, so
                // PostToApi is expected to hand nested objects back as JSON text.
                Assert.Equal("1.2.3.4", Newtonsoft.Json.Linq.JObject.Parse(ok.Result)["IP"].ToString());
                // The anonymous object must be posted as compact JSON, with HttpHelper.Token sent
                // in the Token header.
                Assert.Equal("{\"djbh\":\"D1\"}", lastBody);
                Assert.Equal("tk", lastToken);

                // The -99 reply must come back as ResponseResultState.error and keep the server's
                // message.
                ResponseResult fail = HttpHelper.PostToApi(server.Url + "/fail", "");
                Assert.Equal(ResponseResultState.error, fail.State);
                Assert.Equal("服务器错误", fail.Message);

                // A 404 is mapped to State 0 rather than thrown.
                Assert.Equal(0, HttpHelper.Get(server.Url + "/missing").State);

                HttpHelper.TestAPIUrl = server.Url + "/api/ClientAPI/Test";
                string msg = null;
                Assert.True(HttpHelper.IsForbidden(ref msg));
                Assert.Equal("无权访问", msg);
            }
            // Once the server is disposed the probe URL is unreachable, and the parameterless
            // overload is expected to return null rather than true or false.
            Assert.Null(HttpHelper.IsForbidden());
        }

        /// <summary>
        /// Runs ACCardReaderImp against a fake device service. A form without code 0101 gets 400, a
        /// TYPE=0 request gets STATE 00, and any other request gets STATE 01 until polls reaches
        /// readyAfter, then the card record. With readyAfter 3, polls 1 and 2 wait and poll 3
        /// returns the card.
        /// </summary>
        private static SFZXX ReadAC(int readyAfter, out bool ok, out YWMessage error)
        {
            int polls = 0;
            using (var device = new Loopback((c, body) =>
            {
                var form = HttpUtility.ParseQueryString(body);
                if (form["code"] != "0101") return Reply(c, 400, "");
                if (form["TYPE"] == "0") return Reply(c, 200, "{\"STATE\":\"00\",\"MSG\":\"\"}");
                if (++polls < readyAfter) return Reply(c, 200, "{\"STATE\":\"01\",\"MSG\":\"等待\"}");
                return Reply(c, 200, "{\"STATE\":\"00\",\"NAME\":\"张三\",\"IDC\":\"430100199001010011\",\"SEX_CNAME\":\"男\",\"CARD_PHOTO\":\"AQID\",\"STARTANDENDDATE\":\"20200101-20400101\"}");
            }))
            {
                // The reader finds the device through XT_MQ_IP in the default saved CommonSetting,
                // so this overwrites that shared setting.
                MySetting.Save(new CommonSetting { XT_MQ_IP = device.Url + "/ac" });
                var reader = new ACCardReaderImp();
                SFZXX info = null;
                ok = reader.ReadIDCardInfoExt(ref info);
                // LastError is reached through an explicit cast to DalteTia.IIDCardService.
                error = ((DalteTia.IIDCardService)reader).LastError;
                return info;
            }
        }

        [Fact]
        public void ACCardReader_PollsDeviceServiceUntilCardIsRead()
        {
            SFZXX info = ReadAC(3, out bool ok, out _);
            Assert.True(ok);
            Assert.Equal("张三", info.mc);
            Assert.Equal("430100199001010011", info.sfzh);
            // zzrq is expected to be the part of STARTANDENDDATE after the dash.
            Assert.Equal("20400101", info.zzrq);
            Assert.EndsWith("430100199001010011.jpg", info.photopath);
            // The photo file is named after the ID number and must hold the bytes 1, 2, 3 taken
            // from CARD_PHOTO.
            Assert.Equal(new byte[] { 1, 2, 3 }, File.ReadAllBytes(info.photopath));
        }

        [Fact]
        public void ACCardReader_GivesUpAfter600Polls()
        {
            // int.MaxValue keeps the device answering "waiting" forever, so the read must stop by
            // itself and report the retry message.
            ReadAC(int.MaxValue, out bool ok, out YWMessage error);
            Assert.False(ok);
            Assert.Equal("读卡失败.请重试", error.Message);
        }

        [Fact]
        public void JITCAReader_ReportsFailureFromBackendAndFromUnreachableAuthServer()
        {
            // answer is captured by the handler, so reassigning it below changes the next reply
            // without restarting the server.
            string answer = "{\"State\":-1,\"Message\":\"未配置JITCA服务\"}";
            using (var backend = new Loopback((c, body) => Reply(c, 200, answer)))
            {
                HttpHelper.Origin = backend.Url;
                IKeyReader reader = new JITCAReader();
                KeyInfo key = new KeyInfo();
                Assert.False(reader.ReadKeyExt(ref key));
                Assert.Contains("未配置JITCA服务", reader.LastError.Message);

                answer = "{\"State\":1,\"Result\":\"{\\\"IP\\\":\\\"127.0.0.1\\\",\\\"PORT\\\":\\\"1\\\",\\\"FLAG\\\":\\\"0\\\"}\"}";
                Assert.False(reader.ReadKeyExt(ref key));
                Assert.Contains("获取原文认证信息失败", reader.LastError.Message);
                Assert.Null(key.num);
            }
        }

        [Fact]
        public void MyScanDirManager_NumbersNewFilesPastExistingOnes()
        {
            // A unique name per run keeps files from earlier runs from shifting the numbering.
            var dirs = new MyScanDirManager("DJ" + Guid.NewGuid().ToString("N"));
            string dir = dirs.GetDirectoryByCLID("C1");
            Assert.True(Directory.Exists(dir));
            // dir ends with a separator, since file names are appended directly.
            File.WriteAllText(dir + "2.jpg", "");
            File.WriteAllText(dir + "3.jpg", "");
            // With 2.jpg and 3.jpg present the next name is 4.jpg: one past the highest number,
            // not the file count plus one, which would give 3.
            Assert.Equal(dir + "4.jpg", dirs.GetNewFileName("C1"));
            // The C2 folder is empty yet gets page5.jpg, one past the 4 handed out for C1, so
            // numbering is expected to continue across materials of the same manager.
            Assert.Equal(dirs.GetDirectoryByCLID("C2") + "page5.jpg", dirs.GetNewFileName("C2", "page"));
        }

        [Fact]
        public void MyString_GetQueryString_DoesNotMatchAKeyEndingInTheName()
        {
            // "userid=5" ends in "id=", so the expected 7 requires the key to match whole.
            Assert.Equal("7", MyString.GetQueryString("userid=5&id=7", "id"));
        }

        [Fact]
        public void MyIO_ReadFileAByte_ReadsAFileOpenForReadingElsewhere()
        {
            File.WriteAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "open.pdf"), new byte[] { 1, 2, 3 });
            // The stream is opened with FileShare.Read, so ReadFileAByte must ask only for read
            // access to open the file while it stays open; the relative name is resolved against
            // the base directory.
            using (new FileStream(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "open.pdf"), FileMode.Open, FileAccess.Read, FileShare.Read))
            {
                Assert.Equal(new byte[] { 1, 2, 3 }, MyIO.ReadFileAByte("open.pdf"));
            }
        }

        [Fact]
        public void MyIO_GetPostfixStr_GivesEmptyForANameWithoutExtension()
        {
            // Only the last extension counts, and a name with no dot gives an empty string.
            Assert.Equal(".jpg", MyIO.GetPostfixStr("scan.1.jpg"));
            Assert.Equal(string.Empty, MyIO.GetPostfixStr("scan"));
        }

        [Fact]
        public void BJCA_ErrorCode_GetMsg_MatchesExactCodes()
        {
            Assert.Equal("连接服务器错误", VelsaTo.Common.Models.Project.XX_BJCA.BJCA_ErrorCode.GetMsg("400"));
            // A leading space gives the unknown-code text, so codes are matched exactly and not
            // trimmed.
            Assert.Equal("未知代码", VelsaTo.Common.Models.Project.XX_BJCA.BJCA_ErrorCode.GetMsg(" 400"));
        }
    }
}
