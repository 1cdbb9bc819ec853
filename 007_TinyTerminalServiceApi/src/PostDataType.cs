/*
 * Says whether posted data is a string, raw bytes or a file path.
 */
namespace TinyTerminalServiceApi
{
    /// <summary>
    /// 数据类型
    /// </summary>
    public enum PostDataType
    {
        String,
        Byte,
        FilePath
    }
}
