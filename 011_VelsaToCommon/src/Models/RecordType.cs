/*
 * Recording vendors 海康威视 0, 大华 1, 无 2; HK_NVR and DH_EVS alias the first two.
 */
namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 录像记录类型
    /// </summary>
    public enum RecordType
    {
        海康威视 = 0,
        大华,
        无,
        // 其他部分对同一设备的叫法
        HK_NVR = 海康威视,
        DH_EVS = 大华
    }
}
