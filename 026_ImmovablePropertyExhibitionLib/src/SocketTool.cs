/*
 * Wraps a TCP client socket that connects at construction, sends bytes or text, and reads replies
 * by polling the socket's Available count. The constructor resolves the endpoint through Update
 * and sets short send and receive timeouts and large buffers. It then waits at most 300 ms for the
 * connection, and on expiry closes the socket and throws a timed-out SocketException. Read relies
 * on WaitData to decide when data is ready, either collecting everything that keeps arriving or
 * filling an exact length, and ClearRead uses the same pair to discard leftovers.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Net.Sockets;
using System.Net;
using System.Threading;

namespace ImmovablePropertyExhibitionLib
{
    /// <summary>
    /// 通讯接口
    /// </summary>
    public class SocketTool
    {
        public IPEndPoint ServerIPEndPoint { get; private set; }
        public int TimeOut { get; set; } = 3000;
        public bool IsOpen { get { return this.Socket.Connected; } }

        public Socket Socket { get; set; } = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);

        public IPEndPoint Update(string ServerIP, int ServerPort)
        {
            IPAddress ipp;
            try
            {
                // A string that is not a literal address is resolved through DNS and the first
                // returned address is used; a name with no addresses throws from the index.
                ipp = IPAddress.Parse(ServerIP);
            }
            catch
            {
                ipp = Dns.GetHostEntry(ServerIP).AddressList[0];
            }
            ServerIPEndPoint = new IPEndPoint(ipp, ServerPort);
            return ServerIPEndPoint;
        }

        public SocketTool(string ServerIP, int ServerPort)
        {

            this.Update(ServerIP, ServerPort);

            this.Socket.ReceiveTimeout = 100;
            this.Socket.SendTimeout = 200;
            this.Socket.ReceiveBufferSize = 102400;
            this.Socket.SendBufferSize = 102400;
            // Connecting asynchronously lets the wait be capped at 300 ms instead of blocking
            // until the system gives up on an unreachable host.
            IAsyncResult res = Socket.BeginConnect(ServerIP, ServerPort, null, null) ;
            if (!res.AsyncWaitHandle.WaitOne(300))
            {
                Socket.Close();
                throw new SocketException((int)SocketError.TimedOut);
            }
            Socket.EndConnect(res);
        }
        ~SocketTool()
        {
            this.Dispose();
        }
        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }
        public bool IsDispose { get; private set; }

        protected virtual void Dispose(bool isDisposing)
        {
            if (IsDispose) return;
            if (isDisposing)
            {
                if (Socket.Connected)
                    Socket.Close();

                Socket.Dispose();
            }
            IsDispose = true;
        }

        public int Send(byte[] data, int offset = 0, int len = -1)
        {
            // A len of -1 sends the rest of the buffer from offset, so a 10-byte array with offset
            // 4 sends 6 bytes.
            if (len == -1)
                len = data.Length - offset;
            return Socket.Send(data, offset, len, SocketFlags.None);
        }
        public int Send(string data)
        {
            return Send(Tools.ToBytes(data, null), 0, -1);
        }

        public const int BUFFER_SIZE = 1024;

        /// <summary>
        /// timeout(ms)  等待数据的时间(ms),这个时间内没数据未读到不返回
        /// </summary>
        /// <param name="size">大于0时，size为应该读到得数据大小，timeout为超时时间</param>
        /// <param name="TimeOut"></param>
        /// <returns></returns>
        private bool WaitData(int size, int TimeOut)
        {
            // A size of zero or less needs no wait. Otherwise the socket is polled every 50 ms
            // until at least size bytes, or a quarter of BUFFER_SIZE (256), are waiting, or until
            // TimeOut ms pass. The do-while checks once even when TimeOut is 0, and a socket
            // exception yields false.
            if (size <= 0) return true;
            long timeout = Tools.GetTimeStamp() + TimeOut;
            try
            {
                do
                {
                    if (Socket.Available >= size || Socket.Available >= BUFFER_SIZE / 4)
                        return true;
                    Thread.Sleep(50);
                    continue;
                } while (timeout > Tools.GetTimeStamp());
            }
            catch { return false; }
            return false;
        }

        /// <summary>
        /// 没有这么长的数据size则返回已经读到的数据
        /// </summary>
        /// <param name="data">out 给该变量数据</param>
        /// <param name="size">读取数据的长度,如果没有指定,则读取所有的数据,并且数据大小动态变化</param>
        /// <param name="timeOut">加大超时 建议加大时长是未连接服务器的2倍</param>
        public int Read(out byte[] data, int size = -1,int timeOut = 3000)
        {
            // Returns the number of bytes read, 0 when the fixed-length wait times out (data then
            // stays null), or -1 on any exception.
            data = null;
            try
            {
                long timeout = Tools.GetTimeStamp() + timeOut;
                // This buffer serves only the read-all branch, in 1024-byte chunks; a fixed-length
                // read receives straight into data.
                byte[] res = new byte[size <= 0 ? BUFFER_SIZE : size];
                int m = 0;
                if (size <= 0)
                {
                    // 读取全部数据
                    var td = new List<byte>();
                    // Waits up to timeOut for the first byte, then keeps receiving while more
                    // arrives within 100 ms, stopping once the overall deadline passes; a reply
                    // counts as complete after a 100 ms pause.
                    if (WaitData(1, timeOut))
                        while (WaitData(1, 100))
                        {
                            m = Socket.Receive(res, SocketFlags.None);
                            if (m > 0)
                                td.AddRange(res.Take(m));
                            if (timeout < Tools.GetTimeStamp())
                                break;
                        }
                    data = td.ToArray();
                    return data.Length;
                }
                else if (WaitData(size, timeOut))
                {
                    // 读取指定长度数据
                    data = new byte[size];
                    int Pos = 0;
                    do
                    {
                        // WaitData may report ready with only 256 bytes available, so Receive can
                        // block for the rest, bounded by the 100 ms ReceiveTimeout. A timeout
                        // throws and ends in -1, while a Receive of 0 returns the partial count.
                        m = Socket.Receive(data, Pos, size - Pos, SocketFlags.None);
                        if (m <= 0)
                            return Pos;
                        Pos += m;
                    } while (Pos != size);
                    return Pos;
                }
            }
            catch(Exception)
            {
                return -1;
            }
            return 0;
        }


        // 清除没读取完成的消息
        public void ClearRead()
        {
            // Repeats read-all calls while new data shows up within 10 ms and discards everything
            // read.
            while (WaitData(1, 10))
            {
                try
                {
                    Read(out byte[] b);
                }
                catch { }
            }
        }

    }
}
