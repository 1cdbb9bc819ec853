using System;
using System.Collections.Specialized;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace VelsaTo.Server.Project
{
    /// <summary>
    /// The "project" route: proc_cmd names the project handler (case-insensitive), which answers through strMsg.
    /// </summary>
    public static class ProjectService
    {
        public static bool Run(ref string strMsg, NameValueCollection queryString)
        {
            string cmd = queryString["proc_cmd"];
            switch ((cmd ?? "").ToLower())
            {
                case "getmianqianconfig":
                    return GalneBex.CSHttpService.GetMianQianConfig(ref strMsg);
                case "talnotixservice":
                    // type=login (userid) or scan; the handler's text becomes data, or msg on failure.
                    string msg = "";
                    bool ok = TALNOTIX.WELSANEXDeviceService.TALNOTIXService(ref msg, queryString);
                    strMsg = JsonConvert.SerializeObject(ok ? new JObject { ["msg"] = true, ["data"] = msg } : new JObject { ["msg"] = msg });
                    return ok;
            }
            throw new ArgumentException($"未能找到项目命令【{cmd}】的处理程序");
        }
    }
}
