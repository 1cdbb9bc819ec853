/*
 * Login action that posts to /mq/action/login; it has no message targets, so only the immediate
 * reply reports its outcome.
 */
using MQDomain;

namespace MQSdk
{
    public class MQLoginAction : MQBaseAction<MQLoginRequest, MQLoginResponse>
    {
        public MQLoginAction(string root)
        {
            apiRoot = root;
        }

        internal override string GetApiUrl()
        {
            return "/mq/action/login";
        }
    }
}
