/*
 * Reads an ID card with a single HTTP GET to the /ZNMQ/ReadCard endpoint of a server, passing a
 * device id. The server address and device id come from CommonSetting. The reply is a JSON object
 * whose success count decides the outcome and whose jsonresult field holds a second JSON string
 * with the card fields. Those fields fill a new SFZXX under the same names, with no photo.
 * Failures go to m_lastError, and the explicit IIDCardService members report success without doing
 * anything.
 */
using DalteTia;
using static DalteTia.LogModule;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using System;
using Newtonsoft.Json.Linq;
using Newtonsoft.Json;

namespace VelsaTo.Common.IDCard
{
    public class MQCardReaderImp : IIDCardService
    {
        private YWMessage m_lastError;

        public string LastError
        {
            get
            {
                return m_lastError.Message;
            }
        }

        YWMessage IIDCardService.LastError
        {
            get
            {
                return m_lastError;
            }
        }

        /// <summary>
        /// These defaults are always overwritten in the constructor, even when the settings values
        /// are empty.
        /// </summary>
        private string LOCAL_SERVER_URL = "http://localhost:3416";
        private string DEVICE_ID = "0000000014";

        public MQCardReaderImp()
        {
            var _setting = MySetting.Get<CommonSetting>(new CommonSetting(), "");
            LOCAL_SERVER_URL = _setting.CS_MQ_IP;
            DEVICE_ID = _setting.CS_MQ_DEVICEID;
        }

        /// <summary>
        /// 身份证读取扩展接口
        /// </summary>
        /// <param name="sfxx">身份证对象</param>
        /// <returns></returns>
        public bool ReadIDCardInfoExt(ref SFZXX sfxx)
        {
            try
            {
                // The URL is the configured server plus "/ZNMQ/ReadCard", and the query is
                // "device=" followed by the configured id.
                var method = string.Format("{0}/ZNMQ/ReadCard", LOCAL_SERVER_URL);
                var args = string.Format("device={0}", DEVICE_ID);
                string Response = string.Empty;
                var res = HttpHelper.HttpGet_Plain(method, null, args, ref Response, 25);
                if (!res)
                {
                    // A reply longer than 100 characters is replaced in Message by a pointer to
                    // the log and written to the log in full. Type is not set on this path.
                    m_lastError.Message = string.Format("读卡操作2出错[{0}]", (Response.Length > 100 ? "详见日志" : Response));
                    m_lastError.DetailMsg = Response;
                    if (Response.Length > 100) MyLog.Log(m_lastError.Message + Environment.NewLine + Response);
                    return false;
                }

                var jObj = JsonConvert.DeserializeObject(Response) as JObject;
                var success = jObj["success"];
                // The success value must parse as an integer, and zero or less counts as failure.
                // A missing or non-numeric value throws and is handled by the catch block.
                if (Convert.ToInt32(success.ToString()) <= 0)
                {
                    var errmsg = (jObj["lasterror"] ?? "").ToString();
                    // A fixed device-error message is used when the server sends no lasterror
                    // text.
                    if (string.IsNullOrEmpty(errmsg)) errmsg = "面签设备读卡出现错误";
                    m_lastError.Message = errmsg;
                    m_lastError.DetailMsg = m_lastError.Message;
                    m_lastError.Type = 消息类型.错误;
                    return false;
                }

                // jsonresult is itself a JSON string, so it is parsed a second time to reach the
                // card fields.
                var result = (jObj["jsonresult"] ?? "").ToString();
                var jObj2 = JsonConvert.DeserializeObject(result) as JObject;
                // Unlike the other readers, no photo is saved and photopath is left unset.
                sfxx = new SFZXX
                {
                    mc = (jObj2["mc"] ?? "").ToString(),
                    sfzh = (jObj2["sfzh"] ?? "").ToString(),
                    xb = (jObj2["xb"] ?? "").ToString(),
                    mz = (jObj2["mz"] ?? "").ToString(),
                    fzjg = (jObj2["fzjg"] ?? "").ToString(),
                    dz = (jObj2["dz"] ?? "").ToString(),
                    qsrq = (jObj2["qsrq"] ?? "").ToString(),
                    zzrq = (jObj2["zzrq"] ?? "").ToString(),
                };
                return true;
            }
            catch (Exception ex)
            {
                // Exceptions are recorded with type 通知, while a failure reported by the server
                // uses 错误.
                m_lastError.Message = ex.Message;
                m_lastError.DetailMsg = ex.ToString();
                m_lastError.Type = 消息类型.通知;
                return false;
            }

        }

        /// <summary>
        /// These interface members do nothing and return true. ReadIDCardInfo returns true without
        /// filling info.
        /// </summary>
        bool IIDCardService.OpenDevice()
        {
            return true;
        }

        bool IIDCardService.ReadIDCardInfo(ref IDCardInfo info)
        {
            return true;
        }

        bool IIDCardService.CloseDevice()
        {
            return true;
        }

        bool IIDCardService.ReadIDCardInfoExt(ref IDCardInfo info)
        {
            return true;
        }
    }
}
