/*
 * Reads ID-card data through an HTTP service at a configured device address rather than from a
 * local reader. ReadIDCardInfoExt(ref SFZXX) checks XT_MQ_IP, sends the XX_StartRZBD request, then
 * reads XX_GetRZBDResult and keeps reading it while the reply code is 300. When a read returns
 * code 200, it parses the nested data JSON, writes the Base64 photo to temp/photo under the
 * application folder, and fills sfxx with the text fields and the photo path. Failures return
 * false, and most of them record a reason in m_lastError, which both LastError properties expose.
 */
using System;
using System.IO;
using System.Windows;

using DalteTia;
using System.Windows.Automation.Peers;
using Newtonsoft.Json.Linq;
using Newtonsoft.Json;
using VelsaTo.Common.Models;
using VelsaTo.Common.Helpers;

namespace VelsaTo.Common.IDCard
{
    public class RTXCardReaderImp:IIDCardService
    {
        DalteTia.LogModule.YWMessage m_lastError;
        /// <summary>
        /// Public LastError gives only the Message text; the explicit IIDCardService.LastError
        /// below returns the whole YWMessage, including DetailMsg and Type.
        /// </summary>
        public string LastError { get { return m_lastError.Message; } }

        DalteTia.LogModule.YWMessage IIDCardService.LastError
        {
            get
            {
                return m_lastError;
            }
        }

        private CommonSetting CommonSetting { get; }
        public RTXCardReaderImp()
        {
            // Settings are read once here, so an existing instance does not see a later change to
            // XT_MQ_IP.
            CommonSetting = MySetting.Get<CommonSetting>(new CommonSetting());
        }

        /// <summary>
        /// Builds &lt;app folder&gt;temp/photo/&lt;idCard&gt;.jpg and accepts it only if the file's
        /// resolved parent folder equals the photo folder, compared case-insensitively. A value
        /// such as ABC is accepted; one containing a separator or .. resolves elsewhere and throws
        /// InvalidDataException, which the caller's catch turns into false. A missing id_card gives
        /// a file named .jpg in that folder.
        /// </summary>
        private static string GetPhotoPath(object idCard)
        {
            string folder = string.Format("{0}temp/photo/", AppDomain.CurrentDomain.BaseDirectory);
            string savepath = string.Format("{0}{1}.jpg", folder, idCard);
            string fullFolder = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
            string fullDir = Path.GetDirectoryName(Path.GetFullPath(savepath));
            if (!string.Equals(fullDir, fullFolder, StringComparison.OrdinalIgnoreCase))
                throw new InvalidDataException("身份证号格式不正确：" + idCard);
            return savepath;
        }

        public bool ReadIDCardInfoExt(ref SFZXX sfxx)
        {
            try
            {
                string resultstr = string.Empty;
                // Without an address no request is made; the method returns false with an
                // error-type message.
                if (string.IsNullOrEmpty(CommonSetting.XT_MQ_IP))
                {
                    m_lastError.Message = "请先配置读卡设备IP";
                    m_lastError.DetailMsg = m_lastError.Message;
                    m_lastError.Type = DalteTia.LogModule.消息类型.出错;
                    return false;
                }
                #region //启动认证比对
                bool bRet;
                // The query sends readCard=1 and gives Name, IDCard and DocNo each a literal pair
                // of double quotes rather than an empty value. When the call returns false,
                // whatever it left in resultstr becomes the error message.
                bRet = HttpHelper.HttpRequestAsync(CommonSetting.XT_MQ_IP + ApiUrl.XX_StartRZBD + "?readCard=1&Name=\"\"&IDCard=\"\"&DocNo=\"\"", ref resultstr);
                if (!bRet)
                {
                    m_lastError.Message = resultstr;
                    m_lastError.DetailMsg = m_lastError.Message;
                    m_lastError.Type = DalteTia.LogModule.消息类型.出错;
                    return false;
                }
                // as JObject yields null for a reply that is not a JSON object. The index below
                // then throws, and the outer catch returns false with a warning.
                var jObject = JsonConvert.DeserializeObject(resultstr) as JObject;
                string code = (jObject["code"] ?? "").ToString();
                string message = (jObject["message"] ?? "").ToString();
                string data = (jObject["data"] ?? "").ToString();
                // A non-200 start reply returns false without writing m_lastError, so LastError
                // still holds the text of any earlier failure.
                if (code != "200")
                {
                    return false;
                }
                resultstr = string.Empty;
                bRet = HttpHelper.HttpRequestAsync(CommonSetting.XT_MQ_IP + ApiUrl.XX_GetRZBDResult, ref resultstr);
                if (!bRet)
                {
                    m_lastError.Message = resultstr;
                    m_lastError.DetailMsg = m_lastError.Message;
                    m_lastError.Type = DalteTia.LogModule.消息类型.出错;
                    return false;
                }
                jObject = JsonConvert.DeserializeObject(resultstr) as JObject;
                code = (jObject["code"] ?? "").ToString();
                message = (jObject["message"] ?? "").ToString();
                data = (jObject["data"] ?? "").ToString();
                // Three outcomes. A 200 on the first read goes to the else branch, a 300 enters
                // the polling loop, and any other code skips the loop and returns false below it
                // without a message.
                if (code != "200")
                {
                    int iMax = 0;
                    // Polls back to back with no pause, so the wait is bounded by 1200 requests
                    // rather than by time. A failed request, or a code other than 200 or 300, ends
                    // the loop with false.
                    while (code.Equals("300"))
                    {
                        bRet = HttpHelper.HttpRequestAsync(CommonSetting.XT_MQ_IP + ApiUrl.XX_GetRZBDResult, ref resultstr);
                        if (!bRet)
                        {
                            return false;
                        }
                        jObject = JsonConvert.DeserializeObject(resultstr) as JObject;
                        code = (jObject["code"] ?? "").ToString();
                        message = (jObject["message"] ?? "").ToString();
                        data = (jObject["data"] ?? "").ToString();
                        iMax++;
                        if (iMax == 1200)
                        {
                            m_lastError.Message = "请确认面签仪器是否放置身份证或者人证是否一致";
                            m_lastError.DetailMsg = "请确认面签仪器是否放置身份证或者人证是否一致";
                            m_lastError.Type = DalteTia.LogModule.消息类型.警告;
                            return false;
                        }
                        if (code == "200")
                        {
                            var sfzObject = JsonConvert.DeserializeObject(data) as JObject;

                            // The photo is written before sfxx is assigned. If the path check, the
                            // Base64 decode or the save throws, sfxx keeps its incoming value and
                            // the catch returns false.
                            string savepath = GetPhotoPath(sfzObject["id_card"] ?? "");
                            // A missing idCardImg decodes from an empty string to zero bytes,
                            // giving an empty photo file.
                            MyIO.SaveFile(savepath, Convert.FromBase64String((sfzObject["idCardImg"] ?? "").ToString()));

                            // The date fields userlifeBegin and userlifeEnd are copied as the text
                            // the device returns, without parsing.
                            sfxx = new SFZXX
                            {
                                mc = (sfzObject["name"] ?? "").ToString(),
                                sfzh = (sfzObject["id_card"] ?? "").ToString(),
                                xb = (sfzObject["sex"] ?? "").ToString(),
                                mz = (sfzObject["nation"] ?? "").ToString(),
                                fzjg = (sfzObject["grantDept"] ?? "").ToString(),
                                dz = (sfzObject["address"] ?? "").ToString(),
                                qsrq = (sfzObject["userlifeBegin"] ?? "").ToString(),
                                zzrq = (sfzObject["userlifeEnd"] ?? "").ToString(),
                                photopath = savepath,
                            };
                            return true;
                        }
                    }
                    return false;
                }
                else
                {
                    // Same field mapping as inside the polling loop; a change to the JSON keys or
                    // the SFZXX fields must be made in both places.
                    var sfzObject = JsonConvert.DeserializeObject(data) as JObject;

                    string savepath = GetPhotoPath(sfzObject["id_card"] ?? "");
                    MyIO.SaveFile(savepath, Convert.FromBase64String((sfzObject["idCardImg"] ?? "").ToString()));


                    sfxx = new SFZXX
                    {
                        mc = (sfzObject["name"] ?? "").ToString(),
                        sfzh = (sfzObject["id_card"] ?? "").ToString(),
                        xb = (sfzObject["sex"] ?? "").ToString(),
                        mz = (sfzObject["nation"] ?? "").ToString(),
                        fzjg = (sfzObject["grantDept"] ?? "").ToString(),
                        dz = (sfzObject["address"] ?? "").ToString(),
                        qsrq = (sfzObject["userlifeBegin"] ?? "").ToString(),
                        zzrq = (sfzObject["userlifeEnd"] ?? "").ToString(),
                        photopath = savepath,
                    };
                    return true;
                }
                #endregion
            }
            catch (Exception ex)
            {
                // Exceptions are reported as warnings with the full exception text in DetailMsg,
                // while the request failures above are reported as errors.
                m_lastError.Message = ex.Message;
                m_lastError.DetailMsg = ex.ToString();
                m_lastError.Type = DalteTia.LogModule.消息类型.警告;
                return false;
            }
        }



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
