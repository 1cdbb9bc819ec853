/*
 * Declares bindings to the native AutoBiopsyFace.dll, with a default XML parameter block that Open
 * sends when called without an argument. Every imported function uses Cdecl and ANSI string
 * marshalling and returns the native side's int result unchanged, so callers must check the codes
 * themselves. The callback delegate is StdCall, unlike the imports. SetCallback stores that
 * delegate in a static field so it stays reachable while native code holds its function pointer.
 */
using System;
using System.Runtime.InteropServices;

namespace TinyTerminalServiceApi.AutoBiopsyFace
{
    /// <summary>
    /// 活体检测
    /// </summary>
    public class AutoBiopsyFace
    {
        /// <summary>
        /// Declared const so it can be the compile-time default of Open's parameter. Editing it
        /// changes what every argument-less Open call sends. Nothing here validates the values;
        /// only the native library reads them.
        /// </summary>
        public const string pszXmlPrameters =
        "<?xml version = \"1.0\" encoding=\"utf-8\" ?>\r\n" +
        "<param>\r\n" +
            //1，双目，0，可见光，2，近红外
            "    <Infrared>1</Infrared>\r\n" +
            //检测图像的宽度和高度
            "    <imgWidth>640</imgWidth>\r\n" +
            "    <imgHeight>480</imgHeight>\r\n" +

            //显示区域的宽高，和起始位置
            "    <roiW>640</roiW>\r\n" +
            "    <roiH>480</roiH>\r\n" +
            "    <roiX>0</roiX>\r\n" +
            "    <roiY>0</roiY>\r\n" +

            //图像质量压缩
            "    <imgCompress>85</imgCompress>\r\n" +

            //检测眼睛瞳间距范围，2个数值，作用，在人脸图像中会进一步检测眼睛的位置，
            //然后做判断，如果瞳孔间距过大或者过小，就不返回人脸图像，人脸ID和人脸信息为空
            "    <pupilDistMin>0</pupilDistMin>\r\n" +
            "    <pupilDistMax>300</pupilDistMax>\r\n" +

            //是否启动红外图像检测  0.关闭，1.开始
            "    <isActived>1</isActived>\r\n" +
            //红外灯数量
            "    <nirCount>1</nirCount>\r\n" +
            //活体阈值扫描活体检测的阈值
            "    <liveThreshold>0.7</liveThreshold>\r\n" +
            "    <isAudio>1</isAudio>\r\n" +
            "    <isText>1</isText>\r\n" +
            //驻留时间
            "    <timeOut>5</timeOut>\r\n" +

            "    <version>1.1.7.2</version>\r\n" +
            "    <deviceIdxCol>0</deviceIdxCol>\r\n" +
            "    <deviceIdxNir>1</deviceIdxNir>\r\n" +
            //活检检测的最低清晰度
            "    <definitionAsk>10</definitionAsk>\r\n" +
            //该参数为1，表示红外图像和可见光图像的人脸位置，尺寸相同，该功能是为了防止直接采用照片进行攻击
            "    <compareFacePos>1</compareFacePos>\r\n" +
            "    <headLeft>30</headLeft>\r\n" +
            "    <headRight>-30</headRight>\r\n" +
            "    <headLow>-30</headLow>\r\n" +
            "    <headHigh>30</headHigh>\r\n" +
            //人脸ID图像有一个倾角
            "    <eyeDegree>10</eyeDegree>\r\n" +
            "    <mouthDegree>30</mouthDegree>\r\n" +
            "    <edage1>0.01</edage1>\r\n" +
            "    <edage2>0.99</edage2>\r\n" +
            //是否跟踪人脸 。0.关闭，1.开启
            "    <track>0</track>\r\n" +
            "    <AlphaLayerType>5</AlphaLayerType>\r\n" +
            "    <moveList>012</moveList>\r\n" +
            "    <flip>0</flip>\r\n" +
            "    <fill>1</fill>\r\n" +
        "</param>\r\n";

        /// <summary>
        /// The default level 0 is compiled into each call site. Changing it needs callers to be
        /// rebuilt.
        /// </summary>
        [DllImport("AutoBiopsyFace.dll",
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl, EntryPoint = "AutoBiopsyFace_SetLog")]
        public static extern int SetLog(int level = 0);

        /// <summary>
        /// When no port is given, -1 is passed. What the native side does with it is not decided
        /// here.
        /// </summary>
        [DllImport("AutoBiopsyFace.dll",
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl, EntryPoint = "AutoBiopsyFace_Init")]
        public static extern int Init(int ComNum = -1);

        /// <summary>
        /// The window handle is passed as a raw number. Nothing on the managed side tracks that
        /// window's lifetime.
        /// </summary>
        [DllImport("AutoBiopsyFace.dll",
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl, EntryPoint = "AutoBiopsyFace_SetDisplayWindow")]
        public static extern int SetDisplayWindow(int nWndType, IntPtr hWnd);

        /// <summary>
        /// This convention governs how native code calls into managed code, so it must match the
        /// native callback type. The delegate receives only a pointer and a length, and reading the
        /// image means copying len bytes, for example with Marshal.Copy(jpgVis, buffer, 0, len).
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate void AutoBiopsyFace_CallBack(int nEventId,
        IntPtr jpgVis, int len);
        /// <summary>
        /// Kept private so registration always goes through SetCallback, which also stores the
        /// delegate.
        /// </summary>
        [DllImport("AutoBiopsyFace.dll",
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl, EntryPoint = "AutoBiopsyFace_SetCallback")]
        private static extern int setCallback(AutoBiopsyFace_CallBack cb);

        /// <summary>
        /// 保持回调委托的引用，防止被垃圾回收
        /// </summary>
        private static AutoBiopsyFace_CallBack callback;

        /// <summary>
        /// GC.KeepAlive only protects cb until that line; the static field is what keeps it alive
        /// afterwards. A later call overwrites the field, which drops the old delegate. Passing
        /// null stores null and forwards null to the native side.
        /// </summary>
        public static int SetCallback(AutoBiopsyFace_CallBack cb)
        {
            callback = cb;
            GC.KeepAlive(cb);
            return setCallback(cb);
        }

        [DllImport("AutoBiopsyFace.dll",
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl, EntryPoint = "AutoBiopsyFace_Free")]
        public static extern int Free();

        [DllImport("AutoBiopsyFace.dll",
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl, EntryPoint = "AutoBiopsyFace_Stop")]
        public static extern int Stop();


        [DllImport("AutoBiopsyFace.dll",
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl, EntryPoint = "AutoBiopsyFace_Open")]
        public static extern int Open(string pszXmlPrameters = pszXmlPrameters);

        [DllImport("AutoBiopsyFace.dll",
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl, EntryPoint = "AutoBiopsyFace_Close")]
        public static extern int Close();

        [DllImport("AutoBiopsyFace.dll",
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl, EntryPoint = "AutoBiopsyFace_DetectAsyn")]
        public static extern int DetectAsyn();

        /// <summary>
        /// The caller allocates pImgJpg. The array is passed as a pointer to its first element, so
        /// the native side learns no capacity other than through pnJpgLen, which is passed by
        /// reference and can be changed there.
        /// </summary>
        [DllImport("AutoBiopsyFace.dll",
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl, EntryPoint = "AutoBiopsyFace_SnapFrame")]
        public static extern int SnapFrame(byte[] pImgJpg, ref int pnJpgLen);

        /// <summary>
        /// With CharSet.Ansi, the char is marshalled as a single ANSI byte.
        /// </summary>
        [DllImport("AutoBiopsyFace.dll",
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl, EntryPoint = "AutoBiopsyFace_Light")]
        public static extern int Light(char Type, int model);
        /// <summary>
        /// 人脸初始化
        /// </summary>
        /// <returns></returns>
        [DllImport("AutoBiopsyFace.dll",
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl, EntryPoint = "AutoBiopsyFace_FaceInit")]
        public static extern int FaceInit();
        /// <summary>
        /// 获取人脸特征
        /// </summary>
        /// <param name="imgBuf"></param>
        /// <param name="imgLen"></param>
        /// <param name="feature"></param>
        /// <returns></returns>
        [DllImport("AutoBiopsyFace.dll",
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl, EntryPoint = "AutoBiopsyFace_GetFeature")]
        public static extern int GetFeature(byte[] imgBuf, int imgLen, byte[] feature);
        /// <summary>
        /// Both arrays are passed as bare pointers with no lengths, so their sizes must match what
        /// the native comparison expects.
        /// </summary>
        [DllImport("AutoBiopsyFace.dll",
            CharSet = CharSet.Ansi,
            CallingConvention = CallingConvention.Cdecl, EntryPoint = "AutoBiopsyFace_CompFeature")]
        public static extern int CompFeature(byte[] feature1, byte[] feature2);
    }
}
