/*
 * Signing action. Start posts to /mq/action/fingersign, and the device later reports through the
 * exception and complete messages listed in the constructor. GetFingerSignResult fetches the same
 * response by DocNo over HTTP, for callers not listening for messages.
 */
using System;
using MQDomain;
using MQSdk.Internal;

namespace MQSdk
{
    public class MQFingerSignAction : MQBaseAction<MQFingerSignRequest, MQFingerSignResponse>
    {
        public MQFingerSignAction(string root)
        {
            apiRoot = root;
            // These must equal the Flag values the device sends, since MQWebsocketClient drops any
            // message whose Flag is not listed.
            _targets.Add("MSG_FINGERSIGN_EXCEPTION");
            _targets.Add("MSG_FINGERSIGN_COMPELETE");
        }

        internal override void AttachMessage(MQMessage msg)
        {
            switch (msg.Flag)
            {
                case "MSG_FINGERSIGN_EXCEPTION":
                    RaiseError(msg.Content);
                    break;
                case "MSG_FINGERSIGN_COMPELETE":
                    // The complete message's Content is the JSON of the whole response, with
                    // documents, videos and trace PDF.
                    RaiseComplete(msg.Content.ToObject<MQFingerSignResponse>());
                    break;
                default:
                    break;
            }
        }

        public MQFingerSignResponse GetFingerSignResult(MQFingerSignRequest req)
        {
            try
            {
                string rspStr = HttpMethods.Get(this.apiRoot + this.GetApiFingerSignResultUrl() + "?DocNo=" + req.DocNo);
                return rspStr.ToObject<MQFingerSignResponse>();
            }
            catch (Exception exc)
            {
                // Lookup failures come back as code 404 with the exception text.
                return new MQFingerSignResponse() { Code = 404, Message = exc.Message };
            }
        }

        public string GetApiFingerSignResultUrl()
        {
            return "/mq/result/fingersign";
        }

        internal override string GetApiUrl()
        {
            return "/mq/action/fingersign";
        }
    }
}
