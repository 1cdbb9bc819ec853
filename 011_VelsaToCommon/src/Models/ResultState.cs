namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 统一返回结果的枚举
    /// </summary>
    public enum ResultState
    {
        /// <summary>
        /// 成功
        /// </summary>
        Success = 1,
        /// <summary>
        /// No member is 0, so default(ResultState) and a cast of 0 both fall outside the named
        /// values. Handle them in a default branch.
        /// </summary>
        NoResult = -1,
        /// <summary>
        /// 未登录
        /// </summary>
        LogOFF = -2,
        /// <summary>
        /// 重复操作
        /// </summary>
        RepeatOperation = -3,
        /// <summary>
        /// 非法IP
        /// </summary>
        IllegalIp = -4,
        /// <summary>
        /// TOKEN验证失败
        /// </summary>
        Token_Faild = -5,
        /// <summary>
        /// 无权限
        /// </summary>
        No_Access = -6,
        /// <summary>
        /// 刷新token
        /// </summary>
        Changet_Token = -7,
        /// <summary>
        /// 系统异常
        /// </summary>
        Error = -99
    }
}
