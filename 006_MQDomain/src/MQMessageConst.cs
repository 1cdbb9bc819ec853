/*
 * String flags for heartbeat, ID card reading, ID verification, fingerprint signing, inquiry and
 * rating events, mostly as completion and exception pairs.
 */
using System;

namespace MQDomain
{
    public class MQMessageConst
    {
        /// <summary>
        /// Compare against these constants rather than typed text: the fingerprint completion value
        /// is spelled COMPELETE, which differs from its field name.
        /// </summary>
        public const String
           //心跳
           MSG_HEARTBEAT = "MSG_HEARTBEAT",
           
            //指纹签名成功
            MSG_FINGERSIGN_COMPLETE = "MSG_FINGERSIGN_COMPELETE",

            //指纹签名失败
           MSG_FINGERSIGN_EXCEPTION = "MSG_FINGERSIGN_EXCEPTION",

            //身份证读取成功
            MSG_IDCARD_READ_COMPLETE = "MSG_IDCARD_READ_COMPLETE",

            //身份证读取失败
            MSG_IDCARD_READ_EXCEPTION = "MSG_IDCARD_READ_EXCEPTION",

            //人证比对成功
            MSG_IDCARD_VER_COMPLETE = "MSG_IDCARD_VER_COMPLETE",

            //人证比对失败
            MSG_IDCARD_VER_EXCEPTION = "MSG_IDCARD_VER_EXCEPTION",

            //智能询问提问
            MSG_INQUIRY_ANSWER = "MSG_INQUIRY_ANSWER",
           
            //智能询问完成
            MSG_INQUIRY_COMPLETE = "MSG_INQUIRY_COMPLETE",

            //智能询问异常
            MSG_INQUIRY_EXCEPTION = "MSG_INQUIRY_EXCEPTION",

            //满意度评价完成
            MSG_RATE_COMPELETE = "MSG_RATE_COMPELETE",

            //满意度评价异常
            MSG_RATE_EXCEPTION = "MSG_RATE_EXCEPTION";
    }
}
