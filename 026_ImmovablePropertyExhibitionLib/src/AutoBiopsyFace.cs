using System;

namespace ImmovablePropertyExhibitionLib
{
    /// <summary>
    /// 人脸检测
    /// </summary>
    public class AutoBiopsyFace
    {

        /// <summary>
        /// 配置
        /// </summary>
        public const string pszXmlPrameters =
"<?xml version = \"1.0\" encoding=\"utf-8\" ?>\r\n" +
"<param>\r\n" +
"    <Infrared>1</Infrared>\r\n" +       // -1不开启 0为近红外 1为远红外 红外灯组合为 001
"    <imgWidth>640</imgWidth>\r\n" +      // Jpg 图片宽度 范围（>0 && <=1280）
"    <imgHeight>480</imgHeight>\r\n" +    // Jpg 图片高度 范围（>0 && <=720）
"    <roiW>640</roiW>\r\n" +              // 显示区域宽度 范围（0 && <= imgWidth）
"    <roiH>480</roiH>\r\n" +              // 显示区域高度 范围（0 && <= imgHeight）
"    <roiX>0</roiX>\r\n" +                // 显示区域起始横坐标 范围（>=0 && < imgWidth）
"    <roiY>0</roiY>\r\n" +                // 显示区域起始纵坐标 范围（>=0 && < imgHeight）
"    <imgCompress>85</imgCompress>\r\n" + // Jpg 图片压缩比 范围（>0 && <=100） pc端设置为95 android端设置85
"    <pupilDistMin>0</pupilDistMin>\r\n" +// 最小瞳距 Min >= 0（必须大于0）
"    <pupilDistMax>300</pupilDistMax>\r\n"+// 最大瞳距Max<= imgWidth 范围（Min <= Max && Max <= imgWidth）
"    <isActived>1</isActived>\r\n" +      // 活体开关：0-关闭，非0-开启 范围（0 || 1）
"    <nirCount>1</nirCount>\r\n" +        // 第几个帧上次做近红外活体，范围（>=0 && <=6）
"    <liveThreshold>0.7</liveThreshold>\r\n" +// 活体阈值：0-关闭，小于0.4为关闭，大于0.4有效  范围（>0 && <1）
"    <isAudio>1</isAudio>\r\n" +          // 是否使用语音提示 0-关闭，非0-开启 范围（0 || 1）
"    <isText>1</isText>\r\n" +            // 是否返回文字提示
"    <timeOut>5</timeOut>\r\n" +         //超时时间(单位秒)>0
"    <version>1.1.7.2</version>\r\n"+//版本号
"    <deviceIdxCol>0</deviceIdxCol>\r\n"+//可见相机设备序号
"    <deviceIdxNir>1</deviceIdxNir>\r\n"+//近红外相机设备序号
"    <definitionAsk>10</definitionAsk>\r\n"+
"    <compareFacePos>1</compareFacePos>\r\n"+//预览状态下获取质量好的人脸大图与首次检测到的人脸大图比较，确保是同一个人[1(开启)/0(关闭)]
"    <headLeft>30</headLeft>\r\n"+//头部左转最大角度
"    <headRight>-30</headRight>\r\n"+//头部右转最大角度
"    <headLow>-30</headLow>\r\n"+//头部向下最大角度
"    <headHigh>30</headHigh>\r\n"+//头部向上最大角度
"    <eyeDegree>10</eyeDegree>\r\n"+//瞳孔旋转角度
"    <mouthDegree>30</mouthDegree>\r\n"+//嘴巴张开大小
"    <edage1>0.01</edage1>\r\n"+//上边缘最小距离与图像边长的比值
"    <edage2>0.99</edage2>\r\n"+//下边缘最大距离与图像边长的比值
"    <track>0</track>\r\n"+
"    <AlphaLayerType>5</AlphaLayerType>\r\n"+
"    <moveList>012</moveList>\r\n"+
"    <flip>0</flip>\r\n"+
"    <fill>1</fill>\r\n"+//是否进行补光处理[1补光/0不补光]
"</param>\r\n";

        #region dll 导出函数声明

        /// <summary>
        /// 设置LOG库LOG等级(0-OFF 1-ERROR 2-INFO 3-DEBUG)
        /// </summary>
        [System.Runtime.InteropServices.DllImport("AutoBiopsyFace.dll", EntryPoint = "AutoBiopsyFace_SetLog", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl)]
        public static extern int SetLog(int level = 0);


        /// <summary>
        /// 初始化SDK
        /// </summary>
        /// <returns>成功：0, 失败：-1</returns>
        [System.Runtime.InteropServices.DllImport("AutoBiopsyFace.dll", EntryPoint = "AutoBiopsyFace_Init", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl)]
        public static extern int Init(int ComNum = -1);

        /// <summary>
        /// 设置采集及录像显示的窗口句柄
        /// </summary>
        /// <param name="nWndType">窗口类型: 0-采集 1-录像 2-采集及录像</param>
        /// <param name="hWnd">窗口句柄</param>
        /// <returns>成功：0, 失败：-1</returns>
        [System.Runtime.InteropServices.DllImport("AutoBiopsyFace.dll", EntryPoint = "AutoBiopsyFace_SetDisplayWindow", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl)]
        public static extern int SetDisplayWindow(int nWndType, IntPtr hWnd);


        /// <summary>
        /// 设置回调函数
        /// </summary>
        /// <param name="cb"> 回调函数 </param>
        /// <returns>成功：0, 失败：-1</returns>
        [System.Runtime.InteropServices.DllImport("AutoBiopsyFace.dll", EntryPoint = "AutoBiopsyFace_SetCallback", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl)]
        private static extern int setCallback(AutoBiopsyFace.AutoBiopsyFace_CallBack cb);

        /// <summary>
        /// 设置回调函数
        /// </summary>
        /// <param name="cb"> 回调函数 </param>
        /// <returns>成功：0, 失败：-1</returns>
        public static int SetCallback(AutoBiopsyFace.AutoBiopsyFace_CallBack cb)
        {
            // The native side keeps this delegate; callers must hold a reference to it for as long
            // as callbacks can arrive, or the GC can collect it.
            return setCallback(cb);
        }


        /// <summary>
        /// 释放配置参数对象，释放后如果调用API函数会导致未知异常
        /// </summary>
        /// <returns>成功：0, 失败：-1</returns>
        [System.Runtime.InteropServices.DllImport("AutoBiopsyFace.dll", EntryPoint = "AutoBiopsyFace_Free", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl)]
        public static extern int Free();

        /// <summary>
        /// 关闭人脸检测
        /// </summary>
        /// <returns>成功：0, 失败：-1</returns>
        [System.Runtime.InteropServices.DllImport("AutoBiopsyFace.dll", EntryPoint = "AutoBiopsyFace_Stop", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl)]
        public static extern int Stop();

        /// <summary>
        /// 打开人脸检测
        /// </summary>
        /// <param name="pszXmlPrameters">配置参数</param>
        /// <returns>成功：0, 失败：-1</returns>
        [System.Runtime.InteropServices.DllImport("AutoBiopsyFace.dll", EntryPoint = "AutoBiopsyFace_Open", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl)]
        public static extern int Open(string pszXmlPrameters = AutoBiopsyFace.pszXmlPrameters);

        /// <summary>
        /// 开启检测线程，检测结果会通过回调函数返回
        /// </summary>
        /// <returns>成功：0, 失败：-1</returns>
        [System.Runtime.InteropServices.DllImport("AutoBiopsyFace.dll", EntryPoint = "AutoBiopsyFace_DetectAsyn", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl)]
        public static extern int DetectAsyn();

        /// <summary>
        /// 手动截图（当前帧）,返回截图后的jpg数据
        /// </summary>
        /// <param name="pImgJpg">传出jpg数据图片指针</param>
        /// <param name="pnJpgLen"> 传入传出图像数据长度(压缩)</param>   
        /// <returns>成功：0, 失败：-1</returns>
        [System.Runtime.InteropServices.DllImport("AutoBiopsyFace.dll", EntryPoint = "AutoBiopsyFace_SnapFrame", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl)]
        public static extern int SnapFrame(byte[] pImgJpg, ref int pnJpgLen);

        /// <summary>
        /// 设置灯光模式
        /// </summary>
        /// <param name="Type">I-红外 F-面部 0-off 1-on</param>
        /// <param name="model">值0-3</param>
        /// <returns>成功：0, 失败：-1</returns>
        [System.Runtime.InteropServices.DllImport("AutoBiopsyFace.dll", EntryPoint = "AutoBiopsyFace_Light", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl)]
        public static extern int Light(char Type, int model);

        /// <summary>
        /// 初始化高精度算法
        /// </summary>
        /// <returns>成功：0, 失败：-1</returns>
        [System.Runtime.InteropServices.DllImport("AutoBiopsyFace.dll", EntryPoint = "AutoBiopsyFace_FaceInit", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl)]
        public static extern int FaceInit();

        /// <summary>
        /// 获取高精度算法人脸LBS特征值
        /// </summary>
        /// <param name="imgBuf">图像数据地址(rgb字节空间大小为宽度X高度x3)</param>
        /// <param name="imgLen">图像数据长度(BGR字节长度)</param>
        /// <param name="feature">LBS特征值地址(2100个字节长度)</param>
        /// <returns>成功：0, 失败：-1</returns>
        [System.Runtime.InteropServices.DllImport("AutoBiopsyFace.dll", EntryPoint = "AutoBiopsyFace_GetFeature", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl)]
        public static extern int GetFeature(byte[] imgBuf, int imgLen, byte[] feature);

        /// <summary>
        /// 比较2个特征值的比对结果
        /// </summary>
        /// <param name="feature1">特征值地址1（2100个字节长度）</param>
        /// <param name="feature2">特征值地址2（2100个字节长度）</param>
        /// <returns>成功：对比分数(1~100分)越高比对越精确 , 失败：-1</returns>
        [System.Runtime.InteropServices.DllImport("AutoBiopsyFace.dll", EntryPoint = "AutoBiopsyFace_CompFeature", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl)]
        public static extern int CompFeature(byte[] feature1, byte[] feature2);

        #endregion


        /// <summary>
        /// 识别过程回调函数，nEventId，为事件类型，定义如下：-2：超时退出 -1：其他错误 0：人脸已准备，可以开始识别 1：人脸不在框内,请正视屏幕 2：人脸大小不适合,上下点动手机 3：人脸太暗,调节光线再识别
        /// 4：似乎是活体照片，请用真人在识别区域活动 5：似乎是活体照片，请使用指定光线模式 6：autoEvent_FaceNear1：人脸太近，后退一些 7：autoEvent_faceFar：人脸太远，请靠近点 8：autoEvent_muchAngle：人脸偏斜度大，请正视屏幕
        /// 9：autoEvent_qualityBad：您的图像质量不好，请正视屏幕各个方向 10：autoEvent_LiveBiopsying：正在进行活体检测 100：识别成功
        /// </summary>
        [System.Runtime.InteropServices.UnmanagedFunctionPointer(System.Runtime.InteropServices.CallingConvention.StdCall)]
        public delegate void AutoBiopsyFace_CallBack(int nEventId, IntPtr jpgVis, int len);
    }
}
