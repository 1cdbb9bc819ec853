/*
 * Runs a background task in fixed steps and turns its outcome into JSON. Work calls PreDoWork,
 * then DoWork, then PostWork, stopping at the first false and turning any exception into
 * m_LastError. Subclasses override these steps and GetDataJson. Work records success in
 * m_bSuccess, which GetJsonResult reads, so GetJsonResult belongs after Work: before a successful
 * run it returns failure JSON with the last error text.
 */
using System;
using static DalteTia.LogModule;
using Newtonsoft.Json;
using VelsaTo.Common.Services;
using VelsaTo.Server.WorkTask;
using VelsaTo.Common.Models;

namespace VelsaTo.WorkTask
{
    /// <summary>
    /// 后台任务基类
    /// </summary>
    public class WorkProcessBase: IBackgroundTask
    {        
        /// <summary>
        /// Set by subclasses from their reader's error or by the catch blocks here; GetJsonResult
        /// reports its Message when the task has not succeeded.
        /// </summary>
        protected YWMessage m_LastError;
        public string TaskName
        { 
            get { return m_strTaskName; }
        }
        public YWMessage LastError
        {
            get { return m_LastError; }
        }

        /// <summary>
        /// 任务名，需要具体的任务类指名
        /// </summary>
        protected string m_strTaskName = string.Empty;
        /// <summary>
        /// 任务是否成功执行过
        /// </summary>
        protected bool m_bSuccess = false;

        /// <summary>
        /// 构造函数
        /// </summary>
        public WorkProcessBase()
        {
           
        }

        /// <summary>
        /// 初始化任务
        /// </summary>
        /// <param name="args"></param>
        /// <returns></returns>
        public bool InitTask(object args)
        {
            try
            {
                // DoInit does nothing in this class, so InitTask returns true unless a subclass
                // override throws.
                DoInit(args);
                return true;
            }
            catch (Exception ex)
            {
                m_LastError.Type = 消息类型.业务错误;
                m_LastError.Message = "【" + m_strTaskName + "】初始化出现异常：" + ex.Message;
                m_LastError.DetailMsg = ex.ToString();
                return false;
            }
        }
        /// <summary>
        /// 系统开始振作的工作
        /// </summary>
        public bool Work(object args)
        {
            // Cleared first so a failed rerun does not report data from an earlier success.
            m_bSuccess = false;
            try
            {
                if (PreDoWork(args))
                {
                    if (DoWork(args))
                    {
                        m_bSuccess = true;
                        PostWork(args);
                        return true;
                    }
                    else
                        return false;
                }
                else
                    return false;
            }
            catch (Exception ex)
            {
                // The exception text is kept in Message and the full exception with its stack
                // trace in DetailMsg; only Message reaches the JSON.
                m_LastError.Type = 消息类型.业务错误;
                m_LastError.Message = "【" + m_strTaskName + "】任务执行出现异常：" + ex.Message;
                m_LastError.DetailMsg = ex.ToString();
                return false;
            }
        }


        protected virtual void DoInit(object args)
        {
            
        }

        protected virtual bool PreDoWork(object args)
        {
            return true;
        }

        protected virtual bool DoWork(object args)
        {
            // Returns false, so a task that does not override DoWork never succeeds.
            return false;
        }

        protected virtual void PostWork(object args)
        {

        }       

        public string GetJsonResult()
        {
            try
            {
                if (m_bSuccess)
                {
                    return GetDataJson();
                }
                else
                {                    
                    // Failure envelope: success 0, lasterror taken from m_LastError.Message, and
                    // an empty message.
                    WorkResult resObj = new WorkResult();
                    resObj.success = 0;
                    resObj.lasterror = this.m_LastError.Message;
                    resObj.message = string.Empty;
                    string jsonResult = JsonConvert.SerializeObject(resObj);
                    return jsonResult;
                }
            }
            catch (Exception ex)
            {
                // Reached when GetDataJson throws, as the base version does; the error is recorded
                // and still returned as a failure envelope.
                m_LastError.Type = 消息类型.业务错误;
                m_LastError.Message = "【" + m_strTaskName + "】返回结果出现异常：" + ex.Message;
                m_LastError.DetailMsg = ex.ToString();

                WorkResult resObj = new WorkResult();
                resObj.success = 0;
                resObj.lasterror = this.m_LastError.Message;
                resObj.message = string.Empty;
                string jsonResult = JsonConvert.SerializeObject(resObj);
                return jsonResult;
            }
        }

        protected virtual string GetDataJson()
        {
            throw new NotImplementedException("返回Json结果的函数未实现");
        }
    }
}
