/*
 * Reads an ID card from a remote device over MQClient. The SFZXX overload of ReadIDCardInfoExt
 * takes the device IP from CommonSetting.XT_MQ_IP, starts the client on port 8004, and blocks on
 * CallMethod for the card response. It then saves the base64 head photo under temp/photo and fills
 * a new SFZXX. Every failure sets Message, DetailMsg and Type on m_lastError and returns false.
 * The explicit IIDCardService members return true and do nothing.
 */
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using MQDomain;
using MQSdk;
using DalteTia;
using static DalteTia.LogModule;
using System;
using System.Threading.Tasks;

namespace VelsaTo.Common.IDCard
{
    /// <summary>
    /// 粤水通身份证
    /// </summary>
    public class YSTSTSCardReaderImp : IIDCardService
    {
        /// <summary>
        /// Shared error state for all failure paths; read through both LastError views.
        /// </summary>
        DalteTia.LogModule.YWMessage m_lastError;

        public string LastError
        {
            get
            {
                return m_lastError.Message;
            }
        }

        DalteTia.LogModule.YWMessage IIDCardService.LastError
        {
            get
            {
                return m_lastError;
            }
        }

        /// <summary>
        /// Returns true only when MQClient.Start answers "200" and the read response has Code 200;
        /// sfxx is replaced only then.
        /// </summary>
        public bool ReadIDCardInfoExt(ref SFZXX sfxx)
        {
            try
            {
                string strErrorMsg = string.Empty;
                // Settings are fetched on each call, so an IP entered after start-up is picked up
                // on the next read.
                CommonSetting commonSetting = MySetting.Get<CommonSetting>(new CommonSetting());
                #region MQ服务器设备
                if (string.IsNullOrEmpty(commonSetting.XT_MQ_IP))
                {
                    m_lastError.Message = "请先配置读卡设备IP";
                    m_lastError.DetailMsg = m_lastError.Message;
                    m_lastError.Type = 消息类型.错误;
                    return false;
                }
                // Start reports status as a string; any value other than "200" is appended to the
                // connection error message.
                string ret105 = MQClient.Instane.Start(commonSetting.XT_MQ_IP, 8004);
                if (ret105 == "200")
                {
                    // Task.Run moves the async call onto a pool thread before blocking on it, so
                    // the await inside CallMethod does not need the caller's thread to resume.
                    var idCardResponse = Task.Run(CallMethod).GetAwaiter().GetResult();
                    if (idCardResponse.Code == 200)
                    {
                        MQIdCard person = idCardResponse.IdCard;
                        // The photo is named after the ID number; a null number gives
                        // "temp/photo/.jpg" under the base directory.
                        string file = string.Format("{0}temp/photo/{1}.jpg", AppDomain.CurrentDomain.BaseDirectory, (person.IdCard ?? "").ToString());
                        // A null image becomes an empty string, which decodes to an empty byte
                        // array; text that is not valid base64 throws and lands in the catch.
                        MyIO.SaveFile(file, Convert.FromBase64String((person.IdCardHeadImg?? "").ToString()));
                        // Each null field from the response is stored as an empty string.
                        sfxx = new SFZXX
                        {
                            mc = (person.Name ?? "").ToString(),
                            sfzh = (person.IdCard ?? "").ToString(),
                            xb = (person.Gender?? "").ToString(),
                            mz = (person.Nation ?? "").ToString(),
                            fzjg = (person.Dept ?? "").ToString(),
                            dz = (person.Address ?? "").ToString(),
                            qsrq = (person.BeginDate ?? "").ToString(),
                            zzrq = (person.EndDate ?? "").ToString(),
                            photopath = file,
                        };
                        return true;
                    }
                    else
                    {
                        m_lastError.Message = "面签设备-反馈读卡失败" + idCardResponse.Message + ".请重试";
                        m_lastError.DetailMsg = m_lastError.Message;
                        m_lastError.Type = 消息类型.错误;
                        return false;
                    }

                }
                else
                {
                    m_lastError.Message = "面签设备-连接读卡设备失败" + ret105;
                    m_lastError.DetailMsg = m_lastError.Message;
                    m_lastError.Type = 消息类型.错误;
                    return false;
                }
                #endregion
            }
            catch (Exception ex)
            {
                // Short text for display, full exception text including the stack trace for
                // DetailMsg.
                m_lastError.Message = ex.Message;
                m_lastError.DetailMsg = ex.ToString();
                m_lastError.Type = DalteTia.LogModule.消息类型.异常;
                return false;
            }
        }
        /// <summary>
        /// 读卡
        /// </summary>
        /// <returns></returns>
        public static async Task<MQIdCardReadResponse> CallMethod()
        {
            // Builds an ID-card read request and awaits the device's answer; the Duration of 120
            // goes to the device as given.
            var action = MQClient.Instane.CreateAction<MQIdCardReadAction>();

            var request = new MQIdCardReadRequest();
            request.DocNo = "C001";//绑定读卡摄像头
            request.Duration = 120;
            MQIdCardReadResponse rsp = await action.StartAsync(request);
            return rsp;
        }

        /// <summary>
        /// The explicit interface members below report success and leave any ref argument
        /// unchanged.
        /// </summary>
        bool IIDCardService.OpenDevice()
        {
            return true;
        }

        bool IIDCardService.ReadIDCardInfo(ref IDCardInfo info)
        {
            return true;
        }

        bool IIDCardService.CloseDevice()
        {
            return true;
        }

        bool IIDCardService.ReadIDCardInfoExt(ref IDCardInfo info)
        {
            return true;
        }
    }
}
