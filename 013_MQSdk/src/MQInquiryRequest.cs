/*
 * Inquiry request holding the persons, the questions to ask and the output options. The
 * constructor gives every string and list a non-null default, so GetCategoryName and serialization
 * work on a fresh instance. Validate adds nothing to the DocNo check.
 */
using MQDomain;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Linq;

namespace MQSdk
{
    /// <summary>
    /// 询问
    /// </summary>
    public class MQInquiryRequest : MQRequest
    {
        public MQInquiryRequest()
        {
            this.DocNoType = "";
            this.Category = "";
            this.IsCreatePDF = true;
            this.IsReadalout = false;
            this.VideoMode = 0;
            this.Keyword = "被询问人签名（签章）：";
            this.Persons = new List<MQPerson>();
            this.Questions = new List<MQQuestion>();
        }
        public override void Validate()
        {
            base.Validate();
        }

        /// <summary>
        /// A non-empty Category wins; otherwise the person types joined by underscores are used;
        /// otherwise the bare label is returned. The separators differ: Category "A" gives a label
        /// ending "_A", while persons typed "X" and "Y" give one ending "-X_Y".
        /// </summary>
        public string GetCategoryName()
        { 
            if(!string.IsNullOrEmpty(this.Category))
            { 
                return "询问笔录_"+this.Category;
            }
            if (this.Persons.Count > 0)
            {
                // A person with a null Type adds an empty segment, so types "X" and null give
                // "X_".
                var name = string.Join("_", this.Persons.Select(t => t.Type));
                return "询问笔录-" + name;
            }
            return "询问笔录";
        }
        /// <summary>
        /// 案件编号类型
        /// </summary>
        public string DocNoType { get; set; }

        /// <summary>
        /// 材料分类
        /// </summary>
        public string Category { get; set; }

        /// <summary>
        /// 是否生成pdf
        /// </summary>
        public bool IsCreatePDF { get; set; }
        /// <summary>
        /// 是否进行朗读模式
        /// </summary>
        public bool IsReadalout { get; set; }
        /// <summary>
        /// 视频模式
        ///     0 本地合成视频    1  上传视频文件     
        ///     2  远程合成视频   3  远程分布式合成视频
        /// </summary>
        public int VideoMode { get; set; }
        /// <summary>
        /// 签名关键字
        /// </summary>
        public string Keyword { get; set; }

        /// <summary>
        /// 笔录人员
        /// </summary>
        public List<MQPerson> Persons { get; set; }
        /// <summary>
        /// 提问
        /// </summary>
        public List<MQQuestion> Questions { get; set; }
        
    }
}
