/*
 * A WinForms window that records a business session through a HIKVISION NVR. The constructor
 * initialises the SDK. OnLoad reads RecordingConfig, logs in, starts live preview of the
 * configured channel into the picture box and takes the NVR clock as the start time. On closing,
 * if preview was running, it reads the end time, offers to upload the time span with the CVR
 * connection details to the online mortgage system, and then logs out and cleans up the SDK.
 * m_UserID and m_RealHandle hold -1 whenever there is no session or no preview, and Logout relies
 * on that.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Common.SDK.HIKVISION;
using VelsaTo.Notify;

namespace VelsaTo.Pages.Project.GalneBex
{
    /// <summary>
    /// [HIKVISION]数据采集：登录 NVR 预览业务通道（CVR 对绑定的通道录像），
    /// 关闭时把录像起止时间（取自 NVR）和 CVR 通道交给在线抵押系统
    /// </summary>
    public class HK_NVR : Form
    {
        /// <summary>
        /// 登记编号
        /// </summary>
        public string DJBH { get; set; }

        public string Host { get; set; }

        public string Port { get; set; }

        /// <summary>
        /// 退出
        /// </summary>
        public bool isExited = false;

        /// <summary>
        /// 业务录音录像配置
        /// </summary>
        protected RecordingConfig m_config;

        /// <summary>
        /// Both times come from the NVR clock, or from the local clock when it cannot be read.
        /// dateTimeStart stays at its default when login or preview fails.
        /// </summary>
        public DateTime dateTimeStart { get; set; }
        public DateTime dateTimeEnd { get; set; }

        /// <summary>
        /// -1 means not logged in; Test_HK_NVR also uses this session for its channel query.
        /// </summary>
        protected int m_UserID = -1;
        private int m_RealHandle = -1;
        /// <summary>
        /// Filled in by login; its byStartDChan offsets the preview channel.
        /// </summary>
        private CHCNetSDK.NET_DVR_DEVICEINFO_V30 m_DeviceInfo = new CHCNetSDK.NET_DVR_DEVICEINFO_V30();
        private readonly PictureBox realplay_pictureBox = new PictureBox() { Dock = DockStyle.Fill, BackColor = SystemColors.AppWorkspace, BorderStyle = BorderStyle.FixedSingle };

        public HK_NVR()
        {
            ClientSize = new Size(1248, 632);
            StartPosition = FormStartPosition.CenterScreen;
            Controls.Add(realplay_pictureBox);
            // The SDK is initialised once per window and released when it closes.
            CHCNetSDK.NET_DVR_Init();
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            Text = "[HIKVISION]数据采集 登记编号：" + DJBH;
            // DJBH is read in this method for the title, so it must be set before the form loads.
            m_config = MySetting.Get<RecordingConfig>(new RecordingConfig());
            // Preview runs only after a successful login, and the start time is recorded only when
            // both succeed.
            if (Login() && Preview())
                dateTimeStart = GetNVRTime();
            else
                MessageHelper.instanse.Warning("失败", "启动录像失败，请检查相关设备配置是否正确！");
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            base.OnFormClosing(e);
            // Only a preview that started has a recording time span to report.
            if (m_RealHandle >= 0)
            {
                // The end time is read before the prompt, so the time spent answering it is not
                // counted.
                dateTimeEnd = GetNVRTime();
                // Cancel is the default button, so pressing Enter skips the upload.
                if (MessageBox.Show("是否上传当前录像？", "提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.OK)
                {
                    HKVISION_CVR cvr = m_config.HKVISION_CONFIG.HKVISION_CVR;
                    // Posts the business number, the NVR-based time span, and the CVR address,
                    // credentials and channel, with fjlj empty and state 0.
                    ResponseResult response = HttpHelper.PostToApi(HttpHelper.Origin + ApiUrl.CS_ZXDY_RECORD_UPLOAD, new
                    {
                        djbh = DJBH,
                        ksrq = dateTimeStart,
                        jsrq = dateTimeEnd,
                        ip = cvr.NetIP,
                        port = cvr.DevicePort,
                        username = cvr.UserName,
                        password = cvr.Password,
                        vtunumber = cvr.ChannelNum,
                        camType = "HIKVISION",
                        fjlj = "",
                        state = 0
                    });
                    // A State of 0 counts as failure: the reason is logged and shown, and closing
                    // continues either way.
                    if (response.State == 0)
                    {
                        MyLog.Log("【业务：" + DJBH + "】录像信息保存至在线抵押系统失败, 原因： " + response.Message);
                        MessageBox.Show("【业务：" + DJBH + "】录像信息保存至在线抵押系统失败, 原因： " + response.Message);
                    }
                }
            }
            Logout();
            isExited = true;
        }

        /// <summary>
        /// 登录 NVR
        /// </summary>
        protected bool Login()
        {
            HKVISION_NVR nvr = m_config.HKVISION_CONFIG.HKVISION_NVR;
            // The port is stored as text and parsed after trimming.
            m_UserID = CHCNetSDK.NET_DVR_Login_V30(nvr.DeviceIP, int.Parse(nvr.DevicePort.Trim()), nvr.UserName, nvr.Password, ref m_DeviceInfo);
            if (m_UserID < 0)
            {
                MessageBox.Show("登录NVR设备失败，错误代码：" + CHCNetSDK.NET_DVR_GetLastError());
                return false;
            }
            return true;
        }

        /// <summary>
        /// 实时预览：配置的通道号从 1 开始，对应 NVR 的第一个 IP 通道
        /// </summary>
        protected bool Preview()
        {
            // Worked example: with byStartDChan 33 and configured channel 1, preview opens SDK
            // channel 33; channel 2 opens 34.
            CHCNetSDK.NET_DVR_PREVIEWINFO previewInfo = new CHCNetSDK.NET_DVR_PREVIEWINFO()
            {
                hPlayWnd = realplay_pictureBox.Handle,
                lChannel = m_DeviceInfo.byStartDChan + m_config.HKVISION_CONFIG.HKVISION_NVR.ChannelNum - 1,
                dwStreamType = 0,
                dwLinkMode = 0,
                bBlocked = true
            };
            // No data callback is passed; video is rendered straight into the picture box's window
            // handle.
            m_RealHandle = CHCNetSDK.NET_DVR_RealPlay_V40(m_UserID, ref previewInfo, null, IntPtr.Zero);
            if (m_RealHandle < 0)
            {
                MessageBox.Show(this, "NVR预览失败，错误代码：" + CHCNetSDK.NET_DVR_GetLastError());
                return false;
            }
            return true;
        }

        protected void Logout()
        {
            // Preview is stopped before logout. Both handles are then reset to -1, so a second
            // Logout makes no SDK call other than Cleanup.
            if (m_RealHandle >= 0) CHCNetSDK.NET_DVR_StopRealPlay(m_RealHandle);
            m_RealHandle = -1;
            if (m_UserID >= 0) CHCNetSDK.NET_DVR_Logout(m_UserID);
            m_UserID = -1;
            CHCNetSDK.NET_DVR_Cleanup();
        }

        /// <summary>
        /// NVR 时间，读取失败时取本机时间
        /// </summary>
        private DateTime GetNVRTime()
        {
            // The structure is read into unmanaged memory sized for NET_DVR_TIME, which is freed
            // in finally on every path.
            int nLen = Marshal.SizeOf(typeof(CHCNetSDK.NET_DVR_TIME));
            IntPtr ptrTime = Marshal.AllocHGlobal(nLen);
            try
            {
                uint nRetLen = 0;
                if (CHCNetSDK.NET_DVR_GetDVRConfig(m_UserID, CHCNetSDK.NET_DVR_GET_TIMECFG, -1, ptrTime, (uint)nLen, ref nRetLen))
                {
                    var t = (CHCNetSDK.NET_DVR_TIME)Marshal.PtrToStructure(ptrTime, typeof(CHCNetSDK.NET_DVR_TIME));
                    // The SDK's unsigned fields are cast straight into a DateTime with no
                    // time-zone handling.
                    return new DateTime((int)t.dwYear, (int)t.dwMonth, (int)t.dwDay, (int)t.dwHour, (int)t.dwMinute, (int)t.dwSecond);
                }
                // When the read fails, the error is logged and the local clock is returned
                // instead.
                MyLog.Log("获取NVR时间失败，错误代码：" + CHCNetSDK.NET_DVR_GetLastError());
            }
            finally
            {
                Marshal.FreeHGlobal(ptrTime);
            }
            return DateTime.Now;
        }
    }
}
