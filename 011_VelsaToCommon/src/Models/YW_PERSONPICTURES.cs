namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 图片数据模型
    /// </summary>
    public class YW_PERSONPICTURES
    {
        /// <summary>
        /// ID
        /// </summary>
        public string imgid { get; set; }
        /// <summary>
        /// 登记编号
        /// </summary>
        public string djbh { get; set; }
        /// <summary>
        /// 序号
        /// </summary>
        public string xh { get; set; }
        /// <summary>
        /// 图片名
        /// </summary>
        public string picturename { get; set; }
        /// <summary>
        /// 图片路径
        /// </summary>
        public string filepath { get; set; }
    }
}
