namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 扫描仪类型
    /// </summary>
    public enum ScanType
    {
        /// <summary>
        /// The values skip 1, 2, 7 and 8, so check numeric input with Enum.IsDefined.
        /// </summary>
        捷宇 = 0,
        良田 = 3,
        云时通 = 4,
        睿拓信 = 5,
        安成 = 6,
        通用摄像头 = 9
    }
}
