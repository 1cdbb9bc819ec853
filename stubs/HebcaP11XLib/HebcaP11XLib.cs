// Stand-in for the Hebei CA HebcaP11XLib COM library (CertMgr, Cert).
// Its licence check always refuses: every call fails as the control does with an invalid licence.
using System.Runtime.InteropServices;

namespace HebcaP11XLib
{
    public enum SignAlg { Sha1WithRsa }

    public interface Cert
    {
        string GetSubjectItem(string item);
        string GetCertB64();
        string SignText(string text, SignAlg alg);
    }

    public interface CertMgr
    {
        string Licence { get; set; }
        int GetDeviceCount();
        Cert SelectSignCert();
    }

    public class CertMgrClass : CertMgr
    {
        public string Licence { get; set; }

        private static COMException Refused() => new COMException("控件授权（Licence）无效", unchecked((int)0x80004005));

        public int GetDeviceCount() => throw Refused();

        public Cert SelectSignCert() => throw Refused();
    }
}
