/*
 * Declares the StdCall entry points and callback signatures of the device's native DLL, plus a
 * helper that turns its return codes into display text. Results such as ID data or signed files
 * arrive asynchronously through the callback delegates, not through the return value.
 */
using System;
using System.Runtime.InteropServices;

namespace VelsaTo.Common.SDK.JY
{
    /// <summary>
    /// 捷宇柜外清（JY 柜台终端）SDK 的本机函数声明。设备 DLL 随设备安装，不在本程序中。
    /// </summary>
    public static class GWQDll
    {
        /// <summary>
        /// The DLL is resolved through the normal DLL search path on the first call. If it is
        /// absent, that call throws DllNotFoundException.
        /// </summary>
        private const string DLL = "GWQDll.dll";

        /// <summary>读身份证、人脸比对的结果回调：code 为 0 时 json 是结果（ANSI 字符串）</summary>
        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate void CallBackGWQ_ReadID(int ErrorCode, IntPtr JsonData);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate void CallBackGWQ_StartSign(int ErrorCode, IntPtr SignPdfBase64, IntPtr SignNameBase64, IntPtr FingerPrintBase64, IntPtr MixBase64);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate void CallBackGWQ_SignName(int ErrorCode);

        /// <summary>
        /// The delegate passed here must stay referenced until the device calls back. Otherwise the
        /// garbage collector can collect it while native code still holds the function pointer.
        /// </summary>
        [DllImport(DLL, CallingConvention = CallingConvention.StdCall)]
        public static extern int GWQ_ReadID(CallBackGWQ_ReadID callback);

        [DllImport(DLL, CallingConvention = CallingConvention.StdCall)]
        public static extern int GWQ_StartFace(CallBackGWQ_ReadID callback);

        [DllImport(DLL, CallingConvention = CallingConvention.StdCall)]
        public static extern int GWQ_CancelOperate();

        /// <summary>在设备上签署 PDF：文件、签名XML输出、位置（"模式,页,x,y"）、签名人、超时秒数</summary>
        [DllImport(DLL, CallingConvention = CallingConvention.StdCall)]
        public static extern int GWQ_StartSign(IntPtr PdfPath, IntPtr XmlPath, IntPtr Location, IntPtr SignerName, int TimeOut, CallBackGWQ_StartSign callback);

        [DllImport(DLL, CallingConvention = CallingConvention.StdCall)]
        public static extern int GWQ_SignName(IntPtr XmlPath, IntPtr ImagePath, CallBackGWQ_SignName callback);
    }

    /// <summary>
    /// 柜外清返回码说明：设备 DLL 的返回码含义不在本程序中，调用方以"柜外清错误代码："开头显示，0 以外给出代码本身
    /// </summary>
    public static class GWQErrorCode
    {
        public static string GetMsg(int iCode)
        {
            // Zero maps to the success text. Any other code is returned as its number, so -3
            // becomes "-3".
            return iCode == 0 ? "成功" : iCode.ToString();
        }
    }
}
