/*
 * Rating action that posts to /mq/action/rate and waits for a MSG_RATE_COMPELETE message carrying
 * the chosen rate, or a MSG_RATE_EXCEPTION message with error text. Unlike the other
 * message-driven actions, it has no HTTP result lookup.
 */
using MQDomain;
using MQSdk.Internal;

namespace MQSdk
{
    public class MQRateAction : MQBaseAction<MQRateRequest, MQRateResponse>
    {
        public MQRateAction(string root)
        {
            apiRoot = root;
            _targets.Add("MSG_RATE_COMPELETE");
            _targets.Add("MSG_RATE_EXCEPTION");
        }

        internal override void AttachMessage(MQMessage msg)
        {
            switch (msg.Flag)
            {
                case "MSG_RATE_EXCEPTION":
                    RaiseError(msg.Content);
                    break;
                case "MSG_RATE_COMPELETE":
                    RaiseComplete(msg.Content.ToObject<MQRateResponse>());
                    break;
                default:
                    break;
            }
        }

        internal override string GetApiUrl()
        {
            return "/mq/action/rate";
        }
    }
}
