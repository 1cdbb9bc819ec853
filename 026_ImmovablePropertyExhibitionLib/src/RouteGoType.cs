namespace ImmovablePropertyExhibitionLib
{
    /// <summary>
    /// 路由类型
    /// </summary>
    public enum RouteGoType
    {
        /// <summary>
        /// 三联单
        /// </summary>
        Loading,
        /// <summary>
        /// 首页
        /// </summary>
        Home,
        /// <summary>
        /// 读卡
        /// </summary>
        ReadCard,
        /// <summary>
        /// 验指纹
        /// </summary>
        Fingerprint,
        /// <summary>
        /// 签名
        /// </summary>
        Autograph,
        /// <summary>
        /// 服务评价
        /// </summary>
        ServiceEvaluation,
        /// <summary>
        /// pdf
        /// </summary>
        PDF,
        /// <summary>
        /// 自由模式
        /// </summary>
        Custom,
        /// <summary>
        /// 小众视频
        /// </summary>
        MiniDiv,
        /// <summary>
        /// 展示图
        /// </summary>
        InfoShow,
        HOMEDIV,
        FacialRecognition,
        Default,
    }
}
