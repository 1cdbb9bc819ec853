/*
 * How a document opens: plug-in (0) or default program (1); Beside equals 0.
 */
namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 打开方式
    /// </summary>
    public enum OfficeOpenType
    {
        插件打开,
        默认程序打开,
        Beside = 插件打开
    }
}
