/*
 * Holds the choice of ID card reader, key reader, scan type and recording type for the attached
 * devices.
 */
using VelsaTo.Common.Models;

namespace VelsaTo.WorkTask.Setting
{
    /// <summary>
    /// 外接设备配置
    /// </summary>
    public class DeviceConfig : ConfigBase
    {
        /// <summary>
        /// A new instance starts with the 易桥华视 card reader, the 文鼎创Epass2001 key, the 身份证 scan type
        /// and no recording.
        /// </summary>
        public DeviceConfig()
        {
            CardReader = CardReaderType.易桥华视;
            KeyReader = KeyReaderType.文鼎创Epass2001;
            ScanType = ScanType.身份证;
            RecordType = RecordType.无;
        }

        /// <summary>
        /// 身份证读卡器类型
        /// </summary>
        public CardReaderType CardReader { get; set; }

        /// <summary>
        /// 加密狗读卡器类型
        /// </summary>
        public KeyReaderType KeyReader { get; set; }

        /// <summary>
        /// 读卡时开启刷脸识别
        /// </summary>
        public ScanType ScanType { get; set; }

        /// <summary>
        /// 录制音频类型
        /// </summary>
        public RecordType RecordType { get; set; }

    }
}
