/*
 * Runs a caller-supplied action repeatedly on a System.Timers.Timer, stopping the timer while the
 * action runs and restarting it afterwards, so the next tick is not scheduled during a run.
 * Start(action, interval) has to come first; it creates the timer and later calls only swap the
 * action and interval. _isStart and the public IsStop field carry the running state between
 * RunMethod, Start and Stop. A separate timer from SetOutTime stops the task after a timeout and
 * then calls a callback.
 */
using System;
using System.Timers;

namespace VelsaTo.Common.Helpers
{
    /// <summary>
    /// 任务计划助手
    /// </summary>
    public class TimerTask
    {
        /// <summary>
        /// 计划任务是否已经设置
        /// </summary>
        private bool _isInit = false;

        /// <summary>
        /// 计划任务是否开始
        /// </summary>
        private bool _isStart = false;
        /// <summary>
        /// 任务是否停止
        /// </summary>
        public bool IsStop = true;

        /// <summary>
        /// 计划任务
        /// </summary>
        private System.Timers.Timer _timer;

        /// <summary>
        /// 超时计划
        /// </summary>
        private System.Timers.Timer _OutTimer;

        /// <summary>
        /// 执行内容信息
        /// </summary>
        private Action<object, ElapsedEventArgs> _action;


        /// <summary>
        /// 开始计划任务
        /// </summary>
        /// <param name="action">执行内容</param>
        /// <param name="interval">间隔时间：毫秒，默认300毫秒</param>
        public void Start(Action<object, ElapsedEventArgs> action, int interval = 300)
        {
            // The action is replaced on every call, but the timer is created and RunMethod
            // subscribed only on the first call, so repeated calls do not add handlers.
            _action = action;
            if (_isInit)
            {
                _timer.Interval = interval;
                Start();
            }
            else
            {
                _isInit = true;
                _timer = new System.Timers.Timer();
                _timer.Elapsed += new System.Timers.ElapsedEventHandler(RunMethod);
                _timer.Interval = interval;
                _timer.AutoReset = true;
                _timer.Enabled = true;
                Start();
            }
        }
        /// <summary>
        /// 设置超时时间，超时后自动做自定义处理
        /// </summary>
        /// <param name="outTime"></param>
        /// <param name="action"></param>
        public void SetOutTime(int outTime, Action action)
        {
            // Each call creates a new timeout timer and overwrites _OutTimer without stopping the
            // previous one, so End reaches only the latest. The local outTimer lets the handler
            // stop its own timer even after _OutTimer is replaced.
            var outTimer = _OutTimer = new Timer();

            _OutTimer.Elapsed += new ElapsedEventHandler((obj, args) =>
            {
                Stop();
                outTimer.Stop();
                action();
            });
            _OutTimer.Interval = outTime;
            _OutTimer.AutoReset = true;
            _OutTimer.Enabled = true;
            _OutTimer.Start();
        }

        /// <summary>
        /// 执行任务计划内容
        /// </summary>
        /// <param name="obj"></param>
        /// <param name="args"></param>
        private void RunMethod(object obj, System.Timers.ElapsedEventArgs args)
        {
            if (!_isInit)
            {
                throw new Exception("未指定执行内容");
            }
            if (!_isStart)
            {
                return;
            }

            // Stopping the timer during the action counts the next tick from the end of the run:
            // with a 300 ms interval and a 1 s action, runs start about 1.3 s apart.
            Stop();//停止任务

            // _isStart is set back to true so that a Stop from the action or the timeout timer
            // clears it again and the restart below is skipped; if the action throws, the restart
            // is skipped too.
            _isStart = true;

            _action(obj, args);//执行内容

            if (_isStart)//如果还开启，重新开始
            {
                Start();
            }
        }

        /// <summary>
        /// 开始计划任务
        /// </summary>
        public void Start()
        {
            if (_timer == null)
            {
                throw new Exception("未指定启动内容");
            }

            IsStop = false;
            _timer.Start();
            _isStart = true;
        }


        /// <summary>
        /// 停止计划任务
        /// </summary>
        public void Stop()
        {
            if (_timer == null || !_isStart)
            {
                return;
            }
            _isStart = false;

            IsStop = true;
            _timer.Stop();
        }
        /// <summary>
        /// 结束计划任务(同时停止超时计划)
        /// </summary>
        public void End()
        {
            Stop();
            _OutTimer?.Stop();
        }
    }
}
