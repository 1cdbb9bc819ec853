namespace VelsaTo.Common.Models.MianQian
{
    /// <summary>
    /// 单个材料信息
    /// </summary>
    public class MaterialInfoModel
    {
        /// <summary>
        /// 序号	
        /// </summary>
        public int SerialNumber { get; set; }
        /// <summary>
        /// 材料名称	
        /// </summary>
        public string MaterialName { get; set; }
        /// <summary>
        /// 结果状态	
        /// </summary>
        public string ResultState { get; set; }
        /// <summary>
        /// 文件类型
        /// </summary>
        public string FileType { get; set; }
        /// <summary>
        /// 表单ID
        /// </summary>
        public string Formid { get; set; }
    }
}
