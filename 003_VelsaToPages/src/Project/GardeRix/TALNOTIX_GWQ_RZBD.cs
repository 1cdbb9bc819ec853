/*
 * Pairs a card read with a live face capture, compares the two faces and posts the result to a web
 * API. On load, two background tasks start at once. ReadIDCard polls the reader until one card is
 * read, filling the labels and a new uploadData dictionary. FaceCompare opens the camera on the UI
 * thread and arms asynchronous detection, whose events arrive in FaceCompare_Callback. The
 * callback keeps re-arming detection until a card is present and a capture succeeds, then scores
 * the two faces and calls UploadData when the score is above 75. IdCardInfo, uploadData, isExit
 * and the two counters are shared between these paths, and updates made off the UI thread are
 * posted through BeginInvoke.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ImmovablePropertyExhibitionLib;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using System.Threading.Tasks;
using System.Threading;
using System.Runtime.InteropServices;
using System.Drawing.Imaging;

namespace VelsaTo.Pages.Project.GardeRix
{
    public partial class TALNOTIX_GWQ_RZBD : Form
    {
        /// <summary>
        /// 登记编号
        /// </summary>
        public string DJBH { get; set; }

        #region 读卡参数
        /// <summary>
        /// 身份证读卡组件
        /// </summary>
        public ID IdDevice { get; set; }
        /// <summary>
        /// 身份证信息
        /// </summary>
        public ID.Info IdCardInfo { get; set; }

        #endregion

        /// <summary>
        /// 人脸检测参数
        /// </summary>
        AutoBiopsyFace.AutoBiopsyFace_CallBack CALLBACK { get; set; }
        /// <summary>
        /// 人脸特征提取容器
        /// </summary>
        int FaceFeatureSize { get; set; }
        /// <summary>
        /// 是否退出
        /// </summary>
        public bool isExit { get; set; }
        /// <summary>
        /// 浏览器参数
        /// </summary>
        public NameValueCollection UrlParam { get; internal set; }

        /// <summary>
        /// 人脸检测次数
        /// </summary>
        int count { get; set; } = 1;

        /// <summary>
        /// 人脸检测次数
        /// </summary>
        int count_compare { get; set; } = 0;


        /// <summary>
        /// 默认构造函数
        /// </summary>
        public TALNOTIX_GWQ_RZBD()
        {
            // InitializeComponent must run first so the controls exist before any later code posts
            // to them; it also creates the video timer, which the designer enables with a 50 ms
            // interval.
            InitializeComponent();

            // The delegate is kept in a property so the form holds a reference to it for as long
            // as detection can be armed with it.
            CALLBACK = new AutoBiopsyFace.AutoBiopsyFace_CallBack(FaceCompare_Callback);
            // FaceInit's return value becomes the byte length of every feature buffer; FaceCompare
            // treats a negative value as an initialisation failure.
            FaceFeatureSize = AutoBiopsyFace.FaceInit(); //初始化活检比对模块
            isExit = false;
        }

        /// <summary>
        /// 窗体加载
        /// </summary>
        private void TALNOTIX_GWQ_RZBD_Load(object sender, EventArgs e)
        {
            TopMost = true;
            AutoBiopsyFace.SetLog(0);//打开活体对比模块日志功能
            // RouteGo is switched to FacialRecognition here and set back to Default when the form
            // closes.
            ADBListener.Instance.RouteGo = RouteGoType.FacialRecognition;
            //读取身份证信息
            Task.Factory.StartNew(() =>
            {
                // Card reading and face detection run in parallel; the callback ignores detection
                // events until this task has set IdCardInfo.
                ReadIDCard();
            });

            //启动活体对比
            Task.Factory.StartNew(() =>
            {
                // FaceCompare only posts its work to the UI thread, so this task ends almost at
                // once.
                FaceCompare();
            });
        }

        /// <summary>
        /// 窗体关闭
        /// </summary>
        private void TALNOTIX_GWQ_RZBD_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Setting isExit stops the card polling loop and stops the callback from re-arming
            // detection.
            isExit = true;
            ADBListener.Instance.RouteGo = RouteGoType.Default;
            ADBListener.Instance.UpdateLoadingTips(new LoadingTipsInfo() { Tips = "请稍后..." });
            AutoBiopsyFace.Free();
        }

        #region 身份证&人证比对
        /// <summary>
        /// 读取身份证信息
        /// </summary>
        public void ReadIDCard()
        {
            try
            {
                // A new reader object is made on every call, so a retry after MsgClear starts with
                // a fresh one.
                IdDevice = new HDReadCard();
                ShowMsg("启动身份证读卡...");
                // Polls until a card is read or the form closes; the loop breaks after the first
                // successful read, so one run reads one card.
                while (!isExit)
                {
                    IdDevice.FindCard();//查找卡
                    IdCardInfo = IdDevice.Read(true);//读卡信息   

                    // When Read returns null, the 250 ms sleep keeps the poll from spinning.
                    if (IdCardInfo == null)
                    {
                        Thread.Sleep(250);
                        continue;
                    }

                    byte[] photodate1 = ImmovablePropertyExhibitionLib.Tools.BitmapToBytes(IdCardInfo.Bitmap, ImageFormat.Jpeg, 85);
                    byte[] Fea2 = new byte[FaceFeatureSize];
                    int ret1 = AutoBiopsyFace.GetFeature(photodate1, photodate1.Length, Fea2);
                    string goSay = ADBListener.Instance.Notice(new NoticeInfo() { id = 3001, data = IdCardInfo });
                    this.BeginInvoke(new Action(() =>
                    {
                        // A new dictionary is made for each card read. Dictionary.Add throws on a
                        // key that is already present, so this fresh dictionary lets score, rylx
                        // and djbh be added again after a retry.
                        uploadData = new Dictionary<string, string>();
                        lb_name.Text = IdCardInfo.Name;
                        uploadData.Add("Name", IdCardInfo.Name);
                        lb_sex.Text = IdCardInfo.Sex;
                        uploadData.Add("Sex", IdCardInfo.Sex);
                        lb_birth.Text = IdCardInfo.BirthDay;
                        uploadData.Add("BirthDay", IdCardInfo.BirthDay);
                        lb_Agency.Text = IdCardInfo.Agency;
                        uploadData.Add("Agency", IdCardInfo.Agency);
                        lb_folk.Text = IdCardInfo.Folk;
                        uploadData.Add("Folk", IdCardInfo.Folk);
                        lb_num.Text = IdCardInfo.ID;
                        uploadData.Add("ID", IdCardInfo.ID);
                        lb_address.Text = IdCardInfo.Address;
                        uploadData.Add("Address", IdCardInfo.Address);
                        pb_photo.BackColor = Color.White;
                        pb_photo.Image = IdCardInfo.Bitmap;
                        // The photo entry takes the card's photo field, not the Bitmap shown in
                        // pb_photo.
                        uploadData.Add("photo", IdCardInfo.photo);
                        lb_expire.Text = IdCardInfo.Expire;
                        uploadData.Add("Expire", IdCardInfo.Expire);

                    }));
                    ShowMsg("身份证读取成功");
                    break;
                }
            }
            catch (Exception ex)
            {
                // Any exception, including one from the reader constructor, ends reading for this
                // run, and nothing here retries it.
                ShowMsg("ReadIDCard Error " + ex.Message);
            }
        }

        /// <summary>
        /// 人脸比对
        /// </summary>
        public void FaceCompare()
        {
            try
            {
                ShowMsg("启动人像检测...");

                // The camera set-up runs on the UI thread because it needs pb_video.Handle; this
                // try/catch covers only the posting, not exceptions thrown inside the delegate.
                this.BeginInvoke(new Action(() =>
                {
                    // A negative size from FaceInit in the constructor means the module did not
                    // initialise, so no camera is opened.
                    if (FaceFeatureSize < 0)
                    {
                        ShowMsg("初始化比对算法失败 " + FaceFeatureSize);
                        return;
                    }

                    // KeepAlive keeps the picture box, its handle value and the callback delegate
                    // reachable at least up to this point.
                    GC.KeepAlive(pb_video);
                    GC.KeepAlive(pb_video.Handle);
                    GC.KeepAlive(CALLBACK);

                    // Passes pb_video's window handle for display index 0.
                    int ret2 = AutoBiopsyFace.SetDisplayWindow(0, pb_video.Handle);
                    // The configuration is handed to Open as one XML string; none of its values,
                    // such as timeOut or liveThreshold, are read by this class.
                    string cfgInfo = @"<?xml version = ""1.0"" encoding=""utf-8"" ?>
<param>
    <Infrared>1</Infrared>
    <imgWidth>640</imgWidth>
    <imgHeight>480</imgHeight>
    <roiW>640</roiW>
    <roiH>480</roiH>
    <roiX>0</roiX>
    <roiY>0</roiY>
    <imgCompress>85</imgCompress>
    <pupilDistMin>0</pupilDistMin>
    <pupilDistMax>300</pupilDistMax>
    <isActived>1</isActived>
    <nirCount>1</nirCount>
    <liveThreshold>0.7</liveThreshold>
    <isAudio>1</isAudio>
    <isText>1</isText>
    <timeOut>5</timeOut>
    <version>1.1.7.2</version>
    <deviceIdxCol>0</deviceIdxCol>
    <deviceIdxNir>1</deviceIdxNir>
    <definitionAsk>10</definitionAsk>
    <compareFacePos>1</compareFacePos>
    <headLeft>30</headLeft>
    <headRight>-30</headRight>
    <headLow>-30</headLow>
    <headHigh>30</headHigh>
    <eyeDegree>10</eyeDegree>
    <mouthDegree>30</mouthDegree>
    <edage1>0.01</edage1>
    <edage2>0.99</edage2>
    <track>0</track>
    <AlphaLayerType>5</AlphaLayerType>
    <moveList>012</moveList>
    <flip>0</flip>
    <fill>1</fill>
</param>
";

                    // Open returns 0 on success; any other code is shown, the module is freed and
                    // detection is not started.
                    int ret = AutoBiopsyFace.Open(cfgInfo);//打开摄像头
                    if (ret != 0)
                    {
                        ShowMsg("打开摄像头失败，错误代码 " + ret);
                        AutoBiopsyFace.Free();
                        return;
                    }

                    // Detection is armed only after the camera has opened successfully.
                    StartFaceCheck();

                }));

            }
            catch (Exception ex)
            {
                ShowMsg("FaceCompare Error " + ex.Message);
            }


        }

        /// <summary>
        /// 人脸采集
        /// </summary>
        private void StartFaceCheck()
        {
            // SetCallback is repeated each time detection is re-armed, always with the same
            // delegate.
            int ret3 = AutoBiopsyFace.SetCallback(CALLBACK);
            // DetectAsyn returns without waiting; its results arrive later in
            // FaceCompare_Callback.
            int ret4 = AutoBiopsyFace.DetectAsyn();//开启活体检测和抓拍
            // On a nonzero code, the code is shown in a message box and in the status list, and
            // the module is freed, so nothing re-arms detection afterwards.
            if (ret4 != 0)
            {
                MessageBox.Show(ret4.ToString());
                ShowMsg("启动活体检测失败，错误代码 " + ret4);
                AutoBiopsyFace.Free();
                return;
            }
        }


        /// <summary>
        /// 活体检测回调处理事件
        /// </summary>
        public void FaceCompare_Callback(int nEventId, IntPtr jpgVis, int len)
        {
            try
            {
                // Every event is delayed by 300 ms before it is handled.
                System.Threading.Thread.Sleep(300);
                // Events that arrive before a card has been read are neither counted nor compared;
                // they fall through to the final else and re-arm detection.
                if (IdCardInfo != null)
                {
                    ShowMsg($"[{nEventId}] 检测人像次数 {count}");
                    count++;

                    // count_compare is tested before it is incremented, so the timeout fires on
                    // the seventh counted event. Values 0 to 5 pass; at value 6, an event with
                    // nEventId 3 sets isExit, and the final else then skips re-arming.
                    if (nEventId != 0 && count_compare > 5)
                    {
                        isExit = true;
                        this.BeginInvoke(new Action(() =>
                        {
                            Notify.MessageHelper.instanse.Warning("检测超时", "人像检测超时，请关闭重新启动！");
                        }));
                        ShowMsg("人像检测超时，请关闭重新启动！");
                    }

                    // Event 0 is counted here too, so successful captures use up the same budget
                    // as failed ones.
                    count_compare++;
                }

                if (nEventId == 0 && IdCardInfo != null)
                {
                    // Stop is called before the capture is processed; detection is armed again
                    // only through StartFaceCheck or FaceCompare.
                    AutoBiopsyFace.Stop();

                    byte[] gbX = null;
                    Bitmap bmp = null;
                    // jpgVis points to len bytes of native memory, which Marshal.Copy moves into a
                    // managed array before decoding; a len of 0 or less leaves bmp null.
                    if (len > 0)
                    {
                        gbX = new byte[len];
                        Marshal.Copy(jpgVis, gbX, 0, len);
                        bmp = ImmovablePropertyExhibitionLib.Tools.ByteToBitmap(gbX);
                        gbX = null;
                    }
                    // With no image, the callback returns without re-arming detection.
                    if (bmp == null)
                    {
                        ShowMsg("活体检测成功，但未返回头像！");
                        return;
                    }

                    // Displaying the capture, extracting features and comparing them all run on
                    // the UI thread.
                    this.BeginInvoke(new Action(() =>
                    {
                        try
                        {
                            //人脸
                            PictureBox_LiveBack.Image = new Bitmap(bmp);
                            // Both feature buffers are sized by the FaceFeatureSize that FaceInit
                            // returned.
                            byte[] Fea1 = new byte[FaceFeatureSize];
                            byte[] Fea2 = new byte[FaceFeatureSize];

                            // Both images are re-encoded as JPEG at quality 85 before their
                            // features are extracted.
                            byte[] photodate1 = ImmovablePropertyExhibitionLib.Tools.BitmapToBytes(bmp, ImageFormat.Jpeg, 85);//活体图片
                            byte[] photodate2 = ImmovablePropertyExhibitionLib.Tools.BitmapToBytes(IdCardInfo.Bitmap, ImageFormat.Jpeg, 85);//身份证图片
                            int ret1 = AutoBiopsyFace.GetFeature(photodate1, photodate1.Length, Fea1);
                            int ret2 = AutoBiopsyFace.GetFeature(photodate2, photodate2.Length, Fea2);
                            // GetFeature must return a positive value for both images; otherwise
                            // no score is computed and nothing here restarts detection.
                            if (ret1 > 0 && ret2 > 0)
                            {
                                int ret3 = AutoBiopsyFace.CompFeature(Fea1, Fea2);
                                // A score of 75 or less starts over: for example, a score of 75
                                // retries and a score of 76 goes on to upload.
                                if (ret3 <= 75)
                                {
                                    this.BeginInvoke(new Action(() =>
                                    {
                                        // This BeginInvoke is queued from the UI thread, so
                                        // FaceCompare runs only after the current delegate
                                        // returns, which is after Free on the next line.
                                        FaceCompare();//75分及以下则重新认证
                                    }));
                                    AutoBiopsyFace.Free();

                                    return;
                                }

                                // score and photo_compare are added to the dictionary created by
                                // ReadIDCard for this card.
                                uploadData.Add("score", ret3.ToString());
                                uploadData.Add("photo_compare", ImmovablePropertyExhibitionLib.Tools.ToBase64(bmp));

                                ShowMsg("人证比对分数：" + ret3);

                                // UploadData is called here on the UI thread, so the HTTP post
                                // runs while the form waits.
                                UploadData();
                            }
                            else
                            {
                                ShowMsg($"提取图片特征值失败（请关闭后重新对比），ret1:{ret1},ret2:{ret2}");
                            }
                        }
                        catch (Exception ex)
                        {
                            ShowMsg("FaceCompare_Callback Error：" + ex.Message);
                            MyLog.Log(ex);
                        }
                    }));
                }
                else
                {
                    // Any event other than a usable capture with a card present re-arms detection,
                    // unless the form is closing or the timeout has set isExit.
                    if (!isExit)
                    {
                        this.BeginInvoke(new Action(() =>
                        {
                            StartFaceCheck();
                        }));

                    }
                }
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
                ShowMsg("FaceCompare_Callback Error：" + ex.Message);
            }
        }

        /// <summary>
        /// 上传比对数据
        /// </summary>
        Dictionary<string, string> uploadData { get; set; }

        /// <summary>
        /// 上传比对数据
        /// </summary>
        public void UploadData()
        {
            // Without URL parameters, nothing is uploaded, no message is shown and the form stays
            // open.
            if (UrlParam == null)
            {
                return;
            }
            this.TopMost = false;
            // rylx and djbh are read from UrlParam, not from the DJBH property.
            uploadData.Add("rylx", UrlParam["rylx"]);
            uploadData.Add("djbh", UrlParam["djbh"]);
            // The endpoint is HttpHelper.Origin joined with a path constant.
            string url = $"{HttpHelper.Origin}/{ApiUrl.TALNOTIX_GWQ_SAVE_SFZXX}";
            ShowMsg("正在上传数据...");
            string result = HttpHelper.HttpPostToApi(url, uploadData);

            // The response is matched against the exact text "true" or "false"; any other text is
            // only appended to the status list.
            if (result == "true")
            {
                this.BeginInvoke(new Action(() =>
                {
                    ADBListener.Instance.Say("人证识别成功");
                    // uploadData["score"] exists here because UploadData is only called after the
                    // score has been added.
                    if (MessageBox.Show("比对分数为【" + uploadData["score"] + "】,识别通过，即将退出。", "比对成功", MessageBoxButtons.OK, MessageBoxIcon.Information) == DialogResult.OK)
                    {
                        Hide();
                        Close();
                    }
                }));

            }
            else if (result == "false")
            {
                this.BeginInvoke(new Action(() =>
                {
                    ADBListener.Instance.Say("人证识别失败");
                    if (MessageBox.Show("比对分数为【" + uploadData["score"] + "】,识别未通过，是否重新重新比对，否则退出程序？", "比对失败，是否重新比对？", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.OK)
                    {
                        // RouteGo is set to Default and then straight back to FacialRecognition,
                        // so it passes through both values.
                        ADBListener.Instance.RouteGo = RouteGoType.Default;
                        ADBListener.Instance.RouteGo = RouteGoType.FacialRecognition;
                        // MsgClear frees the face module and the reader before the two tasks start
                        // again, in the same order as on load.
                        MsgClear();
                        //读取身份证信息
                        Task.Factory.StartNew(() =>
                        {
                            ReadIDCard();
                        });                       
                        //启动活体对比
                        Task.Factory.StartNew(() =>
                        {
                            FaceCompare();
                        });
                    }
                    else
                    {
                        // Hide runs before Close; Close raises FormClosing, which sets isExit and
                        // frees the face module.
                        Hide();
                        Close();
                    }
                }));

            }
            else
            {
                ShowMsg(result);
            }
        }
        #endregion

        #region 方法
        /// <summary>
        /// 消息内容初始化
        /// </summary>
        private void MsgClear()
        {
            //状态信息初始化
            list_state.Items.Clear();

            //身份证信息初始化
            lb_name.Text = "";
            // The labels are cleared to empty text rather than reset to the designer's
            // placeholder.
            lb_sex.Text = "";
            lb_birth.Text = "";
            lb_Agency.Text = "";
            lb_folk.Text = "";
            lb_num.Text = "";
            lb_address.Text = "";
            pb_photo.BackColor = Color.White;
            pb_photo.Image = null;
            lb_expire.Text = "";

            //活体对比数据
            PictureBox_LiveBack.Image = null;
            // Only count_compare is reset, while count keeps rising across retries. IdDevice.Free
            // below relies on ReadIDCard having created the reader; this method is only reached
            // after a card was read.
            count_compare = 0;

            //释放人脸识别
            AutoBiopsyFace.Free();

            //释放身份证读卡器
            IdDevice.Free();
        }

        /// <summary>
        /// 显示消息内容
        /// </summary>
        /// <param name="msg"></param>
        private void ShowMsg(string msg)
        {
            // Posting through BeginInvoke lets worker tasks and the detection callback call this
            // method; each entry is stamped with the current time as a long time string.
            this.BeginInvoke(new Action(() =>
            {
                list_state.Items.Add("[" + DateTime.Now.ToLongTimeString() + "]：" + msg);
            }));
        }
        #endregion

        #region 事件
        /// <summary>
        /// 刷新视频内容
        /// </summary>
        private void tBox_VideoShow_Tick(object sender, EventArgs e)
        {

            try
            {
                // The timer is disabled while a frame is fetched so that ticks cannot overlap, and
                // the finally block re-enables it even if the snapshot throws.
                tBox_VideoShow.Enabled = false;
                // The buffer holds at most 102,400 bytes; SnapFrame receives that capacity in
                // _imageSize and writes back the actual frame size.
                byte[] imageBuffer = new byte[102400];
                int _imageSize = imageBuffer.Length;
                int ret = AutoBiopsyFace.SnapFrame(imageBuffer, ref _imageSize);
                if (ret == 0)
                {
                    // Only the first _imageSize bytes are decoded, and a nonzero return skips the
                    // frame.
                    Bitmap b = ImmovablePropertyExhibitionLib.Tools.ByteToBitmap(imageBuffer.Take(_imageSize).ToArray());
                    // The frame is handed to ADBListener rather than drawn in pb_video.
                    ADBListener.Instance.VideoShow = b;//视频
                }
            }
            finally
            {
                tBox_VideoShow.Enabled = true;
            }
        }
        #endregion
    }
}
