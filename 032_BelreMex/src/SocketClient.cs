/*
 * Sends one request over TCP and reads one reply, using either of two framings. The constructor
 * only creates the TcpClient; connect must run next, and setTimeout or setRespTimeout only take
 * effect if called before connect, since connect is where both values are applied. sendMessages
 * frames a ChannelMessage as a length-prefixed head and body and parses the reply the same way,
 * while dradatiaSendMessages writes caller-built bytes and parses a header of big-endian integers.
 * Both read through readFully and close the TcpClient when finished, so one instance serves a
 * single exchange.
 */
using ProtoBuf;
using System;
using System.Net.Sockets;
using System.Net;

namespace BelreMex
{
    class SocketClient
    {
        private String ip;
        private int port;
        /// <summary>
        /// Milliseconds; connect applies this as the socket's ReceiveTimeout, and a read that waits
        /// longer throws IOException.
        /// </summary>
        private int respTimeout = 50000;//响应超时时间
        /// <summary>
        /// connect and both send methods share this one client.
        /// </summary>
        public TcpClient tcpClient = null;
        /// <summary>
        /// Milliseconds that connect waits for the connection before giving up.
        /// </summary>
        private int timeout = 50000;
        public SocketClient(String ip, int port)
        {
            this.ip = ip;
            this.port = port;
            tcpClient = new TcpClient();
        }
        /// <summary>
        /// Throws FormatException if ip is not a literal IP address, since IPAddress.Parse does no
        /// DNS lookup, and TimeoutException if no connection is made within timeout.
        /// </summary>
        public void connect()
        {
            // Using BeginConnect plus WaitOne gives the connection attempt a time limit.
            IAsyncResult connecting = tcpClient.BeginConnect(IPAddress.Parse(ip), port, null, null);
            if (!connecting.AsyncWaitHandle.WaitOne(timeout))
            {
                // Closes the pending attempt before throwing, which also leaves this instance
                // unusable.
                tcpClient.Close();
                throw new TimeoutException("No connection to " + ip + ":" + port + " within " + timeout + " ms.");
            }
            // Reached only after the wait succeeds; EndConnect rethrows any connection error, such
            // as a refusal.
            tcpClient.EndConnect(connecting);
            // Set once, here, so a later setRespTimeout call does not reach the socket.
            tcpClient.ReceiveTimeout = respTimeout;
        }

        /// <summary>
        /// Returns null when the reply body length is zero or less, even though the header was
        /// read. If any step throws, the error goes to the console and is thrown on to the caller.
        /// </summary>
        public ChannelMessage sendMessages(ChannelMessage message)
        {
            NetworkStream networkStream = null;
            NetworkStream networkStreamRev = null;
            ChannelMessage respMessage = new ChannelMessage();
            try
            {
                //组包
                byte[] headLenByte = ChannelUtil.intToByte(message.getHead().Length);
                byte[] headByte = ChannelUtil.byteToByte(message.getHead());
                // The body length field comes from getBodyLength, while the copy below uses
                // bodyByte.Length.
                byte[] bodyLenByte = ChannelUtil.intToByte(message.getBodyLength());
                byte[] bodyByte = message.getBody();
                // For example, a 10-byte head and a 100-byte body give 4+10+4+100 = 118 bytes,
                // with the pieces copied to offsets 0, 4, 14 and 18.
                byte[] wholeByte = new byte[headLenByte.Length + headByte.Length + bodyLenByte.Length + bodyByte.Length];
                Buffer.BlockCopy(headLenByte, 0, wholeByte, 0, headLenByte.Length);
                Buffer.BlockCopy(headByte, 0, wholeByte, headLenByte.Length, headByte.Length);
                Buffer.BlockCopy(bodyLenByte, 0, wholeByte, headLenByte.Length + headByte.Length, bodyLenByte.Length);
                Buffer.BlockCopy(bodyByte, 0, wholeByte, headLenByte.Length + headByte.Length + bodyLenByte.Length, bodyByte.Length);

                networkStream = tcpClient.GetStream();//使用流发送数据
                // The whole frame goes out in a single write.
                networkStream.Write(wholeByte, 0, wholeByte.Length);
                networkStream.Flush();

                byte[] lenBytes = null;
                int headBodyLen = 0;
                int headLen = 0;
                networkStreamRev = tcpClient.GetStream();
                // The three steps must run in order, because the head length read in step 0 sizes
                // the read in step 1.
                for (int i = 0; i < 3; i++)
                {
                    switch (i)
                    {
                        case 0://读取报文头长度，
                            lenBytes = readFully(networkStreamRev, 4);
                            headBodyLen = ChannelUtil.byteToInt(lenBytes);
                            // headBodyLen is reused: it holds the head length after step 0 and the
                            // body length after step 2, while headLen keeps the head length.
                            headLen = headBodyLen;
                            break;
                        case 1: //读取报文头
                            lenBytes = readFully(networkStreamRev, headLen);
                            respMessage.setHead(lenBytes);
                            break;
                        case 2://读取报文体的长度
                            lenBytes = readFully(networkStreamRev, 4);
                            headBodyLen = ChannelUtil.byteToInt(lenBytes);
                            respMessage.setBodyLength(headBodyLen);
                            break;
                    }
                }
                //判断是否还有body
                if (headBodyLen <= 0)
                    return null;
                // A body length of 0 or less has already returned null, dropping the head that was
                // read. Otherwise, for example, a length of 256 reads exactly 256 more bytes.
                lenBytes = readFully(networkStreamRev, headBodyLen);
                respMessage.setBody(lenBytes);
                return respMessage;
            }
            catch (Exception ex)
            {
                // Logs the error, then rethrows it with its original stack trace.
                Console.WriteLine(ex.ToString());
                throw;
            }
            finally
            {
                // The finally block runs on success, on a null return and on an exception, so the
                // connection is always closed after one call.
                if (networkStream != null)
                {
                    networkStream.Close();
                }
                if (networkStreamRev != null)
                {
                    networkStreamRev.Close();
                }

                if (tcpClient != null)
                {
                    tcpClient.Close();
                }
            }
        }
        public void setRespTimeout(int respTimeout)
        {
            this.respTimeout = respTimeout;
        }
        public void setTimeout(int timeout)
        {
            this.timeout = timeout;
        }

        /// <summary>
        /// Loops because a single Read may return fewer bytes than requested. For example, a length
        /// of 20000 fills in reads of at most 8192, 8192 and 3616 bytes. A length of 0 returns an
        /// empty array, and a negative length makes the buffer allocation throw OverflowException.
        /// </summary>
        private static byte[] readFully(NetworkStream stream, int length)
        {
            using (System.IO.MemoryStream received = new System.IO.MemoryStream())
            {
                byte[] chunk = new byte[Math.Min(length, 8192)];
                int remaining = length;
                while (remaining > 0)
                {
                    int read = stream.Read(chunk, 0, Math.Min(chunk.Length, remaining));
                    // A Read that returns 0 means the peer closed the connection.
                    if (read <= 0)
                        throw new System.IO.IOException("Connection closed before the whole body was read.");
                    received.Write(chunk, 0, read);
                    remaining -= read;
                }
                return received.ToArray();
            }
        }

        /// <summary>
        /// allBty is written unchanged, so the caller must build the whole request frame.
        /// </summary>
        public DRADATIARecieveMessage dradatiaSendMessages(Byte[] allBty)
        {
            NetworkStream networkStream = null;
            NetworkStream networkStreamRev = null;
            DRADATIARecieveMessage respMessage = new DRADATIARecieveMessage();
            try
            {
                networkStream = tcpClient.GetStream();//使用流发送数据
                networkStream.Write(allBty, 0, allBty.Length);
                networkStream.Flush();
                networkStreamRev = tcpClient.GetStream();
                // This starting value is always overwritten in case 3, because the loop either
                // reads all four fields or throws.
                int stateId = 1;
                int headSize = 4;
                // Each header field is read into a 4-byte buffer and must be decoded before the
                // next read.
                byte[] byteSource;

                for (int i = 0; i < 4; i++)
                {
                    byteSource = readFully(networkStreamRev, headSize);
                    switch (i)
                    {
                        case 0:
                            // The fields arrive big-endian, while BitConverter reads in host
                            // order. On a little-endian host, bytes 00 00 01 2C reverse to 2C 01
                            // 00 00 and decode as 300.
                            Array.Reverse(byteSource);
                            int totalLength = BitConverter.ToInt32(byteSource, 0);
                            respMessage.setTotalLength(totalLength);
                            break;
                        case 1:
                            Array.Reverse(byteSource);
                            int version = BitConverter.ToInt32(byteSource, 0);
                            respMessage.setVersion(version);
                            break;
                        case 2:
                            Array.Reverse(byteSource);
                            int businessId = BitConverter.ToInt32(byteSource, 0);
                            respMessage.setBusinessId(businessId);
                            break;
                        case 3:
                            Array.Reverse(byteSource);
                            stateId = BitConverter.ToInt32(byteSource, 0);
                            respMessage.setStateId(stateId);
                            break;
                    }
                }
                // A nonzero state returns early, leaving paramNum and paramLen at 0 and paramBody
                // null, without reading any further bytes.
                if (stateId != 0)
                {
                    return respMessage;
                }
                byteSource = readFully(networkStreamRev, headSize);
                Array.Reverse(byteSource);
                // paramNum is only recorded; the body read size comes from paramLen alone, not
                // from paramNum or totalLength.
                int paramNum = BitConverter.ToInt32(byteSource, 0);
                respMessage.setParamNum(paramNum);
                byteSource = readFully(networkStreamRev, headSize);
                Array.Reverse(byteSource);
                int paramLen = BitConverter.ToInt32(byteSource, 0);
                respMessage.setParamLen(paramLen);
                // A paramLen of 0 or less returns with no body read.
                if (paramLen <= 0)
                {
                    return respMessage;
                }
                // All paramLen bytes are read in one readFully call, as a single block.
                byteSource = readFully(networkStreamRev, paramLen);
                respMessage.setParamBody(byteSource);
                return respMessage;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.ToString());
                throw;
            }
            finally
            {
                if (networkStream != null)
                {
                    networkStream.Close();
                }
                if (networkStreamRev != null)
                {
                    networkStreamRev.Close();
                }

                // Closing here ends the connection, so another send on this instance would need a
                // new SocketClient.
                if (tcpClient != null)
                {
                    tcpClient.Close();
                }
            }
        }
    }
}
