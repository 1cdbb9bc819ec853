/*
 * Wraps HTTP GET calls for the pages in this folder and turns each failure into a log line plus an
 * error notification. Callers therefore only check for null or an empty string. GetZNMQDTResult
 * and GetZNMQStringResult read a ResponseResult whose State 0 marks failure. GetQZFW parses a raw
 * JSON envelope with success, jsonresult and lasterror fields and repackages a success as a
 * ResponseResult. Base addresses and a device id are copied from settings into public fields when
 * each instance is built.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Notify;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Data;

namespace VelsaTo.Pages.Project.GalneBex.MianQian.Serivces
{
    public class ZNMQUIHelper
    {
        public string WWDJXTUrl = HttpHelper.Origin;
        /// <summary>
        /// Each of these fields reads settings once, at construction, so an existing helper keeps
        /// the values it captured then.
        /// </summary>
        public string QZService = MySetting.Get(new CommonSetting(), "").CS_MQ_QZServiceIP;
        public string Device = MySetting.Get(new CommonSetting(), "").CS_MQ_DEVICEID;
        public string MQService = MySetting.Get(new CommonSetting(), "").CS_MQ_MQServiceIP;

        public virtual DataTable GetZNMQDTResult(string strURL, string opName)
        {
            var responseResult = HttpHelper.Get(strURL);
            // State 0 is the failure flag. The error is logged and shown to the user here, so the
            // caller only sees null and need not report it again.
            if (responseResult.State == 0)
            {
                MyLog.Log("WebAPI“" + opName + "”接口出错：" + responseResult.Message);
                MessageHelper.instanse.Show("异常", "WebAPI“" + opName + "”异常：" + responseResult.Message, NotificationImage.Error);
                return null;
            }
            // This method has no try/catch, so deserialization errors reach the caller. The
            // as-cast yields null if the result is not a DataTable.
            DataTable dt = JsonConvert.DeserializeObject(responseResult.Result, typeof(DataTable)) as DataTable;
            return dt;
        }

        public virtual string GetZNMQStringResult(string strURL, string opName)
        {
            try
            {
                var responseResult = HttpHelper.Get(strURL);
                if (responseResult.State == 0)
                {
                    MyLog.Log("WebAPI“" + opName + "”接口出错：" + responseResult.Message);
                    MessageHelper.instanse.Show("异常", "WebAPI“" + opName + "”异常：" + responseResult.Message, NotificationImage.Error);
                    // Here failure is an empty string, not null, both for State 0 and for any
                    // exception caught below.
                    return "";
                }
                return responseResult.Result;
            }
            catch (Exception ex)
            {
                MyLog.Log("调用WebAPI“" + opName + "”接口出错:" + ex.Message);
                MessageHelper.instanse.Show("异常", "调用WebAPI失败:" + ex.Message, NotificationImage.Error);
                return "";
            }
        }
        public virtual ResponseResult GetQZFW(string Url, string opName)
        {
            try
            {
                string result = HttpHelper.Get_String(Url);

                JObject jResult = JsonConvert.DeserializeObject(result) as JObject;
                // A body that is not a JSON object, or a missing or null success field, throws
                // here and lands in the catch, which returns null.
                int iStatus = (int)jResult["success"];
                if (IsSuccess(iStatus))
                {
                    // Only the jsonresult part is passed on, as text, wrapped with State 1 so
                    // callers can treat it like the other ResponseResult calls.
                    return new ResponseResult
                    {
                        State = 1,
                        Message = "",
                        Result = jResult["jsonresult"].ToString()
                    };
                }
                else
                {
                    MyLog.Log("前置服务“" + opName + "”接口出错：" + jResult["lasterror"].ToString());
                    MessageHelper.instanse.Show("异常", "前置服务" + opName + "异常:" + jResult["lasterror"].ToString(), NotificationImage.Error);
                    // A success value other than 1 returns null, the same as an exception does.
                    return null;
                }
            }
            catch (Exception ex)
            {
                MyLog.Log("调用前置服务“" + opName + "”接口出错:" + ex.Message);
                MessageHelper.instanse.Show("异常", "调用前置服务失败:" + ex.Message, NotificationImage.Error);
                return null;
            }
        }
        //摘要：
        //     OPT is successful or not 服务返回 success判断
        //参数：
        //  iStatus:
        //     Response.success
        public static bool IsSuccess(int iStatus)
        {
            return iStatus == 1;
        }
    }
}
