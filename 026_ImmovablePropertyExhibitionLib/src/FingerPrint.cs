/*
 * Wraps a fingerprint capture device and a fingerprint algorithm library, two native DLLs called
 * through P/Invoke with the stdcall convention, behind one lazily created instance. The private
 * constructor initializes the device, reads its channel count and the capture window of channel 0,
 * then starts the algorithm library; the finalizer ends the library and closes the device in
 * reverse order. Each capture method runs a begin, read, end sequence on channel 0 into a buffer
 * sized from the stored window width and height. Native calls report success as 1; any other code
 * is turned into a message by GetErrMessage and thrown as a plain Exception, except in
 * GetQualityScore, which returns -1 instead.
 */
using System;
using System.Runtime.InteropServices;

namespace ImmovablePropertyExhibitionLib
{
    /// <summary>
    /// 指纹采集设备接口封装类
    /// </summary>
    public class Fingerprint
    {
        /// <summary>
        /// Holds the one shared instance; it stays null until the Instance getter first runs the
        /// constructor successfully.
        /// </summary>
        private static Fingerprint instance = null;

        /// <summary>
        /// 获取单例<see cref="Fingerprint"/>实例
        /// </summary>
        public static Fingerprint Instance
        {
            // The first read builds the object, so the device is opened and its native libraries
            // are loaded at that moment, not at class load.
            get
            {
                // If the constructor throws, the assignment never happens and the field stays
                // null, so the next read of Instance tries the whole device setup again.
                if (instance == null)
                {
                    instance = new Fingerprint();
                }
                // Later reads return the same object, so all callers share one device session and
                // one fixed capture window.
                return instance;
            }
        }

        /// <summary>
        /// Horizontal origin of the capture window, written by GetCaptWindow in the constructor.
        /// </summary>
        private int mOriginX = 0;  // X
        private int mOriginY = 0;  // Y
        /// <summary>
        /// Window width and height are set once in the constructor and multiplied together to size
        /// every capture buffer; they are not re-read if the window changes later.
        /// </summary>
        private int mWidth = 0;  //图像宽度
        private int mHeight = 0;  //图像高度
        /// <summary>
        /// Filled from GetChannelCount; a negative value is taken as an error code rather than a
        /// count.
        /// </summary>
        private int ChannelCount; // 通道数目
        /// <summary>
        /// Stays 0, so every device call in this class targets the first channel.
        /// </summary>
        private int mChannel = 0; // 通道号

        /// <summary>
        /// 初始化采集设备
        /// </summary>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_Init", CallingConvention = CallingConvention.StdCall)]
        private static extern int Init();

        /// <summary>
        /// 关闭设备
        /// </summary>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_Close", CallingConvention = CallingConvention.StdCall)]
        private static extern int Close();

        /// <summary>
        /// 获取设备通道数目 
        /// </summary>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_GetChannelCount", CallingConvention = CallingConvention.StdCall)]
        private static extern int GetChannelCount();

        /// <summary>
        /// 设置亮度 
        /// 1402初始化设备后亮度默认为45，2203设备默认为95
        /// </summary>
        /// <param name="nChannel"></param>
        /// <param name="nBright"></param>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_SetBright", CallingConvention = CallingConvention.StdCall)]
        private static extern int SetBright(int nChannel, int nBright);

        /// <summary>
        /// 设置对比度 
        /// 1402初始化设备后对比度默认为32 ，2203设备默认为45
        /// </summary>
        /// <param name="nChannel"></param>
        /// <param name="nContrast"></param>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_SetContrast", CallingConvention = CallingConvention.StdCall)]
        private static extern int SetContrast(int nChannel, int nContrast);

        /// <summary>
        /// 获取亮度
        /// </summary>
        /// <param name="nChannel"></param>
        /// <param name="pnBright"></param>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_GetBright", CallingConvention = CallingConvention.StdCall)]
        private static extern int GetBright(int nChannel, ref int pnBright);

        /// <summary>
        /// 获取对比度
        /// </summary>
        /// <param name="nChannel"></param>
        /// <param name="pnContrast"></param>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_GetContrast", CallingConvention = CallingConvention.StdCall)]
        private static extern int GetContrast(int nChannel, ref int pnContrast);

        /// <summary>
        /// 获取最大图像尺寸 
        /// </summary>
        /// <param name="nChannel"></param>
        /// <param name="pnWidth"></param>
        /// <param name="pnHeight"></param>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_GetMaxImageSize", CallingConvention = CallingConvention.StdCall)]
        private static extern int GetMaxImageSize(int nChannel, ref int pnWidth, ref int pnHeight);

        /// <summary>
        /// 获取当前采集窗口参数 
        /// </summary>
        /// <param name="nChannel"></param>
        /// <param name="pnOriginX"></param>
        /// <param name="pnOriginY"></param>
        /// <param name="pnWidth"></param>
        /// <param name="pnHeight"></param>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_GetCaptWindow", CallingConvention = CallingConvention.StdCall)]
        private static extern int GetCaptWindow(int nChannel, ref int pnOriginX, ref int pnOriginY, ref int pnWidth, ref int pnHeight);

        /// <summary>
        /// 设置采集窗口 
        /// A100/A300/A400系列特殊采集模式下调整的坐标需要2对齐（偶数）
        /// </summary>
        /// <param name="nChannel"></param>
        /// <param name="nOriginX"></param>
        /// <param name="nOriginY"></param>
        /// <param name="nWidth"></param>
        /// <param name="nHeight"></param>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_SetCaptWindow", CallingConvention = CallingConvention.StdCall)]
        private static extern int SetCaptWindow(int nChannel, int nOriginX, int nOriginY, int nWidth, int nHeight);

        /// <summary>
        /// 设备参数设置 
        /// </summary>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_Setup", CallingConvention = CallingConvention.StdCall)]
        private static extern int Setup();

        /// <summary>
        /// 开始采集指纹
        /// </summary>
        /// <param name="nChannel"></param>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_BeginCapture", CallingConvention = CallingConvention.StdCall)]
        private static extern int BeginCapture(int nChannel);

        /// <summary>
        /// 获取裸数据 
        /// </summary>
        /// <param name="nChannel"></param>
        /// <param name="pRawData"></param>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_GetFPRawData", CallingConvention = CallingConvention.StdCall)]
        private static extern int GetFPRawData(int nChannel, [MarshalAs(UnmanagedType.LPArray)] byte[] pRawData);

        /// <summary>
        /// 获取BMP数据 
        /// </summary>
        /// <param name="nChannel"></param>
        /// <param name="pBmpData"></param>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_GetFPBmpData", CallingConvention = CallingConvention.StdCall)]
        private static extern int GetFPBmpData(int nChannel, [MarshalAs(UnmanagedType.LPArray)] byte[] pBmpData);

        /// <summary>
        /// 结束采集
        /// </summary>
        /// <param name="nChannel"></param>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_EndCapture", CallingConvention = CallingConvention.StdCall)]
        private static extern int EndCapture(int nChannel);

        /// <summary>
        /// 是否支持参数设置
        /// </summary>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_IsSupportSetup", CallingConvention = CallingConvention.StdCall)]
        private static extern int IsSupportSetup();

        /// <summary>
        /// 获取版本号
        /// </summary>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_GetVersion", CallingConvention = CallingConvention.StdCall)]
        private static extern int GetVersion();

        /// <summary>
        /// 获取设备描述
        /// </summary>
        /// <param name="pszDesc"></param>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_GetDesc", CallingConvention = CallingConvention.StdCall)]
        private static extern int GetDesc(System.Text.StringBuilder pszDesc);

        /// <summary>
        /// 获取错误描述
        /// </summary>
        /// <param name="nErrorNo"></param>
        /// <param name="pszErrorInfo"></param>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_GetErrorInfo", CallingConvention = CallingConvention.StdCall)]
        private static extern int GetErrorInfo(int nErrorNo, System.Text.StringBuilder pszErrorInfo);

        /// <summary>
        /// 设置图像数据检查函数
        /// </summary>
        /// <param name="pImageData"></param>
        /// <param name="imageLength"></param>
        /// <returns></returns>
        [DllImport("ID_FprCap.dll", EntryPoint = "LIVESCAN_SetBufferEmpty", CallingConvention = CallingConvention.StdCall)]
        private static extern int SetBufferEmpty([MarshalAs(UnmanagedType.LPArray)] byte[] pImageData,  long imageLength);

        /// <summary>
        /// 获取SDK版本号
        /// </summary>
        /// <param name="code"></param>
        /// <returns></returns>
        [DllImport("ID_Fpr.dll", EntryPoint = "FP_GetVersion", CallingConvention = CallingConvention.StdCall)]
        private static extern int F_GetVersion([MarshalAs(UnmanagedType.LPArray)] byte[] code);

        /// <summary>
        /// 初始化指纹库
        /// </summary>
        /// <returns></returns>
        [DllImport("ID_Fpr.dll", EntryPoint = "FP_Begin", CallingConvention = CallingConvention.StdCall)]
        private static extern int F_Begin();

        /// <summary>
        /// 从RAW数据提取特征 
        /// </summary>
        /// <param name="cScannerType"></param>
        /// <param name="cFingerCode"></param>
        /// <param name="pFingerImgBuf"></param>
        /// <param name="pFeatureData"></param>
        /// <returns></returns>
        [DllImport("ID_Fpr.dll", EntryPoint = "FP_FeatureExtract", CallingConvention = CallingConvention.StdCall)]
        private static extern int F_FeatureExtract(byte cScannerType, byte cFingerCode, [MarshalAs(UnmanagedType.LPArray)] byte[] pFingerImgBuf, [MarshalAs(UnmanagedType.LPArray)] byte[] pFeatureData);

        /// <summary>
        /// 特征比对
        /// </summary>
        /// <param name="pFeatureData1"></param>
        /// <param name="pFeatureData2"></param>
        /// <param name="pfSimilarity"></param>
        /// <returns></returns>
        [DllImport("ID_Fpr.dll", EntryPoint = "FP_FeatureMatch", CallingConvention = CallingConvention.StdCall)]
        private static extern int F_FeatureMatch([MarshalAs(UnmanagedType.LPArray)] byte[] pFeatureData1, [MarshalAs(UnmanagedType.LPArray)] byte[] pFeatureData2, [MarshalAs(UnmanagedType.LPArray)] float[] pfSimilarity);

        /// <summary>
        /// 裸数据比对
        /// </summary>
        /// <param name="pFingerImgBuf"></param>
        /// <param name="pFeatureData"></param>
        /// <param name="pfSimilarity"></param>
        /// <returns></returns>
        [DllImport("ID_Fpr.dll", EntryPoint = "FP_ImageMatch", CallingConvention = CallingConvention.StdCall)]
        private static extern int F_ImageMatch([MarshalAs(UnmanagedType.LPArray)] byte[] pFingerImgBuf, [MarshalAs(UnmanagedType.LPArray)] byte[] pFeatureData, ref float pfSimilarity);

        /// <summary>
        /// WSQ压缩
        /// </summary>
        /// <param name="cScannerType"></param>
        /// <param name="cEnrolResult"></param>
        /// <param name="cFingerCode"></param>
        /// <param name="pFingerImgBuf"></param>
        /// <param name="nCompressRatio"></param>
        /// <param name="pCompressedImgBuf"></param>
        /// <param name="strBuf"></param>
        /// <returns></returns>
        [DllImport("ID_Fpr.dll", EntryPoint = "FP_Compress", CallingConvention = CallingConvention.StdCall)]
        private static extern int F_Compress(byte cScannerType, byte cEnrolResult, byte cFingerCode, [MarshalAs(UnmanagedType.LPArray)] byte[] pFingerImgBuf, int nCompressRatio, [MarshalAs(UnmanagedType.LPArray)] byte[] pCompressedImgBuf, [MarshalAs(UnmanagedType.LPArray)] byte[] strBuf);

        /// <summary>
        /// WSQ解压缩
        /// </summary>
        /// <param name="pCompressedImgBuf"></param>
        /// <param name="pFingerImgBuf"></param>
        /// <param name="strBuf"></param>
        /// <returns></returns>
        [DllImport("ID_Fpr.dll", EntryPoint = "FP_Decompress", CallingConvention = CallingConvention.StdCall)]
        private static extern int F_Decompress([MarshalAs(UnmanagedType.LPArray)] byte[] pCompressedImgBuf, [MarshalAs(UnmanagedType.LPArray)] byte[] pFingerImgBuf, byte strBuf);

        /// <summary>
        /// 指纹的质量评分
        /// </summary>
        /// <param name="pFingerImgBuf"></param>
        /// <param name="pnScore"></param>
        /// <returns></returns>
        [DllImport("ID_Fpr.dll", EntryPoint = "FP_GetQualityScore", CallingConvention = CallingConvention.StdCall)]
        private static extern int F_GetQualityScore([MarshalAs(UnmanagedType.LPArray)] byte[] pFingerImgBuf, ref byte pnScore);

        /// <summary>
        /// 空指纹特征 GenerateFeatureFromEmpty1 函数【使用未知】
        /// </summary>
        /// <param name="cScannerType"></param>
        /// <param name="cFingerCode"></param>
        /// <param name="pFeatureData"></param>
        /// <returns></returns>
        [DllImport("ID_Fpr.dll", EntryPoint = "FP_GenFeatureFromEmpty1", CallingConvention = CallingConvention.StdCall)]
        private static extern int F_GenFeatureFromEmpty1(byte cScannerType, byte cFingerCode, [MarshalAs(UnmanagedType.LPArray)] byte[] pFeatureData);

        /// <summary>
        /// 空指纹特征 GenerateFeatureFromEmpty2 函数【使用未知】
        /// </summary>
        /// <param name="cFingerCode"></param>
        /// <param name="pFeatureData"></param>
        /// <returns></returns>
        [DllImport("ID_Fpr.dll", EntryPoint = "FP_GenFeatureFromEmpty2", CallingConvention = CallingConvention.StdCall)]
        private static extern int F_GenFeatureFromEmpty2(byte cFingerCode, [MarshalAs(UnmanagedType.LPArray)] byte[] pFeatureData);

        /// <summary>
        /// 清除指纹库
        /// </summary>
        /// <returns></returns>
        [DllImport("ID_Fpr.dll", EntryPoint = "FP_End", CallingConvention = CallingConvention.StdCall)]
        private static extern int F_End();

        #region 方法
        /// <summary>
        /// Private so that instances come only through the Instance property; the setup steps run
        /// in a fixed order, and each step depends on the one before it succeeding.
        /// </summary>
        private Fingerprint()
        {
            int result = Init();
            // Only 1 counts as success; e.g. a return of -4 throws with the text mapped for that
            // code.
            if (result != 1)
            {
                throw new Exception(GetErrMessage(result));
            }

            // The native call returns either the channel count or a negative error code in the
            // same integer.
            ChannelCount = GetChannelCount();
            // Zero passes this check, because only values below zero are treated as errors.
            if (ChannelCount < 0)
            {
                // The negative count is itself the error code, so it goes straight to
                // GetErrMessage.
                throw new Exception(GetErrMessage(ChannelCount));
            }
            // The capture window read here fixes mWidth and mHeight, which size every capture
            // buffer; if the call fails the constructor throws.
            result = GetCaptWindow(mChannel, ref mOriginX, ref mOriginY, ref mWidth, ref mHeight);
            if (result != 1)
            {
                throw new Exception(GetErrMessage(result));
            }
            // The algorithm library is started only after the device setup has succeeded, so a
            // failed device leaves it unstarted.
            F_Begin();
        }

        /// <summary>
        /// Finalizes an instance of the <see cref="Fingerprint" /> class.
        /// </summary>
        ~Fingerprint()
        {
            // Ends the algorithm library first and closes the device second, the reverse of the
            // constructor, and ignores both return codes.
            F_End();
            Close();
        }

        /// <summary>
        /// 捕获二进制指纹数据
        /// </summary>
        /// <returns></returns>
        public byte[] Capture()
        {
            // Capture must be started before raw data can be read; a failure here throws before
            // any buffer is allocated, so EndCapture is not called.
            int result = BeginCapture(mChannel);
            if (result != 1)
            {
                throw new Exception(GetErrMessage(result));
            }
            // From here on the finally block always ends the capture, whether reading succeeds,
            // fails, or throws.
            try
            {
                // The buffer holds width times height bytes of the stored window; for a 256 by 360
                // window that is 92160 bytes, and the native call writes into it without being
                // told its length.
                byte[] buf = new byte[mWidth * mHeight];
                // The managed array is passed as a pointer to its data, so the native side fills
                // the same array that is returned.
                result = GetFPRawData(mChannel, buf);
                if (result != 1)
                {
                    throw new Exception(GetErrMessage(result));
                }
                // The return value is decided here, but the finally block still runs EndCapture
                // before the caller gets the array.
                return buf;
            }
            finally
            {
                // Runs after a success or a failure of GetFPRawData, so the device is not left in
                // capture mode by this method.
                result = EndCapture(mChannel);
                if (result != 1)
                {
                    // A throw here discards the buffer already read, and if GetFPRawData had
                    // already thrown, this exception replaces that one for the caller.
                    throw new Exception(GetErrMessage(result));
                }
            }
        }

        /// <summary>
        /// 捕获Bitmap类型的指纹数据
        /// </summary>
        /// <returns><see cref="Fingerprint"/>的Bitmap类型的指纹数据</returns>
        public System.Drawing.Bitmap CaptureBMP()
        {
            // Same begin, read, end pattern as Capture, but the device returns image data in BMP
            // form instead of raw data.
            int result = BeginCapture(mChannel);
            if (result != 1)
            {
                throw new Exception(GetErrMessage(result));
            }
            try
            {
                // The BMP buffer is the raw size plus 1078 extra bytes; for a 256 by 360 window
                // that is 92160 + 1078 = 93238 bytes.
                byte[] buf = new byte[mWidth * mHeight + 1078];
                result = GetFPBmpData(mChannel, buf);
                if (result != 1)
                {
                    throw new Exception(GetErrMessage(result));
                }
                // The filled byte array is converted by Tools.ByteToBitmap before EndCapture runs
                // in the finally block.
                return Tools.ByteToBitmap(buf);
            }
            finally
            {
                // Ends the capture in every outcome after BeginCapture succeeded; as in Capture, a
                // failure here overrides the result or an earlier exception.
                result = EndCapture(mChannel);
                if (result != 1)
                {
                    throw new Exception(GetErrMessage(result));
                }
            }
        }
        /// <summary>
        /// 获取指纹图像的质量评分
        /// </summary>
        /// <param name="pFingerImgBuf">指纹图像数据</param>
        /// <returns></returns>
        public int GetQualityScore(byte[] pFingerImgBuf)
        {
            // The native score is a single byte, so a successful score ranges from 0 to 255.
            byte pnScore = 0;
            // The caller's buffer goes to the algorithm library as is, with no length check
            // against the capture window size.
            int result = F_GetQualityScore(pFingerImgBuf, ref pnScore);
            if (result != 1)
            {
                // Failure is reported by return value, not by exception, and -1 can never collide
                // with a byte score; the native error code is dropped.
                return -1;
            }
            // The byte widens to int, e.g. a native score of 80 is returned as 80.
            return pnScore;
        }

        /// <summary>
        /// 指纹图像比对
        /// </summary>
        /// <param name="pFingerImgBuf">指纹图像数据</param>
        /// <param name="pFingerBuf">指纹模板数据</param>
        /// <returns></returns>
        public float ImageMatch(byte[] pFingerImgBuf ,byte[] pFingerBuf)
        {
            // Holds the similarity written back by the native call through the ref parameter.
            float pnScore = 0;
            // Compares an image buffer with the second buffer in the algorithm library; neither
            // buffer is checked for size on the managed side.
            int result = F_ImageMatch(pFingerImgBuf, pFingerBuf,ref pnScore);
            // Unlike GetQualityScore, a failed match throws, so a returned value is always a
            // similarity reported by a successful call.
            if (result != 1)
            {
                throw new Exception(GetErrMessage(result));
            }
            // The similarity is returned as the library produced it, with no threshold applied
            // here.
            return pnScore;
        }

        /// <summary>
        /// 根据错误码获取错误描述
        /// </summary>
        /// <param name="ErrCode">错误码</param>
        /// <returns></returns>
        public static string GetErrMessage(int ErrCode)
        {
            // Maps the shared return codes of both native libraries to Chinese text; it is static
            // so the constructor can use it before an instance exists.
            switch (ErrCode)
            {
                // Code 1 is success, so this text appears only if a caller passes a success code.
                case 1:
                    return "没有错误";
                case -1:
                    return "参数错误";
                case -2:
                    return "内存分配失败，没有分配到足够的内存";
                case -3:
                    return "功能未实现";
                case -4:
                    return "设备不存在";
                case -5:
                    return "设备未初始化";
                case -6:
                    return "非法错误号";
                // -7 and -8 have no case and fall to the default text.
                case -9:
                    return "其它错误";
                // Codes -101, -103 and -104 refine the general other-error case: device
                // communication failure, capture not prepared, and capture not ended.
                case -101:
                    return "其它错误(和设备交互失败)";
                case -103:
                    return "其它错误(未准备采集)";
                case -104:
                    return "其它错误(未结束采集)";
                // -105 has an explicit case but gives the same text as the default.
                case -105:
                    return "未知";
                // Any code without a case, positive or negative, such as 2 or -7, returns the
                // unknown text rather than throwing.
                default:
                    return "未知";
            }
        }
        #endregion

    }
}
