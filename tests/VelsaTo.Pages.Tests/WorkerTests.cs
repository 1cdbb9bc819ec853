/*
 * Follows the scan and photo workers up to where they would hand data to their pages, with
 * back-end calls going to a Loopback server. Material lists arrive as XML inside a State/Result
 * envelope and are indexed by column name. Image lists are downloaded into a local folder, and
 * uploads carry the file and the query's user. The tests also cover how WorkBase derives Host and
 * KeyWorld from the query, its running flag, and which ScanType a worker picks from saved
 * settings. HttpHelper.Origin, MySetting.CONFIG_BASE_DIR and saved settings are shared, so tests
 * set them immediately before use, and the config dir is restored in a finally.
 */
using System;
using System.Collections.Specialized;
using System.IO;
using System.Web;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Common.Services;
using VelsaTo.Pages.Scan.Work;
using Xunit;

namespace VelsaTo.Pages.Tests
{
    /// <summary>WPF pages don't load under Mono: the workers are followed up to the page, their back-end calls run against a loopback server.</summary>
    public class WorkerTests
    {
        /// <summary>
        /// Two Table rows whose columns the tests read by name, for example the second row's CLID
        /// c2.
        /// </summary>
        private const string SjclXml = "<NewDataSet><Table><SJMC>身份证</SJMC><CLID>c1</CLID><YS>1</YS></Table><Table><SJMC>合同</SJMC><CLID>c2</CLID><YS>2</YS></Table></NewDataSet>";

        /// <summary>
        /// origin and the Chinese user name are URL-encoded so ParseQueryString gives them back
        /// whole.
        /// </summary>
        private static NameValueCollection Query(string url)
        {
            return HttpUtility.ParseQueryString("cmd=photo&mode=2&DJBH=D001&opid=9&user=" + HttpUtility.UrlEncode("张三") + "&userid=u7&origin=" + HttpUtility.UrlEncode(url));
        }

        [Fact]
        public void Photo2_ListAndUploadGoToTheQueryOrigin_WithTheQueryUser()
        {
            string lastPath = null, lastBody = null;
            using (var server = new Loopback((c, body) =>
            {
                lastPath = c.Request.Url.AbsolutePath; lastBody = body;
                return lastPath.EndsWith("GetPersonPictureList") ? "{\"State\":1,\"Result\":\"" + SjclXml.Replace("\"", "\\\"") + "\"}" : "";
            }))
            {
                // As ScanWork_Photo2.PreWork builds its business object from the worker (whose page is WPF, not loadable here).
                var worker = new WorkBase.WorkBase { QueryString = Query(server.Url) };
                // m_strHost comes from worker.Host, which the worker takes from the query's
                // origin.
                var yw = new YwWork_Photo2(worker.QueryString) { m_strDJBH = "D001", m_strHost = worker.Host, m_strUser = "张三", m_strUserID = worker.QueryString["userid"] };

                var list = yw.GetSJCL();
                Assert.Equal(2, list.Count);
                Assert.Equal("c2", list[1]["CLID"]);
                // The list request carries the case number in the URL query.
                Assert.Contains("djbh=D001", server.LastQuery);

                string file = Path.GetTempFileName();
                File.WriteAllBytes(file, new byte[] { 1, 2, 3 });
                try
                {
                    var info = new SouthCameraScan.ImageInfo { DJBH = "D001", CLID = "p1", FilePath = file, XH = 1 };
                    Assert.True(yw.SaveFileImageWithFile(info));
                    Assert.EndsWith("SetScanPhoto2", lastPath);
                    // The upload body must carry both the query's user name and user id.
                    Assert.Contains("张三", lastBody);
                    Assert.Contains("u7", lastBody);
                }
                finally { File.Delete(file); }
            }
        }

        [Fact]
        public void Scan_MaterialFilesDownloadIntoTheScanFolder_UploadSendsTheFile()
        {
            // The second entry's file name leads out of the folder and is expected to be skipped.
            const string list = "<NewDataSet><Table><imgid>i1</imgid><file_name>1.jpg</file_name><xh>1</xh></Table><Table><imgid>i2</imgid><file_name>../../x.jpg</file_name><xh>2</xh></Table></NewDataSet>";
            string lastPath = null, lastBody = null;
            using (var server = new Loopback((c, body) =>
            {
                lastPath = c.Request.Url.AbsolutePath; lastBody = body;
                // GetScanFile answers with the raw text "JPEGDATA", which becomes the downloaded
                // file's content.
                return lastPath.EndsWith("GetScanFileList") ? "{\"State\":1,\"Result\":\"" + list + "\"}" : lastPath.EndsWith("GetScanFile") ? "JPEGDATA" : "";
            }))
            {
                // This YwWork gets no host of its own; its calls go to HttpHelper.Origin.
                HttpHelper.Origin = server.Url;
                string dir = Path.Combine(Path.GetTempPath(), "scan" + Guid.NewGuid().ToString("N"));
                Directory.CreateDirectory(dir);
                try
                {
                    var yw = new YwWork(HttpUtility.ParseQueryString("DJBH=D001")) { DJBH = "D001", m_strUser = "张三", m_strUserID = "u7" };
                    var images = yw.GetFileImages(dir, "D001", "c1");
                    // The name leading out of the folder is skipped; the other file is fetched into it.
                    Assert.Single(images);
                    Assert.Equal("JPEGDATA", File.ReadAllText(Path.Combine(dir, "1.jpg")));
                    Assert.Equal("i1", images[0].IMGID);

                    Assert.True(yw.SaveFileImageWithFile(images[0]));
                    Assert.EndsWith("SetScanFile", lastPath);
                    // The upload body must contain the file content read from the scan folder.
                    Assert.Contains("JPEGDATA", lastBody);
                    Assert.Contains("u7", lastBody);
                }
                finally { Directory.Delete(dir, true); }
            }
        }

        [Fact]
        public void Photo_ImagesOfARelatedCaseCarryThatCase_AndAFailedDownloadIsLeftOut()
        {
            const string list = "<NewDataSet><Table><imgid>p1</imgid><picturename>1.jpg</picturename><xh>1</xh></Table><Table><imgid>p2</imgid><picturename>2.jpg</picturename><xh>2</xh></Table></NewDataSet>";
            // Downloads whose query contains p2 get a null reply, and that image is expected to be
            // left out of the list.
            using (var server = new Loopback((c, body) => c.Request.Url.AbsolutePath.EndsWith("GetScanPhotoList")
                ? "{\"State\":1,\"Result\":\"" + list + "\"}" : c.Request.Url.Query.Contains("p2") ? null : "JPEGDATA"))
            {
                string dir = Path.Combine(Path.GetTempPath(), "photo" + Guid.NewGuid().ToString("N"));
                Directory.CreateDirectory(dir);
                try
                {
                    var yw = new YwWork_Photo(HttpUtility.ParseQueryString("DJBH=D001")) { m_strDJBH = "D001", m_strHost = server.Url };
                    // The page asks for a related case's images; uploads later go to the case each entry carries.
                    var images = yw.GetFileImages(dir, "D002", "XM1");
                    Assert.Single(images);
                    Assert.Equal("p1", images[0].IMGID);
                    // Each entry carries the case passed to GetFileImages (D002), not the worker's
                    // m_strDJBH (D001).
                    Assert.Equal("D002", images[0].DJBH);
                }
                finally { Directory.Delete(dir, true); }
            }
        }

        [Fact]
        public void WorkerHost_FromOriginElseHostnameAndPort_AndOneRunningWorkerAType()
        {
            // With origin in the query, Host is the origin as given and KeyWorld is the DJBH
            // value.
            var byOrigin = new WorkBase.WorkBase { QueryString = Query("http://127.0.0.1:8080") };
            Assert.Equal("http://127.0.0.1:8080", byOrigin.Host);
            Assert.Equal("D001", byOrigin.KeyWorld);
            var byHost = new WorkBase.WorkBase { QueryString = HttpUtility.ParseQueryString("hostname=localhost&port=81") };
            Assert.Equal("http://localhost:81", byHost.Host);

            Assert.False(byHost.isRunning);
            byOrigin.SetKeyID(3);
            // SetKeyID on one instance is seen through another, so the running flag is shared
            // between instances of the type, and DoClear resets it.
            Assert.True(byHost.isRunning);
            byOrigin.DoClear();
            Assert.False(byHost.isRunning);
        }

        [Fact]
        public void DeviceType_SpecifiedSettingOfTheKindWhenSaved_ElseTheDeviceModel()
        {
            string saved = MySetting.CONFIG_BASE_DIR;
            // Points config storage at a fresh temp folder so these saves don't change other
            // tests' settings.
            MySetting.CONFIG_BASE_DIR = Path.Combine(Path.GetTempPath(), "cfg" + Guid.NewGuid().ToString("N"));
            try
            {
                SettingsService.Instance.SaveSettings(new DeviceConfig { ScanType = ScanType.安成 });
                // With only DeviceConfig.ScanType saved, the photo worker falls back to the device
                // model.
                Assert.Equal(ScanType.安成, new PhotoWorkBase().ScanType);

                MySetting.Save(new CommonSetting { ScanType_Phtoto = ScanType.良田, ScanType_Project = ScanType.XX });
                Assert.Equal(ScanType.良田, new PhotoWorkBase().ScanType);
                Assert.Equal(ScanType.XX, new WorkBase.ProjectWorkBase().ScanType);
                // Once CommonSetting names a kind per worker, photo and project workers use it,
                // while plain WorkBase still takes the device's.
                Assert.Equal(ScanType.安成, new WorkBase.WorkBase().ScanType);
            }
            finally
            {
                Directory.Delete(MySetting.CONFIG_BASE_DIR, true);
                MySetting.CONFIG_BASE_DIR = saved;
            }
        }

        [Fact]
        public void MaterialList_ServiceErrorAndShortNonXmlReplyAreReported()
        {
            string reply = "{\"State\":0,\"Message\":\"无权限\"}";
            using (var server = new Loopback((c, body) => reply))
            {
                HttpHelper.Origin = server.Url;
                var yw = new YwWork(HttpUtility.ParseQueryString("DJBH=D001")) { DJBH = "D001" };
                var ex = Assert.Throws<ApplicationException>(() => yw.GetSJCL());
                // A State 0 reply surfaces as an ApplicationException carrying the server message,
                // and the request query carries ywlx=0.
                Assert.Contains("无权限", ex.Message);
                Assert.Contains("ywlx=0", server.LastQuery);

                reply = "{\"State\":1,\"Result\":\"没有材料\"}";
                // State 1 with a short non-XML Result is also thrown, with that text in the
                // message.
                ex = Assert.Throws<ApplicationException>(() => yw.GetSJCL());
                Assert.Contains("没有材料", ex.Message);

                reply = "{\"State\":1,\"Result\":\"" + SjclXml.Replace("\"", "\\\"") + "\"}";
                Assert.Equal("身份证", yw.GetSJCL()[0]["SJMC"]);
            }
        }
    }
}
