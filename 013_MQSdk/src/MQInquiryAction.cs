/*
 * Inquiry action that posts to /mq/action/inquiry and then receives three kinds of message: each
 * answer as it is given, the finished inquiry, and errors. Answers go straight to OnAnswer in
 * either mode, because they do not pass through RaiseComplete. Only the complete and exception
 * messages end a StartAsync wait.
 */
using System;
using MQDomain;
using MQSdk.Internal;

namespace MQSdk
{
    public class MQInquiryAction : MQBaseAction<MQInquiryRequest, MQInqiuryResponse>
    {
        /// <summary>
        /// Raised on the thread that delivers the message, once per MSG_INQUIRY_ANSWER, with the
        /// deserialized question and answer.
        /// </summary>
        public event EventHandler<MQQuestion> OnAnswer;

        public MQInquiryAction(string root)
        {
            apiRoot = root;
            _targets.Add("MSG_INQUIRY_ANSWER");
            _targets.Add("MSG_INQUIRY_COMPLETE");
            _targets.Add("MSG_INQUIRY_EXCEPTION");
        }

        internal override void AttachMessage(MQMessage msg)
        {
            switch (msg.Flag)
            {
                case "MSG_INQUIRY_EXCEPTION":
                    RaiseError(msg.Content);
                    break;
                case "MSG_INQUIRY_ANSWER":
                    if (OnAnswer != null)
                    {
                        OnAnswer(this, msg.Content.ToObject<MQQuestion>());
                    }
                    break;
                case "MSG_INQUIRY_COMPLETE":
                    RaiseComplete(msg.Content.ToObject<MQInqiuryResponse>());
                    break;
                default:
                    break;
            }
        }

        public MQInqiuryResponse GetInquiryResult(MQInquiryRequest req)
        {
            try
            {
                // An empty Category, which is the request default, is still sent as an empty
                // parameter.
                string rspStr = HttpMethods.Get(this.apiRoot + this.GetApiInquiryResultUrl() + "?DocNo=" + req.DocNo + "&Category=" + req.Category);
                return rspStr.ToObject<MQInqiuryResponse>();
            }
            catch (Exception exc)
            {
                return new MQInqiuryResponse() { Code = 404, Message = exc.Message };
            }
        }

        public string GetApiInquiryResultUrl()
        {
            return "/mq/result/inquiry";
        }

        internal override string GetApiUrl()
        {
            return "/mq/action/inquiry";
        }
    }
}
