/*
 * Response types returned by the action classes. Each derives from MQResponse, so it carries Code
 * and Message, and adds whatever payload the device reports for its action. They are deserialized
 * from the JSON in a websocket message's Content or from the body of an HTTP result lookup, so the
 * JSON keys decide which properties are filled. The empty types serve actions whose outcome is
 * only a code and message.
 */
using MQDomain;
using System;
using System.Collections.Generic;

namespace MQSdk
{
    public class MQCloseResponse : MQResponse
    {
        
    }

    /// <summary>
    /// Filled from the MSG_FINGERSIGN_COMPELETE message content or from the fingersign result
    /// lookup.
    /// </summary>
    public class MQFingerSignResponse : MQResponse
    {
        /// <summary>
        /// 签名后的文档
        /// </summary>
        public List<MQDocument> Documents { get; set; }
        
        /// <summary>
        /// 视频数据
        /// </summary>
        public List<MQFile> Videos { get; set; }
        /// <summary>
        /// 签名轨迹pdf
        /// </summary>
        public string MQTracePdfBase64 { get; set; }
    }

    /// <summary>
    /// Filled from the MSG_IDCARD_READ_COMPLETE message content or from the idcardread result
    /// lookup; images arrive as Base64 text.
    /// </summary>
    public class MQIdCardReadResponse : MQResponse
    {
        /// <summary>
        /// 身份证信息
        /// </summary>
        public MQIdCard IdCard { get; set; }
        /// <summary>
        /// 身份证合成图片Base64
        /// </summary>
        public string MergeImageBase64 { get; set; }
        /// <summary>
        /// 身份证正面照片base64
        /// </summary>
        public string IdCardZMImageBase64 { get; set; }
        /// <summary>
        /// 身份证反面照片base64
        /// </summary>
        public string IdCardFMImageBase64 { get; set; }
    }
    public class MQIdCardVerificationResponse : MQResponse
    {
        /// <summary>
        /// 身份证核验结果
        /// </summary>
        public MQVerification Verification { get; set; }
    }

    /// <summary>
    /// Questions and VideoBase64 are marked obsolete. Grouped results arrive in QuestionsList
    /// instead, and each entry carries its own Category, questions and video.
    /// </summary>
    public class MQInqiuryResponse : MQResponse
    {
        /// <summary>
        /// 问答数据
        /// </summary>
        [Obsolete()]
        public List<MQQuestion> Questions {get;set;}
        /// <summary>
        /// 交流视频
        /// </summary>
        [Obsolete]
        public string VideoBase64 { get; set; }

        /// <summary>
        /// 问题组
        /// </summary>
        public List<MQQuestionVM> QuestionsList { get; set; }


    }

    /// <summary>
    /// One group of questions, together with its category and its video as Base64 text.
    /// </summary>
    public class MQQuestionVM
    {
        public string Category { get; set; }
        /// <summary>
        /// 问答数据
        /// </summary>
        public List<MQQuestion> Questions { get; set; }
        /// <summary>
        /// 交流视频
        /// </summary>
        public string VideoBase64 { get; set; }
        
    }
    public class MQLoginResponse : MQResponse
    {
        
    }

    public class MQQrcodeResponse : MQResponse
    {
        
    }

    public class MQQuestionResponse :MQResponse
    {
        /// <summary>
        /// 每一句的问题与答案
        /// </summary>
        public MQQuestion Question { get; set; }
    }

    public class MQRateResponse : MQResponse
    {
        public MQRate Rate { get; set; }
    }

    public class MQSnapshotResponse : MQResponse
    {

    }

    /// <summary>
    /// Type carried by MQVideoProjectAction's OnFrame and OnCapture events; the frame comes as
    /// Base64 text.
    /// </summary>
    public class MQVideoProjectResponse : MQResponse
    {
        public string FrameBase64 { get; set; }

        public System.Drawing.Bitmap FrameImage
        { get {
                return null;
            } }
    }
}
