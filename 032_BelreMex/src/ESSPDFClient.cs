using System.Collections.Generic;
using System.IO;

namespace BelreMex
{
    /// <summary>
    /// Client of the e-seal (ESS PDF) server. Signing takes two calls: genClientSignDigest sends the
    /// PDFs and seal places and gets one digest per file; the caller signs each digest with its key,
    /// and genClientSign sends them back and gets the signed PDFs.
    /// </summary>
    public class ESSPDFClient : BaseClientTool
    {
        public ESSPDFClient(string ip, int port)
        {
            this.ip = ip;
            this.port = port;
        }

        /// <summary>
        /// The head carries the sign messages, certificate and seal; the PDFs travel in the body one
        /// after another, each message giving its file's size and place (num), so its pdfBty is
        /// emptied. A 200 reply's body is the digest list as JSON.
        /// </summary>
        public ChannelMessage genClientSignDigest(List<ClientSignMessage> clientSignMessages, string signCert, string sealImg, float sealWidth, float sealHeight)
        {
            MemoryStream body = new MemoryStream();
            for (int i = 0; i < clientSignMessages.Count; i++)
            {
                ClientSignMessage message = clientSignMessages[i];
                if (checkMaxFileSizeLimit(message.getPdfBty()))
                    return new ChannelMessage { statusCode = ErrorCode.FILE_SIZE_EXCEED_LIMIT };
                message.setNum(i);
                message.setFileSize(message.getPdfBty().Length);
                body.Write(message.getPdfBty(), 0, message.getPdfBty().Length);
                message.setPdfBty(null);
            }
            ReqMessage reqMessage = new ReqMessage();
            reqMessage.setType(ClientConstant.REQUEST_TYPE_CLIENT_DIGEST);
            reqMessage.setClientSignMessages(clientSignMessages);
            reqMessage.setSignCert(signCert);
            reqMessage.setSealImg(sealImg);
            reqMessage.setSealWidth(sealWidth);
            reqMessage.setSealHeight(sealHeight);
            return tcpTransport(reqMessage, body.ToArray());
        }

        /// <summary>
        /// Sends the digest list with the client's signature values; a 200 reply carries the signed
        /// PDFs as body files, handed back in the client sign list under their unique ids.
        /// </summary>
        public ChannelMessage genClientSign(string signedDigestJson)
        {
            ReqMessage reqMessage = new ReqMessage();
            reqMessage.setType(ClientConstant.REQUEST_TYPE_CLIENT_SIGN);
            reqMessage.setContents(signedDigestJson);
            ChannelMessage channelMessage = tcpTransport(reqMessage, new byte[0]);
            if (channelMessage == null || channelMessage.getStatusCode() != ErrorCode.SUCCESS)
                return channelMessage;
            channelMessage = multiFileMessagedo(channelMessage);
            List<ClientSignBean> clientSignList = new List<ClientSignBean>();
            foreach (MessageBodyReference file in channelMessage.getMessageBodyReferenceList())
            {
                ClientSignBean clientSignBean = new ClientSignBean();
                clientSignBean.setSignUniqueId(file.getFileUniqueId());
                clientSignBean.setPdfBty(file.getFileBty());
                clientSignBean.setStatusCode(channelMessage.getStatusCode());
                clientSignList.Add(clientSignBean);
            }
            channelMessage.setClientSignList(clientSignList);
            return channelMessage;
        }

        /// <summary>Sends a signed PDF; a 200 reply's body is the verify result text.</summary>
        public ChannelMessage pdfVerify(byte[] pdfBty)
        {
            if (checkMaxFileSizeLimit(pdfBty))
                return new ChannelMessage { statusCode = ErrorCode.FILE_SIZE_EXCEED_LIMIT };
            ReqMessage reqMessage = new ReqMessage();
            reqMessage.setType(ClientConstant.REQUEST_TYPE_PDFVERIFIY);
            return tcpTransport(reqMessage, pdfBty);
        }
    }
}
