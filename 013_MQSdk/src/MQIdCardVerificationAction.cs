/*
 * Verification action that posts to /mq/action/idcardver. Its outcome arrives as a
 * MSG_IDCARD_VER_COMPLETE or MSG_IDCARD_VER_EXCEPTION message. GetIdCardVerResult looks the result
 * up by DocNo and IdCard instead.
 */
using System;
using MQDomain;
using MQSdk.Internal;

namespace MQSdk
{
    public class MQIdCardVerificationAction : MQBaseAction<MQIdCardVerificationRequest, MQIdCardVerificationResponse>
    {
        public MQIdCardVerificationAction(string root)
        {
            apiRoot = root;
            _targets.Add("MSG_IDCARD_VER_COMPLETE");
            _targets.Add("MSG_IDCARD_VER_EXCEPTION");
        }

        internal override void AttachMessage(MQMessage msg)
        {
            switch (msg.Flag)
            {
                case "MSG_IDCARD_VER_EXCEPTION":
                    RaiseError(msg.Content);
                    break;
                case "MSG_IDCARD_VER_COMPLETE":
                    RaiseComplete(msg.Content.ToObject<MQIdCardVerificationResponse>());
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// On success this returns a verification response, and on failure a plain MQResponse with
        /// code 404, so check the runtime type before casting.
        /// </summary>
        public MQResponse GetIdCardVerResult(MQIdCardVerificationRequest req)
        {
            try
            {
                // Name is not part of the lookup; the result is keyed by DocNo and IdCard only.
                string rspStr = HttpMethods.Get(this.apiRoot + this.GetApiIdCardVerResultUrl() + "?DocNo=" + req.DocNo + "&IdCard=" + req.IdCard);
                return rspStr.ToObject<MQIdCardVerificationResponse>();
            }
            catch (Exception exc)
            {
                return new MQResponse() { Code = 404, Message = exc.Message };
            }
        }

        public string GetApiIdCardVerResultUrl()
        {
            return "/mq/result/idcardver";
        }

        internal override string GetApiUrl()
        {
            return "/mq/action/idcardver";
        }
    }
}
