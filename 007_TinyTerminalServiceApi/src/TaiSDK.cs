/*
 * Wraps a native face-feature library that is called through P/Invoke, holding one shared context
 * handle and a status value in static fields. Init must run first: it fills the handle and sets
 * SdkStatus, which is both the ready flag and the byte length of every feature buffer. GetFeature
 * and GetFeatureString turn image bytes into feature buffers, and the CompareFeature overloads
 * pass two features back to the native comparer. Free releases the handle and resets the status,
 * so later calls fail fast again.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Drawing;
using System.Runtime.InteropServices;

namespace TinyTerminalServiceApi
{
    public static class TaiSDK
    {
        /// <summary>
        /// One-element array so the native init can write the handle into element 0; every later
        /// call passes hCtx[0], and Free sets it back to 0.
        /// </summary>
        private static int[] hCtx = new int[1];
        /// <summary>
        /// Negative means not ready. After a successful Init it holds the feature buffer length in
        /// bytes.
        /// </summary>
        public static int SdkStatus { get; internal set; } = -1;
        //初始化接口
        /*
        @ 函数功能:算法库初始化
        @ 函数名  :face_init
        @ 输入参数:int[] hCtx//接收算法操作句柄
        @ 输出参数:NULL
        @ 返回值  :失败返回PPR_RESULT错误码
        */
        [DllImport("TaiSDK.dll", CallingConvention = CallingConvention.StdCall)]
        public static extern int face_init(int[] hCtx);

        //退出接口
        /*
        @ 函数功能:退出检测器
        @ 函数名  :face_exit
        @ 输入参数:PptHdl hCtx//算法操作句柄
        @ 输出参数:NULL
        @ 输出参数:NULL
        @ 返回值  :成功返回PPR_SUCCESS,失败返回PPR_RESULT错误码
        */
        [DllImport("TaiSDK.dll", CallingConvention = CallingConvention.StdCall)]
        public static extern int face_exit(int hCtx);

        //获取特征值
        /*
        @ 函数功能:从图像数据中获得特征值
        @ 函数名  :face_get_feature_from_image
        @ 输入参数:PptHdl hCtx//算法操作句柄 const unsigned char * jpg_bin//传入[人脸]图像数据指针 Int32 jpg_len//传入数据长度
        @ unsigned char * feature//传入返回数据指针
        @ 输出参数:NULL
        @ 返回值  :成功返回PPR_SUCCESS,失败返回PPR_RESULT错误码
        */
        [DllImport("TaiSDK.dll", CallingConvention = CallingConvention.StdCall)]
        public static extern int face_get_feature_from_image(int hCtx, byte[] pic_bin, int pic_len, byte[] feature);

        //比对接口
        /*
        @ 函数功能:两个特征值比对
        @ 函数名  :face_comp_feature
        @ 输入参数:PptHdl hCtx//算法操作句柄
        @ 输入参数:unsigned char * feature1//传入[特征值] unsigned char * feature2//传入[特征值]
        @ 输出参数:NULL
        @ 输出参数:NULL
        @ 返回值  :成功返回两个特征值的相似值,失败返回PPR_RESULT错误码
        */
        [DllImport("TaiSDK.dll", CallingConvention = CallingConvention.StdCall)]
        public static extern int face_comp_feature(int hCtx, byte[] feature1, byte[] feature2);

        /// <summary>
        /// 初始化SDK
        /// </summary>
        /// <returns></returns>
        public static int Init()
        {
            // Stays -1024 if the native call throws, because the catch below swallows the
            // exception and leaves SdkStatus unchanged.
            int ret = -1024;
            try
            {
                ret = face_init(hCtx);
                // A positive init result is doubled to give the feature buffer size, e.g. 512
                // gives 1024-byte buffers; zero or a negative code is stored as is and blocks
                // feature extraction.
                if (ret > 0)
                {
                    SdkStatus = ret * 2;
                }
                else
                {
                    SdkStatus = ret;
                }
            }
            catch (Exception)
            {
            }
            return ret;
        }


        /// <summary>
        /// 释放SDK
        /// </summary>
        /// <returns>成功返回PPR_SUCCESS,失败返回PPR_RESULT错误码</returns>
        public static int Free()
        {
            try
            {
                // The finally block runs even if face_exit throws, so the handle and status are
                // always reset and feature calls stop right away.
                return face_exit(hCtx[0]);
            }
            finally
            {
                hCtx[0] = 0;
                SdkStatus = -1;
            }
        }

        /// <summary>
        /// 获取error码
        /// </summary>
        /// <param name="ret">Status</param>
        /// <returns>error码说明</returns>
        public static string GetErr(int ret)
        {
            // Maps the native codes 0 to -24 to fixed messages; any other value, including
            // positive similarity scores, gets the default text.
            switch (ret)
            {
                case 0:
                    return "成功操作";
                case -1:
                    return "失败结果";
                case -2:
                    return "校验错误";
                case -3:
                    return "参数错误";
                case -4:
                    return "空特征库";
                case -5:
                    return "未按或孬";
                case -6:
                    return "值不相关";
                case -7:
                    return "值不匹配";
                case -8:
                    return "内存不足";
                case -9:
                    return "有闪存错";
                case -10:
                    return "传感器错";
                case -11:
                    return "请抬起手";
                case -12:
                    return "不支持令";
                case -13:
                    return "操作超时";
                case -14:
                    return "我很忙啊";
                case -15:
                    return "设备断开";
                case -16:
                    return "特点过少";
                case -17:
                    return "取消操作";
                case -18:
                    return "文件错误";
                case -19:
                    return "狗狗不在";
                case -20:
                    return "狗已老啦";
                case -21:
                    return "狗非本属";
                case -22:
                    return "许可已销";
                case -23:
                    return "无机器码";
                case -24:
                    return "无权IO盘";
                default:
                    return "未知错误";
            }
        }


        /// <summary>
        /// 获取特征
        /// </summary>
        /// <param name="Bmp"></param>
        /// <returns></returns>
        public static byte[] GetFeature(Bitmap Bmp)
        {
            // Zero status is also refused here, since it would allocate an empty output buffer.
            if (SdkStatus <= 0 || Bmp == null)
            {
                return null;
            }
            // Converts the bitmap to an encoded byte stream first, because the native call takes
            // raw image bytes and their length.
            byte[] bmpBytes = Tools.BitmapToByte(Bmp);
            byte[] feature = new byte[SdkStatus];
            // The native side writes up to SdkStatus bytes into feature; only a negative return
            // counts as failure.
            int ret = face_get_feature_from_image(hCtx[0], bmpBytes, bmpBytes.Length, feature);
            if (ret < 0)
            {
                return null;
            }
            return feature;
        }


        /// <summary>
        /// 获取特征
        /// </summary>
        /// <param name="bitmap"></param>
        /// <returns></returns>
        public static byte[] GetFeature(byte[] bitmap)
        {
            if (SdkStatus <= 0 || bitmap == null)
            {
                return null;
            }
            byte[] feature = new byte[SdkStatus];
            int ret = face_get_feature_from_image(hCtx[0], bitmap, bitmap.Length, feature);
            if (ret < 0)
            {
                return null;
            }
            return feature;
        }

        /// <summary>
        /// 特征值信息转为string类型
        /// </summary>
        /// <param name="bitmap"></param>
        /// <returns></returns>
        public static string GetFeatureString(byte[] bitmap)
        {
            if (SdkStatus <= 0 || bitmap == null)
            {
                return null;
            }
            byte[] feature = new byte[SdkStatus];
            int ret = face_get_feature_from_image(hCtx[0], bitmap, bitmap.Length, feature);
            // Failure gives an empty string here, while the byte[] overloads give null, so callers
            // must check for both.
            if (ret < 0)
            {
                return string.Empty;
            }
            // The feature is treated as zero-terminated text. With a terminator at position 5,
            // only bytes 0 to 4 are decoded; if there is no zero, or the first byte is zero, the
            // whole buffer is decoded.
            int index = Array.IndexOf(feature, (byte)0);
            string feas = string.Empty;
            if (index > 0)
            {
                // Encoding.Default depends on the runtime and machine, so a string stored on one
                // machine may give different bytes on another.
                feas = Encoding.Default.GetString(feature, 0, index);
            }
            else
            {
                feas = Encoding.Default.GetString(feature);
            }
            return feas;
        }


        /// <summary>
        ///（位数不足）长度不够后面添补0
        /// </summary>
        /// <param name="btSrc">原Byte[]</param>
        /// <param name="lenght">保证长度</param>
        /// <returns></returns>
        private static byte[] FillBytes(byte[] btSrc, int lenght)
        {
            // CopyTo throws if btSrc is longer than lenght; shorter input leaves trailing zero
            // bytes.
            byte[] newBytr = new byte[lenght];
            btSrc.CopyTo(newBytr, 0);
            return newBytr;
        }

        /// <summary>
        /// 两数组合并
        /// </summary>
        /// <param name="lenArr">前半段Byte[]</param>
        /// <param name="defArr">后半段Byte[]</param>
        /// <returns></returns>
        private static byte[] MergeByte(byte[] lenArr, byte[] defArr)
        {
            // Concatenates the arrays, lenArr first, into a new array; neither input is changed.
            byte[] newByte = new byte[lenArr.Length + defArr.Length];
            lenArr.CopyTo(newByte, 0);
            defArr.CopyTo(newByte, lenArr.Length);
            return newByte;
        }

        /// <summary>
        /// string转byte[] [长度不足补全]
        /// </summary>
        /// <param name="str">原文本</param>
        /// <param name="len">长度</param>
        /// <returns></returns>
        private static byte[] StringToBytes(string str, int len = 0)
        {
            // Uses the same encoding as GetFeatureString, so a feature string turns back into the
            // bytes it was built from.
            byte[] b = Encoding.Default.GetBytes(str);
            // Pads with zeros up to len, e.g. 3 bytes with len 5 gives 3 bytes plus 2 zeros. Input
            // already at or over len is returned as is and is not cut.
            if (len - b.Length > 0)//长度不足则在后面补0
            {
                b = MergeByte(b, new byte[len - b.Length]);
            }
           
            return b;
        }

        /// <summary>
        /// 比对StringX2
        /// </summary>
        /// <param name="strFeature1"></param>
        /// <param name="strFeature2"></param>
        /// <returns></returns>
        public static int CompareFeature(string strFeature1, string strFeature2)
        {
            // Only a negative status blocks the comparison here; zero passes through, unlike the
            // feature methods.
            if (SdkStatus < 0)
            {
                return -1;
            }
            int ret = 0;
            try
            {
                // Padding to SdkStatus restores the trailing zeros that GetFeatureString dropped,
                // so both buffers reach the native side at full length.
                byte[] feature1 = StringToBytes(strFeature1, SdkStatus);
                byte[] feature2 = StringToBytes(strFeature2,SdkStatus);
                // The result is a similarity score or a negative native code. The -1 and -2
                // returned by this wrapper fall in the same range as the codes GetErr maps.
                ret = face_comp_feature(hCtx[0], feature1, feature2);
            }
            catch (Exception)
            {
                ret = -2;
            }
            
            return ret;
        }

        /// <summary>
        /// 比对2
        /// </summary>
        /// <param name="btFeature1"></param>
        /// <param name="btFeature2"></param>
        /// <returns></returns>
        public static int CompareFeature(byte[] btFeature1, byte[] btFeature2)
        {
            if (SdkStatus < 0)
            {
                return -1;
            }
            int ret = 0;
            try
            {
                // Arrays go through unchanged, so they must already be SdkStatus long as
                // GetFeature returns them.
                ret = face_comp_feature(hCtx[0], btFeature1, btFeature2);
            }
            catch (Exception)
            {
                ret = -2;
            }
            
            return ret;
        }

        /// <summary>
        /// Unlike the other overloads, this one has no try/catch, so encoding or native exceptions
        /// reach the caller.
        /// </summary>
        public static int CompareFeature(string strFeature1, byte[] btFeature2)
        {
            if (SdkStatus < 0)
            {
                return -1;
            }
            byte[] feature1 = StringToBytes(strFeature1, SdkStatus);
            return face_comp_feature(hCtx[0], feature1, btFeature2);
        }

        
    }
}
