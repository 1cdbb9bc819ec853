/*
 * Runs a face-login camera panel. On load, a background task opens the infrared and main streams,
 * then polls for a live face about every 600 ms and posts each captured image, as Base64, to the
 * login endpoint at Host. The polling loop and the disconnect path share m_bIsConnected and
 * m_camLock, so a disconnect from the UI ends the loop at its next check. Messages from the worker
 * thread reach the list box through ListBox_AddMsg, which moves the call onto the UI thread.
 * SetArgs should set Host and ConnectionId before a login attempt, because Login reads both on
 * every try.
 */
using System;
using System.Windows.Forms;
using System.Threading;
using System.Drawing;
using System.IO;
using VelsaTo.Common.Helpers;

namespace VelsaTo.Camera
{
    public partial class CameraScan_JY_Detection : UserControl
    {
        public string ConnectionId { get; set; }
        public string Host { get; set; }
        /// <summary>
        /// Holds the last failure recorded by ConnectCamera or the button handlers; Login reports
        /// its failures through m_strErrorMsg instead.
        /// </summary>
        public DalteTia.LogModule.YWMessage LastError => m_sLastError;
        private DalteTia.LogModule.YWMessage m_sLastError;
        /// <summary>
        /// 登陆是否成功
        /// </summary>
        public bool IsLogin { get; private set; } = false;
        //状态
        private volatile bool m_bIsConnected = false;
        // LoopTakePhoto's camera calls and DisConnectCam hold this, so the camera is not released under a detection.
        private readonly object m_camLock = new object();
        /// <summary>
        /// Holds the text of the latest login failure. Login writes it and LoopTakePhoto reads it
        /// for its retry message, both on the worker thread.
        /// </summary>
        private string m_strErrorMsg;

        public CameraScan_JY_Detection()
        {
            InitializeComponent();
            toolBarCamOp.Location = new Point(0, 0);
        }

        void CameraScan_JY_Load(object sender, EventArgs e)
        {
            // Connecting and polling run on a pool thread, so the control's Load event does not
            // wait on the camera. The loop starts only when ConnectCamera succeeds, so a failed
            // open leaves nothing running.
            System.Threading.Tasks.Task.Factory.StartNew(() =>
            {
                if (ConnectCamera())
                {
                    LoopTakePhoto();
                }
            });
        }

        /// <summary>
        /// 打开活体相机
        /// </summary>
        /// <returns></returns>
        private bool ConnectCamera()
        {
            try
            {
                //人脸匹配初始化
                m_camera.iInitFaceMatch(0);

                //打开红外摄像头
                bool bret = m_camera.bStopPlay();
                m_camera.bStopPlay4();
                bool eee = m_camera.bStartPlay4(1);
                // The infrared stream is started before the main one. If it fails, DisConnectCam
                // releases the detection memory and stops both streams before false is returned.
                if (!eee)
                {
                    ListBox_AddMsg("打开红外摄像头失败!");
                    DisConnectCam();
                    return false;
                }
                m_camera.vSetResolution(2);

                //打开摄像 
                eee = m_camera.bStartPlay6(0);
                if (!eee)
                {
                    ListBox_AddMsg("打开摄像头失败!");
                    return false;
                }

                m_camera.bSetMode(5);

                ListBox_AddMsg("打开摄像头成功");
                // This is set only after both streams are up. LoopTakePhoto's while condition
                // reads it, so it must be true before the loop starts.
                m_bIsConnected = true;
                return true;
            }
            catch (Exception ex)
            {
                ListBox_AddMsg("打开摄像头异常：" + ex.Message);
                // The error is logged here, not shown; toolBtnConnect_Click shows it when that
                // button started the open.
                m_sLastError.Message = "打开摄像头异常：" + ex.Message;
                m_sLastError.DetailMsg = ex.ToString();
                m_sLastError.Type = DalteTia.LogModule.消息类型.其他消息;
                DalteTia.MessageShow.WriteLog(m_sLastError);
                return false;
            }
        }

        /// <summary>
        /// 关闭活体相机
        /// </summary>
        /// <returns></returns>
        private bool DisConnectCam()
        {
            lock (m_camLock)
            {
                // Resources are released in this order: detection memory, then the infrared
                // stream, then the main stream. The return value is only the main stream's stop
                // result. Because m_bIsConnected is cleared inside the lock, the loop sees false
                // once it takes the lock.
                m_camera.bUnInitLivingBody();//摄像头关闭——释放活体检测内存
                m_camera.bStopPlay4();// 关红外摄像头
                bool bStatus = m_camera.bStopPlay();// 关普通摄像头
                m_bIsConnected = false;
                return bStatus;
            }
        }


        /// <summary>
        /// 设置连接参数
        /// </summary>
        /// <param name="connectionid"></param>
        /// <param name="host"></param>
        public void SetArgs(string connectionid, string host)
        {
            // Both values are read at every Login call, so changing them while the loop runs
            // affects the next attempt.
            ConnectionId = connectionid;
            Host = host;
        }


        /// <summary>
        /// 点击设置
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void toolBtnSetup_Click(object sender, EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;
            // OpenSetup fills m_sLastError only when it returns false, and that value is what gets
            // shown.
            if (!OpenSetup())
            {
                DalteTia.MessageShow.ShowMsg(m_sLastError);
            }
            Cursor.Current = Cursors.Default;
        }

        private bool OpenSetup()
        {
            try
            {
                return true;
            }
            catch (Exception ex)
            {
                m_sLastError.Message = "打开设置窗口出现异常：" + ex.Message;
                m_sLastError.DetailMsg = ex.ToString();
                m_sLastError.Type = DalteTia.LogModule.消息类型.其他消息;
                return false;
            }
        }

        /// <summary>
        /// 连接摄像头
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void toolBtnConnect_Click(object sender, EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;
            // This opens the streams on the UI thread. Unlike the load path, it does not start
            // LoopTakePhoto, so no automatic login follows.
            if (!ConnectCamera())
            {
                listBox_msg.Items.Add("打开摄像头失败：" + m_sLastError);
                DalteTia.MessageShow.ShowMsg(m_sLastError);
            }
            else
            {
                listBox_msg.Items.Add("打开摄像头成功");
            }
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// 初始化动作活体
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void toolBtnSwitchCam_Click(object sender, EventArgs e)
        {
            try
            {
            }
            catch (Exception ex)
            {
                listBox_msg.Items.Add("初始化动作活体异常：" + ex.Message);
                m_sLastError.Message = "初始化动作活体异常：" + ex.Message;
                m_sLastError.DetailMsg = ex.ToString();
                m_sLastError.Type = DalteTia.LogModule.消息类型.其他消息;
                DalteTia.MessageShow.WriteLog(m_sLastError);
            }
        }


        void toolBtnPhoto_Click(object sender, EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;
            StartLR720_onclick();
            Cursor.Current = Cursors.Default;
        }

        void toolBtnDisConnect_Click(object sender, EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;
            // Clearing m_bIsConnected makes LoopTakePhoto exit at its next while check; the
            // message list is cleared afterwards.
            DisConnectCam();
            listBox_msg.Items.Clear();
            Cursor.Current = Cursors.Default;
        }

        //活体检查
        private void StartLR720_onclick()
        {
            // The two thresholds go to the control's live-body check as they stand. A picture is
            // saved only when the check returns true.
            bool bret = m_camera.bLivingBodyDetect(0.5f, 0.4f);
            if (bret)
            {
                //拍照
                // The photo goes to the program's temp folder under the name "face". It is kept
                // apart from the login upload path.
                string dir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "temp") + "\\";
                // CreateDirectory does nothing when the folder already exists, and every shot uses
                // the same base name.
                Directory.CreateDirectory(dir);
                m_camera.bSaveJPG(dir, "face");
                listBox_msg.Items.Add("拍摄成功：活体");
            }
            else
            {
                listBox_msg.Items.Add("拍摄失败：非活体");
            }
        }

        /// <summary>
        /// 循环拍摄照片
        /// </summary>
        private void LoopTakePhoto()
        {
            //循环拍摄照片，登陆签到
            while (m_bIsConnected)
            {
                bool bret;
                string base64Img = null;
                // A disconnect that came in meanwhile has released the camera: no detection on it.
                lock (m_camLock)
                {
                    bret = m_bIsConnected && m_camera.bLivingBodyDetect(0.5f, 0.4f);
                    // The image is read under the same lock, right after a positive detection, so
                    // the posted picture comes from that detection.
                    if (bret) base64Img = m_camera.sGetBase64();
                }
                if (bret)
                {
                    ListBox_AddMsg("拍摄成功，正在上传数据...");
                    //登陆签到
                    if (Login(base64Img))
                    {
                        ListBox_AddMsg("登陆完成，请返回网页查看...");
                        // On success the camera is released and the loop ends; IsLogin is already
                        // true at this point.
                        DisConnectCam();
                        break;
                    }
                    ListBox_AddMsg("失败(3秒后重试)："+ m_strErrorMsg);
                    // After a failed login the wait is 3000 ms here plus the 600 ms below, so
                    // attempts are about 3.6 s apart. Without a detection, polling repeats every
                    // 600 ms.
                    Thread.Sleep(3000);
                }
                System.Threading.Thread.Sleep(600);
            }
        }

        /// <summary>
        /// ListBox_AddMsg 跨线程调用
        /// </summary>
        /// <param name="msg"></param>
        private void ListBox_AddMsg(string msg)
        {
            //不同线程下不能直接操作控件，需通过Invoke在主线程中执行
            if (listBox_msg.InvokeRequired)
            {
                myDelegate d = new myDelegate(ListBox_AddMsgDelegate);
                // Invoke runs the add on the UI thread and blocks the worker until it has
                // finished.
                this.Invoke(d, msg);
            }
            else
            {
                listBox_msg.Items.Add(msg);
            }
        }
        private delegate void myDelegate(string msg);
        private void ListBox_AddMsgDelegate(string msg)
        {
            listBox_msg.Items.Add(msg);
        }

        /// <summary>
        /// 根据连接id和图片Base64登陆系统
        /// </summary>
        /// <param name="imgBase64"></param>
        private bool Login(string imgBase64)
        {
            try
            {
                // If Host was never set, concatenating null leaves only the ApiUrl path. The body
                // sends the connection id and the image under the names ConnectionId and
                // base64Img.
                string url = Host + ApiUrl.LivingFaceLogin;
                ResponseResult result = HttpHelper.PostToApi(url, new
                {
                    ConnectionId,
                    base64Img = imgBase64,
                });

                // State 0 counts as failure, with the reason in Message. For any other State, only
                // a Result of exactly "success" counts as logged in; any other Result text becomes
                // the error message.
                if (result.State == 0)
                {
                    m_strErrorMsg = result.Message;
                    return false;
                }
                else
                {
                    if (result.Result=="success")
                    {
                        // Only a successful login marks the control logged in.
                        return IsLogin = true;
                    }
                    else
                    {
                        m_strErrorMsg = result.Result;
                        return false;
                    }
                }
            }
            catch (Exception ex)
            {
                // An exception becomes a plain false, and its message is kept for the retry log.
                m_strErrorMsg = ex.Message;
                return false;
            }
        }
    }
}
