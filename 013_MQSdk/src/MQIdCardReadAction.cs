/*
 * ID card read action. Start posts to /mq/action/idcardread, and the card data later arrives in a
 * MSG_IDCARD_READ_COMPLETE message, or an error in MSG_IDCARD_READ_EXCEPTION. GetIdCardReadResult
 * fetches the same response by DocNo over HTTP.
 */
using System;
using MQDomain;
using MQSdk.Internal;

namespace MQSdk
{
    public class MQIdCardReadAction : MQBaseAction<MQIdCardReadRequest, MQIdCardReadResponse>
    {
        public MQIdCardReadAction(string root)
        {
            apiRoot = root;
            _targets.Add("MSG_IDCARD_READ_COMPLETE");
            _targets.Add("MSG_IDCARD_READ_EXCEPTION");
        }

        internal override void AttachMessage(MQMessage msg)
        {
            switch (msg.Flag)
            {
                case "MSG_IDCARD_READ_EXCEPTION":
                    RaiseError(msg.Content);
                    break;
                case "MSG_IDCARD_READ_COMPLETE":
                    RaiseComplete(msg.Content.ToObject<MQIdCardReadResponse>());
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Declared to return MQResponse, so callers cast to MQIdCardReadResponse to read the card.
        /// On failure the object is a plain MQResponse with code 404, and that cast fails.
        /// </summary>
        public MQResponse GetIdCardReadResult(MQIdCardReadRequest req)
        {
            try
            {
                string rspStr = HttpMethods.Get(this.apiRoot + this.GetApiIdCardReadResultUrl() + "?DocNo=" + req.DocNo);
                return rspStr.ToObject<MQIdCardReadResponse>();
            }
            catch (Exception exc)
            {
                return new MQResponse() { Code = 404, Message = exc.Message };
            }
        }

        public string GetApiIdCardReadResultUrl()
        {
            return "/mq/result/idcardread";
        }

        internal override string GetApiUrl()
        {
            return "/mq/action/idcardread";
        }
    }
}
