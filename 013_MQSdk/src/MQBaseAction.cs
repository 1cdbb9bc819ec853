/*
 * Base classes for device actions. An action posts its request as JSON to apiRoot plus GetApiUrl,
 * and the reply gives only a code and message. The real outcome arrives later as a websocket
 * message, which MQWebsocketClient routes to AttachMessage when its Flag is in _targets.
 * Subclasses turn those messages into RaiseError or RaiseComplete calls. These either fire OnError
 * or OnComplete or, while StartAsync is waiting, store the result in fields guarded by lock(this)
 * for its polling loop. StartAsync sets wait mode before sending for this reason.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using MQDomain;
using Newtonsoft.Json.Linq;
using System.Threading;
using MQSdk.Internal;

namespace MQSdk
{
    public abstract class MQBaseAction
    {
        /// <summary>
        /// Message flags this action handles. Subclasses fill the list in their constructors, and
        /// MQWebsocketClient reads it through GetTargets to drop every other message.
        /// </summary>
        protected List<string> _targets;

        /// <summary>
        /// Path appended to apiRoot for the start request, such as /mq/action/close.
        /// </summary>
        internal abstract string GetApiUrl();

        /// <summary>
        /// Set by each subclass constructor from the root that MQClient.CreateAction passes in.
        /// </summary>
        protected string apiRoot = string.Empty;

        public MQBaseAction()
        {
            _targets = new List<string>();
        }

        internal List<string> GetTargets()
        {
            return this._targets;
        }

        /// <summary>
        /// Receives only messages whose Flag is in _targets; the base does nothing, so actions
        /// without targets ignore messages.
        /// </summary>
        internal virtual void AttachMessage(MQMessage msg)
        {
        
        }
    }

    /// <summary>
    /// TResponse needs a parameterless constructor because Start and StartAsync build their own
    /// results for errors, timeouts and cancellation.
    /// </summary>
    public abstract class MQBaseAction<TRequest, TResponse> : MQBaseAction
        where TRequest : MQRequest
        where TResponse : MQResponse, new()
    {
        public event EventHandler<MQErrorEventArgs> OnError;

        public event EventHandler<MQNotifyEventArgs<TResponse>> OnComplete;

        //事件模式调用
        public virtual TResponse Start(TRequest req, bool isWaitmode = false)
        { 
            try
            {
                // The immediate reply is parsed as a plain MQResponse, and only its Code and
                // Message are copied into a new TResponse. Any payload comes later through
                // RaiseComplete.
                string rspStr = HttpMethods.Post(this.apiRoot  + this.GetApiUrl(), req.ToJson());
                var r1 = rspStr.ToObject<MQResponse>();
                TResponse r2 = new TResponse();
                r2.Code = r1.Code;
                r2.Message = r1.Message;
                return r2;
            }
            catch(Exception exc)
            { 
                // Any failure, such as an unreachable device or an unparsable reply, is returned
                // as code 999 with the exception text instead of being thrown.
                TResponse r = new TResponse();
                r.Code = 999;
                r.Message = exc.Message;
                return r;
            }
        }
        //等待模式调用
        public virtual Task<TResponse> StartAsync(TRequest req)
        {
            // A wait that is still running is cancelled before a new source replaces it, so only
            // the newest wait stays live.
            if (this.cts != null)
            {
                this.cts.Cancel();
            }
            this.cts = new System.Threading.CancellationTokenSource();
            var token = this.cts.Token;
            // Flags from an earlier run are cleared under the same lock that RaiseError and
            // RaiseComplete use, so a stale result is not returned.
            lock (this)
            {
                this.isErrorRaised = false;
                this.isCompleteRaised = false;
            }
            // Wait mode is set before the request is sent, so messages arriving during Start are
            // stored for the loop instead of being raised as events.
            this.isWaitmode = true;
            // TickCount counts milliseconds, and the loop compares the absolute difference with
            // Duration times 1000.
            this.startRequestTick = System.Environment.TickCount;
            // The token is also passed to Task.Run. If it is cancelled before the task starts, the
            // task ends cancelled, and awaiting it throws instead of yielding a response.
            return Task.Run<TResponse>(() =>
            {
                try
                {
                    TResponse rsp = this.Start(req, true);
                    // A start reply other than 200 ends the wait at once and is returned as it is.
                    if (rsp.Code != 200)
                    {
                        return rsp;
                    }
                    // Polls every 10 ms until Duration seconds pass. With the default Duration of
                    // 120, it gives up after 120000 ms.
                    while (Math.Abs(System.Environment.TickCount - this.startRequestTick) < req.Duration * 1000)
                    {
                        if (token.IsCancellationRequested)
                        {
                            // Wait mode is cleared only if no newer StartAsync has replaced the
                            // source. Clearing it under a newer wait would send that wait's
                            // messages to the events.
                            if (this.cts.Token == token)
                            {
                                this.isWaitmode = false;
                            }
                            TResponse r = new TResponse();
                            r.Code = 999;
                            r.Message = "操作已取消";
                            return r;
                        }
                        lock (this)
                        {
                            // Errors are checked before completion, so if both were raised the
                            // error wins, with code 500 and the stored text.
                            if (this.isErrorRaised)
                            {
                                this.isWaitmode = false;
                                TResponse r = new TResponse();
                                r.Code = 500;
                                r.Message = this.errMsg;
                                return r;
                            }
                            if (this.isCompleteRaised)
                            {
                                this.isWaitmode = false;
                                return this.rspResult;
                            }
                        }
                        Thread.Sleep(10);
                    }
                    // Running out of time returns code 500.
                    this.isWaitmode = false;
                    TResponse r1 = new TResponse();
                    r1.Code = 500;
                    r1.Message = "操作超时";
                    return r1;
                }
                catch (Exception exc)
                {
                    // An exception inside the task, including one from Start, is returned as code
                    // 999 with its text.
                    TResponse r = new TResponse();
                    r.Code = 999;
                    r.Message = exc.Message;
                    return r;
                }
            }, token);
        }

        /// <summary>
        /// Cancels the current wait, and the polling loop returns code 999 at its next check.
        /// Clearing wait mode sends later messages to the events.
        /// </summary>
        public void Cancel()
        {
            if (this.cts != null)
            {
                this.cts.Cancel();
                this.isWaitmode = false;
            }
        }
        /// <summary>
        /// State shared between StartAsync's polling task and the RaiseError and RaiseComplete
        /// calls made on the thread that delivers websocket messages. The raised flags, errMsg and
        /// rspResult are read and written under lock(this).
        /// </summary>
        private bool isWaitmode = false;

        private bool isErrorRaised = false;

        private bool isCompleteRaised = false;

        private int startRequestTick = 0;

        private string errMsg = string.Empty;

        private TResponse rspResult = default(TResponse);

        private CancellationTokenSource cts = null;

        /// <summary>
        /// In wait mode the text is only stored for StartAsync and no event fires. Otherwise
        /// OnError runs synchronously on the calling thread.
        /// </summary>
        protected void RaiseError(string msg)
        {
            if (this.isWaitmode)
            {
                lock (this)
                {
                    this.isErrorRaised = true;
                    this.errMsg = msg;
                }
                return;
            }
            else
            {
                if (OnError != null)
                {
                    OnError(this, new MQErrorEventArgs() { ErrMsg = msg });
                }
            }
        }

        /// <summary>
        /// Follows the same split as RaiseError. A later call in wait mode overwrites an earlier
        /// stored response.
        /// </summary>
        protected void RaiseComplete(TResponse rsp)
        {
            if (this.isWaitmode)
            {
                lock (this)
                {
                    this.isCompleteRaised = true;
                    this.rspResult = rsp;
                }
                return;
            }else
            {
                if (OnComplete != null)
                {
                    OnComplete(this, new MQNotifyEventArgs<TResponse>() { Response = rsp });
                }
            }
            
        }

    }
}
