/*
 * Checks request sizes against limits from configuration and sends requests to a server over a
 * socket, using one of two message formats. The check methods read their limits from the
 * SysConfigSingle singleton and return true when a batch, parameter or file is over the limit.
 * Each transport method first calls connect, which replaces the shared socketClient, so the
 * timeout setters must be called before a transport call for the values to apply. tcpTransport
 * sends a JSON head with a byte body, and the xsstcpTransport overloads send a binary frame of
 * reversed-order integers followed by byte parameters. Connection and send failures are caught and
 * reported as status codes on the returned message instead of being thrown.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using BelreMex.anysign;

namespace BelreMex
{
    public class BaseClientTool
    {

        /**
         * 文件类型-组包/解包
         */
        public const int FILETYPE_ENCPACKAGE = 2;
        /**
         * 文件类型-pdf
         */
        public const int FILETYPE_PDF = 1;
        /**
         * 是否长连接
         */
        public Boolean isConnections = false;
        /// <summary>
        /// Used by connect only when isConnections is false; with long connections the target comes
        /// from the address map.
        /// </summary>
        public string ip;
        public int port;
        /**
         * 响应超时时间 如等于0则不启用
         */
        private int respTimeout = 0;
        /**
         * 连接超时时间 如等于0则不启用
         */
        private int timeout = 0;
        /// <summary>
        /// Replaced on every connect call and then used by whichever transport method called
        /// connect, so sends never happen on an unconnected client.
        /// </summary>
        private SocketClient socketClient;
        /**
         * 检查数据库任意写操作 语句数量限制
         * @param batchSize 执行语句数量
         * @return true表示超出限制;false表示正常
         */
        public Boolean checkAnyWriteBatchSizeLimit(int batchSize)
        {
            // int.Parse throws if the config item is not numeric. A batch equal to the
            // limit passes.
            int maxAnyWriteBatchSize = int.Parse(SysConfigSingle.getInstance().getSysConfigInfo("maxAnyWriteBatchSize"));
            return batchSize > maxAnyWriteBatchSize;
        }

        /**
         * 检查数据库任意写操作 中 数字参数的长度限制
         * @param sparams 参数数组
         * 
         * @return true表示超出限制;false表示正常
         */
        public Boolean checkCommonsNumSizeLimit(string[] sparams)
        {
            // Convert.ToInt32 turns a null config value into 0, and then any non-empty parameter
            // counts as over the limit.
            int MaxNumSize = Convert.ToInt32(SysConfigSingle.getInstance().getSysConfigInfo("commonsMaxNumSize"));
            for (int i = 0; i < sparams.Length; i++)
            {
                // The test is strict, so a parameter whose length equals the limit passes. The
                // scan stops at the first parameter that is too long, and an empty array returns
                // false.
                if (MaxNumSize < sparams[i].Length)
                {
                    return true;
                }
            }
            return false;
        }

        /**
         * 检查数据库任意写操作 中 字符串参数的长度限制 超出返回true 不超出则返回false
         * 
         * @param sparams 参数数组
         * 
         * @return true表示超出限制;false表示正常
         */
        public Boolean checkCommonsStringSizeLimit(string[] sparams)
        {
            SysConfigSingle sysConfigSingle = SysConfigSingle.getInstance();
            string MaxStringSizeString = sysConfigSingle.getSysConfigInfo("commonsMaxStringSize");
            // The singleton is closed right after the one value this method needs is read, and the
            // value is parsed after that.
            sysConfigSingle.close();
            int MaxStringSize = Convert.ToInt32(MaxStringSizeString);
            for (int i = 0; i < sparams.Length; i++)
            {
                if (MaxStringSize < sparams[i].Length)
                {
                    return true;
                }
            }
            return false;
        }

        /**
         * 文件操作大小检查，限制大小（MB）取自配置项maxFileSize
         * 
         * @param fileBty 文件字节数组
         * @return true表示超出限制;false表示正常
         */
        public Boolean checkMaxFileSizeLimit(Byte[] fileBty)
        {
            Decimal maxFileSize = decimal.Parse(SysConfigSingle.getInstance().getSysConfigInfo("maxFileSize"));
            Decimal fileSize = new Decimal(fileBty.Length);
            Decimal megabytes = new Decimal(1048576);
            // Decimal division keeps fractions, e.g. 3,145,728 bytes gives 3 MB, which is over a
            // limit of 2.5 but passes a limit of 3.
            Decimal mb = fileSize / megabytes;
            return maxFileSize < mb;
        }

        /**
         * 组包/解包及数据库任意写文件大小限制
         * 
         * @param fileBty 文件字节数组
         * @param fileType 文件类型 FILETYPE_ENCPACKAGE=2组包/解包;其他为数据库任意写文件
         * 
         * @return true表示超出限制;false表示正常
         */
        public bool checkMaxFileSizeLimit(byte[] fileBty, int fileType)
        {
            string configInfo;
            SysConfigSingle veriLimitSysConfigSingle = SysConfigSingle.getInstance();
            // The file type selects only which config key holds the limit. The MB conversion and
            // the strict comparison match the one-argument overload.
            if (FILETYPE_ENCPACKAGE == fileType)
            {
                configInfo = veriLimitSysConfigSingle.getSysConfigInfo("maxEncryptPackageSize");
            }
            else
            {
                configInfo = veriLimitSysConfigSingle.getSysConfigInfo("maxAnyWriteFileSize");
            }

            Decimal maxFileSize = decimal.Parse(configInfo);
            Decimal fileSize = new Decimal(fileBty.Length);
            Decimal megabytes = new Decimal(1048576);
            Decimal mb = fileSize / megabytes;
            return maxFileSize < mb;
        }

        /**
         * 连接服务器
         * @throws Exception 异常
         * time:2019.12.30
         * description:根据是否长连接走不同方法
         */
        private void connect()
        {
            // Short-connection mode uses the fixed ip and port fields and makes one attempt, so a
            // failure goes straight back to the caller.
            if (!isConnections)
            {
                //获取连接对象socketClient
                socketClient = new SocketClient(ip, port);
                //设置连接超时时间
                if (timeout > 0)
                {
                    socketClient.setTimeout(timeout);
                }
                //设置响应超时时间
                if (respTimeout > 0)
                {
                    socketClient.setRespTimeout(respTimeout);
                }
                socketClient.connect();
            }
            else
            {
                // Long-connection mode keeps picking addresses until one connects or the list of
                // candidates falls to a single failing entry.
                while (true)
                {
                    // The address map is fetched from InetAddressSingle again at the start of each
                    // attempt.
                    Dictionary<string, int> addressMap = InetAddressSingle.getInstance(new string[] { "" }).getAddressMap();
                    List<string> addressList = new List<string>();
                    foreach (KeyValuePair<string, int> entry in addressMap)
                    {
                        string addr = entry.Key;
                        addressList.Add(addr);
                    }

                    // Random.Next with an exclusive upper bound yields an index from 0 to Count-1,
                    // so every listed address can be chosen.
                    int index = new Random().Next(0, addressList.Count);
                    String filterIp = addressList[index];
                    int filterPort = addressMap[addressList[index]];
                    try
                    {

                        //服务长连接
                        socketClient = new SocketClient(filterIp, filterPort);
                        //设置连接超时时间
                        if (timeout > 0)
                        {
                            socketClient.setTimeout(timeout);
                        }
                        //设置响应超时时间
                        if (respTimeout > 0)
                        {
                            socketClient.setRespTimeout(respTimeout);
                        }
                        socketClient.connect();
                        break;
                    }
                    catch (Exception e)
                    {
                        // When only one address was listed, its failure is rethrown, carrying only
                        // the original message.
                        if (addressList.Count == 1)
                        {
                            throw new Exception(e.Message);
                        }
                        Console.WriteLine("******Server connection error,ip is " + filterIp + ", port is " + filterPort);
                        // The failed address is removed from the fetched map before the next
                        // attempt picks again.
                        addressMap.Remove(filterIp);
                    }
                }
            }
        }

        /**
         * 获取字符串中的GBK编码声明
         * @param gbkStr GBK字符串
         * @return 编码声明，未找到返回null
         * time : 2020-02-12
         * description : 提前获取出GBK类型，方便在解析、组包时通过指定GBK方式间接提高GBK效率
         */
        private String getCodingType(String gbkStr)
        {
            // Matching is exact and case-sensitive, checked in the order gbk, GBK, gbk2312,
            // GBK2312. The first declaration found is returned, and a mixed-case form such as
            // "Gbk" gives null.
            if (gbkStr.Contains("encoding=\"gbk\""))
            {
                return "encoding=\"gbk\"";
            }
            else if (gbkStr.Contains("encoding=\"GBK\""))
            {
                return "encoding=\"GBK\"";
            }
            else if (gbkStr.Contains("encoding=\"gbk2312\""))
            {
                return "encoding=\"gbk2312\"";
            }
            else if (gbkStr.Contains("encoding=\"GBK2312\""))
            {
                return "encoding=\"GBK2312\"";
            }
            else return null;
        }

        /**
         * 批量文件相关请求参数处理
         * @param channelMessage 通道消息
         * @return 通道消息
         * time : 2020-09-28
         * description : 批量请求时，按消息头中的文件大小将消息体分割为各个文件
         */
        public ChannelMessage multiFileMessagedo(ChannelMessage channelMessage)
        {

            // A null or empty head leaves the message unchanged.
            if (channelMessage.getHead() != null && channelMessage.getHead().Length != 0)
            {

                String headStr = System.Text.Encoding.UTF8.GetString(channelMessage.getHead());


                // A head without "{" is treated as a plain status rather than a JSON file list and
                // is returned as it is.
                if (headStr.IndexOf("{") == -1)
                {
                    return channelMessage;
                }

                // The JSON head lists one reference per file. Each reference's fileSize tells how
                // many body bytes belong to that file, in list order.
                List<MessageBodyReference> messageBodyReferences = Newtonsoft.Json.JsonConvert.DeserializeObject<MessageBodyReferences>(headStr).getMessageBodyReferences();
                int startIndex = 0; //起始位置
                byte[] bodyByte = null;
                for (int i = 0; i < messageBodyReferences.Count; i++)
                {
                    MessageBodyReference messageBodyReference = messageBodyReferences[i];
                    // Files are cut one after another from the body. For example, sizes 3 and 5
                    // give slices starting at 0 and at 3, and startIndex ends at 8.
                    bodyByte = ArrayUtil.subArray(channelMessage.getBody(), startIndex, startIndex + messageBodyReference.getFileSize());
                    messageBodyReference.setFileBty(bodyByte);
                    startIndex = startIndex + messageBodyReference.getFileSize();
                }
                channelMessage.setMessageBodyReferenceList(messageBodyReferences);
                // Once split, the head is replaced by the status code bytes and the body is
                // emptied, so callers read the files from the reference list.
                channelMessage.setHead(System.Text.Encoding.Default.GetBytes(channelMessage.getStatusCode()));
                channelMessage.setBody(System.Text.Encoding.Default.GetBytes(""));
            }
            return channelMessage;
        }

        /**
         * 设置响应超时时间
         */
        public void setRespTimeout(int respTimeout)
        {
            this.respTimeout = respTimeout;
        }

        /**
         * 设置连接超时时间
         */
        public void setTimeout(int timeout)
        {
            this.timeout = timeout;
        }

        /// <summary>
        /// Sends reqMessage as a UTF-8 JSON head with paramBty as the body and returns the server's
        /// reply with a status code set from its head.
        /// </summary>
        public ChannelMessage tcpTransport(ReqMessage reqMessage, byte[] paramBty)
        {
            string reqMessageStr;
            ChannelMessage channelMessage = new ChannelMessage();
            try
            {
                // A failed connect returns a new message holding only CONNECT_TIMEOUT_ERROR and
                // sends nothing.
                connect();
            }
            catch (Exception e)
            {
                Console.WriteLine(e.ToString());
                channelMessage.setStatusCode(ErrorCode.CONNECT_TIMEOUT_ERROR);
                return channelMessage;
            }
            try
            {
                reqMessageStr = JsonHelper.SerializeObject(reqMessage);


                channelMessage = new ChannelMessage(paramBty);
                channelMessage.setHead(System.Text.Encoding.UTF8.GetBytes(reqMessageStr));
                channelMessage = socketClient.sendMessages(channelMessage);
                // A null reply from sendMessages is passed back to the caller as null, with no
                // status code set.
                if (channelMessage == null)
                {
                    return channelMessage;
                }
                // A reply head containing "{" is JSON and counts as success. Otherwise the head
                // text itself, trimmed, becomes the status code.
                if (System.Text.Encoding.UTF8.GetString(channelMessage.getHead()).IndexOf("{") != -1)
                {

                    channelMessage.setStatusCode(ErrorCode.SUCCESS);


                }
                else
                {

                    // The non-JSON head is decoded with Encoding.Default, while the JSON check
                    // above uses UTF-8.
                    channelMessage.setStatusCode(System.Text.Encoding.Default.GetString(channelMessage.getHead()).Trim());


                }

            }
            catch (Exception e)
            {

                // After any failure in the first attempt, the request is serialized again with
                // JsonMapper and sent once more on the same socketClient without reconnecting. The
                // status rules are the same as the first attempt.
                try
                {
                    reqMessageStr = JsonMapper.ObjectToJson(reqMessage);
                    channelMessage = new ChannelMessage(paramBty);
                    channelMessage.setHead(Encoding.UTF8.GetBytes(reqMessageStr));
                    channelMessage = socketClient.sendMessages(channelMessage);
                    if (channelMessage != null)
                    {
                        channelMessage.setStatusCode(System.Text.Encoding.UTF8.GetString(channelMessage.getHead()).IndexOf("{") != -1 ? ErrorCode.SUCCESS : System.Text.Encoding.Default.GetString(channelMessage.getHead()).Trim());
                    }

                }
                catch (Exception e1)
                {
                    Console.WriteLine(e1.ToString());
                    // When the retry also fails, REQUEST_TIMEOUT_ERROR is set on whichever message
                    // channelMessage holds at that point.
                    channelMessage.setStatusCode(ErrorCode.REQUEST_TIMEOUT_ERROR);
                }
            }


            return channelMessage;
        }
        /*XSS协议*/
        public DRADATIARecieveMessage xsstcpTransport(DRADATIAReqMessage xssreqMessage)
        {
            // Builds a binary request from the header fields and byte parameters of xssreqMessage
            // and sends it with dradatiaSendMessages, returning the decoded reply.
            DRADATIARecieveMessage responseMessage_data = new DRADATIARecieveMessage();

            try
            {
                connect();
            }
            catch (Exception e)
            {
                Console.WriteLine(e.ToString());
                responseMessage_data.setStatusCode(ErrorCode.CONNECT_TIMEOUT_ERROR);
                return responseMessage_data;
            }
            try
            {

                int totalLeng = xssreqMessage.getTotalLength();
                int iversion = xssreqMessage.getVersion();
                int businessId = xssreqMessage.getBusinessId();
                int stateId = xssreqMessage.getStateId();
                int paramNum = xssreqMessage.getParamNum();

                byte[] msgs = new byte[] { };
                // Each header int becomes 4 bytes from BitConverter, in host byte order, and is
                // then reversed. On a little-endian host this gives big-endian order, e.g. 1
                // becomes 00 00 00 01.
                byte[] headbytstotalleng = BitConverter.GetBytes(totalLeng);
                Array.Reverse(headbytstotalleng);

                byte[] headbytsis = BitConverter.GetBytes(iversion);
                Array.Reverse(headbytsis);

                byte[] headbytsnum = BitConverter.GetBytes(businessId);
                Array.Reverse(headbytsnum);

                byte[] headbytscom = BitConverter.GetBytes(stateId);
                Array.Reverse(headbytscom);

                byte[] headbytscom1 = BitConverter.GetBytes(paramNum);
                Array.Reverse(headbytscom1);
                // The header is 20 bytes: total length, version, businessId, stateId and paramNum,
                // in that order.
                msgs = ArrayUtil.mergeArray(ArrayUtil.mergeArray(ArrayUtil.mergeArray(ArrayUtil.mergeArray(ArrayUtil.mergeArray(msgs, headbytstotalleng), headbytsis), headbytsnum), headbytscom), headbytscom1);

                ArrayList bodyList = xssreqMessage.getParamList();
                // Only byte[] entries are added to the frame, but every entry, skipped or not,
                // counts toward the even or odd index.
                for (int i = 0; i < bodyList.Count; i++)
                {
                    object body = bodyList[i];
                    if (body.GetType().Equals(typeof(byte[])))
                    {
                        byte[] aaa = (byte[])body;
                        // Entries at even indices (0, 2, …) are reversed in place, so the caller's
                        // arrays are changed. Entries at odd indices are added as they are.
                        if (i % 2 == 0)
                        {
                            Array.Reverse(aaa);
                        }
                        msgs = ArrayUtil.mergeArray(msgs, aaa);
                    }
                }
                responseMessage_data = socketClient.dradatiaSendMessages(msgs);

            }
            catch (Exception e)
            {
                Console.WriteLine(e.ToString());
                // Any failure while building or sending leaves the initial empty reply object,
                // marked REQUEST_TIMEOUT_ERROR.
                responseMessage_data.setStatusCode(ErrorCode.REQUEST_TIMEOUT_ERROR);
            } 
            return responseMessage_data;
        }

        /// <summary>
        /// Same framing and sending as the single-argument overload. The only difference is that
        /// inputFile may be placed in front of the returned parameter body.
        /// </summary>
        public DRADATIARecieveMessage xsstcpTransport(DRADATIAReqMessage xssreqMessage, byte[] inputFile)//需要返回文件的
        {
            DRADATIARecieveMessage responseMessage_data = new DRADATIARecieveMessage();

            try
            {
                connect();
            }
            catch (Exception e)
            {
                Console.WriteLine(e.ToString());
                responseMessage_data.setStatusCode(ErrorCode.CONNECT_TIMEOUT_ERROR);
                return responseMessage_data;
            }
            try
            {

                int totalLeng = xssreqMessage.getTotalLength();
                int iversion = xssreqMessage.getVersion();
                int businessId = xssreqMessage.getBusinessId();
                int stateId = xssreqMessage.getStateId();
                int paramNum = xssreqMessage.getParamNum();

                byte[] msgs = new byte[] { };
                byte[] headbytstotalleng = BitConverter.GetBytes(totalLeng); 
                Array.Reverse(headbytstotalleng);

                byte[] headbytsis = BitConverter.GetBytes(iversion);
                Array.Reverse(headbytsis);

                byte[] headbytsnum = BitConverter.GetBytes(businessId);
                Array.Reverse(headbytsnum);

                byte[] headbytscom = BitConverter.GetBytes(stateId);
                Array.Reverse(headbytscom);

                byte[] headbytscom1 = BitConverter.GetBytes(paramNum);
                Array.Reverse(headbytscom1);
                msgs = ArrayUtil.mergeArray(ArrayUtil.mergeArray(ArrayUtil.mergeArray(ArrayUtil.mergeArray(ArrayUtil.mergeArray(msgs, headbytstotalleng), headbytsis), headbytsnum), headbytscom), headbytscom1);

                ArrayList bodyList = xssreqMessage.getParamList();
                for (int i = 0; i < bodyList.Count; i++)
                {
                    object body = bodyList[i];
                    if (body.GetType().Equals(typeof(byte[])))
                    {
                        byte[] aaa = (byte[])body;
                        if (i % 2 == 0)
                        {
                            Array.Reverse(aaa);
                        }
                        msgs = ArrayUtil.mergeArray(msgs, aaa);
                    }
                }
                responseMessage_data = socketClient.dradatiaSendMessages(msgs);



                // Only when businessId is 25 and the reply has a parameter body are the inputFile
                // bytes put before that body, giving inputFile followed by the returned bytes.
                if(businessId == 25)
                {
                    if(responseMessage_data.getParamBody() !=null)
                    {
                        byte[] srcfile = ArrayUtil.mergeArray(inputFile, responseMessage_data.getParamBody());
                        responseMessage_data.setParamBody(srcfile);
                    }
                }
            }
            catch (Exception e)
            {
                Console.WriteLine(e.ToString());
                // A failure after the send leaves whatever reply object responseMessage_data then
                // holds and sets its status to REQUEST_TIMEOUT_ERROR.
                responseMessage_data.setStatusCode(ErrorCode.REQUEST_TIMEOUT_ERROR);
            }

            return responseMessage_data;

        }




    }


}
