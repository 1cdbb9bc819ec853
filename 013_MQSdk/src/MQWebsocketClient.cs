/*
 * Single websocket link to the device that receives action messages and keeps the link open.
 * Connect opens the socket. Each received message is parsed as an MQMessage and passed to the one
 * registered action, but only if its Flag is among that action's targets. On close or error the
 * heartbeat timer starts, and every 3 seconds it reopens the socket while it is neither open nor
 * connecting.
 */
using SuperSocket.ClientEngine;
using System;
using System.Linq;
using WebSocket4Net;

using MQDomain;
using System.Timers;
using MQSdk.Internal;

namespace MQSdk
{
   internal class MQWebsocketClient
    {
       /// <summary>
       /// Backing field for Instance, created on first read.
       /// </summary>
       public static MQWebsocketClient _instance;
       /// <summary>
       /// Only one action receives messages. RegisterAction replaces it, so creating a second
       /// action stops delivery to the first.
       /// </summary>
       private MQBaseAction mAction;
       private WebSocket socketClient = null;
       private System.Timers.Timer tmrHeartbeat = null;
       private System.Timers.Timer tmrCheckIdle = null;
       private DateTime lastResponseTimestamp = DateTime.Now;
       private string serverIp = string.Empty;
       private int serverPort = 8018;

       public MQWebsocketClient()
       { 
       
           this.tmrCheckIdle = new System.Timers.Timer();
           this.tmrCheckIdle.Interval = 10 *1000;
           this.tmrCheckIdle.Elapsed += TmrCheckIdle_Elapsed;
           this.tmrHeartbeat = new System.Timers.Timer();
           this.tmrHeartbeat.Interval =3 * 1000;
           this.tmrHeartbeat.Elapsed += TmrHeartbeat_Elapsed;
       }

       private void TmrCheckIdle_Elapsed(object sender, ElapsedEventArgs e)
       {
           if ((DateTime.Now - lastResponseTimestamp).TotalSeconds > 20)
           {
               //设备空闲
               this.socketClient.Close();
               this.tmrHeartbeat.Start();
           }
       }

       /// <summary>
       /// IsConnected is set false by Closed and Error, and true by Opened and by any received
       /// message, so a reopen runs only after a drop. It is skipped while a connect attempt is
       /// still in progress.
       /// </summary>
       private void TmrHeartbeat_Elapsed(object sender, ElapsedEventArgs e)
       {
           if (this.IsConnected)
           {
               //设备已连接
           }
           else
           {
               if (socketClient.State != WebSocketState.Open && socketClient.State != WebSocketState.Connecting)
               {
                   socketClient.Open();
               }
           }
       }
       public static MQWebsocketClient Instance
       {
           get { return _instance ?? (_instance = new MQWebsocketClient()); }
       }

       public void Connect(string ip,int port)
       { 
           serverIp = ip;
           serverPort = port;
           string url = string.Format("ws://{0}:{1}", serverIp,serverPort);
           socketClient = new WebSocket(url);
           socketClient.Opened += SocketClient_Opened;
           socketClient.Closed += SocketClient_Closed;
           socketClient.Error += SocketClient_Error;
           socketClient.MessageReceived += SocketClient_MessageReceived;
           socketClient.Open();
       }

       /// <summary>
       /// 把action添加到消息处理队列中
       /// </summary>
       /// <param name="mqAction"></param>
       public void RegisterAction(MQBaseAction mqAction)
       {
           this.mAction=mqAction;
       }


       private void SocketClient_Error(object sender, ErrorEventArgs e)
       {
           this.IsConnected = false;
           this.tmrHeartbeat.Start();
       }

       /// <summary>
       /// A received message marks the link as connected. Messages that arrive before any action is
       /// registered are dropped, and so are those whose Flag the action does not list.
       /// </summary>
       private void SocketClient_MessageReceived(object sender, MessageReceivedEventArgs e)
       {
           this.IsConnected = true;
           if (this.mAction == null)
           {
               return;
           }
           var mqMessage = e.Message.ToObject<MQMessage>();
           if(!this.mAction.GetTargets().Contains(mqMessage.Flag))
           {
               return;
           }
           this.mAction.AttachMessage(mqMessage);
       }

       private void SocketClient_Closed(object sender, EventArgs e)
       {
           this.IsConnected = false;
           this.tmrHeartbeat.Start();
       }

       /// <summary>
       /// Records the open time and starts the heartbeat, which stays idle while IsConnected
       /// remains true.
       /// </summary>
       private void SocketClient_Opened(object sender, EventArgs e)
       {
           this.IsConnected = true;
           this.lastResponseTimestamp=DateTime.Now;
           this.tmrHeartbeat.Start();
       }

       public bool IsConnected { get; private set; }
    }
}
