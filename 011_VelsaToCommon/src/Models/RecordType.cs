namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 录像记录类型
    /// </summary>
    public enum RecordType
    {
        海康威视 = 0,
        /// <summary>
        /// This member takes 1 implicitly after the explicit 0, and default(RecordType) is the
        /// member above.
        /// </summary>
        大华
    }
}
