/*
 * A test variant of HK_NVR for the recording settings page. It exposes the shared RecordingConfig
 * as config. On load it logs in and copies the NVR's IP channel table into that config, then
 * previews only if both steps succeed. Closing skips the base window's end time and upload prompt
 * and only logs out.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using VelsaTo.Common.Models;
using VelsaTo.Common.SDK.HIKVISION;

namespace VelsaTo.Pages.Project.GalneBex
{
    /// <summary>
    /// NVR 登录测试（录像设置页）：登录 NVR，读取其 IP 通道（设备 ID、通道号）写入配置的 iIPDevID、iChannelNum
    /// （绑定 CVR 时使用），再预览配置的通道
    /// </summary>
    public class Test_HK_NVR : HK_NVR
    {
        /// <summary>
        /// Reads and writes the base m_config, so Login and Preview use the settings page's config,
        /// and the results of ReadIPChannels end up in it.
        /// </summary>
        public RecordingConfig config { get { return m_config; } set { m_config = value; } }

        protected override void OnLoad(EventArgs e)
        {
            Text = "NVR 登录测试";
            // Preview runs only after login and channel reading both succeed.
            if (Login() && ReadIPChannels()) Preview();
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            Logout();
            isExited = true;
        }

        /// <summary>
        /// 第一组（64 路）IP 通道的取流信息：byUnion[0] 启用，[1] 设备 ID 低 8 位，[2] 通道号，[3] 设备 ID 高 8 位
        /// </summary>
        private bool ReadIPChannels()
        {
            CHCNetSDK.NET_DVR_IPPARACFG_V40 cfg = new CHCNetSDK.NET_DVR_IPPARACFG_V40();
            uint dwSize = (uint)Marshal.SizeOf(cfg);
            IntPtr ptr = Marshal.AllocHGlobal((int)dwSize);
            try
            {
                uint dwReturned = 0;
                // Channel 0 is passed. The returned structure is copied out before the buffer is
                // freed in finally.
                if (!CHCNetSDK.NET_DVR_GetDVRConfig(m_UserID, CHCNetSDK.NET_DVR_GET_IPPARACFG_V40, 0, ptr, dwSize, ref dwReturned))
                {
                    MessageBox.Show("获取NVR通道信息失败，错误代码：" + CHCNetSDK.NET_DVR_GetLastError(), "测试失败");
                    return false;
                }
                cfg = (CHCNetSDK.NET_DVR_IPPARACFG_V40)Marshal.PtrToStructure(ptr, typeof(CHCNetSDK.NET_DVR_IPPARACFG_V40));
            }
            finally
            {
                Marshal.FreeHGlobal(ptr);
            }
            // Caps the count at MAX_CHANNUM_V30: a dwDChanNum of 10 gives 10 entries, and anything
            // above the cap gives the cap.
            int count = (int)Math.Min(cfg.dwDChanNum, (uint)CHCNetSDK.MAX_CHANNUM_V30);
            HKVISION_NVR nvr = m_config.HKVISION_CONFIG.HKVISION_NVR;
            // Both arrays are replaced, not merged, so entries from an earlier test are dropped.
            nvr.iChannelNum = new int[count];
            nvr.iIPDevID = new int[count];
            for (int i = 0; i < count; i++)
            {
                byte[] union = cfg.struStreamMode[i].uGetStream.byUnion;
                // The device ID is rebuilt from its two bytes: a low byte of 5 and a high byte of
                // 1 give 5 + 1 × 256 = 261.
                nvr.iIPDevID[i] = union[1] + union[3] * 256;
                nvr.iChannelNum[i] = union[2];
            }
            return true;
        }
    }
}
