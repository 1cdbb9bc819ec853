/*
 * Posts a close request to /mq/action/close; it lists no message targets, so its outcome is only
 * the immediate reply.
 */
using MQDomain;

namespace MQSdk
{
    public class MQCloseAction : MQBaseAction<MQCloseRequest, MQCloseResponse>
    {
        public MQCloseAction(string root)
        {
            apiRoot = root;
        }

        internal override string GetApiUrl()
        {
            return "/mq/action/close";
        }
    }
}
