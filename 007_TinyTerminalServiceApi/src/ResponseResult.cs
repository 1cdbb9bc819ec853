namespace TinyTerminalServiceApi
{
    /// <summary>
    /// Api返回类（有返回值）
    /// </summary>
    /// <typeparam name="T">返回对象类型</typeparam>
    public class ResponseResult<T> : ResponseResult
    {
        /// <summary>
        /// 查询结果
        /// </summary>
        public T Result { get; set; }
    }

    /// <summary>
    /// Api返回类（无返回值）
    /// </summary>
    public class ResponseResult
    {
        /// <summary>
        /// 操作结果
        /// </summary>
        public ResponseStatus Status { get; set; }

        /// <summary>
        /// 错误信息
        /// </summary>
        public string Message { get; set; }
    }

    /// <summary>
    /// 返回类操作类
    /// </summary>
    public static class ToResponseResult
    {
        /// <summary>
        /// 传入错误信息字符串并转化成无查询结果时使用
        /// </summary>
        /// <param name="errMsg">错误信息字符串</param>
        /// <returns>返回传入的错误字符串</returns>
        public static ResponseResult ToError(this string errMsg)
        {
            // Extension on string. Result stays absent because this is the non-generic type.
            return new ResponseResult { Status = ResponseStatus.Error, Message = errMsg };
        }

        /// <summary>
        /// 自动转化查询成功时的返回值信息
        /// </summary>
        /// <param name="msg">返回信息</param>
        /// <returns>返回自动转化查询成功时的返回值信息</returns>
        public static ResponseResult ToSuccess(this string msg)
        {
            // The text goes into Message, not Result, even though Status is HasResult.
            return new ResponseResult { Status = ResponseStatus.HasResult, Message = msg };
        }

        /// <summary>
        /// 传入错误信息字符串并转化成有查询结果时使用
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="errMsg">错误信息字符串</param>
        /// <returns>返回传入的错误字符串</returns>
        public static ResponseResult<T> ToError<T>(this string errMsg)
        {
            // Result is left as default(T).
            return new ResponseResult<T> { Status = ResponseStatus.Error, Message = errMsg };
        }

        /// <summary>
        /// 自动转化查询结果返回
        /// </summary>
        /// <typeparam name="T">返回对象的类型</typeparam>
        /// <param name="msg">对象</param>
        /// <returns>返回自动转化查询结果</returns>
        public static ResponseResult<T> ToSuccess<T>(this T msg)
        {
            // Message is always "成功". For a string argument, overload resolution picks the
            // non-generic ToSuccess. Call ToSuccess<string>() explicitly to get
            // ResponseResult<string>.
            return new ResponseResult<T> { Status = ResponseStatus.HasResult, Message = "成功", Result = msg };
        }
    }
}
