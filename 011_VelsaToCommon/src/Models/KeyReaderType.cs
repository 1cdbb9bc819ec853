/*
 * Numbers the supported security-key reader types 0–7; the trailing names are aliases, so
 * 文鼎创Epass2001 is the same value 2 as epass2001.
 */
namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 当前支持的安全控件类型
    /// </summary>
    public enum KeyReaderType
    {
        ikey1000 = 0,
        epass1000nd = 1,
        epass2001 = 2,
        湖南长沙CA = 3,
        BJCA = 4,
        NETCA_网证通 = 5,
        JITCA_吉大正元 = 6,
        河北CA = 7,
        // 其他部分对同一设备的叫法
        文鼎创Epass2001 = epass2001,
        湖南CA = 湖南长沙CA,
        北京CA = BJCA,
        网证通 = NETCA_网证通,
    }
}
