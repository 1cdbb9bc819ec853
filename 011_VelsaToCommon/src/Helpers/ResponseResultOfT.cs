namespace VelsaTo.Common.Helpers
{
    /// <summary>
    /// 响应结果
    /// </summary>
    public class ResponseResult<T>
    {
        /// <summary>
        /// 1:成功，其他：失败
        /// </summary>
        public int success { get; set; }
        /// <summary>
        /// 错误描述
        /// </summary>
        public string lasterror { get; set; }
        /// <summary>
        /// 数据结果
        /// </summary>
        public T jsonresult { get; set; }
    }
}
