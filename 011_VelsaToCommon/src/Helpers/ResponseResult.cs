namespace VelsaTo.Common.Helpers
{
    /// <summary>
    /// 封装后台返回的数据类
    /// </summary>
    public class ResponseResult
    {
        /// <summary>
        /// 结果状态
        /// 公共状态，1,成功,-1失败,-2未登录
        /// 操作状态，-3,已经操作,-4,操作失败｜ -5登录验证失败 | -6没有权限 | -7刷新token | -99 error
        /// </summary>
        public int State { get; set; }
        /// <summary>
        /// 说明
        /// </summary>
        public string Message { get; set; }
        /// <summary>
        /// 成功状态的返回结果
        /// </summary>
        public string Result { get; set; }
    }
}

namespace VelsaTo.Common.Helpers
{
    /// <summary>
    /// ResponseResult.State 的取值：HttpHelper 把失败统一为 0
    /// </summary>
    public static class ResponseResultState
    {
        public const int error = 0;
    }
}
