namespace ImmovablePropertyExhibitionLib
{
    /// <summary>
    /// Values run 0 to 4 in declared order; inserting a member renumbers every later one, so append
    /// new modes at the end.
    /// </summary>
    public enum ModeType
    {
        /// <summary>
        /// 主页提示
        /// </summary>
        HomeTips = 0,
        /// <summary>
        /// 签名提示
        /// </summary>
        AutographTips,
        /// <summary>
        /// 工作人员
        /// </summary>
        Worker,
        /// <summary>
        /// 等待
        /// </summary>
        Loading,
        /// <summary>
        /// 通知
        /// </summary>
        Notice,
    }
}
