/*
 * Response status codes. Success and Failure are aliases, leaving three distinct values: -2, -1,
 * 1.
 */
namespace TinyTerminalServiceApi
{
    /// <summary>
    /// 响应状态
    /// </summary>
    public enum ResponseStatus
    {
        TypeError = -2,
        Error = -1,
        HasResult = 1,
        Success = HasResult,
        Failure = Error
    }
}
