/*
 * Authenticates a key in a challenge-response round trip and identifies it by the MD5 of the
 * certificate's subject DN, as keytype 60. ReadKeyExt first asks the application's API for the
 * authentication server's IP, port and flag, then gets an original text from that server. The
 * local client signs that text into authInfo, and the server verifies it. Any failing step throws
 * and ends in the catch, which logs the exception and sets LastError.
 */
using CSDemoClient;
using CSDemoServer;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using static DalteTia.LogModule;
using System;

namespace VelsaTo.Common.ReadKey.JITCA
{
    public class JITCAReader : IKeyReader
    {
        private YWMessage m_lastError;

        YWMessage IKeyReader.LastError => m_lastError;

        /// <summary>
        /// 认证
        /// </summary>
        private CAuthServer auth = null;

        public bool ReadKeyExt(ref KeyInfo pInfo)
        {
            try
            {
                // pInfo is the caller's object, so keytype and application stay set even when a
                // later step fails.
                pInfo.keytype = "60";
                pInfo.application = "JITCA";

                //获取认证服务器信息
                ResponseResult response = HttpHelper.PostToApi(HttpHelper.Origin + ApiUrl.TH_JITCA_SERVER, "");
                // A State of 0 counts as failure, and its Message becomes the exception text.
                if (response.State == 0) throw new Exception(response.Message);
                MyLog.Debug("JITCA 服务器：" + response.Result);
                JObject json = JsonConvert.DeserializeObject<JObject>(response.Result);

                //设置认证IP端口Falg
                string IP = json["IP"].ToString();
                string Port = json["PORT"].ToString();
                string Flag = json["FLAG"].ToString();
                MyLog.Debug("JITCA_Server_IP：" + IP);
                MyLog.Debug("JITCA_Server_Port：" + Port);
                MyLog.Debug("JITCA_Server_Flag：" + Flag);
                auth = new CAuthServer(IP, int.Parse(Port), Flag);

                //获取原文原文
                string random;
                if (auth.GetRandOriginal(out random) != 0) throw new Exception("获取原文认证信息失败!");
                MyLog.Debug("原文：" + random);

                //获取签名
                CAuthClient client = new CAuthClient();
                string authInfo = null;
                client.StartAuth(random, out authInfo, null, null, "", 1, true);
                MyLog.Debug("authInfo：" + authInfo);

                //验证签名
                if (!auth.StartPlainAuth(authInfo, "127.0.0.1")) throw new Exception("认证失败!" + auth.GetErrorCode());
                MyLog.Debug(" auth.GetResultString()：" + auth.GetResultString());
                MyLog.Debug(" auth.GetAttrValueByName(\"X509Certificate.SubjectDN\"):" + auth.GetAttrValueByName("X509Certificate.SubjectDN"));
                MyLog.Debug(" md5：" + MyString.MD5(auth.GetAttrValueByName("X509Certificate.SubjectDN")));


                // data holds the server's full verification result, while num is the hash of the
                // subject DN alone.
                pInfo.data = auth.GetResult();
                pInfo.num = MyString.MD5(auth.GetAttrValueByName("X509Certificate.SubjectDN"));
                return true;
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
                if (ex is System.Runtime.InteropServices.COMException)
                {
                    m_lastError.Message = "读取CA出现异常,请安装JITCA驱动！" + ex.Message;
                    // DetailMsg receives the exception object itself, not its ToString text as in
                    // the other readers.
                    m_lastError.DetailMsg = ex;
                    m_lastError.Type = DalteTia.LogModule.消息类型.一般错误;
                }
                else
                {
                    m_lastError.Message = "读取CA出现异常，" + ex.Message;
                    m_lastError.DetailMsg = ex;
                    m_lastError.Type = DalteTia.LogModule.消息类型.一般错误;
                }
                return false;
            }
        }
    }
}
