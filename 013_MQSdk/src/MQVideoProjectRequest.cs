/*
 * Video projection request that requires a Source of GPY, ENV or IDENTITY, matched
 * case-sensitively. Quanlity defaults to 100.
 */
using MQDomain;
using Newtonsoft.Json;
using System;

namespace MQSdk
{
    public class MQVideoProjectRequest : MQRequest
    {
        public MQVideoProjectRequest()
            : base()
        {
            this.Quanlity = 100;
        }
        public override void Validate()
        {
            base.Validate();
            if (string.IsNullOrEmpty(this.Source))
            { 
                throw new Exception("视频源不能为空");
            }
            // An empty Source is caught by the check above with its own message. Any other value
            // outside the three, such as "gpy", throws here.
            if (this.Source != "GPY" && this.Source != "ENV" && this.Source != "IDENTITY")
            {  
                throw new Exception("未知视频源");
            }
        }
        /// <summary>
        /// 视频源
        ///     GPY：高拍仪;
        ///     ENV：环境摄像头;
        ///     IDENTITY：身份识别摄像头。
        /// </summary>
        public string Source { get; set; }

        /// <summary>
        /// 视频输出分辨率如：1920*1080
        /// 不传采用默认
        /// </summary>
        public string Resolution { get; set; }

        /// <summary>
        /// 图像质量。范围1-100，不传采用默认高质量
        /// </summary>
        public int Quanlity { get; set; }
    }
}
