namespace ImmovablePropertyExhibitionLib
{
    /// <summary>
    /// None is -1 so a reset never collides with a real rating; ratings run from 0 to 2.
    /// </summary>
    public enum ServiceEvaluationType
    {
        /// <summary>
        /// 重置
        /// </summary>
        None = -1,
        /// <summary>
        /// 满意
        /// </summary>
        Good = 0,
        /// <summary>
        /// 一般
        /// </summary>
        General = 1,
        /// <summary>
        /// 不满意
        /// </summary>
        Bad = 2,
    }
}
