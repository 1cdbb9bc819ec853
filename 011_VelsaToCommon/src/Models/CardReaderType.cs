namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 读卡设备类型 
    /// </summary>
    public enum CardReaderType
    {
        /// <summary>
        /// 通用读卡设备
        /// </summary>
        通用读卡 = -1,
        /// <summary>
        /// default(CardReaderType) is this member (0), not 通用读卡 (-1).
        /// </summary>
        华视 = 0,
        精伦 = 1,
        新中新 = 2,
        柜外清_捷宇 = 3,
        柜外清_捷宇_人脸识别 = 4,
        良田 = 5,
        长沙面签设备 = 6,
        /// <summary>
        /// Value 7 has no member.
        /// </summary>
        M30A_HBCA_人证比对 = 8,
        汇利斯通 = 9,
        安成 = 10,
        睿拓信 = 11,
        云时通_点对点 = 12
    }
}
