// Stand-in for the NETCA PKI COM library: the NetcaPkiLib coclass interfaces that 011's interop names,
// and the NETCA.NetcaPKI helper. No NETCA key is present: signing fails as with no key inserted.
using System;
using System.Security.Cryptography;
using NetcaPkiLib;

namespace NetcaPkiLib
{
    public interface Certificate : ICertificate { }

    public interface Store { }

    public interface Device { }

    public interface EnvelopedData : IEnvelopedData { }
}

namespace NETCA
{
    public static class NetcaPKI
    {
        /// <summary>随机数（Base64）</summary>
        public static string getRandom(int length)
        {
            byte[] data = new byte[length];
            using (var rng = RandomNumberGenerator.Create()) rng.GetBytes(data);
            return Convert.ToBase64String(data);
        }

        public static string signNETCA(string source, bool detached, string pwd) => throw new Exception("未找到NETCA证书，请插入USB Key");

        public static Certificate verifySignedData(string source, string signed) => throw new Exception("签名验证失败：没有签名数据");

        public static string getX509CertificateInfo(Certificate cert, int type) => throw new ArgumentNullException(nameof(cert));
    }
}
