/*
 * Plays the sign server on a free loopback port for tests. The constructor starts the listener and
 * a background thread that takes one connection at a time: it reads a head block and a body block,
 * records the head in Requests, and answers by the head's type. Type 14 stores each PDF in pdfs
 * under its fileUniqueId, and type 15 reads them back. A 15 request therefore needs an earlier 14
 * with the same ids on the same peer. SplitLengths and CutBeforeBody change only how Write sends
 * the reply, so a client's handling of slow or cut-off replies can be tested.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace BelreMex.Tests
{
    /// <summary>
    /// A loopback peer speaking BelreMex's frame (int head length | JSON head | int body length |
    /// body, big-endian ints), one request a connection. Type 14 hashes each PDF of the body and
    /// keeps it; type 15 appends each client signature to its kept PDF; type 2000 returns the
    /// package as one body file; anything else gets status "300".
    /// </summary>
    public class SignServerPeer : IDisposable
    {
        /// <summary>
        /// Port 0 lets the OS pick a free port; Port reads the chosen one back from LocalEndpoint
        /// once Start has run.
        /// </summary>
        readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
        /// <summary>
        /// Kept for the peer's whole life, so a type 15 request finds the PDFs of any earlier type
        /// 14 request. A repeated fileUniqueId overwrites the earlier PDF.
        /// </summary>
        readonly Dictionary<string, byte[]> pdfs = new Dictionary<string, byte[]>();
        /// <summary>
        /// The serve thread adds to this list under a lock while the test thread reads it, so
        /// readers should take the same lock.
        /// </summary>
        public readonly List<JObject> Requests = new List<JObject>();
        public int Port => ((IPEndPoint)listener.LocalEndpoint).Port;
        /// <summary>Each reply length field goes out in two pieces, 100 ms apart.</summary>
        public bool SplitLengths;
        /// <summary>The reply ends after the body length: the connection closes before the body.</summary>
        public bool CutBeforeBody;

        public SignServerPeer()
        {
            listener.Start();
            // A background thread does not keep the test process alive if a peer is never
            // disposed.
            new Thread(Serve) { IsBackground = true }.Start();
        }

        void Serve()
        {
            while (true)
            {
                TcpClient client;
                // Dispose stops the listener, which makes AcceptTcpClient throw; the catch then
                // ends the serve thread.
                try { client = listener.AcceptTcpClient(); } catch { return; }
                using (client)
                {
                    NetworkStream stream = client.GetStream();
                    JObject head = JObject.Parse(Encoding.UTF8.GetString(ReadBlock(stream)));
                    byte[] body = ReadBlock(stream);
                    // The head is recorded before the reply is written, so it is already in
                    // Requests by the time the client has its answer.
                    lock (Requests) Requests.Add(head);
                    Reply(stream, head, body);
                }
            }
        }

        void Reply(NetworkStream stream, JObject head, byte[] body)
        {
            switch ((string)head["type"])
            {
                case "14":
                    var digests = new JArray();
                    int offset = 0;
                    // The body holds the PDFs back to back in num order, so each file starts at
                    // the sum of the earlier sizes. For example, sizes 3 and 5 with nums 1 and 2
                    // take bytes 0–2, then 3–7. Skip/Take stops at the body's end, so offset
                    // advances by the bytes actually taken.
                    foreach (JObject message in head["clientSignMessages"].OrderBy(m => (int)m["num"]))
                    {
                        byte[] pdf = body.Skip(offset).Take((int)message["fileSize"]).ToArray();
                        offset += pdf.Length;
                        string id = (string)message["fileUniqueId"];
                        pdfs[id] = pdf;
                        // signUniqueId is set to the file id, and type 15 returns it as the signed
                        // file's id, so the client sees one id throughout. hashData is the base64
                        // SHA-256 of the stored PDF.
                        digests.Add(new JObject { ["fileUniqueId"] = id, ["signUniqueId"] = id, ["hashData"] = Hash(pdf) });
                    }
                    Write(stream, "{\"type\":\"14\"}", new JObject { ["digestMessages"] = digests }.ToString());
                    return;
                case "15":
                    var references = new JArray();
                    var files = new MemoryStream();
                    // Type 15 carries its digest list as a JSON string inside the head's contents
                    // field, not in the body.
                    foreach (JObject digest in JObject.Parse((string)head["contents"])["digestMessages"])
                    {
                        // The signed file is the stored PDF bytes followed by the UTF-8 bytes of
                        // clientSignData, so a test can check the result ends with the signature
                        // it sent.
                        byte[] signed = pdfs[(string)digest["fileUniqueId"]].Concat(Encoding.UTF8.GetBytes((string)digest["clientSignData"])).ToArray();
                        files.Write(signed, 0, signed.Length);
                        references.Add(new JObject { ["fileUniqueId"] = digest["signUniqueId"], ["fileSize"] = signed.Length });
                    }
                    // The files go out back to back in digest order, and each reference's fileSize
                    // lets the client split them apart again.
                    Write(stream, new JObject { ["messageBodyReferences"] = references }.ToString(), files.ToArray());
                    return;
                case "2000":
                    // The request body comes back unchanged as one file named package, with its
                    // length as fileSize.
                    Write(stream, "{\"messageBodyReferences\":[{\"fileUniqueId\":\"package\",\"fileSize\":" + body.Length + "}]}", body);
                    return;
                default:
                    // An unknown type gets the literal "300" as both head and body, so this head
                    // is not JSON.
                    Write(stream, "300", "300");
                    return;
            }
        }

        /// <summary>
        /// Public and static so tests can compute the hashData they expect from the PDFs they send.
        /// </summary>
        public static string Hash(byte[] data) => Convert.ToBase64String(SHA256.Create().ComputeHash(data));

        static byte[] ReadBlock(NetworkStream stream)
        {
            byte[] block = ReadExactly(stream, 4);
            // The four length bytes are read high byte first: 00 00 01 02 gives 258.
            return ReadExactly(stream, (block[0] << 24) | (block[1] << 16) | (block[2] << 8) | block[3]);
        }

        static byte[] ReadExactly(NetworkStream stream, int length)
        {
            byte[] data = new byte[length];
            // Read may return fewer bytes than asked, so the loop keeps reading until length bytes
            // arrive. A return of 0 means the peer closed the connection, which raises
            // IOException.
            for (int read = 0, n; read < length; read += n)
                if ((n = stream.Read(data, read, length - read)) <= 0) throw new IOException("closed");
            return data;
        }

        void Write(NetworkStream stream, string head, string body) => Write(stream, head, Encoding.UTF8.GetBytes(body));

        void Write(NetworkStream stream, string head, byte[] body)
        {
            foreach (byte[] block in new[] { Encoding.UTF8.GetBytes(head), body })
            {
                // On a little-endian host BitConverter puts the low byte first; reversing gives
                // the high-byte-first order that ReadBlock expects, e.g. 258 becomes 00 00 01 02.
                byte[] length = BitConverter.GetBytes(block.Length);
                Array.Reverse(length);
                // Two bytes, a 100 ms pause, then two more, so the client meets a length field
                // that arrives across separate reads.
                if (SplitLengths)
                {
                    stream.Write(length, 0, 2);
                    Thread.Sleep(100);
                    stream.Write(length, 2, 2);
                }
                else
                    stream.Write(length, 0, 4);
                // block == body compares references and is true only on the second pass. The reply
                // then ends after the body's length field, and the using block in Serve closes the
                // connection.
                if (CutBeforeBody && block == body)
                    return;
                stream.Write(block, 0, block.Length);
            }
        }

        /// <summary>
        /// Stopping the listener also ends the serve thread through the accept exception.
        /// </summary>
        public void Dispose() => listener.Stop();
    }
}
