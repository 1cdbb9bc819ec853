/*
 * Wraps HuncaEntity to read a Hunan-issued certificate as keytype 25. ReadKeyExt copies the
 * entity's certificate, signature and data into the caller's KeyInfo. A false result becomes a
 * parameter error that carries the entity's LastError.
 */
using VelsaTo.Common;
using VelsaTo.Common.Models;
using System;

namespace VelsaTo.Common.ReadKey
{
    /// <summary>
    /// 湖南CA
    /// </summary>
    public class HunCAReader : IKeyReader
    {
        DalteTia.LogModule.YWMessage m_lastError;
        public string data = "";//需要运算的数据，
        /// <summary>
        /// 湖南CA 构造
        /// </summary>
        /// <param name="m_parameter">数据为空时取卡号</param>
        public HunCAReader(string m_parameter)
        {
            // An empty parameter becomes "NUM", which makes HuncaPKCS1 return only the certificate
            // serial. num then gets that serial, and ca_cert and ca_sign stay null.
            data = string.IsNullOrEmpty(m_parameter) ? "NUM" : m_parameter;
        }

        public DalteTia.LogModule.YWMessage LastError => m_lastError;

        public bool ReadKeyExt(ref KeyInfo key)
        {
            try
            {
                var ca = new HuncaEntity();
                var retInt = ca.HuncaPKCS1(data);
                if ( retInt)
                {
                    key.ca_cert = ca.ca_cert;
                    key.ca_sign = ca.ca_sign;
                    key.num = ca.ca_data;
                    key.keytype = "25";
                    key.application = "HunCA";
                    return true;
                }
                else
                {
                    // ca.LastError is set only when no certificate loads, so a cancelled selection
                    // or a failed signing leaves it null here.
                    m_lastError.Message = ca.LastError;
                    m_lastError.DetailMsg = m_lastError.Message;
                    m_lastError.Type = DalteTia.LogModule.消息类型.参数错误;
                    return false;
                }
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
