/*
 * Drives an Android tablet from the PC over adb: it starts or stops apps, reboots, installs
 * packages, sets up adb port forwarding and exchanges JSON-encoded DataInfo messages with the
 * tablet app over a SocketTool connection. Most requests follow one pattern: ClearRead drops stale
 * input, Send frames the message with a 0xff marker and a length prefix, and Read waits for the
 * next 0xff-framed reply. The shared instance is reached through Instance, which logs into
 * DataInterface first and reconnects when the socket is closed; the private helpers also reconnect
 * on their own. Screen viewing runs on its own thread with a second socket on the next port up and
 * hands decoded frames to ScreenViewCallback. Several operations also report business events or
 * upload the sent content through DataInterface.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Windows.Forms;
using Newtonsoft.Json.Linq;
namespace ImmovablePropertyExhibitionLib
{
    #region 静态字段和静态属性
    /// <summary>
    /// 消息列表  
    /// </summary>
    public class ADBListener
    {
        #region 操作
        /// <summary>
        /// 单例对象
        /// </summary>
        private static ADBListener instance = null;

        /// <summary>
        /// 实例属性 强制单例
        /// </summary>
        public static ADBListener Instance
        {
            // Each access runs the login check and the connection check, not just the first one,
            // so a dropped socket is rebuilt the next time any caller reaches for Instance.
            get
            {
                //检测是否已经登录
                if (!DataInterface.Instance.IsLogin)
                {
                    //账号登录
                    DataInterface.Instance.Login();
                }
                // The constructor is private, so this is the only place an ADBListener is built;
                // it uses the static InstancePort and InstanceLPort as they stand at first access,
                // so changing them later has no effect on the existing instance.
                if (instance == null)
                { 
                    // Construction also launches the tablet app and makes up to five connection
                    // attempts, so the first access can take a noticeable time.
                    instance = new ADBListener(InstancePort,InstanceLPort);
                }
                // Covers both a failed construction, where Socket may still be null, and a
                // connection that closed later.
                if (instance.Socket == null || !instance.Socket.IsOpen)
                {
                    instance.initTcp();
                }
                return instance;
            }
        }

        /// <summary>
        /// 打开应用
        /// </summary>
        /// <param name="appType">应用类型</param>
        public static void OpenApp(AppType appType)
        {
            // The initial value is always replaced by the switch below; App and any type without
            // its own case fall to the default, which starts the same main activity.
            string appName = "com.welsanex.immovablepropertyexhibition/com.welsanex.immovablepropertyexhibition.MainActivity";
            // Only the component string is chosen here; what is done with it is decided by the
            // if-chain below, so types such as Reboot, Shutdown and HOME go through the default
            // case without using appName.
            switch (appType)
            {
                case AppType.Settings:
                    appName = "com.android.settings/com.android.settings.Settings ";
                    break;
                case AppType.ActivityPicker:
                    // ActivityPicker and TextToSpeechSettings are started with their package/
                    // prefix, like Settings above.
                    appName = "com.android.settings/com.android.settings.ActivityPicker ";
                    break;
                case AppType.TextToSpeechSettings:
                    appName = "com.android.settings/com.android.settings.TextToSpeechSettings ";
                    break;
                case AppType.CloseApp:
                    appName = "com.welsanex.immovablepropertyexhibition ";
                    break;
                default:
                    appName = "com.welsanex.immovablepropertyexhibition/com.welsanex.immovablepropertyexhibition.MainActivity ";
                    break;
            }

            // CloseApp uses force-stop with the bare package name, while every type not matched in
            // this chain is started with am start and the package/activity string.
            if (appType == AppType.CloseApp)
            {
                // Each command runs from the directory that holds adb.exe, so the relative name
                // adb.exe resolves there.
                Tools.RunExe(new string[] { "adb.exe shell am force-stop " + appName }, LibInfo.AdbFileInfo.DirectoryName, 1);
            }
            else if (appType == AppType.Reboot)
            {
                // Reboot and Shutdown only differ by the -p flag, which makes the device power off
                // instead of restarting.
                Tools.RunExe(new string[] { "adb.exe shell reboot" }, LibInfo.AdbFileInfo.DirectoryName, 1);
            }
            else if (appType == AppType.Shutdown)
            {
                // Shutdown is sent as reboot -p, the power-off form of the reboot command.
                Tools.RunExe(new string[] { "adb.exe shell reboot -p" }, LibInfo.AdbFileInfo.DirectoryName, 1);
            }
            else if (appType == AppType.HOME)
            {
                // Sends a HOME key event, returning the tablet to its launcher without stopping
                // the app.
                Tools.RunExe(new string[] { "adb.exe shell input keyevent HOME" }, LibInfo.AdbFileInfo.DirectoryName, 1);
            }
            else
                Tools.RunExe(new string[] { "adb.exe shell am start " + appName }, LibInfo.AdbFileInfo.DirectoryName, 1);
        }
        #endregion


        #region 字段，属性
        /// <summary>
        /// 是否创建屏幕观看线程
        /// </summary>
        private bool screenView = false;
        /// <summary>
        /// 屏幕观看线程
        /// </summary>
        private System.Threading.Thread ScreenViewThread;
        /// <summary>
        /// 屏幕观看回调线程
        /// </summary>
        /// <param name="bitmap"></param>
        public delegate void ScreenViewCallbackHandle(Bitmap bitmap);
       /// <summary>
        /// 屏幕观看回调
        /// </summary>
        public ScreenViewCallbackHandle ScreenViewCallback;
        /// <summary>
        /// 使用网络
        /// </summary>
        public static bool UseNet = false;

        /// <summary>
        /// 端口
        /// </summary>
        public int PORT { get; private set; }
        /// <summary>
        /// 端口
        /// </summary>
        private int RPORT { get; } = 9999;
        /// <summary>
        /// 端口
        /// </summary>
        public int LPORT { get; private set; } = 8080;

        /// <summary>
        /// 实例化对象端口
        /// </summary>
        public static int InstancePort = 8880;
        /// <summary>
        /// 实例化 本地端口
        /// </summary>
        public static int InstanceLPort = 8080;
        /// <summary>
        /// 当前页面 
        /// </summary>
        private RouteGoType routeGo { get; set; } = RouteGoType.Home;

        /// <summary>
        /// 首页提示
        /// </summary>
        private string homeTips { get; set; } = "";

        /// <summary>
        /// 签名提示 
        /// </summary>
        private string autographTips { get; set; } = "";
        /// <summary>
        /// 服务评价 其它原因
        /// </summary>
        public string Reasons { get; private set; } = "";
        #endregion


        #region Socket及相关函数

        /// <summary>
        /// 是否连接
        /// </summary>
        public bool IsConnect { get { return Socket != null && Socket.IsOpen; } }


        /// <summary>
        /// TCP客户端
        /// </summary>
        private SocketTool Socket { get; set; }

        /// <summary>
        /// 初始化TCP客户端
        /// </summary>
        private ADBListener(int port = 8880,int LPort = 8080)
        {
            // PORT is the local end of the adb forward that initTcp sets up and the port the
            // command socket connects to.
            PORT = port;
            LPORT = LPort;
            // The tablet app is started before connecting so that something is listening behind
            // the forwarded port.
            OpenApp(AppType.App);
            // Five attempts in all: after a failure the counter drops, the loop breaks once it
            // reaches zero, and between attempts it waits 100 ms, so at most four sleeps (400 ms).
            int cntTemp = 5;
            while (!initTcp())
            {
                cntTemp--;
                if (cntTemp == 0)
                {
                    break;
                }
                System.Threading.Thread.Sleep(100);
            }
        }

        /// <summary>
        /// 初始化TCP 客户端端口
        /// </summary>
        /// <returns></returns>
        bool initTcp()
        {
            // Clearing screenView makes a running screen-view thread leave its loop, since that
            // loop runs only while the flag is set.
            screenView = false;
            try
            {
                string ip = "127.0.0.1";

                // UseNet is static, so it switches every connection to the fixed network host;
                // PORT is then overwritten, which also moves the screen-view socket to PORT + 1.
                if (UseNet)
                {
                    ip = "10.175.10.12";
                    PORT = 9999;
                }
                else
                { 
                    // The forward list is rebuilt from scratch: every existing forward is removed,
                    // then PORT maps to RPORT, the fixed 8880 maps to 9999, and PORT + 1 maps to
                    // RPORT + 1, the pair the screen-view socket uses.
                    Tools.RunExe(new string[] 
                    {
                        "adb.exe forward --remove-all",
                        $"adb.exe forward tcp:{PORT} tcp:{RPORT}",
                        "adb.exe forward tcp:8880 tcp:9999",
                        $"adb.exe forward tcp:{PORT+1} tcp:{RPORT+1}"
                    }, LibInfo.AdbFileInfo.DirectoryName, 1);
                }
                // The previous socket is disposed before replacing it, so its connection is not
                // left open once the new SocketTool is assigned.
                if(Socket!=null)
                    Socket.Dispose();
                // Only a SocketException from here or from the adb step is turned into a false
                // return; any other exception leaves this method.
                Socket = new SocketTool(ip, PORT);

                return true;
            }
            catch (System.Net.Sockets.SocketException e)
            {
                // On failure the disposed socket object stays assigned, so the IsOpen checks in
                // the callers decide whether to retry.
                if (Socket != null)
                    Socket.Dispose();
                Console.WriteLine("Fail to connect server");
                Console.WriteLine(e.ToString());
                return false;
            }
        }
        

        /// <summary>
        /// 析构函数释放内存
        /// </summary>
        ~ADBListener()
        {
            // Waits up to 100 ms for the screen-view thread to end on its own before aborting it;
            // any exception from Join or Abort is ignored.
            if (ScreenViewThread != null)
            {
                try
                {
                    ScreenViewThread.Join(100);
                    ScreenViewThread.Abort();
                }
                catch
                {

                }
            }
            // Clears both forward and reverse adb mappings for the device, not only those this
            // instance created.
            Tools.RunExe(new string[] { "adb.exe forward --remove-all", "adb.exe reverse --remove-all" }, LibInfo.AdbFileInfo.DirectoryName, 1);
            if(Socket!=null)
                Socket.Dispose();
            Socket = null;
        }

        #endregion

        #region
        /// <summary>
        /// 清除读取
        /// </summary>
        private void ClearRead()
        {
            // Tries one reconnect before giving up; if the socket is still not open the call does
            // nothing.
            if (Socket == null || !Socket.IsOpen)
                initTcp();
            // Second check after the reconnect attempt: initTcp can leave Socket null or closed.
            if (Socket == null || !Socket.IsOpen)
                return;
            // Discards any unread bytes so that an old reply is not taken as the answer to the
            // request about to be sent.
            Socket.ClearRead();
        }
        /// <summary>
        /// 发送消息
        /// </summary>
        /// <param name="data"> </param>
        /// <param name="offset">偏移量 </param>
        /// <param name="len"> </param>
        /// <returns> </returns>
        private int Send(byte[] data, int offset = 0, int len = -1)
        {
            // Returns -1 when no connection can be made, so callers cannot tell a send failure
            // from a short send unless they check for -1.
            if (Socket == null || !Socket.IsOpen)
                initTcp();
            if (Socket == null || !Socket.IsOpen)
                return -1;

            // With the default -1 the rest of the array from offset is sent, e.g. a 10-byte array
            // with offset 2 sends 8 bytes.
            if (len == -1)
                len = data.Length - offset;
            try
            {
                // The frame is a single 0xff marker byte, then the length prefix, then the
                // payload; Read on the receiving side looks for this same marker and expects a
                // four-byte length after it.
                Socket.Send(new byte[] { 0xff }, 0, -1);
                Socket.Send(Tools.ToHBytes(len), 0, -1);
                // Returns what SocketTool.Send reports for the payload only; the marker and length
                // bytes are not counted.
                return Socket.Send(data, offset, len);
            }
            catch (System.Net.Sockets.SocketException)
            {
                // After a socket error the connection is rebuilt for the next call, but this
                // message is not resent.
                initTcp();
                return -1;
            }
        }
        /// <summary>
        /// 读取信息
        /// </summary>
        /// <param name="data">数据</param>
        /// <param name="size">长度</param>
        /// <param name="timeOut">超时</param>
        /// <returns>读取的长度</returns>
        private int Read(out byte[] data, int size = -1, int timeOut = 3000)
        {
            // data stays null on every path that does not read a payload, which is how callers
            // detect timeouts and errors.
            data = null;
            try
            {
                if (Socket == null || !Socket.IsOpen)
                    initTcp();
                if (Socket == null || !Socket.IsOpen)
                    return -1;
                // t is an absolute deadline; each read below gets only the time left until it, so
                // the marker search and length read together stay within timeOut.
                long t = (long)Tools.GetTimeStamp() + timeOut;
                while (Tools.GetTimeStamp() < t)
                {
                    byte[] ffByte;
                    // Bytes that are not 0xff are skipped one at a time until a marker arrives or
                    // the deadline passes.
                    if (Socket.Read(out ffByte, 1, Convert.ToInt32(t - Tools.GetTimeStamp())) == 1 && ffByte.Length == 1 && ffByte[0] == 0xff)
                    {
                        byte[] r2;
                        // A short length field ends the search and the method returns 0 with data
                        // null.
                        if (Socket.Read(out r2, 4, Convert.ToInt32(t - Tools.GetTimeStamp())) != 4 || r2.Length != 4)
                            break;
                        int ir2 = Tools.ToHInt(r2);
                        // A zero length is a valid empty reply: it returns 0 and data stays null.
                        if (ir2 == 0)
                        {
                            return ir2;
                        }
                        // The payload read gets the full timeOut again instead of the time left,
                        // so one call can wait up to about twice timeOut.
                        return Socket.Read(out data, ir2, timeOut);


                    }
                }

                // Reached when the deadline passes without a marker or after a short length field;
                // 0 with null data, not -1.
                return 0;
            }
            catch
            {
                // Any exception, including from SocketTool or the length conversion, is reported
                // as -1 with data null.
                return -1;
            }
        }


        #endregion

        #region 界面跳转
        /// <summary>
        /// 当前页面
        /// </summary>
        public RouteGoType RouteGo
        {
            get
            {
                return routeGo;
            }
            set
            {
                #region 数据传递
                // The path defaults to "/", which the switch below also uses for Home and every
                // route without its own case.
                DataInfo dataInfo = new DataInfo
                {
                    code = 0,
                    type = DataType.RouteGo,
                    data = "/"
                };
                #endregion


                try
                {
                    // Home ends the current business, HOMEDIV leaves it as it is, and every other
                    // route starts one; failures here are ignored so the page change is still
                    // sent.
                    if (value == RouteGoType.Home)
                        DataInterface.Instance.EndBusiness();
                    else if (value != RouteGoType.HOMEDIV)
                        DataInterface.Instance.StartBusiness();
                }
                catch
                {

                }

                try
                {
                    // The field is set before the message is sent, so RouteGo reports the new page
                    // even if the tablet never receives it.
                    routeGo = value;
                    switch (routeGo)
                    {
                        case RouteGoType.PDF:
                            dataInfo.data = "/PDF";
                            break;
                        case RouteGoType.Loading:
                            dataInfo.data = "/Loading";
                            break;
                        case RouteGoType.ReadCard:
                            dataInfo.data = "/ReadCard";
                            break;
                        case RouteGoType.Fingerprint:
                            dataInfo.data = "/Fingerprint";
                            break;
                        case RouteGoType.Autograph:
                            dataInfo.data ="/Autograph";
                            break;
                        case RouteGoType.ServiceEvaluation:
                            dataInfo.data = "/ServiceEvaluation";
                            break;
                        case RouteGoType.MiniDiv:
                            dataInfo.data = "/MiniDiv";
                            break;
                        case RouteGoType.Custom:
                            dataInfo.data = "/Custom";
                            break;
                        case RouteGoType.InfoShow:
                            dataInfo.data = "/InfoShow";
                            break;
                        default:
                            dataInfo.data = "/";
                            break;
                    }
                    // The reply is read and discarded only to keep request and answer paired; a
                    // later request would otherwise receive this answer.
                    ClearRead();
                    Send(Tools.ToBytes(Tools.ToJsonString(dataInfo)));
                    Read(out _);

                }
                catch
                {

                }

            }
        }
        #endregion

        /// <summary>
        /// 连接请求 pad 端需要根据握手界面进行调
        /// </summary>
        public void Handshake()
        {
            // Same request/acknowledge pattern as the other commands; the reply content is not
            // checked.
            ClearRead();
            DataInfo dataInfo = new DataInfo
            {
                code = 0,
                type = DataType.Handshake,
                data = "",
                mode = 0
            };
            Send(Tools.ToBytes(Tools.ToJsonString(dataInfo)));
            Read(out _);
        }
        /// <summary>
        /// 音量增加
        /// </summary>
        public void VolumeUp()
        {
            // mode 1 on a Volume message raises the volume; VolumeDown sends the same message with
            // mode -1.
            ClearRead();
            DataInfo dataInfo = new DataInfo
            {
                code = 0,
                type = DataType.Volume,
                data = "",
                mode = 1
            };
            Send(Tools.ToBytes(Tools.ToJsonString(dataInfo)));
            Read(out _);
        }
        /// <summary>
        /// 音量降低
        /// </summary>
        public void VolumeDown()
        {
            // Identical to VolumeUp except mode is -1.
            ClearRead();
            DataInfo dataInfo = new DataInfo
            {
                code = 0,
                type = DataType.Volume,
                data = "",
                mode = -1
            };
            Send(Tools.ToBytes(Tools.ToJsonString(dataInfo)));
            Read(out _);
        }

        /// <summary>
        /// 发送正在说话的消息
        /// </summary>
        public void Say(string message)
        {
            // The message text goes unchanged in data; exceptions from sending are swallowed, so a
            // failed Say is silent.
            DataInfo dataInfo = new DataInfo();
            dataInfo.code = 0;
            dataInfo.type = DataType.Speak;
            dataInfo.data = message;
            try
            {

                ClearRead();
                Send(Tools.ToBytes(Tools.ToJsonString(dataInfo)));
                Read(out _);
            }
            catch 
            {
            }
            return;
        }
        /// <summary>
        /// 更新首页提示
        /// </summary>
        public string HomeTips
        {
            get
            {
                return homeTips;
            }
            set
            {
                // The new text is stored first and then pushed as an UpdateInfo message with the
                // HomeTips mode.
                homeTips = value;
                ClearRead();
                DataInfo dataInfo = new DataInfo();
                dataInfo.code = 0;
                dataInfo.type = DataType.UpdateInfo;
                dataInfo.data = homeTips;
                dataInfo.mode = Convert.ToInt32(ModeType.HomeTips);

                Send(Tools.ToBytes(Tools.ToJsonString(dataInfo)));
                Read(out _);
            }

        }
        /// <summary>
        /// 签名内容
        /// </summary>
        public string AutographTips
        {
            get
            {
                return autographTips;
            }
            set
            {
                // Stores the text, pushes it to the tablet, then uploads the same text as a
                // business file through DataInterface.
                autographTips = value;
                ClearRead();
                DataInfo dataInfo = new DataInfo();
                dataInfo.code = 0;
                dataInfo.type = DataType.UpdateInfo;
                dataInfo.data = autographTips;
                dataInfo.mode = Convert.ToInt32(ModeType.AutographTips);
                Send(Tools.ToBytes(Tools.ToJsonString(dataInfo)));
                Read(out _);
                // The text is turned into bytes with Tools.ToBytes and uploaded as a .txt file; an
                // exception from the upload leaves the setter after the tablet has already been
                // updated.
                using (Stream stream = new MemoryStream(Tools.ToBytes(autographTips)))
                {
                    DataInterface.Instance.UploadBusinessData(FileType.mediealInfo, "text/plan", "签名确认内容.txt", stream);
                }
            }

        }
        /// <summary>
        /// 初始化资源跳转界面 加载中的方法
        /// </summary>
        /// <param name="loadingTipsInfo">jsonInfo格式</param>
        public void UpdateLoadingTips(LoadingTipsInfo loadingTipsInfo)
        {
            // The tips object is serialized to JSON and nested as a string inside the outer
            // DataInfo JSON.
            ClearRead();
            DataInfo dataInfo = new DataInfo
            {
                code = 0,
                type = DataType.UpdateInfo,
                data = Tools.ToJsonString(loadingTipsInfo),
                mode = Convert.ToInt32(ModeType.Loading)
            };

            Send(Tools.ToBytes(Tools.ToJsonString(dataInfo)));
            Read(out _);
        }
        /// <summary>
        /// 初始化医护人员资源
        /// </summary>
        /// <param name="workerInfo">jsonInfo格式</param>
        public void UpdateWorkerInfo(WorkerInfo workerInfo)
        {
            // Like UpdateLoadingTips, the worker object travels as a JSON string inside the
            // DataInfo data field.
            ClearRead();
            DataInfo dataInfo = new DataInfo
            {
                code = 0,
                type = DataType.UpdateInfo,
                data =Tools.ToJsonString(workerInfo),
                mode = Convert.ToInt32(ModeType.Worker)
            };
            Send(Tools.ToBytes(Tools.ToJsonString(dataInfo)));          
            Read(out _);
            // After the tablet is updated, the same worker JSON is uploaded as a business file.
            using (Stream stream = new MemoryStream(Tools.ToBytes(Tools.ToJsonString(workerInfo))))
            {
                DataInterface.Instance.UploadBusinessData(FileType.mediealInfo, "text/json", "更新工作着消息.json", stream);
            }
        }
        #region 安装

        /// <summary>
        /// 安装tts插件 
        /// </summary>
        public static void InstallTTS()
        {
            // The relative path is resolved against the directory RunExe runs in, the adb.exe
            // directory.
            Install("./com.iflytek.tts-1.0.apk");
        }

        /// <summary>
        /// 安装
        /// </summary>
        /// <param name="apkName"></param>
        public static void Install(string apkName)
        {
            // Double quotes are removed from the name and the whole name is wrapped in quotes, so
            // a path with spaces stays one argument; null becomes an empty name.
            Tools.RunExe(new string[] { "adb.exe install \"" + (apkName ?? "").Replace("\"", "") + "\"" }, LibInfo.AdbFileInfo.DirectoryName, 100);
        }

        /// <summary>
        /// Pdf 操作  
        /// </summary>
        /// <param name="pdf">pdf对象</param>
        /// <param name="bmp">图片</param>
        /// <returns>操作是否成功</returns>
        public bool Draw(PDF pdf, Bitmap bmp)
        {
            // Handshakes and then asks the tablet, through notice id 15, for a point and the
            // screen size; the reply is JSON with x, y, w and h.
            Instance.Handshake();
            //获取坐标   
            JObject jObject = Tools.ToJSON(Instance.Notice(new NoticeInfo() { id = 15, data = "" }));
            // Each value is parsed as an integer; a missing key or a non-integer value throws out
            // of Draw.
            float x = Convert.ToInt32(jObject["x"].ToString());
            float y = Convert.ToInt32(jObject["y"].ToString());
            //屏幕尺寸
            float w = Convert.ToInt32(jObject["w"].ToString());
            float h = Convert.ToInt32(jObject["h"].ToString());

            // Any zero value counts as no position, and the PDF is left unchanged.
            if (x == 0 || y == 0 || w == 0 || h == 0)
            {
                return false;
            }
            // Only the size of the first page is used to scale the screen point.
            SizeF pdfSize = pdf.GetPage(0);

            //转换坐标
            x = x / w * pdfSize.Width;
            // Screen coordinates are scaled to page units, e.g. x = 400 on a w = 800 screen with a
            // 600-wide page gives x = 300.
            y = y / h * pdfSize.Height;
            // The stamp is a tenth of the page width, e.g. 60 on a 600-wide page, with half of it,
            // 30, used to centre it.
            float sw = pdfSize.Width / 10; //签名盖章宽度
            float sw_ = sw / 2;
            // The stamp is centred on the point: its height keeps the bitmap's aspect, e.g. a
            // 200x100 bitmap at width 60 is 30 high, so with x = 300 it is placed at left 270 and
            // 15 above y.
            pdf.SetStamp(x - sw_, y - (sw_ * bmp.Height / bmp.Width), sw, sw * bmp.Height / bmp.Width);
            pdf.Draw(bmp);
            pdf.Save();
            return true;
        }
        #endregion

        #region 服务评价
        /// <summary>
        /// 评价类型 
        /// </summary>
        /// <returns>评价类型</returns>
        public ServiceEvaluationType ServiceEvaluation
        {
            get
            {
                // Asks the tablet for the user's rating; the reply's data field is a JSON array of
                // the rating value and a reason text.
                ClearRead();
                DataInfo dataInfo = new DataInfo();
                dataInfo.code = 0;
                dataInfo.type = DataType.ServiceEvaluation;
                dataInfo.data = "";
                dataInfo.mode = 0;
                Send(Tools.ToBytes(Tools.ToJsonString(dataInfo)));

                // Uses the default 3000 ms timeout; without a reply the result is None.
                Read(out var data);
                if (data != null)
                {
                    try
                    {
                        // Any parse error, a missing element or a non-numeric rating falls to the
                        // outer catch and returns None.
                        JArray jArray = JArray.Parse(Tools.ToObject<DataInfo>(Tools.ByteToString(data)).data);
                        ServiceEvaluationType sevt = (ServiceEvaluationType)Convert.ToInt32(jArray[0]);
                        Reasons = jArray[1].ToString();
                        try
                        {
                            // Bad, General and Good map to scores 1, 3 and 5 for DataInterface;
                            // failures to report are ignored and the rating is still returned.
                            switch (sevt)
                            {
                                case ServiceEvaluationType.Bad:
                                    DataInterface.Instance.EvaluateBusiness(1);
                                    break;
                                case ServiceEvaluationType.Good:
                                    DataInterface.Instance.EvaluateBusiness(5);
                                    break;
                                case ServiceEvaluationType.General:
                                    DataInterface.Instance.EvaluateBusiness(3);
                                    break;
                                default:
                                    // For any other rating the reason is cleared, so Reasons only
                                    // keeps text that came with Bad, General or Good.
                                    Reasons = "";
                                    break;

                            }
                        }
                        catch
                        {
                        }
                        return sevt;
                    }
                    catch
                    {
                    }
                }
                // Returned when no reply arrives or the reply cannot be parsed.
                return ServiceEvaluationType.None;
            }
        }
        #endregion

        #region 屏幕截图
        /// <summary>
        /// 获取截图
        /// </summary>
        /// <returns>截图</returns>
        [Obsolete]
        public System.Drawing.Bitmap ScreenShot
        {
            get
            {
                // Single screenshot request over the command socket; the reply's data field is a
                // Base64 image.
                ClearRead();
                DataInfo dataInfo = new DataInfo();
                dataInfo.code = 0;
                dataInfo.type = DataType.TakeScreenShot;
                dataInfo.data = "";
                dataInfo.mode = Convert.ToInt32(ModeType.Worker);
                Send(Tools.ToBytes(Tools.ToJsonString(dataInfo)));

                Read(out var data);
                if (data == null)
                {
                    return null;
                }
                try
                {
                    // Returns null instead of throwing when the reply is not valid JSON or not a
                    // decodable image.
                    return Tools.Base64ToBitmap(Tools.ToObject<DataInfo>(Tools.ByteToString(data)).data);
                }
                catch
                {
                }
                return null;

            }
        }


        /// <summary>
        /// 屏幕观看 需要设置回调函数
        /// </summary>
        public bool ScreenView
        {
            get
            {
                return screenView;
            }
            set
            {
                // Setting the same value again does nothing, so turning it on twice does not start
                // a second thread.
                if (screenView == value)
                    return;
                screenView = value;
                // An old thread is stopped whenever the value changes, before a new one may be
                // started.
                if (ScreenViewThread != null)
                {
                    try
                    {
                        ScreenViewThread.Join(100);
                        ScreenViewThread.Abort();
                    }
                    catch
                    {

                    }
                }
                // Turning off only needs the flag change and the stop above; the thread's loop
                // also ends on the cleared flag.
                if (value)
                {
                    // Starting needs an open socket and a callback; otherwise the flag is turned
                    // back off, including when Socket is null.
                    if (Socket == null || !Socket.IsOpen || ScreenViewCallback == null)
                    {
                        screenView = false;
                        return;
                    }
                    // code 1 with TakeScreenShot asks the tablet to start streaming, unlike the
                    // code 0 single-shot request in ScreenShot.
                    DataInfo dataInfo = new DataInfo();
                    dataInfo.code = 1;
                    dataInfo.type = DataType.TakeScreenShot;
                    dataInfo.data = "";
                    dataInfo.mode = 0;
                    Send(Tools.ToBytes(Tools.ToJsonString(dataInfo)));
                    // No reply means the tablet did not accept the request, so the flag is reset
                    // and no thread is started.
                    Read(out var data);
                    if (data == null)
                    {
                        screenView = false;
                        return;
                    }

                    // The thread uses a separate socket, so streaming frames do not mix with
                    // command replies on the main socket.
                    ScreenViewThread = new System.Threading.Thread(new System.Threading.ThreadStart(() =>
                    {
                        string ip = "127.0.0.1";
                        if (UseNet)
                        {
                            ip = "10.175.10.12";
                            PORT = 9999;
                        }
                        SocketTool Socket;
                        try
                        {
                            // PORT + 1 matches the PORT + 1 to RPORT + 1 adb forward made in
                            // initTcp.
                            Socket = new SocketTool(ip, PORT + 1);
                        }
                        catch (SocketException)
                        {
                            screenView = false;
                            return;
                        }
                        try
                        {
                            // The loop ends when screenView is cleared by the setter, by initTcp,
                            // or by the finally block below.
                            while (screenView)
                            {
                                try
                                {
                                    // Each frame is polled with a single 0xff byte; the tablet
                                    // answers with a four-byte header.
                                    Socket.Send(new byte[] { 0xff });
                                    // A header that does not arrive within 100 ms is not fatal:
                                    // pending input is dropped and the next frame is requested.
                                    if (Socket.Read(out byte[] lenSumByte, 4, 100) != 4)
                                    {
                                        Socket.ClearRead();
                                        continue;
                                    }

                                    // Check byte: start from the first header byte and AND in the
                                    // second and third bytes each plus one; e.g. for ff 00 00 the
                                    // result is 0xff & 1 & 1 = 1, so the fourth byte must be 1.
                                    byte lenSUM = lenSumByte[0];
                                    for (int i = 1; i < 3; i++)
                                    {
                                        lenSUM &= (byte)(lenSumByte[i] + 1);
                                    }
                                    // A header that fails the check is discarded together with
                                    // anything still pending, resynchronizing on the next poll.
                                    if (lenSUM != lenSumByte[3])
                                    {
                                        Socket.ClearRead();
                                        continue;
                                    }
                                    Bitmap data = null;
                                    // A first header byte of 0xff selects an encoded image with
                                    // only a length; any other value selects raw pixel data with
                                    // width, height and length.
                                    if (lenSumByte[0] == 0xff) //传输图片
                                    {
                                        Socket.Read(out var lenByte, 4, 100);
                                        if (lenByte == null || lenByte.Length != 4)
                                        {
                                            Socket.ClearRead();
                                            continue;
                                        }

                                        var len = Tools.ToHInt(lenByte);
                                        if (len <= 0)
                                        {
                                            Socket.ClearRead();
                                            continue;
                                        }
                                        // Lengths above 1048575 bytes are rejected and the input
                                        // is flushed rather than read.
                                        if (len > 1048575)
                                        {
                                            Socket.ClearRead();
                                            continue;
                                        }
                                        // The image body gets up to 1000 ms; a short read skips
                                        // the frame without flushing.
                                        Socket.Read(out var bitmapData, len, 1000);
                                        if (bitmapData == null || bitmapData.Length != len)
                                        {
                                            continue;
                                        }
                                        // Tools.ByteToBitmap decodes the received bytes into the
                                        // Bitmap passed to the callback.
                                        data = Tools.ByteToBitmap(bitmapData);
                                    }
                                    else
                                    {
                                        // Raw frames carry width, height and data length as three
                                        // four-byte fields in that order.
                                        Socket.Read(out var lenByte, 4, 100);
                                        if (lenByte == null || lenByte.Length != 4)
                                        {
                                            continue;
                                        }
                                        var width = Tools.ToHInt(lenByte);
                                        // Width and height must each be between 1 and 20479;
                                        // otherwise the frame is skipped.
                                        if (width <= 0 || width >= 20480)
                                        {
                                            continue;
                                        }

                                        Socket.Read(out var lenByte2, 4, 100);
                                        if (lenByte2 == null || lenByte2.Length != 4)
                                        {
                                            continue;
                                        }
                                        var height = Tools.ToHInt(lenByte2);
                                        if (height <= 0 || height >= 20480)
                                        {
                                            continue;
                                        }


                                        Socket.Read(out var lenByte3, 4, 100);
                                        if (lenByte3 == null || lenByte3.Length != 4)
                                        {
                                            continue;
                                        }
                                        // The data length is checked only for being positive; it
                                        // is not compared with width and height here.
                                        var len = Tools.ToHInt(lenByte3);
                                        if (len <= 0)
                                        {
                                            continue;
                                        }
                                        Socket.Read(out var Rgb565Data, len, 1000);
                                        if (Rgb565Data == null || Rgb565Data.Length != len)
                                        {
                                            continue;
                                        }

                                        // Tools.ToBitmap builds the image from the raw bytes using
                                        // the width and height read above.
                                        data = Tools.ToBitmap(Rgb565Data, width, height);
                                    }

                                    try
                                    {
                                        // The callback runs on this background thread, so a
                                        // Windows Forms handler has to marshal to the UI thread
                                        // itself; its exceptions are ignored.
                                        ScreenViewCallback(data);
                                    }
                                    catch
                                    {
                                    }
                                }
                                catch
                                {
                                    // Any other exception in an iteration ends the thread; the
                                    // outer finally still disposes the socket and clears the flag.
                                    return;
                                }
                                finally
                                {
                                    // The 1 ms sleep runs after every iteration, including skipped
                                    // frames, so the polling loop yields between frames.
                                    System.Threading.Thread.Sleep(1);
                                }
                            }
                        }
                        finally
                        {
                            // The stream socket belongs to this thread only and is disposed here;
                            // clearing screenView makes the ScreenView getter report false.
                            Socket.Dispose();
                            screenView = false;
                        }
                    }));
                    ScreenViewThread.Start();

                }

            }
        }
        #endregion

        #region 通知
        /// <summary>
        /// 通知平板点击或者执行函数对象 
        /// </summary>
        /// <param name="noticeInfo"></param>
        /// <returns>返回数据（字符串型）</returns>
        public string Notice(NoticeInfo noticeInfo)
        {
            // Sends a NoticeInfo as JSON to the tablet and returns the data string from its reply,
            // or null.
            ClearRead();
            DataInfo dataInfo = new DataInfo();
            dataInfo.code = 0;
            dataInfo.type = DataType.UpdateInfo;
            dataInfo.data = Tools.ToJsonString(noticeInfo);
            dataInfo.mode = Convert.ToInt32(ModeType.Notice);
            Send(Tools.ToBytes(Tools.ToJsonString(dataInfo)));
            // Uses the default 3000 ms timeout; nothing is uploaded when no reply arrives.
            Read(out var data);
            if (data == null)
            {
                return null;
            }
            // The notice is uploaded as a business file only after a reply was received.
            using (Stream stream = new MemoryStream(Tools.ToBytes(Tools.ToJsonString(noticeInfo))))
            {
                DataInterface.Instance.UploadBusinessData(FileType.mediealInfo, "text/json", "通知接口消息.json", stream);
            }
            try
            {
                // A reply that cannot be parsed as DataInfo gives null.
                return Tools.ToObject<DataInfo>(Tools.ByteToString(data)).data;
            }
            catch
            {
            }
            return null;

        }
        #endregion

        /// <summary>
        /// 临时接口，设置视频画面
        /// </summary>
        public Bitmap VideoShow
        {
            set
            {
                // Frames are forwarded only while the current page is InfoShow; a null bitmap is
                // sent as null data through notice id 3002.
                if (routeGo == RouteGoType.InfoShow)
                    Notice(new NoticeInfo() { data = value == null ? null : Tools.ToBase64(value), id = 3002 });
            }
        }
        /// <summary>
        /// 开始录音
        /// </summary>
        public bool startRecording()
        {
            // mode 1 on a Recording message starts recording; stopRecording sends mode 0.
            DataInfo dataInfo = new DataInfo
            {
                code = 0,
                type = DataType.Recording,
                data = null,
                mode = 1
            };


            // The reply is required; a timeout or empty reply returns false.
            Send(Tools.ToBytes(Tools.ToJsonString(dataInfo)));
            Read(out var data);
            if (data == null)
            {
                return false;
            }
            try
            {
                // Only a reply with code 1 counts as started.
                return Tools.ToObject<DataInfo>(Tools.ByteToString(data)).code == 1;
            }
            catch
            {
            }
            return false;
        }

        /// <summary>
        /// 停止录音
        /// </summary>
        /// <param name="path">存储路径</param>
        public bool stopRecording(string path)
        {
            // mode 0 stops recording; the reply carries the recording as Base64 in its data field.
            DataInfo dataInfo = new DataInfo
            {
                code = 0,
                type = DataType.Recording,
                data = null,
                mode = 0
            };


            Send(Tools.ToBytes(Tools.ToJsonString(dataInfo)));
            Read(out var data);
            if (data == null)
            {
                return false;
            }
            try
            {
                DataInfo dataInfo_ = Tools.ToObject<DataInfo>(Tools.ByteToString(data));
                // Only code 1 means the recording was returned; any other code leaves path
                // untouched and returns false.
                if (dataInfo_.code == 1)
                {
                    // Tools.Base64ToOriFile writes the decoded recording to path; an exception
                    // while writing is caught and returns false.
                    Tools.Base64ToOriFile(dataInfo_.data, path);
                    return true;
                }
            }
            catch
            {
            }
            return false;
        }
    }

}
#endregion
