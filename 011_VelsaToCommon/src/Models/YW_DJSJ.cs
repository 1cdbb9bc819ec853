namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 办理结果
    /// </summary>
    public class YW_DJSJ
    {
        /// <summary>
        /// 登记编号
        /// </summary>
        public string DJBH { get; set; }
        /// <summary>
        /// 材料编号
        /// </summary>
        public string CLID { get; set; }
        /// <summary>
        /// 材料名称
        /// </summary>
        public string CLMC { get; set; }
        /// <summary>
        /// 材料类型
        /// </summary>
        public string CLLX { get; set; }
    }
}
