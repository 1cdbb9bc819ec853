/*
 * Reads an ID card through a device reached by HTTP POST at the configured XT_MQ_IP address, in
 * two phases. A form post with TYPE 0 starts the read. Posts with TYPE 1 then fetch the result,
 * repeating while STATE is "01", until STATE "00" brings the card fields. Those fields fill a new
 * SFZXX, and the card photo is written as a jpg named by card number under temp/photo. Failures
 * are recorded in m_lastError, which both LastError properties expose, while the explicit
 * IIDCardService members return true without touching the device.
 */
using DalteTia;
using static DalteTia.LogModule;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using System.Collections.Generic;
using System;
using Newtonsoft.Json.Linq;
using Newtonsoft.Json;

namespace VelsaTo.Common.IDCard
{
    public class ACCardReaderImp : IIDCardService
    {
        /// <summary>
        /// Holds the outcome of the latest failed read. Its Message, DetailMsg and Type are set at
        /// each failure point in ReadIDCardInfoExt.
        /// </summary>
        private YWMessage m_lastError;

        public string LastError
        {
            get
            {
                return m_lastError.Message;
            }
        }

        YWMessage IIDCardService.LastError
        {
            get
            {
                return m_lastError;
            }
        }

        public ACCardReaderImp()
        {
            var _setting = MySetting.Get<CommonSetting>(new CommonSetting(), "");
        }

        /// <summary>
        /// 身份证读取扩展接口
        /// </summary>
        /// <param name="sfxx">身份证对象</param>
        /// <returns></returns>
        public bool ReadIDCardInfoExt(ref SFZXX sfxx)
        {
            try
            {

                string Response = string.Empty;

                #region 编写读卡操作
                //请求对象：Request[code: operation type-0101 ReadCard；TYPE: 0-发起 1-获取,]


                if (string.IsNullOrEmpty(MySetting.Get<CommonSetting>(new CommonSetting(), "").XT_MQ_IP))
                {
                    // An empty address stops the read before any request is sent, with a
                    // configuration message as the error.
                    m_lastError.Message = "请先配置读卡设备IP";
                    m_lastError.DetailMsg = m_lastError.Message;
                    m_lastError.Type = 消息类型.错误;
                    return false;
                }


                // Both requests post the same code 0101 and differ only in TYPE. They are sent as
                // a form-urlencoded body.
                var dicHP1 = new List<KeyValuePair<string, string>> {
                     new KeyValuePair<string,string>("code","0101"),
                     new KeyValuePair<string,string>("TYPE","0") };

                var res = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>(new CommonSetting(), "").XT_MQ_IP, ref Response, dicHP1, "", "application/x-www-form-urlencoded", "POST");
                // On a failed request, Response carries the text that is logged and shown as the
                // error.
                if (!res)
                {
                    MyLog.Log("安成设备发起读卡失败:" + Response);
                    m_lastError.Message = Response;
                    m_lastError.DetailMsg = m_lastError.Message;
                    m_lastError.Type = 消息类型.错误;
                    return false;
                }
                // If the body is not a JSON object, jObj is null and the indexer below throws,
                // which ends in the catch block.
                var jObj = JsonConvert.DeserializeObject(Response) as JObject;
                var msg = (jObj["MSG"] ?? "").ToString();
                var msg2 = (jObj["STATE"] ?? "").ToString();
                // Only STATE "00" lets the fetch phase run. Any other start state falls through to
                // the final return false, and m_lastError is left as it was.
                if (msg2 == "00")
                {

                    Response = string.Empty;
                    var dicHP2 = new List<KeyValuePair<string, string>> {
                     new KeyValuePair<string,string>("code","0101"),
                     new KeyValuePair<string,string>("TYPE","1") };

                    res = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>(new CommonSetting(), "").XT_MQ_IP, ref Response, dicHP2, "", "application/x-www-form-urlencoded", "POST");

                    if (!res)
                    {
                        MyLog.Log("安成设备获取读卡失败:" + Response);
                        m_lastError.Message = Response;
                        m_lastError.DetailMsg = m_lastError.Message;
                        m_lastError.Type = 消息类型.错误;
                        return false;
                    }
                    jObj = JsonConvert.DeserializeObject(Response) as JObject;
                    msg = (jObj["MSG"] ?? "").ToString();
                    msg2 = (jObj["STATE"] ?? "").ToString();
                    // "00" on the first fetch returns the card at once. "01" enters the polling
                    // loop below. Any other state skips both and returns false.
                    if (msg2 == "00")
                    {
                        var jObj2 = JsonConvert.DeserializeObject(Response) as JObject;
                        // The name comes from the IDC field, so IDC "X" gives
                        // "<BaseDirectory>temp/photo/X.jpg". A missing IDC gives
                        // "<BaseDirectory>temp/photo/.jpg".
                        var phtopath = string.Format("{0}temp/photo/{1}.jpg", AppDomain.CurrentDomain.BaseDirectory, jObj2["IDC"] ?? "");
                        // A missing CARD_PHOTO becomes an empty string, which decodes to an empty
                        // byte array before it is saved.
                        MyIO.SaveFile(phtopath, System.Convert.FromBase64String((jObj2["CARD_PHOTO"] ?? "").ToString()));
                        // STARTANDENDDATE is split on '-': "20200101-20300101" gives qsrq
                        // "20200101" and zzrq "20300101". A value without '-' makes the [1] index
                        // throw, which lands in the catch block.
                        sfxx = new SFZXX
                        {
                            mc = (jObj2["NAME"] ?? "").ToString(),
                            sfzh = (jObj2["IDC"] ?? "").ToString(),
                            xb = (jObj2["SEX_CNAME"] ?? "").ToString(),
                            mz = (jObj2["NATION_CName"] ?? "").ToString(),
                            fzjg = (jObj2["REGORG"] ?? "").ToString(),
                            dz = (jObj2["ADDRESS"] ?? "").ToString(),
                            qsrq = (jObj["STARTANDENDDATE"] ?? "").ToString().Split('-')[0],
                            zzrq = (jObj["STARTANDENDDATE"] ?? "").ToString().Split('-')[1],
                            photopath = phtopath,
                        };
                        return true;
                    }

                    // times counts polls made inside the loop. The polls follow each other with no
                    // delay, and each one reuses dicHP2.
                    var times = 0;
                    while (msg2.Equals("01"))
                    {
                        #region 第二步骤
                        res = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>(new CommonSetting(), "").XT_MQ_IP, ref Response, dicHP2, "", "application/x-www-form-urlencoded", "POST");
                        if (!res)
                        {
                            // A failed poll returns without logging and without updating
                            // m_lastError, so LastError still shows the earlier message.
                            return false;
                        }
                        jObj = JsonConvert.DeserializeObject(Response) as JObject;
                        msg = (jObj["MSG"] ?? "").ToString();
                        msg2 = (jObj["STATE"] ?? "").ToString();
                        #endregion
                        times++;
                        // The limit is checked before the state. If the 600th poll succeeds, its
                        // data is dropped and the read reports failure with type 通知.
                        if (times == 600)
                        {
                            MyLog.Log("读卡失败:" + Response);
                            m_lastError.Message = "读卡失败.请重试";
                            m_lastError.DetailMsg = m_lastError.Message;
                            m_lastError.Type = 消息类型.通知;

                            return false;
                        }
                        if (msg2 == "00")
                        {
                            var jObj2 = JsonConvert.DeserializeObject(Response) as JObject;
                            var phtopath = string.Format("{0}temp/photo/{1}.jpg", AppDomain.CurrentDomain.BaseDirectory, jObj2["IDC"] ?? "");
                            MyIO.SaveFile(phtopath, System.Convert.FromBase64String((jObj2["CARD_PHOTO"] ?? "").ToString()));
                            sfxx = new SFZXX
                            {
                                mc = (jObj2["NAME"] ?? "").ToString(),
                                sfzh = (jObj2["IDC"] ?? "").ToString(),
                                xb = (jObj2["SEX_CNAME"] ?? "").ToString(),
                                mz = (jObj2["NATION_CName"] ?? "").ToString(),
                                fzjg = (jObj2["REGORG"] ?? "").ToString(),
                                dz = (jObj2["ADDRESS"] ?? "").ToString(),
                                qsrq = (jObj["STARTANDENDDATE"] ?? "").ToString().Split('-')[0],
                                zzrq = (jObj["STARTANDENDDATE"] ?? "").ToString().Split('-')[1],
                                photopath = phtopath
                            };

                            return true;
                        }
                    }
                }
                // Reached when the start state is not "00", or when a fetch state is neither "00"
                // nor "01". In these cases m_lastError is not written.
                return false;
                #endregion
            }
            catch (Exception ex)
            {
                // Catches parse errors, null JSON objects, invalid base64 and short date splits.
                // Each is recorded with type 通知, not 错误.
                MyLog.Log("安成设备读卡异常:" + ex.ToString());
                m_lastError.Message = ex.Message;
                m_lastError.DetailMsg = ex.ToString();
                m_lastError.Type = 消息类型.通知;
                return false;
            }
        }

        /// <summary>
        /// The interface members below do nothing and report success. ReadIDCardInfo leaves info
        /// unchanged even though it returns true.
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
