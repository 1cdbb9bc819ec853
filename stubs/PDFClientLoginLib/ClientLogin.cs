// Stand-in for PDFClientLoginLib.ClientLogin, the BJCA USB-key login COM component.
// No key is inserted: no certificate ID is found, and nothing can be read or signed (null, as with no key).
namespace PDFClientLoginLib
{
    public class ClientLogin
    {
        public string GetCertID() => null;

        public string GetUserCert(string certID) => null;

        public string GetUserEseal(string certID) => null;

        public string Sign(string certID, string data) => null;
    }
}
