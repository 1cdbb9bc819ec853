// Stand-in for the Dahua NetSDK C# wrapper NETClient (dhnetsdk.dll is not available here).
// The SDK initialises, but no EVS/NVR can be reached: login and every device call fail, GetLastError says why.
using System;
using System.Runtime.InteropServices;

namespace VelsaTo.Common.SDK.DAHUA
{
    public static class NETClient
    {
        private const string NO_DEVICE = "未安装大华设备SDK，无法连接设备";
        private static string m_lastError = string.Empty;

        public static bool Init() { m_lastError = string.Empty; return true; }

        public static void Cleanup() { }

        public static string GetLastError() => m_lastError;

        /// <summary>
        /// Each device call below goes through Fail, so it fails without contacting anything and
        /// leaves the fixed no-SDK message for GetLastError. In the SDK, these calls reach the
        /// device.
        /// </summary>
        private static T Fail<T>(T value) { m_lastError = NO_DEVICE; return value; }

        /// <summary>登录设备：失败返回 IntPtr.Zero</summary>
        public static IntPtr Login(string pchDVRIP, ushort wDVRPort, string pchUserName, string pchPassword, EM_LOGIN_SPAC_CAP_TYPE emSpecCap, IntPtr pCapParam, ref NET_DEVICEINFO_Ex deviceInfo) => Fail(IntPtr.Zero);

        public static bool Logout(IntPtr lLoginID) => Fail(false);

        public static IntPtr RealPlay(IntPtr lLoginID, int nChannelID, IntPtr hWnd, EM_RealPlayType rType = EM_RealPlayType.Realplay) => Fail(IntPtr.Zero);

        public static bool StopRealPlay(IntPtr lRealHandle) => Fail(false);

        public static bool GetDevConfig(IntPtr lLoginID, EM_DEV_CFG_TYPE type, int lChannel, IntPtr lpOutBuffer, uint dwOutBufferSize, ref uint lpBytesReturned, int waittime) => Fail(false);

        public static bool CLIENT_PacketData(string szCommand, IntPtr lpInBuffer, uint dwInBufferSize, IntPtr szOutBuffer, uint dwOutBufferSize) => Fail(false);

        public static bool CLIENT_SetNewDevConfig(IntPtr lLoginID, string szCommand, int nChannelID, IntPtr szInBuffer, uint dwInBufferSize, ref int error, ref int restart, int waittime) => Fail(false);
    }

    public enum EM_LOGIN_SPAC_CAP_TYPE { TCP }

    public enum EM_RealPlayType { Realplay }

    public enum EM_DEV_CFG_TYPE { TIMECFG }

    public enum EM_REALPLAY_DISCONNECT_EVENT_TYPE { }

    public enum NET_EM_CITIZEN_PICTURE_COMPARE_TYPE { }

    /// <summary>
    /// No fields in this stub, whereas the SDK's struct receives the device details that Login
    /// reports.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct NET_DEVICEINFO_Ex
    {
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct NET_TIME
    {
        public uint dwYear;
        public uint dwMonth;
        public uint dwDay;
        public uint dwHour;
        public uint dwMinute;
        public uint dwSecond;

        public DateTime ToDateTime() => new DateTime((int)dwYear, (int)dwMonth, (int)dwDay, (int)dwHour, (int)dwMinute, (int)dwSecond);
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct NET_RECORDFILE_INFO
    {
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct NET_FIREWARNING_INFO
    {
    }
}
