namespace BelreMex
{
    /// <summary>Client of the AnySign (任意写) server.</summary>
    public class AnySignClientTool : BaseClientTool
    {
        public AnySignClientTool(string ip, int port)
        {
            this.ip = ip;
            this.port = port;
        }

        /// <summary>
        /// Sends the encrypted business package made by the AnySign control; a 200 reply carries the
        /// resulting files in the message body reference list.
        /// </summary>
        public ChannelMessage anyWriteEncPackage(byte[] encPackage)
        {
            if (checkMaxFileSizeLimit(encPackage, FILETYPE_ENCPACKAGE))
                return new ChannelMessage { statusCode = ErrorCode.FILE_SIZE_EXCEED_LIMIT };
            ReqMessage reqMessage = new ReqMessage();
            reqMessage.setType(ClientConstant.REQUEST_TYPE_ANYWRITE_PDF_ENCPACKAGE);
            ChannelMessage channelMessage = tcpTransport(reqMessage, encPackage);
            return channelMessage == null ? null : multiFileMessagedo(channelMessage);
        }
    }
}
