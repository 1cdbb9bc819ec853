using VelsaTo.Common;

namespace VelsaTo.Common.ReadKey
{
    /// <summary>
    /// key读取后的信息
    /// </summary>
   public class KeyInfo
    {
        /// <summary>
        /// key的序列号
        /// </summary>
        public string num { get; set; }

        /// <summary>
        /// key的类型
        /// </summary>
        public string keytype { get; set; }
        /// <summary>
        /// App池通过客户端通道读取时 请求的APP的简称
        /// </summary>
        public string application { get; set; }
        /// <summary>
        /// CA证书
        /// </summary>
        public string ca_cert { get; set; }
        /// <summary>
        /// 签名 脱机认证使用
        /// </summary>
        public string ca_sign { get; set; }
        /// <summary>
        /// 用于临时存放其他信息在本地使用
        /// </summary>
        public object data { get; set; }

    }
}

namespace VelsaTo.Common.ReadKey
{
    /// <summary>
    /// 证书的两项信息（KeyInfo.data）
    /// </summary>
    public class d<T1, T2>
    {
        public T1 Item1 { get; set; }
        public T2 Item2 { get; set; }

        public d(T1 item1, T2 item2)
        {
            Item1 = item1;
            Item2 = item2;
        }
    }
}
