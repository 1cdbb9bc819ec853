/*
 * A form that logs into a network video device, shows its live video in a picture box, and
 * switches one channel to automatic recording while the form is open. Load reads the recording
 * settings into config, then calls login, preview and Record_Start in that order. They share the
 * handles m_LoginID and m_RealPlayID and the isRecord flag. On closing, the form stops the preview
 * and stops recording if recording started. It then takes start and end times from the device
 * clock, optionally posts the recording details to a server API, and finally logs out and releases
 * the client library.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Notify;
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using VelsaTo.Common.Models;
using VelsaTo.Common.SDK.DAHUA;

namespace VelsaTo.Pages.Project.GalneBex
{
    public partial class DH_EVS : Form
    {
        /// <summary>
        /// 登记编号
        /// </summary>
        public string DJBH { get; set; }

        public string Host { get; set; }

        public string Port { get; set; }

        /// <summary>
        /// 业务录音录像配置
        /// </summary>
        private RecordingConfig config { get; set; }

        /// <summary>
        /// 开始时间
        /// </summary>
        public DateTime dateTimeStart { get; set; }
        /// <summary>
        /// 结束时间
        /// </summary>
        public DateTime dateTimeEnd { get; set; }

        /// <summary>
        /// 登陆设备返回值
        /// </summary>
        private IntPtr m_LoginID = IntPtr.Zero;

        /// <summary>
        /// 实时监视返回值
        /// </summary>
        private IntPtr m_RealPlayID = IntPtr.Zero;

        /// <summary>
        /// 是否正在录像
        /// </summary>
        private bool isRecord = false;
        /// <summary>
        /// 退出
        /// </summary>
        public bool isExited = false;

        /// <summary>
        /// NETClient.Init runs once for each form instance and is paired with NETClient.Cleanup at
        /// the end of DH_EVS_FormClosing.
        /// </summary>
        public DH_EVS()
        {
            InitializeComponent();
            NETClient.Init();
        }

        /// <summary>
        /// The &amp;&amp; short-circuits, so preview runs only after a successful login. DJBH must
        /// be set before the form is shown, and config must be loaded first because every device
        /// call below reads config.DAHUATECH_CONFIG.EVS.
        /// </summary>
        private void DH_EVS_Load(object sender, EventArgs e)
        {
            this.Text = "[DAHUA]数据采集 登记编号：" + DJBH;

            //获取业务录音录像配置
            config = MySetting.Get<RecordingConfig>(new RecordingConfig());

            //登录 &&实时视频预览
            if (login() && preview())
            {
                //记录开始时间
                dateTimeStart = GetEVSTime();
                //开始录像
                Record_Start();
            }
            else
            {
                // This branch is reached when login or preview fails. No recording is started, so
                // isRecord stays false and closing skips the upload prompt.
                MessageHelper.instanse.Warning("失败", "启动录像失败，请检查相关设备配置是否正确！");
            }
        }

        /// <summary>
        /// Teardown order is: stop preview, stop recording, read the end time, upload, log out,
        /// clean up. The end time is read before logout because GetEVSTime needs m_LoginID.
        /// </summary>
        private void DH_EVS_FormClosing(object sender, FormClosingEventArgs e)
        {
            //停止预览
            NETClient.StopRealPlay(m_RealPlayID);
            // isRecord is true only when Record_Start's SetRecordMode succeeded, so the upload
            // prompt appears only for a recording that was actually switched on.
            if (isRecord)
            {
                //停止录像
                Record_Close();
                //记录结束时间
                dateTimeEnd = GetEVSTime();
                //提示是否上传录像
                if (MessageBox.Show("是否上传当前录像？", "提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.OK)
                {
                    //响应结果
                    string API_ADD_RECORDING = HttpHelper.Origin + ApiUrl.CS_ZXDY_RECORD_UPLOAD;
                    // Sends the registration number, both times, the device connection settings
                    // and the channel number; fjlj is always empty and state always 0.
                    ResponseResult response = HttpHelper.PostToApi(API_ADD_RECORDING, new
                    {
                        djbh = DJBH,
                        ksrq = dateTimeStart,
                        jsrq = dateTimeEnd,
                        ip = config.DAHUATECH_CONFIG.EVS.NetIP,
                        port = config.DAHUATECH_CONFIG.EVS.DevicePort,
                        username = config.DAHUATECH_CONFIG.EVS.UserName,
                        password = config.DAHUATECH_CONFIG.EVS.Password,
                        vtunumber = config.DAHUATECH_CONFIG.EVS.ChannelNum,
                        camType = "DAHUA",
                        fjlj = "",
                        state = 0
                    });
                    // A State of 0 counts as failure. The failure is logged and shown, but closing
                    // still continues.
                    if (response.State == 0)
                    {
                        MyLog.Log("【业务：" + DJBH + "】录像信息保存至在线抵押系统失败, 原因： " + response.Message);
                        MessageBox.Show("【业务：" + DJBH + "】录像信息保存至在线抵押系统失败, 原因： " + response.Message);
                    }
                }
            }
            //登出
            NETClient.Logout(m_LoginID);
            //释放资源
            NETClient.Cleanup();
            // Set last, so it becomes true only after logout and cleanup have run.
            isExited = true;
        }

        /// <summary>
        /// 登录
        /// </summary>
        /// <returns></returns>
        private bool login()
        {
            DAHUA_EVS dAHUA_EVS = config.DAHUATECH_CONFIG.EVS;

            // The port string is trimmed and then converted, so " 37777 " becomes 37777. Text that
            // is not a number, or a value above 65535, throws here and nothing in login catches
            // it.
            ushort tcpPort = Convert.ToUInt16(dAHUA_EVS.DevicePort.Trim());
            //outparam
            NET_DEVICEINFO_Ex DeviceInfo = new NET_DEVICEINFO_Ex();
            //登陆
            m_LoginID = NETClient.Login(dAHUA_EVS.DeviceIP, tcpPort, dAHUA_EVS.UserName, dAHUA_EVS.Password, EM_LOGIN_SPAC_CAP_TYPE.TCP, IntPtr.Zero, ref DeviceInfo);
            // A zero handle means login failed. The client's last error is shown, and returning
            // false stops Load before preview.
            if (IntPtr.Zero == m_LoginID)
            {
                MessageBox.Show(NETClient.GetLastError());
                return false;
            }
            return true;
        }

        /// <summary>
        /// 实时视频预览
        /// </summary>
        /// <returns></returns>
        private bool preview()
        {
            // Preview starts only once. If m_RealPlayID is already set, the method returns false
            // without starting another preview, and Load then reports failure.
            if (IntPtr.Zero == m_RealPlayID)
            {
                //实时预览
                EM_RealPlayType emType = EM_RealPlayType.Realplay;
                // The channel number from config is reduced by one, so ChannelNum 1 is sent as
                // channel 0. Video is drawn into the picture box through its window handle.
                m_RealPlayID = NETClient.RealPlay(m_LoginID, config.DAHUATECH_CONFIG.EVS.ChannelNum - 1, realplay_pictureBox.Handle, emType);

                if (IntPtr.Zero == m_RealPlayID)
                {
                    MessageBox.Show(this, NETClient.GetLastError());
                    return false;
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// 开始录像
        /// </summary>
        private void Record_Start()
        {
            RecordMode recordMode = new RecordMode();
            recordMode.nStructSize = Marshal.SizeOf(recordMode);
            int channelID = config.DAHUATECH_CONFIG.EVS.ChannelNum - 1;

            recordMode.nMode = 0; //自动录像;
            recordMode.nModeExtra1 = 2; //辅码流录像;
            recordMode.nModeExtra2 = 2; //辅辅码流录像;

            bool bret = SetRecordMode(m_LoginID, channelID, recordMode);
            // isRecord is set before the result is checked and reset on failure, so it ends true
            // only on success.
            isRecord = true;
            if (bret == false)
            {
                MessageBox.Show("开启录像失败！" + NETClient.GetLastError());
                isRecord = false;
            }
        }

        /// <summary>
        /// 关闭录像
        /// </summary>
        private void Record_Close()
        {
            RecordMode recordMode = new RecordMode();
            recordMode.nStructSize = Marshal.SizeOf(recordMode);
            // Uses the same channel conversion as Record_Start. A failure here is only shown:
            // isRecord is left unchanged and closing goes on to read the end time and offer the
            // upload.
            int channelID = config.DAHUATECH_CONFIG.EVS.ChannelNum - 1;

            recordMode.nMode = 2; //手动关闭录像;
            recordMode.nModeExtra1 = 2; //辅码流录像;
            recordMode.nModeExtra2 = 2; //辅辅码流录像;

            bool bret = SetRecordMode(m_LoginID, channelID, recordMode);
            if (bret == false)
            {
                MessageBox.Show("关闭录像失败！" + NETClient.GetLastError());
            }
        }

        /// <summary>
        /// 获取监控主机时间
        /// </summary>
        /// <returns></returns>
        private DateTime GetEVSTime()
        {
            // The device time is read into a NET_TIME-sized unmanaged buffer with a 5000 ms
            // timeout. If the call fails or throws, the method returns DateTime.Now from the local
            // machine, so start and end times may come from different clocks.
            NET_TIME m_Time = new NET_TIME();
            uint nRetLen = 0;
            // Starting at IntPtr.Zero keeps the finally block harmless if the allocation throws,
            // because FreeHGlobal does nothing for a zero pointer.
            IntPtr ptrTime = IntPtr.Zero;
            try
            {
                int nLen = Marshal.SizeOf(typeof(NET_TIME));
                ptrTime = Marshal.AllocHGlobal(nLen);

                Marshal.StructureToPtr(m_Time, ptrTime, true);
                //获取设备时间配置
                bool bret = NETClient.GetDevConfig(m_LoginID, EM_DEV_CFG_TYPE.TIMECFG, -1, ptrTime, (uint)Marshal.SizeOf(typeof(NET_TIME)), ref nRetLen, 5000);

                // The result is accepted only when the call succeeded and the returned length
                // equals the struct size; otherwise the error is logged and the fallback is used.
                if (bret && nRetLen == Marshal.SizeOf(typeof(NET_TIME)))
                {
                    m_Time = (NET_TIME)Marshal.PtrToStructure(ptrTime, typeof(NET_TIME));
                    return m_Time.ToDateTime();
                }
                else
                {
                    MyLog.Log(NETClient.GetLastError());
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
            finally
            {
                //释放资源
                Marshal.FreeHGlobal(ptrTime);
            }

            return DateTime.Now;
        }

        /// <summary>
        /// 录像模式设置
        /// </summary>
        /// <returns></returns>
        private bool SetRecordMode(IntPtr loginID, int channelCount, RecordMode recordMode)
        {
            // The struct is marshalled into a 32 KB buffer, packed under the name "RecordMode"
            // into a second 32 KB buffer, and then sent to the device for the given channel index
            // with a 3000 ms timeout.
            IntPtr szBuf = Marshal.AllocHGlobal(32 * 1024);  // 32k缓存
            IntPtr szOutBuffer = Marshal.AllocHGlobal(32 * 1024);    // 32k缓存
            Marshal.StructureToPtr(recordMode, szBuf, false);
            bool bret = NETClient.CLIENT_PacketData("RecordMode", szBuf, (uint)Marshal.SizeOf(recordMode), szOutBuffer, 32 * 1024);
            bool bflag = false;
            int nRestart = 0;
            int nError = 0;
            if (bret)
            {
                bflag = NETClient.CLIENT_SetNewDevConfig(loginID, "RecordMode", channelCount, szOutBuffer, 1024, ref nRestart, ref nError, 3000);
            }
            Marshal.FreeHGlobal(szBuf);
            Marshal.FreeHGlobal(szOutBuffer);
            // The non-short-circuit & returns true only when both packing and sending succeed.
            // bflag stays false when packing fails.
            return bret & bflag;
        }



    }

}
