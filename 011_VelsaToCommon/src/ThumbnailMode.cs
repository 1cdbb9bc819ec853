namespace VelsaTo.Common
{
    /// <summary>
    /// 缩略图生成模式
    /// </summary>
    public enum ThumbnailMode
    {
        /// <summary>
        /// 原始比例
        /// </summary>
        高宽缩放,
        /// <summary>
        /// 按照宽
        /// </summary>
        按宽缩放,
        /// <summary>
        /// 按照高
        /// </summary>
        按高缩放,
        /// <summary>
        /// These values are implicit, 0 to 3 in declaration order, so reordering the members
        /// changes any stored numbers.
        /// </summary>
        指定宽高,
        ScaleHeight = 按宽缩放
    }
}
