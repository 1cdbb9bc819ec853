/*
 * Request for signing one or more documents. Validate enforces the shape the device needs: at
 * least one document, each named and with Base64 content. Each document needs at least one person
 * with ID number, name and type, and at least one keyword with text and person types. Validate
 * throws on the first problem it finds, so a caller sees one message at a time.
 */
using MQDomain;
using System;
using System.Collections.Generic;
using Newtonsoft.Json;

namespace MQSdk
{
    public class MQFingerSignRequest:MQRequest
    {
        /// <summary>
        /// IsIdCardVer, AutoClose and VideoMode are set to 0; Mode and FingerSignMode also start at
        /// 0 as the int default.
        /// </summary>
        public MQFingerSignRequest():base()
        {
            this.IsIdCardVer = 0;
            this.AutoClose = 0;
            this.VideoMode = 0;
            this.Documents = new List<MQFingerSignDoc>();
        }
        public override void Validate()
        {
            // The base check runs first, so a missing DocNo is reported before any document
            // problem.
            base.Validate();
            if (this.Documents.Count == 0)
            {
                throw new Exception("没有需要签名的文档");
            }
            // Each document's persons and keywords are fully checked before the next document. For
            // example, if the second person lacks Name, that message is thrown even when the
            // keyword list is also empty. A null Document, Persons or Keywords throws
            // NullReferenceException instead of a message.
            foreach (var doc in this.Documents)
            {
                if (string.IsNullOrEmpty(doc.Document.Name))
                {
                    throw new Exception("文档名称不能为空");
                }

                if (string.IsNullOrEmpty(doc.Document.Base64))
                {
                    throw new Exception("文档" + doc.Document.Name + "内容不能为空");
                }
                // An empty person list fails here before any keyword is checked.
                if(doc.Persons.Count==0)
                {
                    throw new Exception("要签名的人员不能为空");
                }
                foreach (var p in doc.Persons)
                {
                    if (string.IsNullOrEmpty(p.IdCard))
                    {
                        throw new Exception("人员身份证号不能为空");
                    }
                    if (string.IsNullOrEmpty(p.Name))
                    {
                        throw new Exception("人员姓名不能为空");
                    }
                    if (string.IsNullOrEmpty(p.Type))
                    {
                        throw new Exception("人员类型不能为空");
                    }
                       
                }
                // Person types on a keyword are only counted; they are not matched against the
                // Type values of the persons above.
                if (doc.Keywords.Count == 0)
                {
                    throw new Exception("签名关键字不能为空");
                }
                foreach (var k in doc.Keywords)
                {
                    if(string.IsNullOrEmpty(k.Keyword))
                    {
                        throw new Exception("签名关键字内容不能为空");
                    }
                    if(k.PersonTypes.Count==0)
                    {
                        throw new Exception("签名关键字人员类型不能为空");
                    }
                }
            }
        }

        /// <summary>
        /// 是否进行证件核验
        ///     0  否    1 是
        /// </summary>
        public int IsIdCardVer{ get; set; }
        /// <summary>
        /// 自动关闭
        ///     0 手动关闭    1 完成后自动关闭
        /// </summary>
        public int AutoClose { get; set; }

        /// <summary>
        /// 模式
        ///     0 读头签名模式    1 手写笔签名模式
        /// </summary>
        public int Mode { get; set; }  
       
         /// <summary>
        /// 指纹获取方式
        ///     0  系统  1  用户客户端
        /// </summary>
        public int FingerSignMode { get; set; }

        /// <summary>
        /// 视频模式
        ///     0 本地合成视频    1  上传视频文件     
        ///     2  远程合成视频   3  远程分布式合成视频
        /// </summary>
        public int VideoMode { get; set; }
        /// <summary>
        /// 要签名的文档
        /// </summary>
        public List<MQFingerSignDoc> Documents { get; set; }
        
    }
}
