/*
 * Reads the certificate ID of a plugged-in key through the PDFClientLoginLib ClientLogin COM
 * object and puts it into the caller's KeyInfo as keytype 50 with application "BJCA". Any
 * exception returns false with LastError filled in, and a COMException gets a message asking for
 * the driver to be installed.
 */
using VelsaTo.Common;
using VelsaTo.Common.Models;
using static DalteTia.LogModule;
using System;
using System.Runtime.InteropServices;
namespace VelsaTo.Common.ReadKey

{
    public class BJCAReader : IKeyReader
    {
        private YWMessage m_lastError;

        YWMessage IKeyReader.LastError => m_lastError;

        public bool ReadKeyExt(ref KeyInfo pInfo)
        {
            try
            {

                PDFClientLoginLib.ClientLogin cl = new PDFClientLoginLib.ClientLogin();
                string cert = cl.GetCertID();
                // A null ID returns false without touching pInfo or setting m_lastError, so
                // LastError still holds whatever an earlier call left there.
                if (cert == null)
                    return false;
                pInfo.num = cert;
                pInfo.keytype = "50";
                pInfo.application = "BJCA";
                return true;

            }
            catch (Exception ex)
            {
                if (ex is COMException)
                {
                    m_lastError.Message = "读取CA出现异常,请安装BJCA驱动！" + ex.Message;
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
