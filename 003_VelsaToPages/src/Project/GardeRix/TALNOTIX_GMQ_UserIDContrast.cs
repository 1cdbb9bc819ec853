/*
 * Runs an identity-card-to-live-face comparison on a terminal device and reports the result to a
 * server. When the window is shown, Start routes the device, plays a voice prompt and polls the
 * card reader on a TimerTask; a card that is read is stored through the idInfo property, which
 * fills the labels on the UI thread, and StartFace then asks the binocular camera for a live
 * comparison. On success, the score and captured image go into uploadData, and UploadData posts
 * them with the card fields and URL parameters, then offers to close or retry. The flags
 * isStartAll and isStartFace are shared by the timer callback, the background tasks and the UI;
 * EndReadIDAndFace clears both, stops the timer, cancels the camera and restores the idle layout.
 */
using VelsaTo.Common.Helpers;
using VelsaTo.Server.Project.TALNOTIX;
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Drawing;
using System.Threading.Tasks;
using System.Windows.Forms;
using TinyTerminalServiceApi;
using TinyTerminalServiceApi.DataInfo;
using TinyTerminalServiceApi.DataMode;

namespace VelsaTo.Pages.Project.GardeRix
{
    public class TALNOTIX_GMQ_UserIDContrast : Form
    {
        /// <summary>
        /// Set in FormClosed so that ShowText stops posting log lines to a closed window.
        /// </summary>
        public bool FormIsClose = false;

        /// <summary>
        /// Filled in two stages: StartFace adds "score" and "photo_compare", then UploadData adds
        /// the card fields and URL values. Dictionary.Add throws on a duplicate key, so EmptyData
        /// must clear it before each new run.
        /// </summary>
        Dictionary<string, string> uploadData
        {
            get;
            set;
        }= new Dictionary<string, string>();

        /// <summary>
        /// A new instance is created by each Start; EmptyData and EndReadIDAndFace end it only when
        /// it is non-null.
        /// </summary>
        TimerTask timerTask;

        /// <summary>
        /// 身份证对象
        /// </summary>
        IdInfo id = null;
        /// <summary>
        /// 判断是否启动全流程
        /// </summary>
        bool isStartAll = true;
        /// <summary>
        /// 判断是否启动获取人像
        /// </summary>
        bool isStartFace = false;

        private IContainer components = null;

        private GroupBox gbVideo;
        private PictureBox plNowVideo;
        private Label tIdInfo_ID;
        private Label tIdInfo_Addr;
        private Label tIdInfo_Expire;
        private Label tIdInfo_Agency;
        private Label tIdInfo_BirthDay;
        private Label tIdInfo_Folk;
        private Label tIdInfo_Sex;
        private Label tIdInfo_Name;
        private PictureBox plNowImg;
        private GroupBox gbPicture;
        private Button btnStart;
        private PictureBox pBox_Header;
        private Label label14;
        private Label label13;
        private Label label12;
        private Label label11;
        private RichTextBox txtShow;
        private Label label10;
        private Button btnToEnd;
        private GroupBox groupBox2;
        private PictureBox pictureBox1;
        private Label label9;
        private Label label6;
        private Label label5;
        private GroupBox groupBox7;

        public TALNOTIX_GMQ_UserIDContrast()
        {
            InitializeComponent();
        }

        /// <summary>
        /// URL中参数
        /// </summary>
        public NameValueCollection UrlParam
        {
            get;
            internal set;
        }
        /// <summary>
        /// 初始化对象
        /// </summary>
        public void UploadData()
        {
            // With no URL parameters or no card read, nothing is posted and no dialog appears.
            if (UrlParam == null)
                return;

            if (id == null)
                return;

            IdInfo _idInfo = idInfo;
            uploadData.Add("Name", _idInfo.Name);
            uploadData.Add("Sex", _idInfo.Sex);
            uploadData.Add("BirthDay", _idInfo.BirthDay);
            uploadData.Add("Agency", _idInfo.Agency);
            uploadData.Add("Folk", _idInfo.Folk);
            uploadData.Add("ID", _idInfo.ID);
            uploadData.Add("Address", _idInfo.Address);
            uploadData.Add("photo", _idInfo.photo);
            uploadData.Add("Expire", _idInfo.Expire);

            //topmost为FALSE
            TopMost = false;
            // NameValueCollection returns null for a missing key, so an absent "rylx" or "djbh" is
            // sent as a null value.
            uploadData.Add("rylx", UrlParam["rylx"]);
            uploadData.Add("djbh", UrlParam["djbh"]);

            string postUrl = VelsaTo.Common.Helpers.HttpHelper.Origin + "/" + ApiUrl.TALNOTIX_GWQ_SAVE_SFZXX;
            ShowText("正在上传数据...");
            // The reply text is matched exactly against "true" and "false"; any other text is
            // written to the log as is.
            string result = VelsaTo.Common.Helpers.HttpHelper.HttpPostToApi(postUrl, uploadData);
            if (result == "true")
            {
                // UploadData runs on the StartFace background task, so the voice prompt and dialog
                // are posted to the UI thread.
                BeginInvoke(new Action(() =>
                {
                    TALNOTIXApiService.TTS("人证识别成功");
                    // The score shown here is the camera response message that StartFace stored
                    // under "score" before calling UploadData.
                    if (MessageBox.Show("比对分数为【" + uploadData["score"] + "】,识别通过，即将退出。", "比对成功",
                        MessageBoxButtons.OK, MessageBoxIcon.Information) == DialogResult.OK)
                    {
                        Hide();
                        Close();
                    }
                }));

            }
            else if (result == "false")
            {
                BeginInvoke(new Action(() =>
                {
                    TALNOTIXApiService.TTS("人证识别失败");
                    if (MessageBox.Show("比对分数为【" + uploadData["score"] + "】,识别未通过，是否重新重新比对，否则退出程序？", "比对失败，是否重新比对？",
                        MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.OK)
                    {
                        // A retry goes through Start, whose EmptyData clears uploadData and the
                        // card before the next read.
                        Start();
                    }
                    else
                    {
                        Hide();
                        Close();
                    }
                }));

            }
            else
            {
                ShowText(result);
            }
        }

        /// <summary>
        /// 开始
        /// </summary>
        void Start()
        {
            // The whole startup runs on a thread-pool task, so device calls do not block the
            // window.
            Task.Factory.StartNew(() =>
            {
                //该设置使UI跨线程更新
                Control.CheckForIllegalCrossThreadCalls = false;
                // Must come first: it re-arms isStartAll, which the tick handler checks, and ends
                // any earlier timer. It touches controls from this worker thread, which relies on
                // the cross-thread check disabled just above.
                EmptyData();
                ShowText("启动人证对比功能...");
                // If the device cannot be routed, the run is cancelled and the idle layout
                // restored before any card read starts.
                TinyTerminalServiceApi.ResponseResult responseResult = TALNOTIXApiService.Route(RouteType.IDContrast);
                if (responseResult.Status != ResponseStatus.Success)
                {
                    EndReadIDAndFace();
                    ShowText("启动失败，设备未准备就绪，请稍后重试");
                    return;
                }
                TinyTerminalServiceApi.ResponseResult responseResult2 = TALNOTIXApiService.TTS("请刷身份证");
                if (responseResult2.Status != ResponseStatus.Success)
                {
                    EndReadIDAndFace();
                    ShowText("播放语音失败");
                    return;
                }

                /*设备配置就绪，开始到读取身份证模块*/
                timerTask = new TimerTask();
                // Each tick calls timer_ReadID_Tick until a card is read or the run is cancelled.
                timerTask.Start(timer_ReadID_Tick, 300);
                ShowText("正在读取身份证信息...");
            });


        }

        /// <summary>
        /// 清空数据
        /// </summary>
        void EmptyData()
        {
            btnStart.Hide();
            btnToEnd.Show();
            gbPicture.Hide();
            plNowImg.Image = null;
            gbVideo.Show();
            // Setting the property to null also blanks the card labels and photo.
            this.idInfo = null;
            txtShow.Text = string.Empty;
            uploadData.Clear();
            if (timerTask != null)
            {
                timerTask.End();
            }
            this.isStartAll = true;
        }

        /// <summary>
        /// 身份证对象
        /// </summary>
        IdInfo idInfo
        {
            // Reads return the backing field without touching the UI.
            get
            {
                return id;
            }
            set
            {
                id = value;
                // Invoke waits for the UI thread, so the setter returns only after the labels show
                // the new card.
                Invoke(new Action(() =>
                {
                    if (id == null)
                    {
                        pBox_Header.Image = null;
                        tIdInfo_Name.Text = "";
                        tIdInfo_ID.Text = "";
                        tIdInfo_Sex.Text = "";
                        tIdInfo_Folk.Text = "";
                        tIdInfo_Expire.Text = "";
                        tIdInfo_Addr.Text = "";
                        tIdInfo_Agency.Text = "";
                        tIdInfo_BirthDay.Text = "";
                    }
                    else
                    {
                        // The card photo is copied into a new Bitmap before being shown.
                        pBox_Header.Image = new Bitmap(id.Bitmap);
                        tIdInfo_Name.Text = id.Name;
                        tIdInfo_ID.Text = id.ID;
                        tIdInfo_Sex.Text = id.Sex;
                        tIdInfo_Folk.Text = id.Folk;
                        tIdInfo_Expire.Text = id.Expire;
                        tIdInfo_Addr.Text = id.Address;
                        tIdInfo_Agency.Text = id.Agency;
                        tIdInfo_BirthDay.Text = id.BirthDay;
                    }
                }));

            }
        }

        /// <summary>
        /// A failed or empty read leaves the timer running, so the next tick tries again. Any
        /// exception logs its message and cancels the whole run.
        /// </summary>
        private void timer_ReadID_Tick(object sender, System.Timers.ElapsedEventArgs e)
        {
            try
            {
                TinyTerminalServiceApi.ResponseResult<object> responseResult = TALNOTIXApiService.RunDevice(DeviceType.IDCard, "");
                if (responseResult.Status == ResponseStatus.Success)
                {
                    IdInfo _idInfo = (IdInfo)responseResult.Result;
                    if (_idInfo != null)
                    {
                        // A tick that arrives after cancellation ignores the card.
                        if (!isStartAll)
                        {
                            return;
                        }
                        // The timer is stopped before the face step, so one card read starts only
                        // one comparison.
                        timerTask.End();
                        ShowText("读取身份证信息成功！");
                        this.idInfo = _idInfo;
                        StartFace();
                    }
                }
            }
            catch (Exception exception)
            {
                ShowText(exception.Message);
                EndReadIDAndFace();
            }
        }

        /// <summary>
        /// 启动人像比对
        /// </summary>
        void StartFace()
        {
            // Cancellation between the card read and this call stops the face step here.
            if (!isStartAll)
            {
                return;
            }
            this.isStartFace = true;
            /*等待按钮处理完毕,启动人像比对*/
            ShowText("正在启动人证对比功能...");
            // The routing result is not checked; the camera call below reports any failure.
            TALNOTIXApiService.Route(RouteType.SDKBinocularCameraIDContrast);
            Task.Factory.StartNew(() =>
            {
                // Each outcome of the body calls EndReadIDAndFace, which clears isStartFace, so
                // the loop ends after one pass unless the flag is set again.
                while (isStartFace)
                {
                    if (!isStartFace)
                    {
                        return;
                    }
                    try
                    {
                        TinyTerminalServiceApi.ResponseResult<Bitmap> responseResult = TALNOTIXApiService.BinocularCamera(plNowVideo, this.idInfo, 10, 75, false);
                        if (responseResult.Status != ResponseStatus.Success) //活体检测没通过/插件未启动/双目摄像头未准备就绪
                        {
                            ShowText("获取活体人像信息失败：" + responseResult.Message);
                            EndReadIDAndFace();
                            return;
                        }
                        if (responseResult.Status == ResponseStatus.Success)
                        {
                            // The camera is released and the result panel shown before the upload
                            // starts.
                            EndReadIDAndFace();
                            ShowText("人证比对成功！");
                            Control.CheckForIllegalCrossThreadCalls = false;
                            // A copy is shown so the displayed image is separate from the one
                            // encoded for upload below.
                            Bitmap shownImg = new Bitmap(responseResult.Result);
                            BeginInvoke(new Action(() => plNowImg.Image = shownImg));
                            // Both entries must be added before UploadData, which reads "score"
                            // for its dialog.
                            uploadData.Add("score", responseResult.Message);
                            uploadData.Add("photo_compare", TinyTerminalServiceApi.Tools.ToBase64(responseResult.Result));
                            UploadData();
                        }
                    }
                    catch (Exception ex)
                    {
                        ShowText("人证比对异常：" + ex.Message);
                        EndReadIDAndFace();
                    }

                    System.Threading.Thread.Sleep(300);
                }
            });
        }

        void ShowText(string text)
        {
            if (FormIsClose)
                return;

            this.BeginInvoke(new Action(() =>
            {
                // Each log line is prefixed with a local timestamp to the millisecond and ends
                // with CRLF.
                txtShow.Text+= "["+DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff")+"]:" + text + "\r\n";
                txtShow.ScrollToCaret();
            }));
        }

        /// <summary>
        /// The comparison starts automatically as soon as the window first appears.
        /// </summary>
        private void TALNOTIX_GMQ_UserIDContrast_Shown(object sender, EventArgs e)
        {
            Start();
        }

        private void btnToEnd_Click(object sender, EventArgs e)
        {
            ShowText("取消人证比对。");
            EndReadIDAndFace();
        }

        /// <summary>
        /// Shared by cancel, failure, success and close; calling it more than once only repeats the
        /// same resets.
        /// </summary>
        void EndReadIDAndFace()
        {
            //取消标记位
            isStartAll = false;
            if (timerTask != null)
            {
                timerTask.End();
            }
            isStartFace = false;
            TALNOTIXApiService.CancelBinocularCamera();
            btnStart.Show();
            btnToEnd.Hide();
            gbVideo.Hide();
            gbPicture.Show();
            // Sends the device back to its home route after the camera is cancelled.
            TALNOTIXApiService.Home();
        }

        private void btnStart_Click(object sender, EventArgs e)
        {
            Start();
        }

        /// <summary>
        /// FormIsClose is set before the teardown so that later ShowText calls are ignored.
        /// </summary>
        private void TALNOTIX_GMQ_UserIDContrast_FormClosed(object sender, FormClosedEventArgs e)
        {
            FormIsClose = true;
            EndReadIDAndFace();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// btnStart and btnToEnd share one position, and gbVideo and gbPicture overlap; the code
        /// shows only one of each pair at a time.
        /// </summary>
        private void InitializeComponent()
        {
            this.gbVideo = new GroupBox();
            this.plNowVideo = new PictureBox();
            this.tIdInfo_ID = new Label();
            this.tIdInfo_Addr = new Label();
            this.tIdInfo_Expire = new Label();
            this.tIdInfo_Agency = new Label();
            this.tIdInfo_BirthDay = new Label();
            this.tIdInfo_Folk = new Label();
            this.tIdInfo_Sex = new Label();
            this.tIdInfo_Name = new Label();
            this.plNowImg = new PictureBox();
            this.gbPicture = new GroupBox();
            this.btnStart = new Button();
            this.pBox_Header = new PictureBox();
            this.label14 = new Label();
            this.label13 = new Label();
            this.label12 = new Label();
            this.label11 = new Label();
            this.txtShow = new RichTextBox();
            this.label10 = new Label();
            this.btnToEnd = new Button();
            this.groupBox2 = new GroupBox();
            this.pictureBox1 = new PictureBox();
            this.label9 = new Label();
            this.label6 = new Label();
            this.label5 = new Label();
            this.groupBox7 = new GroupBox();
            this.gbVideo.SuspendLayout();
            ((ISupportInitialize)(this.plNowVideo)).BeginInit();
            ((ISupportInitialize)(this.plNowImg)).BeginInit();
            this.gbPicture.SuspendLayout();
            ((ISupportInitialize)(this.pBox_Header)).BeginInit();
            this.groupBox2.SuspendLayout();
            ((ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.groupBox7.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbVideo
            // 
            this.gbVideo.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.gbVideo.Controls.Add(this.plNowVideo);
            this.gbVideo.Location = new Point(8, 13);
            this.gbVideo.Margin = new Padding(2);
            this.gbVideo.Name = "gbVideo";
            this.gbVideo.Padding = new Padding(2);
            this.gbVideo.Size = new Size(407, 287);
            this.gbVideo.TabIndex = 25;
            this.gbVideo.TabStop = false;
            this.gbVideo.Text = "摄像头视频";
            // 
            // plNowVideo
            // 
            this.plNowVideo.BorderStyle = BorderStyle.FixedSingle;
            this.plNowVideo.Dock = DockStyle.Fill;
            this.plNowVideo.Location = new Point(2, 16);
            this.plNowVideo.Margin = new Padding(2);
            this.plNowVideo.Name = "plNowVideo";
            this.plNowVideo.Size = new Size(403, 269);
            this.plNowVideo.SizeMode = PictureBoxSizeMode.AutoSize;
            this.plNowVideo.TabIndex = 8;
            this.plNowVideo.TabStop = false;
            // 
            // tIdInfo_ID
            // 
            this.tIdInfo_ID.AutoSize = true;
            this.tIdInfo_ID.Location = new Point(60, 45);
            this.tIdInfo_ID.Name = "tIdInfo_ID";
            this.tIdInfo_ID.Size = new Size(41, 12);
            this.tIdInfo_ID.TabIndex = 23;
            this.tIdInfo_ID.Text = "未读取";
            // 
            // tIdInfo_Addr
            // 
            this.tIdInfo_Addr.AutoSize = true;
            this.tIdInfo_Addr.Location = new Point(60, 180);
            this.tIdInfo_Addr.Name = "tIdInfo_Addr";
            this.tIdInfo_Addr.Size = new Size(41, 12);
            this.tIdInfo_Addr.TabIndex = 22;
            this.tIdInfo_Addr.Text = "未读取";
            // 
            // tIdInfo_Expire
            // 
            this.tIdInfo_Expire.AutoSize = true;
            this.tIdInfo_Expire.Location = new Point(60, 157);
            this.tIdInfo_Expire.Name = "tIdInfo_Expire";
            this.tIdInfo_Expire.Size = new Size(41, 12);
            this.tIdInfo_Expire.TabIndex = 21;
            this.tIdInfo_Expire.Text = "未读取";
            // 
            // tIdInfo_Agency
            // 
            this.tIdInfo_Agency.AutoSize = true;
            this.tIdInfo_Agency.Location = new Point(60, 135);
            this.tIdInfo_Agency.Name = "tIdInfo_Agency";
            this.tIdInfo_Agency.Size = new Size(41, 12);
            this.tIdInfo_Agency.TabIndex = 20;
            this.tIdInfo_Agency.Text = "未读取";
            // 
            // tIdInfo_BirthDay
            // 
            this.tIdInfo_BirthDay.AutoSize = true;
            this.tIdInfo_BirthDay.Location = new Point(60, 112);
            this.tIdInfo_BirthDay.Name = "tIdInfo_BirthDay";
            this.tIdInfo_BirthDay.Size = new Size(41, 12);
            this.tIdInfo_BirthDay.TabIndex = 19;
            this.tIdInfo_BirthDay.Text = "未读取";
            // 
            // tIdInfo_Folk
            // 
            this.tIdInfo_Folk.AutoSize = true;
            this.tIdInfo_Folk.Location = new Point(60, 90);
            this.tIdInfo_Folk.Name = "tIdInfo_Folk";
            this.tIdInfo_Folk.Size = new Size(41, 12);
            this.tIdInfo_Folk.TabIndex = 18;
            this.tIdInfo_Folk.Text = "未读取";
            // 
            // tIdInfo_Sex
            // 
            this.tIdInfo_Sex.AutoSize = true;
            this.tIdInfo_Sex.Location = new Point(60, 68);
            this.tIdInfo_Sex.Name = "tIdInfo_Sex";
            this.tIdInfo_Sex.Size = new Size(41, 12);
            this.tIdInfo_Sex.TabIndex = 17;
            this.tIdInfo_Sex.Text = "未读取";
            // 
            // tIdInfo_Name
            // 
            this.tIdInfo_Name.AutoSize = true;
            this.tIdInfo_Name.Location = new Point(60, 27);
            this.tIdInfo_Name.Name = "tIdInfo_Name";
            this.tIdInfo_Name.Size = new Size(41, 12);
            this.tIdInfo_Name.TabIndex = 16;
            this.tIdInfo_Name.Text = "未读取";
            // 
            // plNowImg
            // 
            this.plNowImg.BorderStyle = BorderStyle.FixedSingle;
            this.plNowImg.Dock = DockStyle.Fill;
            this.plNowImg.Location = new Point(2, 16);
            this.plNowImg.Margin = new Padding(2);
            this.plNowImg.Name = "plNowImg";
            this.plNowImg.Size = new Size(401, 269);
            this.plNowImg.SizeMode = PictureBoxSizeMode.Zoom;
            this.plNowImg.TabIndex = 8;
            this.plNowImg.TabStop = false;
            // 
            // gbPicture
            // 
            this.gbPicture.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.gbPicture.Controls.Add(this.plNowImg);
            this.gbPicture.Location = new Point(10, 9);
            this.gbPicture.Margin = new Padding(2);
            this.gbPicture.Name = "gbPicture";
            this.gbPicture.Padding = new Padding(2);
            this.gbPicture.Size = new Size(405, 287);
            this.gbPicture.TabIndex = 23;
            this.gbPicture.TabStop = false;
            this.gbPicture.Text = "活体识别结果";
            // 
            // btnStart
            // 
            this.btnStart.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.btnStart.Location = new Point(646, 4);
            this.btnStart.Name = "btnStart";
            this.btnStart.Size = new Size(114, 29);
            this.btnStart.TabIndex = 26;
            this.btnStart.Text = "重新开始人证对比";
            this.btnStart.UseVisualStyleBackColor = true;
            this.btnStart.Click += new EventHandler(this.btnStart_Click);
            // 
            // pBox_Header
            // 
            this.pBox_Header.Dock = DockStyle.Right;
            this.pBox_Header.Location = new Point(570, 16);
            this.pBox_Header.Margin = new Padding(2);
            this.pBox_Header.Name = "pBox_Header";
            this.pBox_Header.Size = new Size(180, 187);
            this.pBox_Header.SizeMode = PictureBoxSizeMode.Zoom;
            this.pBox_Header.TabIndex = 0;
            this.pBox_Header.TabStop = false;
            // 
            // label14
            // 
            this.label14.AutoSize = true;
            this.label14.Location = new Point(20, 180);
            this.label14.Margin = new Padding(2, 0, 2, 0);
            this.label14.Name = "label14";
            this.label14.Size = new Size(29, 12);
            this.label14.TabIndex = 2;
            this.label14.Text = "地址";
            // 
            // label13
            // 
            this.label13.AutoSize = true;
            this.label13.Location = new Point(20, 157);
            this.label13.Margin = new Padding(2, 0, 2, 0);
            this.label13.Name = "label13";
            this.label13.Size = new Size(29, 12);
            this.label13.TabIndex = 2;
            this.label13.Text = "期限";
            // 
            // label12
            // 
            this.label12.AutoSize = true;
            this.label12.Location = new Point(20, 135);
            this.label12.Margin = new Padding(2, 0, 2, 0);
            this.label12.Name = "label12";
            this.label12.Size = new Size(29, 12);
            this.label12.TabIndex = 2;
            this.label12.Text = "归属";
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Location = new Point(20, 112);
            this.label11.Margin = new Padding(2, 0, 2, 0);
            this.label11.Name = "label11";
            this.label11.Size = new Size(29, 12);
            this.label11.TabIndex = 2;
            this.label11.Text = "生日";
            // 
            // txtShow
            // 
            this.txtShow.Dock = DockStyle.Fill;
            this.txtShow.Location = new Point(2, 16);
            this.txtShow.Name = "txtShow";
            this.txtShow.Size = new Size(337, 244);
            this.txtShow.TabIndex = 9;
            this.txtShow.Text = "";
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Location = new Point(20, 90);
            this.label10.Margin = new Padding(2, 0, 2, 0);
            this.label10.Name = "label10";
            this.label10.Size = new Size(29, 12);
            this.label10.TabIndex = 2;
            this.label10.Text = "民族";
            // 
            // btnToEnd
            // 
            this.btnToEnd.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.btnToEnd.Location = new Point(646, 4);
            this.btnToEnd.Name = "btnToEnd";
            this.btnToEnd.Size = new Size(112, 29);
            this.btnToEnd.TabIndex = 27;
            this.btnToEnd.Text = "结束人证对比";
            this.btnToEnd.UseVisualStyleBackColor = true;
            this.btnToEnd.Click += new EventHandler(this.btnToEnd_Click);
            // 
            // groupBox2
            // 
            this.groupBox2.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Right;
            this.groupBox2.Controls.Add(this.txtShow);
            this.groupBox2.Controls.Add(this.pictureBox1);
            this.groupBox2.Location = new Point(419, 38);
            this.groupBox2.Margin = new Padding(2);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Padding = new Padding(2);
            this.groupBox2.Size = new Size(341, 262);
            this.groupBox2.TabIndex = 24;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "运行状态";
            // 
            // pictureBox1
            // 
            this.pictureBox1.BorderStyle = BorderStyle.FixedSingle;
            this.pictureBox1.Dock = DockStyle.Fill;
            this.pictureBox1.Location = new Point(2, 16);
            this.pictureBox1.Margin = new Padding(2);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new Size(337, 244);
            this.pictureBox1.SizeMode = PictureBoxSizeMode.Zoom;
            this.pictureBox1.TabIndex = 8;
            this.pictureBox1.TabStop = false;
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new Point(20, 68);
            this.label9.Margin = new Padding(2, 0, 2, 0);
            this.label9.Name = "label9";
            this.label9.Size = new Size(29, 12);
            this.label9.TabIndex = 2;
            this.label9.Text = "性别";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new Point(20, 45);
            this.label6.Margin = new Padding(2, 0, 2, 0);
            this.label6.Name = "label6";
            this.label6.Size = new Size(17, 12);
            this.label6.TabIndex = 2;
            this.label6.Text = "ID";
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new Point(20, 27);
            this.label5.Margin = new Padding(2, 0, 2, 0);
            this.label5.Name = "label5";
            this.label5.Size = new Size(29, 12);
            this.label5.TabIndex = 1;
            this.label5.Text = "姓名";
            // 
            // groupBox7
            // 
            this.groupBox7.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.groupBox7.Controls.Add(this.tIdInfo_ID);
            this.groupBox7.Controls.Add(this.tIdInfo_Addr);
            this.groupBox7.Controls.Add(this.tIdInfo_Expire);
            this.groupBox7.Controls.Add(this.tIdInfo_Agency);
            this.groupBox7.Controls.Add(this.tIdInfo_BirthDay);
            this.groupBox7.Controls.Add(this.tIdInfo_Folk);
            this.groupBox7.Controls.Add(this.tIdInfo_Sex);
            this.groupBox7.Controls.Add(this.tIdInfo_Name);
            this.groupBox7.Controls.Add(this.pBox_Header);
            this.groupBox7.Controls.Add(this.label14);
            this.groupBox7.Controls.Add(this.label13);
            this.groupBox7.Controls.Add(this.label12);
            this.groupBox7.Controls.Add(this.label11);
            this.groupBox7.Controls.Add(this.label10);
            this.groupBox7.Controls.Add(this.label9);
            this.groupBox7.Controls.Add(this.label6);
            this.groupBox7.Controls.Add(this.label5);
            this.groupBox7.Location = new Point(10, 304);
            this.groupBox7.Margin = new Padding(2);
            this.groupBox7.Name = "groupBox7";
            this.groupBox7.Padding = new Padding(2);
            this.groupBox7.Size = new Size(752, 205);
            this.groupBox7.TabIndex = 22;
            this.groupBox7.TabStop = false;
            this.groupBox7.Text = "身份证信息";
            // 
            // TALNOTIX_GMQ_UserIDContrast
            // 
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(770, 513);
            this.Controls.Add(this.gbVideo);
            this.Controls.Add(this.gbPicture);
            this.Controls.Add(this.btnStart);
            this.Controls.Add(this.btnToEnd);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox7);
            this.Name = "TALNOTIX_GMQ_UserIDContrast";
            this.Text = "人证对比";
            this.FormClosed += new FormClosedEventHandler(this.TALNOTIX_GMQ_UserIDContrast_FormClosed);
            this.Shown += new EventHandler(this.TALNOTIX_GMQ_UserIDContrast_Shown);
            this.gbVideo.ResumeLayout(false);
            this.gbVideo.PerformLayout();
            ((ISupportInitialize)(this.plNowVideo)).EndInit();
            ((ISupportInitialize)(this.plNowImg)).EndInit();
            this.gbPicture.ResumeLayout(false);
            ((ISupportInitialize)(this.pBox_Header)).EndInit();
            this.groupBox2.ResumeLayout(false);
            ((ISupportInitialize)(this.pictureBox1)).EndInit();
            this.groupBox7.ResumeLayout(false);
            this.groupBox7.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
