namespace ImmovablePropertyExhibitionLib
{
    /// <summary>
    /// Payload of NoticeList.IdInfoIndex; the photo travels inline as Base64 text in Base64Header.
    /// </summary>
    public struct WorkerInfo
    {
        /// <summary>
        /// 人员姓名
        /// </summary>
        public string Name;
        /// <summary>
        /// 人员职务
        /// </summary>
        public string Position;
        /// <summary>
        /// 编号
        /// </summary>
        public string Number;
        /// <summary>
        /// 图片
        /// </summary>
        public string Base64Header;
    }
}
