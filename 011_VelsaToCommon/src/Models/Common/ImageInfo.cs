namespace VelsaTo.Common.Models.Common
{
    /// <summary>
    /// 图片
    /// </summary>
    public class ImageInfo
    {
        /// <summary>
        /// 业务登记编号
        /// </summary>
        public string DJBH { get; set; }
        /// <summary>
        /// 材料编号
        /// </summary>
        public string CLID { get; set; }
        /// <summary>
        /// 图片编号
        /// </summary>
        public string IMGID { get; set; }
        /// <summary>
        /// 序号
        /// </summary>
        public int XH { get; set; }
        /// <summary>
        /// 物理路径
        /// </summary>
        public string FilePath { get; set; }
        /// <summary>
        /// 是否删除
        /// </summary>
        public bool DeleteFlag { get; set; }
        /// <summary>
        /// 是否要提交
        /// </summary>
        public bool NeedUpLoad { get; set; }
    }
}
