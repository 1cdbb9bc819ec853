using System;

namespace VelsaTo.Common.Models
{
    /// <summary>
    /// Same fields and meanings as KeyInfo in ReadKey, kept as a model class.
    /// </summary>
    public class KeyXX
    {
        /// <summary>
        /// 序列号
        /// </summary>
        public string num { get; set; }
        /// <summary>
        /// 类型
        /// </summary>
        public string keytype { get; set; }
        /// <summary>
        /// 应用程序简称
        /// </summary>
        public string application { get; set; }
        /// <summary>
        /// 证书
        /// </summary>
        public string ca_cert { get; set; }
        /// <summary>
        /// 签名
        /// </summary>
        public string ca_sign { get; set; }
        /// <summary>
        /// 其他数据
        /// </summary>
        public Object data { get; set; }
    }
}
