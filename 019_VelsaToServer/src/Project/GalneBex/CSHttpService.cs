/*
 * Reads the common settings and writes a JSON string into the ref argument, with "data" holding
 * the configured ip and deviceId; any exception instead yields only a "msg" string with its
 * message and a false return.
 */
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Server.Project.GalneBex;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;

namespace VelsaTo.Server.Project.GalneBex
{
    public class CSHttpService
    {
        /// <summary>
        /// 获取免签配置信息
        /// </summary>
        public static bool GetMianQianConfig(ref string strMsg)
        {
            JObject json = new JObject();
            try
            {
                CommonSetting commonSetting = MySetting.Get<CommonSetting>(new CommonSetting(), "");
                // "msg" is boolean true here but a string on failure, so callers should rely on
                // the return value.
                json["msg"] = true;
                JObject data = new JObject();
                data["ip"] = commonSetting.CS_MQ_QZServiceIP;
                data["deviceId"] = commonSetting.CS_MQ_DEVICEID;
                json["data"] = data;
                strMsg = JsonConvert.SerializeObject(json);
                return true;
            }
            catch (Exception ex)
            {
                // No "data" key is written on this path.
                json["msg"] = ex.Message;
                strMsg = JsonConvert.SerializeObject(json);
                return false;
            }
        }
    }
}
