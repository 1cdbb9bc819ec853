using System;

namespace MQDomain
{
    /// <summary>
    /// Result of matching the live face against the ID card photo, plus the captured media as
    /// base64.
    /// </summary>
    public class MQVerification
    {
        public MQIdCard IDCard { get; set; }

        /// <summary>
        /// 比对阈值
        /// </summary>
        public int MatchThreshold { get; set; }

        /// <summary>
        /// 比对分数
        /// </summary>
        public int MatchScore { get; set; }

        /// <summary>
        /// 现场照片
        /// </summary>
        public String EnviromentImageBase64 { get; set; }

        /// <summary>
        /// 抠图
        /// </summary>
        public String FaceImageBase64 { get; set; }

        /// <summary>
        /// 身份证头像
        /// </summary>
        public String HeadImageBase64 { get; set; }

        /// <summary>
        /// 证件视频
        /// </summary>
        public String VideoBase64 { get; set; }

        /// <summary>
        /// 二代身份证合成照片
        /// </summary>
        public String MergeImageBase64 { get; set; }
    }
}
