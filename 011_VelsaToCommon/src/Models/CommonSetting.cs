using VelsaTo.Common.Helpers;

namespace VelsaTo.Common.Models
{
    /// <summary>
    /// Device and message-queue settings. The XT_MQ_IP field is required by the queue-based card
    /// reader, which fails at once if it is empty.
    /// </summary>
    public class CommonSetting
    {
        /// <summary>
        /// 最近一次上传的路径
        /// </summary>
        public string LastUploadFilePath { get; set; }
        /// <summary>
        /// 拍照图片大小限制
        /// </summary>
        public string LimitSize_Image { get; set; }
        /// <summary>
        /// 拍照结果是否弹出
        /// </summary>
        public bool IsScanDetail_Phtoto { get; set; } = false;
        /// <summary>
        /// 扫描结果是否弹出
        /// </summary>
        public bool IsScanDetail_Scan { get; set; } = false;
        /// <summary>
        /// 影像资料
        /// </summary>
        public bool IsScanDetail_Project { get; set; } = false;
        /// <summary>
        /// 拍照设备类型
        /// </summary>
        public ScanType ScanType_Phtoto { get; set; }
        /// <summary>
        /// 扫描设备类型
        /// </summary>
        public ScanType ScanType_Scan { get; set; }
        /// <summary>
        /// 本人资料设备类型
        /// </summary>
        public ScanType ScanType_Project { get; set; }
        /// <summary>
        /// 105 MQ对象
        /// </summary>
        public string CS_MQ_IP { get; set; }
        /// <summary>
        /// 105设备编号
        /// </summary>
        public string CS_MQ_DEVICEID { get; set; }
        /// <summary>面签前置服务、面签屏幕服务：都在设置页填写的 CS_MQ_IP</summary>
        [Newtonsoft.Json.JsonIgnore]
        public string CS_MQ_QZServiceIP => CS_MQ_IP;
        [Newtonsoft.Json.JsonIgnore]
        public string CS_MQ_MQServiceIP => CS_MQ_IP;

        /// <summary>
        /// 117 MQ对象
        /// </summary>
        public string XT_MQ_IP { get; set; }
        /// <summary>
        /// 保存位置
        /// </summary>
        public string XT_MQ_FILEPATH { get; set; }
        /// <summary>
        /// 北京CA签章服务（ESS）地址，不填时用签章窗口的默认地址
        /// </summary>
        public string XX_BJCA_ESS_IP { get; set; }
    }
}
