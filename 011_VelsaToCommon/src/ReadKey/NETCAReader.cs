/*
 * Signs a random value from getRandom(8) and verifies the signature to obtain the certificate.
 * Info item 9 of that certificate becomes num, with keytype 55. Items 11 and 13 are paired in a
 * d<string,string> stored in data.
 */
using VelsaTo.Common;
using VelsaTo.Common.Models;
using NetcaPkiLib;
using System;
using static DalteTia.LogModule;

namespace VelsaTo.Common.ReadKey
{
    public class NETCAReader : IKeyReader
    {
        private YWMessage m_lastError;

        YWMessage IKeyReader.LastError => m_lastError;

        public bool ReadKeyExt(ref KeyInfo pInfo)
        {
            try
            {
                string sourceData = NETCA.NetcaPKI.getRandom(8);
                string base64EncodedData = NETCA.NetcaPKI.signNETCA(sourceData, false, "");
                // The certificate used below is the one verifySignedData returns for this
                // signature.
                Certificate aCertificate = NETCA.NetcaPKI.verifySignedData(sourceData, base64EncodedData);
                var num = NETCA.NetcaPKI.getX509CertificateInfo(aCertificate, 9);
                pInfo.num = num;
                pInfo.keytype = "55";
                pInfo.application = "NETCA";
                pInfo.data = new d<string, string>(NETCA.NetcaPKI.getX509CertificateInfo(aCertificate, 11),
                    NETCA.NetcaPKI.getX509CertificateInfo(aCertificate, 13));
                return true;
            }
            catch (Exception ex)
            {
                m_lastError.Message = "读取CA出现异常：" + ex.Message;
                m_lastError.DetailMsg = ex.ToString();
                m_lastError.Type = DalteTia.LogModule.消息类型.一般错误;
                return false;
            }
        }
    }
}
