/*
 * QR code action that posts to /mq/action/qrcode; it lists no message targets, so its outcome is
 * the immediate reply.
 */
using MQDomain;

namespace MQSdk
{
    public class MQQrcodeAction : MQBaseAction<MQQrcodeRequest, MQQrcodeResponse>
    {
        public MQQrcodeAction(string root)
        {
            apiRoot = root;
        }

        internal override string GetApiUrl()
        {
            return "/mq/action/qrcode";
        }
    }
}
