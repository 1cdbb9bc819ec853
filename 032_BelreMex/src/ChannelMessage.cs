/*
 * Carries one message as raw head and body bytes plus a status code and two lists, all exposed
 * through plain get/set pairs. The body length is kept twice, as the array itself and as
 * bodyLength, and getBodyLength prefers the array.
 */
using System.Collections.Generic;

namespace BelreMex
{
    public class ChannelMessage
    {
        public byte[] body;

        public int bodyLength;

        public List<ClientSignBean> clientSignList;

        public byte[] head;

        public List<MessageBodyReference> messageBodyReferenceList;

        public string statusCode;

        public ChannelMessage() { }

        /// <summary>
        /// Passing null throws NullReferenceException on body.Length before anything is stored;
        /// setBody behaves the same way.
        /// </summary>
        public ChannelMessage(byte[] body)
        {
            this.bodyLength = body.Length;
            this.body = body;
        }

        public byte[] getBody()
        {
            return this.body;
        }

        /// <summary>
        /// When body is set, its real length wins over bodyLength; bodyLength is returned only
        /// while body is null, for example after setBodyLength(512) on a message built with the
        /// empty constructor.
        /// </summary>
        public int getBodyLength()
        {
            if (null != this.body)
            {
                return this.body.Length;
            }

            return this.bodyLength;
        }

        public List<ClientSignBean> getClientSignList()
        {
            return this.clientSignList;
        }

        public byte[] getHead()
        {
            return this.head;
        }

        public List<MessageBodyReference> getMessageBodyReferenceList()
        {
            return this.messageBodyReferenceList;
        }

        public string getStatusCode()
        {
            return this.statusCode;
        }

        /// <summary>
        /// Always returns an empty string; statusCode is the only status this class keeps.
        /// </summary>
        public string getStatusInfo()
        {
            return "";
        }

        public void setBody(byte[] body)
        {
            this.body = body;
            this.bodyLength = body.Length;
        }


        public void setBodyLength(int bodyLength)
        {
            this.bodyLength = bodyLength;
        }


        public void setClientSignList(List<ClientSignBean> clientSignList)
        {
            this.clientSignList = clientSignList;
        }


        public void setHead(byte[] head)
        {
            this.head = ChannelUtil.byteToByte(head);

        }


        public void setMessageBodyReferenceList(List<MessageBodyReference> messageBodyReferenceList)
        {
            this.messageBodyReferenceList = messageBodyReferenceList;
        }


        public void setStatusCode(string statusCode)
        {
            this.statusCode = statusCode;
        }
    }
}
