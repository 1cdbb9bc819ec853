/*
 * Base response. A new instance means success, code 200 with an empty message, until Code and
 * Message are overwritten.
 */
namespace MQSdk
{
    public class MQResponse
    {
        public MQResponse()
        {
            this.Code = 200;
            this.Message = string.Empty;
        }
        //状态码
        public int Code { get; set; }
        //返回消息
        public string Message { get; set; }
        
    }
}
