/*
 * Device model choices, defaulting in the constructor to a 华视 card reader, an epass2001 key, a
 * 通用摄像头 scanner and 海康威视 recording.
 */
using VelsaTo.Common.Helpers;

namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 设备型号
    /// </summary>
    public class DeviceConfig : ConfigBase
    {
        public DeviceConfig()
        {
            CardReader = CardReaderType.华视;
            KeyReader = KeyReaderType.epass2001;
            ScanType = ScanType.通用摄像头;
            RecordType = RecordType.海康威视;
        }

        public CardReaderType CardReader { get; set; }

        public KeyReaderType KeyReader { get; set; }

        public ScanType ScanType { get; set; }

        public RecordType RecordType { get; set; }
    }
}
