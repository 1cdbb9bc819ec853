using System;
using System.Collections.Generic;

namespace MQDomain
{
    /// <summary>
    /// One anchor text in the document, telling where signatures go and for which signer types.
    /// </summary>
    public class MQKeyword
    {
        public MQKeyword()
        {
            // Starts as an empty list so a keyword with no signer types is never null.
            PersonTypes = new List<String>();
        }

        /// <summary>
        /// 关键词
        /// </summary>
        public String Keyword { get; set; }

        /// <summary>
        /// 签名位置
        /// -1：关键词右侧
        /// 1：关键词左侧
        /// 0：关键词之下
        /// null：根据文档比例自动判断位置
        /// </summary>
        public Nullable<int> Position { get; set; }

        /// <summary>
        /// 与关键词对应的签名人身份
        /// </summary>
        public List<String> PersonTypes { get; set; }
    }
}
