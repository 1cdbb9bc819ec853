/*
 * Drives the signing clients against a SignServerPeer on a loopback port, which keeps each request
 * it receives as a JObject in Requests and can be set to split or cut its replies. Each result
 * comes back as a ChannelMessage whose status code the tests check. The codes are 200 for success,
 * 300 passed on from the server, 400 for a refused connection, 408 for a reply that stops before
 * its body, and 700 for a package over the configured size. Signing takes two calls: a digest
 * round, then a signing round that is fed the digests back.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Xunit;

namespace BelreMex.Tests
{
    public class ClientToolTests
    {
        /// <summary>
        /// Every message signs page 1 in a 100 by 100 rectangle with left 200, right 300, top 300
        /// and bottom 200. The first test checks that these values reach the server unchanged.
        /// </summary>
        static ClientSignMessage Message(byte[] pdf, string fileUniqueId)
        {
            var message = new ClientSignMessage();
            message.setRuleType("2");
            var rectangle = new RectangleBean();
            rectangle.setPageNo(1);
            rectangle.setLeft(200);
            rectangle.setTop(300);
            rectangle.setRight(300);
            rectangle.setBottom(200);
            message.setRectangleBean(rectangle);
            message.setPdfBty(pdf);
            message.setFileUniqueId(fileUniqueId);
            return message;
        }

        static ESSPDFClient Client(int port)
        {
            var client = new ESSPDFClient("127.0.0.1", port);
            client.setTimeout(5000);
            client.setRespTimeout(5000);
            return client;
        }

        [Fact]
        public void Sign_DigestOfEachPdf_ThenSignedPdfsUnderTheirIds()
        {
            using (var peer = new SignServerPeer())
            {
                byte[] first = Encoding.ASCII.GetBytes("%PDF-1.4 first"), second = Encoding.ASCII.GetBytes("%PDF-1.4 second, longer");
                var client = Client(peer.Port);

                // The first round sends both PDFs with the certificate and seal, and the reply
                // body holds one digest per PDF as JSON.
                ChannelMessage digestReply = client.genClientSignDigest(new List<ClientSignMessage> { Message(first, "a"), Message(second, "b") }, "CERT", "SEAL", 100, 100);

                Assert.Equal("200", digestReply.getStatusCode());
                JObject sent = peer.Requests[0];
                Assert.Equal("CERT", (string)sent["signCert"]);
                // Reads the second message's rectangle out of the JSON that was sent, and expects
                // 200, 300, 300, 200 in left, top, right, bottom order.
                Assert.Equal(new[] { 200f, 300f, 300f, 200f }, new[] { "left", "top", "right", "bottom" }.Select(k => (float)sent["clientSignMessages"][1]["rectangleBean"][k]));
                var digests = JsonConvert.DeserializeObject<ServerDigestMessages>(Encoding.Default.GetString(digestReply.getBody()));
                // Digests must come back in the order the files were sent, each equal to the
                // peer's hash of that file's bytes.
                Assert.Equal(new[] { SignServerPeer.Hash(first), SignServerPeer.Hash(second) }, digests.digestMessages.Select(d => d.hashData));

                // Each digest gets signature text made from its id, so the second round's results
                // can be matched to their files, for example SIG-b for file b.
                foreach (ServerDigestMessage digest in digests.digestMessages) digest.clientSignData = "SIG-" + digest.fileUniqueId;
                ChannelMessage signed = client.genClientSign(JsonConvert.SerializeObject(digests));

                Assert.Equal("200", signed.getStatusCode());
                List<ClientSignBean> files = signed.getClientSignList();
                Assert.Equal(new[] { "a", "b" }, files.Select(f => f.getSignUniqueId()));
                // File b is expected back as its own bytes followed by SIG-b in UTF-8, which is
                // how the peer builds a signed PDF.
                Assert.Equal(second.Concat(Encoding.UTF8.GetBytes("SIG-b")), files[1].getPdfBty());
            }
        }

        [Fact]
        public void AnyWriteEncPackage_ReturnsTheReplyFiles()
        {
            using (var peer = new SignServerPeer())
            {
                byte[] package = Encoding.ASCII.GetBytes("encrypted business package");
                var tool = new AnySignClientTool("127.0.0.1", peer.Port);

                ChannelMessage reply = tool.anyWriteEncPackage(package);

                Assert.Equal("200", reply.getStatusCode());
                // The package is expected back unchanged as the one file of the reply.
                Assert.Equal(package, reply.getMessageBodyReferenceList().Single().getFileBty());
            }
        }

        [Fact]
        public void ReplyLengthsInTwoSegments_AreReadWhole()
        {
            // The peer writes the reply's lengths in two pieces, so the client must keep reading
            // until the whole length part has arrived.
            using (var peer = new SignServerPeer { SplitLengths = true })
            {
                ChannelMessage reply = new AnySignClientTool("127.0.0.1", peer.Port).anyWriteEncPackage(new byte[] { 1, 2, 3 });

                Assert.Equal("200", reply.getStatusCode());
                Assert.Equal(new byte[] { 1, 2, 3 }, reply.getMessageBodyReferenceList().Single().getFileBty());
            }
        }

        [Fact]
        public void ReplyCutBeforeBody_Is408()
        {
            // The peer closes the connection after the lengths, before any body, and the client
            // must report 408.
            using (var peer = new SignServerPeer { CutBeforeBody = true })
                Assert.Equal("408", new AnySignClientTool("127.0.0.1", peer.Port).anyWriteEncPackage(new byte[] { 1, 2, 3 }).getStatusCode());
        }

        [Fact]
        public void AnyWriteEncPackage_OverTheConfiguredSize_IsRefusedUnsent()
        {
            // PDFClientSysConfig.properties beside the tests sets maxEncryptPackageSize=1 (MB).
            using (var peer = new SignServerPeer())
            {
                // 1572864 bytes is 1.5 MB, over the 1 MB limit of 1048576 bytes, so the client
                // must refuse with 700 without sending anything; the empty Requests shows this.
                ChannelMessage reply = new AnySignClientTool("127.0.0.1", peer.Port).anyWriteEncPackage(new byte[1572864]);

                Assert.Equal("700", reply.getStatusCode());
                Assert.Empty(peer.Requests);
            }
        }

        [Fact]
        public void ServerStatus_And_ConnectionRefused_AreTheStatusCodes()
        {
            using (var peer = new SignServerPeer())
                Assert.Equal("300", Client(peer.Port).pdfVerify(new byte[] { 1 }).getStatusCode());

            // Port 0 has the system pick a free port. Stopping the listener at once leaves a port
            // that refuses connections, which the client must report as 400.
            var closed = new TcpListener(IPAddress.Loopback, 0);
            closed.Start();
            int port = ((IPEndPoint)closed.LocalEndpoint).Port;
            closed.Stop();
            Assert.Equal("400", Client(port).genClientSignDigest(new List<ClientSignMessage> { Message(new byte[] { 1 }, "a") }, "CERT", "SEAL", 100, 100).getStatusCode());
        }
    }
}
