/*
 * Types for the BJCA signing service: SignDigest carries an array of DigestMessages, and
 * BJCA_ErrorCode turns the status code string into a Chinese message. GetMsg is a plain lookup
 * with no state, so it can be called from any thread.
 */
namespace VelsaTo.Common.Models.Project
{
    /// <summary>
    /// 北京CA的规则
    /// </summary>
    public class XX_BJCA
    {
        /// <summary>
        /// 摘要签章返回的对象
        /// </summary>
        public class SignDigest
        {
            /// <summary>
            /// One entry per signature digest; the array comes back as the service sends it and may
            /// be null if absent.
            /// </summary>
            public DigestMessages[] digestMessages { get; set; }
        }
        /// <summary>
        /// 摘要列表
        /// </summary>
        public class DigestMessages
        {
            /// <summary>
            /// Properties are plain strings with no checks, so any format rules come from the
            /// service.
            /// </summary>
            public string signUniqueId { get; set; }
            public string fileUniqueId { get; set; }
            public string hashData { get; set; }
            public string clientSignData { get; set; }
        }
        /// <summary>
        /// 错误信息
        /// </summary>
        public class BJCA_ErrorCode
        {
            /// <summary>
            /// 得到code的Message
            /// </summary>
            /// <param name="statusCode"></param>
            /// <returns></returns>
            public static string GetMsg(string statusCode)
            {
                // Matching is exact and case-sensitive on the string: "200" matches but " 200",
                // "0200" or a number formatted differently do not. A null code skips every case
                // and reaches default.
                switch (statusCode)
                {
                    // The three-digit codes are general call results; "200" is the only success
                    // code here.
                    case "200":
                        {
                            return "调用成功";
                        }
                    case "300":
                        {
                            return "参数错误";
                        }
                    case "400":
                        {
                            return "连接服务器错误";
                        }
                    // The text for 408, 600 and 6021 ends in a space, so trim before comparing
                    // returned messages.
                    case "408":
                        {
                            return "连接服务器超时 ";
                        }
                    case "500":
                        {
                            return "服务内部错误";
                        }
                    case "600":
                        {
                            return "PDF文档错误 ";
                        }
                    case "700":
                        {
                            return "参数长度越界";
                        }
                    // Codes 6000 to 6032 are service-specific, but 6011 has no case and gets the
                    // default text.
                    case "6000":
                        {
                            return "机构代码错误，没有对应的机构";
                        }
                    case "6001":
                        {
                            return "签章规则错误";
                        }
                    case "6002":
                        {
                            return "关键字不存在";
                        }
                    case "6003":
                        {
                            return "服务器签名错误";
                        }
                    case "6004":
                        {
                            return "DSVS服务器签名错误";
                        }
                    case "6005":
                        {
                            return "TSS服务器签名错误";
                        }
                    case "6006":
                        {
                            return "服务器签章错误";
                        }
                    case "6007":
                        {
                            return "验证签名错误";
                        }
                    case "6008":
                        {
                            return "根据模版动态产生 PDF 文件错误";
                        }
                    case "6009":
                        {
                            return "PDF模版不存在";
                        }
                    case "6010":
                        {
                            return "模版数据解析错误";
                        }
                    case "6012":
                        {
                            return "签章证书有效期错误";
                        }
                    case "6013":
                        {
                            return "条形码规则错误";
                        }
                    case "6014":
                        {
                            return "产生条形码错误";
                        }
                    case "6015":
                        {
                            return "印章宽度错误";
                        }
                    case "6016":
                        {
                            return "IP禁止访问";
                        }
                    case "6017":
                        {
                            return "从PDF导出XML数据错误";
                        }
                    case "6018":
                        {
                            return "文件上传ftp服务器错误";
                        }
                    case "6019":
                        {
                            return "产生客户端签章摘要失败";
                        }
                    case "6020":
                        {
                            return "合并客户端 PDF 签章文件失败";
                        }
                    case "6021":
                        {
                            return "证书链验证错误 ";
                        }
                    case "6022":
                        {
                            return "证书已注销";
                        }
                    case "6023":
                        {
                            return "证书文件错误";
                        }
                    case "6024":
                        {
                            return "PDF转图片错误";
                        }
                    case "6025":
                        {
                            return "PDF验证空签名域错误";
                        }
                    case "6026":
                        {
                            return "数据库数据同步错误";
                        }
                    case "6027":
                        {
                            return "服务器印章编号错误";
                        }
                    case "6028":
                        {
                            return "签名策略编号错误";
                        }
                    case "6029":
                        {
                            return "PDF验证空签名域错误，不可识 别 的 签 名 格 式 ， 非AdobeReader签名";
                        }
                    case "6030":
                        {
                            return "文档未签章";
                        }
                    case "6031":
                        {
                            return "签名域规则错误";
                        }
                    case "6032":
                        {
                            return "安全二维码验证，未找到签名证书";
                        }
                    // Any code not listed, including null and empty, returns "未知代码" instead of
                    // throwing, so callers always get text to display.
                    default:
                        {
                            return "未知代码";
                        }
                }
            }
        }
    }
}
