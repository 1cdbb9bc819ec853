/*
 * Numbers the supported ID card reader devices, with -1 for the generic reader; the names after
 * the comment are aliases that reuse an existing device value rather than adding a device.
 */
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
        华视 = 0,
        精伦 = 1,
        新中新 = 2,
        柜外清_捷宇 = 3,
        柜外清_捷宇_人脸识别 = 4,
        良田 = 5,
        长沙面签设备 = 6,
        /// <summary>
        /// No member has value 7; the numbering jumps from 6 to 8.
        /// </summary>
        M30A_HBCA_人证比对 = 8,
        汇利斯通 = 9,
        安成 = 10,
        睿拓信 = 11,
        云时通_点对点 = 12,
        金线二代证专用读卡器 = 13,
        // 其他部分对同一设备的叫法
        SFZ_None = 通用读卡,
        易桥华视 = 华视,
        南方金中联 = 精伦,
        捷顺金中联 = 新中新,
        捷顺金中联人脸识别 = 柜外清_捷宇,
        易桥华视金中联人脸识别 = 柜外清_捷宇_人脸识别,
        JY_Compare = 柜外清_捷宇_人脸识别,
        SFZ_New = M30A_HBCA_人证比对,
        AC_MQ = 安成,
        /// <summary>
        /// Four names share value 10, so turning that number back into text may yield any of them.
        /// </summary>
        CAS000100CJ7C02 = 安成,
        GOOGLE = 安成,
        RTX_SOUTH = 睿拓信,
        Ruantai_153 = 睿拓信,
        Rtx = 睿拓信,
        RawCamera = 睿拓信,
        YST_MQ = 云时通_点对点,
        WelayaHCX06 = 云时通_点对点,
        YST = 云时通_点对点,
        YST_SOUTH = 云时通_点对点,
        Yst = 云时通_点对点,
        Yunshitong_CMO = 云时通_点对点
    }
}
