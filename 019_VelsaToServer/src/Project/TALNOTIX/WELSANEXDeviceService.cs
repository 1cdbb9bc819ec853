/*
 * Dispatches a terminal request by its type parameter to login or QR scanning, passing text back
 * through msg and success as the return value.
 */
namespace VelsaTo.Server.Project.TALNOTIX
{
    /// <summary>
    /// 自助终端功能集合
    /// </summary>
    public class WELSANEXDeviceService
    {
        public static bool TALNOTIXService(ref string msg, System.Collections.Specialized.NameValueCollection paramsData)
        {
            // Only login and scan are handled; any other value, or a missing type, falls through
            // to false with msg unchanged.
            switch (paramsData["type"])
            {
                case "login":
                    return UserLogin(ref msg, paramsData);
                case "scan":
                    return ScanQRCode(ref msg);
            }

            return false;
        }

        private static bool ScanQRCode(ref string msg)
        {
            // Loops while msg is empty, so the caller must pass an empty msg to scan at all; a
            // non-empty msg returns true at once. Each pass calls ScanQrCode with a timeout of 10.
            while (msg == "")
            {
                TinyTerminalServiceApi.ResponseResult<object> irs = TALNOTIXApiService.ScanQrCode(10);
                // Result is read before the status check; a missing Result is treated as empty.
                msg = irs.Result == null ? "" : irs.Result.ToString();
                VelsaTo.Common.MyLog.Log(msg);
                // A non-Success status ends with false, leaving msg holding whatever Result text
                // was read.
                if(irs.Status != TinyTerminalServiceApi.ResponseStatus.Success)
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// 登录
        /// </summary>
        /// <param name="msg"></param>
        /// <param name="paramsData"></param>
        /// <returns></returns>
        public static bool UserLogin(ref string msg, System.Collections.Specialized.NameValueCollection paramsData)
        {
            string userID = paramsData["userid"];
            if (string.IsNullOrEmpty(userID))
            {
                msg = "找不到要登录的用户id";

                return false;
            }
            var returnResponse = TALNOTIXApiService.UserLogin(userID);

            if (returnResponse.Status == TinyTerminalServiceApi.ResponseStatus.Success)
            {
                // After a successful login the terminal is sent back to its home page; that result
                // is ignored.
                TALNOTIXApiService.Home();
                return true;
            }
            else
            {
                // The failure is logged with the user id, and the terminal message is handed back
                // through msg.
                Common.MyLog.Log(userID + "调用设备登录功能失败：" + returnResponse.Message);
                msg = returnResponse.Message;
                return false;
            }
        }
    }
}
