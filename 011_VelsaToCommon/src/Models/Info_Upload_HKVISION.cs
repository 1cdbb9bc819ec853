using VelsaTo.Common.SDK.HIKVISION;
using static VelsaTo.Common.SDK.HIKVISION.CHCNetSDK;

namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 录像上传
    /// </summary>
    public class Info_Upload_HKVISION
    {
        /// <summary>
        /// 开始时间
        /// </summary>
        public NET_DVR_TIME_EX dateTimeStart { get; set; }
        /// <summary>
        /// 结束时间
        /// </summary>
        public NET_DVR_TIME_EX dateTimeEnd { get; set; }
        /// <summary>
        /// 业务老登记编号
        /// </summary>
        public string Djbh { get; set; }
    }
}
