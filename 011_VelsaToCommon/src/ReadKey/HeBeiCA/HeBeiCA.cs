/*
 * Reads a signing certificate through the HebcaP11XLib CertMgr COM object and identifies the key
 * by the MD5 of the certificate's G subject item. It signs a fresh 32-character random string with
 * SHA1withRSA. The certificate, signature and random string are returned together, so a receiver
 * can check the signature against the certificate. A missing device or certificate is thrown as an
 * exception and reported through the same catch as COM failures.
 */
using HebcaP11XLib;
using VelsaTo.Common;
using VelsaTo.Common.Models;
using System;
using System.Web.Security;

namespace VelsaTo.Common.ReadKey.HeBeiCA
{
    public class HeBeiCA : IKeyReader

    {
        private DalteTia.LogModule.YWMessage m_lastError;

        public DalteTia.LogModule.YWMessage LastError => m_lastError;

        bool IKeyReader.ReadKeyExt(ref KeyInfo pInfo)
        {
            try
            {

                CertMgr certmgr = new CertMgrClass() { Licence = "YOUR_HEBCA_LICENCE" };
                if (certmgr.GetDeviceCount() < 1)
                {
                    throw new Exception("请插入CA！");
                }
                Cert cert = certmgr.SelectSignCert();
                if (cert == null)
                {
                    throw new Exception("证书为空！");
                }
                string num = cert.GetSubjectItem("G");//唯一识别码

                string randomStr = RandomString.Next();

                pInfo.keytype = "70";
                pInfo.application = "HEBEICA";
                // num is the 32-character upper-case hex MD5 of the G item, not the item itself.
                pInfo.num = FormsAuthentication.HashPasswordForStoringInConfigFile(num, "MD5");
                pInfo.ca_cert = cert.GetCertB64();
                pInfo.ca_sign = cert.SignText(randomStr, SignAlg.Sha1WithRsa);
                pInfo.data = randomStr;
                return true;
            }
            catch (Exception ex)
            {
                if (ex is System.Runtime.InteropServices.COMException)
                {
                    m_lastError.Message = string.Format("【CA信息：{0}】", ex.Message);
                    m_lastError.DetailMsg = ex.ToString();
                    m_lastError.Type = DalteTia.LogModule.消息类型.一般错误;
                }
                else
                {
                    m_lastError.Message = "读取CA出现异常：" + ex.Message;
                    m_lastError.DetailMsg = ex.ToString();
                    m_lastError.Type = DalteTia.LogModule.消息类型.一般错误;
                }
                return false;
            }
        }

    }
}
