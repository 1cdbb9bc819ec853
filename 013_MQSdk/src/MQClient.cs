/*
 * Entry point that checks a device can be reached, opens the websocket link and creates actions
 * bound to the device's HTTP address. Start must succeed before CreateAction, because CreateAction
 * passes on the _apiRoot that Start sets. If Start has not succeeded, actions get an empty root.
 */
using MQDomain;
using System;

namespace MQSdk
{
    public class MQClient
    {
        private static MQClient _instance;

        /// <summary>
        /// Lazily creates the one shared client on first read.
        /// </summary>
        public static MQClient Instane
        {
            get { return _instance ?? (_instance = new MQClient()); }
        }

        private string _apiRoot = string.Empty;

        private MQClient()
        {
            this.DataProvider = new MQDataProvider();
        }

        /// <summary>
        /// Returns "200" on success and a message string on any failure, without throwing.
        /// </summary>
        public string Start(string ip,int port=8004)
        {
            string rtnStr = "";
            try
            {
                System.Net.NetworkInformation.Ping ping = new System.Net.NetworkInformation.Ping();
                // The device must answer a ping within 120 ms before any TCP check is made.
                System.Net.NetworkInformation.PingReply reply = ping.Send(ip, 120);
                if (reply.Status == System.Net.NetworkInformation.IPStatus.Success)
                {

                    try
                    {
                        // IPAddress.Parse needs a literal address, so a host name that passed the
                        // ping fails here and is reported by the catch below.
                        var address = System.Net.IPAddress.Parse(ip);
                        var ep = new System.Net.IPEndPoint(address, 8018);
                        // Ports 8018 and 8004 are each opened and closed once to confirm they
                        // accept connections; a refused or timed-out connect falls to the catch.
                        System.Net.Sockets.TcpClient tcpSocket1 = new System.Net.Sockets.TcpClient();
                        tcpSocket1.Connect(ep);
                        tcpSocket1.Close();

                        var ep2 = new System.Net.IPEndPoint(address, 8004);
                        System.Net.Sockets.TcpClient tcpSocket2 = new System.Net.Sockets.TcpClient();
                        tcpSocket2.Connect(ep2);
                        tcpSocket2.Close();

                        // The websocket always uses port 8018, while HTTP requests use the port
                        // argument.
                        MQWebsocketClient.Instance.Connect(ip, 8018);
                        this._apiRoot = string.Format("http://{0}:{1}", ip, port);
                        rtnStr = "200";
                    }
                    catch (Exception exc)
                    {
                        rtnStr = "设备未启动或设备防火墙阻止请求访问";
                    }
                }
                else
                {
                    rtnStr = "设备未上线或未连接网络";
                }
            }
            catch (Exception exc)
            { 
                rtnStr = "网络异常或未连接网络";
            }      
            return rtnStr;
        }

        /// <summary>
        /// Actions are built by reflection, so T needs a public constructor that takes one string
        /// root. Each new action replaces the one the websocket client routes messages to.
        /// </summary>
        public T CreateAction<T>()
            where T:MQBaseAction
        {
            var action =(T)Activator.CreateInstance(typeof(T),this._apiRoot);
            MQWebsocketClient.Instance.RegisterAction(action);
            return action;
        }

        public MQDataProvider DataProvider { get; private set; }

        public bool IsReady { get;private set; }
        
    }
}
