/*
 * Scanner types with sparse values (0, 3–6, 9–11); the later names are aliases, so USB37 and 身份证
 * both equal 通用摄像头, value 9.
 */
namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 扫描仪类型
    /// </summary>
    public enum ScanType
    {
        捷宇 = 0,
        良田 = 3,
        云时通 = 4,
        睿拓信 = 5,
        安成 = 6,
        通用摄像头 = 9,
        TALNOTIX = 10,
        XX = 11,
        // 其他部分对同一设备的叫法
        Scan = 捷宇,
        DocCamera = 捷宇,
        Eloam = 良田,
        CSMQ_7500Ps = 云时通,
        RTXScan = 睿拓信,
        ACMQ_7530Ps = 安成,
        Comm = 通用摄像头,
        USB37 = 通用摄像头,
        身份证 = 通用摄像头
    }
}
