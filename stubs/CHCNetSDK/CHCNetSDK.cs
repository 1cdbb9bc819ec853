// Stand-in for the Hikvision HCNetSDK C# wrapper class CHCNetSDK (HCNetSDK.dll is not available here).
// The SDK initialises, but no NVR/CVR can be reached: login fails with NET_DVR_NETWORK_FAIL_CONNECT (7).
using System;
using System.Runtime.InteropServices;

namespace VelsaTo.Common.SDK.HIKVISION
{
    /// <summary>
    /// Login, logout, preview, stop-preview and the config get and set each ignore their arguments,
    /// fail and set the last error to NET_DVR_NETWORK_FAIL_CONNECT. Login and preview return -1;
    /// the others return false, where the SDK would succeed against a reachable device.
    /// NET_DVR_Init succeeds and resets the error to 0, and NET_DVR_Cleanup succeeds without
    /// changing it. Several structs carry fewer fields than the SDK's, so their marshalled sizes
    /// differ.
    /// </summary>
    public class CHCNetSDK
    {
        public const int NET_DVR_NETWORK_FAIL_CONNECT = 7;
        public const int NET_DVR_GET_IPPARACFG_V40 = 1062;
        public const int NET_DVR_SET_IPPARACFG_V40 = 1063;
        public const int MAX_CHANNUM_V30 = 64;
        public const int NET_DVR_GET_TIMECFG = 118;

        private static uint m_lastError;

        public static bool NET_DVR_Init() { m_lastError = 0; return true; }

        public static bool NET_DVR_Cleanup() => true;

        /// <summary>登录设备：无设备SDK，任何地址都连接失败，返回 -1</summary>
        public static int NET_DVR_Login_V30(string sDVRIP, int wDVRPort, string sUserName, string sPassword, ref NET_DVR_DEVICEINFO_V30 lpDeviceInfo)
        {
            m_lastError = NET_DVR_NETWORK_FAIL_CONNECT;
            return -1;
        }

        public static bool NET_DVR_Logout(int iUserID) { m_lastError = NET_DVR_NETWORK_FAIL_CONNECT; return false; }

        public static bool NET_DVR_GetDVRConfig(int lUserID, uint dwCommand, int lChannel, IntPtr lpOutBuffer, uint dwOutBufferSize, ref uint lpBytesReturned)
        {
            m_lastError = NET_DVR_NETWORK_FAIL_CONNECT;
            return false;
        }

        public static bool NET_DVR_SetDVRConfig(int lUserID, uint dwCommand, int lChannel, IntPtr lpInBuffer, uint dwInBufferSize)
        {
            m_lastError = NET_DVR_NETWORK_FAIL_CONNECT;
            return false;
        }

        public static uint NET_DVR_GetLastError() => m_lastError;

        public delegate void REALDATACALLBACK(int lRealHandle, uint dwDataType, IntPtr pBuffer, uint dwBufSize, IntPtr pUser);

        /// <summary>实时预览：没有设备，返回 -1</summary>
        public static int NET_DVR_RealPlay_V40(int iUserID, ref NET_DVR_PREVIEWINFO lpPreviewInfo, REALDATACALLBACK fRealDataCallBack_V30, IntPtr pUser)
        {
            m_lastError = NET_DVR_NETWORK_FAIL_CONNECT;
            return -1;
        }

        public static bool NET_DVR_StopRealPlay(int iRealHandle) { m_lastError = NET_DVR_NETWORK_FAIL_CONNECT; return false; }

        [StructLayout(LayoutKind.Sequential)]
        public struct NET_DVR_PREVIEWINFO
        {
            public int lChannel;
            public uint dwStreamType;
            public uint dwLinkMode;
            public IntPtr hPlayWnd;
            public bool bBlocked;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct NET_DVR_TIME
        {
            public uint dwYear;
            public uint dwMonth;
            public uint dwDay;
            public uint dwHour;
            public uint dwMinute;
            public uint dwSecond;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct NET_DVR_DEVICEINFO_V30
        {
            public byte byStartDChan;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct NET_DVR_TIME_EX
        {
        }

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
        public struct NET_DVR_IPADDR
        {
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 16)]
            public string sIpV4;
        }

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
        public struct NET_DVR_IPDEVINFO_V31
        {
            public byte byEnable;
            public byte byProType;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)]
            public string sUserName;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 16)]
            public string sPassword;
            public NET_DVR_IPADDR struIP;
            public ushort wDVRPort;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct NET_DVR_GET_STREAM_UNION
        {
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 492)]
            public byte[] byUnion;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct NET_DVR_STREAM_MODE
        {
            public byte byGetStreamType;
            public NET_DVR_GET_STREAM_UNION uGetStream;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct NET_DVR_IPPARACFG_V40
        {
            public uint dwSize;
            public uint dwDChanNum;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = MAX_CHANNUM_V30)]
            public NET_DVR_IPDEVINFO_V31[] struIPDevInfo;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = MAX_CHANNUM_V30)]
            public NET_DVR_STREAM_MODE[] struStreamMode;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct NET_DVR_CHAN_RECORD_STATUS
        {
            public byte byValid;
            public byte byOffLineRecord;
            public uint dwRelatedHD;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct NET_DVR_CHAN_GROUP_RECORD_STATUS
        {
            public uint dwSize;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = MAX_CHANNUM_V30)]
            public NET_DVR_CHAN_RECORD_STATUS[] struChanStatus;
        }
    }
}
