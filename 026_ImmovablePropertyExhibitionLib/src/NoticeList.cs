namespace ImmovablePropertyExhibitionLib
{
    /// <summary>
    /// 通信协议
    /// </summary>
    public enum NoticeList
    {
        /// <summary>
        /// contain: string[] PDF内容数据
        /// </summary>
        PdfData = 10,
        /// <summary>
        /// contain: string[] PDF文件转图片的路径
        /// </summary>
        PdfImage = 11,
        /// <summary>
        /// contain: Point 坐标
        /// </summary>
        Coordinate = 15,
        /// <summary>
        /// contain: string[] 三联单广告图片
        /// </summary>
        LoadingADIndex = 1025,
        /// <summary>
        /// contain: dynamic 发送通知
        /// </summary>
        CustomIndex = 2025,
        /// <summary>
        /// contain: WorkerInfo 工作人员介绍
        /// </summary>
        IdInfoIndex = 3001,
        /// <summary>
        /// contain : string[] 动态视频
        /// </summary>
        VideoShowIndex = 3002,
        /// <summary>
        /// contain: AutoBiopsyPassMode 智能切片
        /// </summary>
        AutoBiopsyPassIndex = 3003,
    }
}
