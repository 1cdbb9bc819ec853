/*
 * Tests the camera classes against config files under a fresh temporary folder per test. xUnit
 * builds a new CameraTests for each test, so the constructor's new GUID folder means no test sees
 * another test's saves. The tests cover configs saved as the settings dialogs save them and read
 * back by the cameras, and behaviour with no video device. They also cover the liveness login over
 * a Loopback HTTP server and the order of release against a running detection. The last two reach
 * private members through reflection.
 */
using System;
using System.IO;
using System.Reflection;
using System.Threading;
using Newtonsoft.Json.Linq;
using VelsaTo.Camera;
using VelsaTo.Camera.Config;
using VelsaTo.Common.Helpers;
using Xunit;

namespace VelsaTo.Camera.Tests
{
    public class CameraTests
    {
        public CameraTests()
        {
            MySetting.CONFIG_BASE_DIR = Path.Combine(Path.GetTempPath(), "VelsaTo.Camera.Tests", Guid.NewGuid().ToString("N"));
        }

        [Fact]
        public void ConfigsSavedAsTheSettingsDialogsDo_AreReadByTheirCameras()
        {
            // FormConfig_DocCamera: MySetting.Save<CameraConfig_Doccamera>(config, "Camera")
            var doc = new CameraConfig_Doccamera { CameraType_S = 捷宇摄像头类型_副.人脸识别, SaveType = 保存格式.黑白 };
            // Only element 1 is set, so the read-back {0, 3} also checks that element 0 keeps its
            // default.
            doc.ResultionIndex[1] = 3;
            doc.CameraRotate[1] = (摄像头旋转)Enum.Parse(typeof(摄像头旋转), "逆时针90");
            Assert.True(MySetting.Save(doc, "Camera"));
            var docCamera = new ScanCamera_Doccamera();
            Assert.Equal(捷宇摄像头类型_副.人脸识别, docCamera.config.CameraType_S);
            Assert.Equal(保存格式.黑白, docCamera.config.SaveType);
            Assert.Equal(new[] { 0, 3 }, docCamera.config.ResultionIndex);
            // The rotation saved from the parsed enum name must come back from GetCamRotate as the
            // short value 3.
            Assert.Equal((short)3, docCamera.config.GetCamRotate(1));

            // FormConfig_Comm: MySetting.Save(config, Name, "Camera"); the page's camera reads that name
            var comm = new CameraConfig_Comm { Name = new[] { "USB Camera", "NULL" } };
            comm.CameraRotate[0] = 摄像头旋转._90;
            Assert.True(MySetting.Save(comm, "CameraConfig_CommScan", "Camera"));
            var commCamera = new ScanCamera_Comm("CameraConfig_CommScan");
            Assert.Equal("USB Camera", commCamera.config.Name[0]);
            // Assert.Equal on enums compares values, so this passes only if _90 and 顺时针90度 share
            // one underlying value.
            Assert.Equal(摄像头旋转.顺时针90度, commCamera.config.CameraRotate[0]);
            // A config name that was never saved yields a default config whose first Name is
            // empty.
            Assert.Equal("", new ScanCamera_Comm("CameraConfig_CommPhoto1").config.Name[0]);

            // FormConfig_Eloam saves CameraConfig_Eloam.json, apart from the CSMQ camera's file
            var eloam = new CameraConfig_Eloam { MainCameraRotate = 摄像头旋转.上下180 };
            eloam.CameraIndex[1] = 2;
            Assert.True(MySetting.Save(eloam, "Camera"));
            Assert.Equal(2, new ScanCamera_Eloam().config.CameraIndex[1]);
            // The CSMQ camera reads its own file, so the Eloam save leaves its rotation at the
            // default 不旋转.
            Assert.Equal(摄像头旋转.不旋转, new ScanCamera_CSMQ().config.MainCameraRotate);
        }

        [Fact]
        public void CommonCamera_WithNoVideoDevice_NeitherOpensNorTakesAPhoto()
        {
            var camera = new ScanCamera_Comm("CameraConfig_CommScan");
            // With no video device Init, Power and TakePhoto all fail, LastError gets a message
            // and no photo file is written.
            Assert.False(camera.Init());
            Assert.Equal(0, camera.GetVideoDevices().Count);
            Assert.False(camera.Power());
            Assert.False(camera.isConnected);
            Assert.False(string.IsNullOrEmpty(camera.LastError));
            string file = Path.Combine(MySetting.CONFIG_BASE_DIR, "photo", "1.jpg");
            Assert.False(camera.TakePhoto(file));
            Assert.False(File.Exists(file));
            camera.Dispose();
            Assert.True(camera.isDispose);
        }

        [Fact]
        public void LivenessLogin_PostsFaceWithConnectionId_AndLogsInOnlyOnSuccess()
        {
            string path = null;
            JObject posted = null;
            string result = "请先完成签到";
            using (var server = new Loopback((c, body) =>
            {
                path = c.Request.Url.AbsolutePath;
                posted = JObject.Parse(body);
                // The handler reads the captured result when each request arrives, so changing it
                // later changes the next reply.
                return new JObject { ["State"] = 1, ["Result"] = result }.ToString();
            }))
            {
                var control = new CameraScan_JY_Detection();
                control.SetArgs("conn-7", server.Url);
                // Login is private, so it is called by reflection; Invoke returns its bool boxed.
                MethodInfo login = typeof(CameraScan_JY_Detection).GetMethod("Login", BindingFlags.NonPublic | BindingFlags.Instance);

                // State 1 alone is not enough: with any Result other than "success", Login returns
                // false and IsLogin stays false.
                Assert.False((bool)login.Invoke(control, new object[] { "RkFDRQ==" }));
                Assert.False(control.IsLogin);
                Assert.Equal("/api/ClientAPI/LivingFaceLogin", path);
                Assert.Equal("conn-7", (string)posted["ConnectionId"]);
                Assert.Equal("RkFDRQ==", (string)posted["base64Img"]);

                result = "success";
                Assert.True((bool)login.Invoke(control, new object[] { "RkFDRQ==" }));
                Assert.True(control.IsLogin);
            }
        }

        /// <summary>A liveness camera whose check takes a while; it notes a release that comes during a check.</summary>
        class SlowLivenessCamera : AxDOCCAMERAOCXLib.AxDoccameraOcx
        {
            /// <summary>
            /// Set only during the 500 ms that each detection call takes.
            /// </summary>
            public readonly ManualResetEventSlim Detecting = new ManualResetEventSlim();
            public bool ReleasedDuringDetect;
            public override bool bLivingBodyDetect(float visThreshold, float nirThreshold)
            {
                Detecting.Set();
                Thread.Sleep(500);
                Detecting.Reset();
                return false;
            }
            /// <summary>
            /// Notes whether the release came while a detection was running.
            /// </summary>
            public override bool bUnInitLivingBody() { ReleasedDuringDetect |= Detecting.IsSet; return true; }
            public override bool bStopPlay4() => true;
            public override bool bStopPlay() => true;
        }

        [Fact]
        public void LivenessLoop_DisconnectReleasesTheCameraOnlyAfterTheRunningDetection()
        {
            const BindingFlags priv = BindingFlags.NonPublic | BindingFlags.Instance;
            var control = new CameraScan_JY_Detection();
            var camera = new SlowLivenessCamera();
            // Injecting the camera and the connected flag lets LoopTakePhoto run detections
            // without hardware.
            typeof(CameraScan_JY_Detection).GetField("m_camera", priv).SetValue(control, camera);
            typeof(CameraScan_JY_Detection).GetField("m_bIsConnected", priv).SetValue(control, true);
            var loop = new Thread(() => typeof(CameraScan_JY_Detection).GetMethod("LoopTakePhoto", priv).Invoke(control, null));
            loop.Start();
            // The disconnect is issued only once a detection is under way, so it lands inside the
            // 500 ms window.
            Assert.True(camera.Detecting.Wait(5000));

            // toolBtnDisConnect_Click
            typeof(CameraScan_JY_Detection).GetMethod("DisConnectCam", priv).Invoke(control, null);
            // The release must not overlap the running check, and the loop must still end within
            // five seconds after the disconnect.
            Assert.False(camera.ReleasedDuringDetect);
            Assert.True(loop.Join(5000));
        }
    }
}
