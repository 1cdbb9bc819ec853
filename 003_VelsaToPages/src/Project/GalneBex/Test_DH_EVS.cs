/*
 * A test window for the Dahua EVS recording setting. The constructor initialises the NETClient
 * SDK. OnLoad logs in with the EVS address, port, user and password from config and previews the
 * configured channel in the picture box. Closing stops the preview, logs out and cleans up. config
 * must be set before the form loads.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using VelsaTo.Common.Models;
using VelsaTo.Common.SDK.DAHUA;

namespace VelsaTo.Pages.Project.GalneBex
{
    /// <summary>
    /// EVS 预览测试（录像设置页）：按配置登录大华 EVS 并预览配置的通道，关闭时停止预览并登出
    /// </summary>
    public class Test_DH_EVS : Form
    {
        public RecordingConfig config { get; set; }

        /// <summary>
        /// IntPtr.Zero marks no login or no preview, and closing uses it to skip calls for steps
        /// that never succeeded.
        /// </summary>
        private IntPtr m_LoginID = IntPtr.Zero;
        private IntPtr m_RealPlayID = IntPtr.Zero;
        private readonly PictureBox realplay_pictureBox = new PictureBox() { Dock = DockStyle.Fill, BackColor = SystemColors.AppWorkspace, BorderStyle = BorderStyle.FixedSingle };

        public Test_DH_EVS()
        {
            Text = "EVS 预览测试";
            ClientSize = new Size(1248, 632);
            StartPosition = FormStartPosition.CenterScreen;
            Controls.Add(realplay_pictureBox);
            NETClient.Init();
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            DAHUA_EVS evs = config.DAHUATECH_CONFIG.EVS;
            NET_DEVICEINFO_Ex deviceInfo = new NET_DEVICEINFO_Ex();
            // The port text is trimmed and converted to a 16-bit value; login uses TCP.
            m_LoginID = NETClient.Login(evs.DeviceIP, Convert.ToUInt16(evs.DevicePort.Trim()), evs.UserName, evs.Password, EM_LOGIN_SPAC_CAP_TYPE.TCP, IntPtr.Zero, ref deviceInfo);
            if (IntPtr.Zero == m_LoginID)
            {
                MessageBox.Show(NETClient.GetLastError(), "测试失败");
                // With no login there is nothing to preview, so the window stays open and empty.
                return;
            }
            // The configured channel number starts at 1, the SDK's at 0.
            m_RealPlayID = NETClient.RealPlay(m_LoginID, evs.ChannelNum - 1, realplay_pictureBox.Handle, EM_RealPlayType.Realplay);
            if (IntPtr.Zero == m_RealPlayID)
                MessageBox.Show(this, NETClient.GetLastError(), "测试失败");
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            base.OnFormClosing(e);
            if (IntPtr.Zero != m_RealPlayID) NETClient.StopRealPlay(m_RealPlayID);
            if (IntPtr.Zero != m_LoginID) NETClient.Logout(m_LoginID);
            // Cleanup runs even when login failed, pairing with the Init in the constructor.
            NETClient.Cleanup();
        }
    }
}
