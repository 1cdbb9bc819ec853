/*
 * Video settings for Hikvision and Dahua. Both sections are created in the constructor, so a new
 * instance has them ready to fill.
 */
namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 视频配置
    /// </summary>
    public class RecordingConfig
    {
        public RecordingConfig()
        {
            this.HKVISION_CONFIG = new HKVISION_CONFIG();
            this.DAHUATECH_CONFIG = new DAHUATECH_CONFIG();
        }

        public HKVISION_CONFIG HKVISION_CONFIG { get; set; }
        public DAHUATECH_CONFIG DAHUATECH_CONFIG { get; set; }
    }
}
