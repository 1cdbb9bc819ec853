/*
 * Declares the data shapes exchanged with the update service: a reply carrying a success flag, an
 * error text and a JSON payload (kept raw or typed), the patch record that payload holds, and a
 * set of named result codes.
 */
namespace VelsaTo.Update {
    public class ResponseResult {
        /// <summary>
        /// GetPatch treats 0 as failure and shows lasterror; any other value counts as success.
        /// </summary>
        public int success { get; set; }
        public string lasterror { get; set; }
        public string jsonresult { get; set; }
    }
    public class ResponseResult<T> {
        public int success { get; set; }
        public string lasterror { get; set; }
        public T jsonresult { get; set; }
    }

    public class UpdatePatch {
        public string version { get; set; }
        public string fileName { get; set; }
        public string file { get; set; }
    }
    public enum ResultState {
        /// <summary>
        /// 操作成功
        /// </summary>
        Success = 1,
        /// <summary>
        /// 操作失败
        /// </summary>
        NoResult = -1,
        /// <summary>
        /// 账号已退出，请重新登录
        /// </summary>
        LogOFF = -2,
        RepeatOperation = -3,
        /// <summary>
        /// 非法IP访问，请联系管理员
        /// </summary>
        IllegalIp = -4,
        Token_Faild = -5,
        No_Access = -6,
        Changet_Token = -7,
        /// <summary>
        /// 操作异常
        /// </summary>
        Error = -99
    }
}
