// Stand-in for the Hunan CA NetONEX COM library (MainX, CertificateCollectionX, CertificateX).
// No certificate store or key is present: Load finds no certificate, and no certificate can be selected.
using System;

namespace NetONEX
{
    public interface MainX
    {
        ulong Version { get; }
    }

    public class MainXClass : MainX
    {
        public ulong Version => 0;
    }

    public interface CertificateX
    {
        string SerialNumberDec { get; }
        string Content { get; }
        string Algorithm { get; }
        string PKCS1String(string data);
    }

    public interface CertificateCollectionX
    {
        int CF_KeyUsage { get; set; }
        string CF_Issuer_Contains { get; set; }
        int OEM { get; set; }
        int Load();
        CertificateX GetAt(int index);
        CertificateX SelectCertificateDialog();
    }

    public class CertificateCollectionXClass : CertificateCollectionX
    {
        public int CF_KeyUsage { get; set; }
        public string CF_Issuer_Contains { get; set; }
        public int OEM { get; set; }

        /// <summary>加载符合条件的证书，返回个数：没有证书</summary>
        public int Load() => 0;

        public CertificateX GetAt(int index) => throw new ArgumentOutOfRangeException(nameof(index), "没有证书");

        public CertificateX SelectCertificateDialog() => null;
    }
}
