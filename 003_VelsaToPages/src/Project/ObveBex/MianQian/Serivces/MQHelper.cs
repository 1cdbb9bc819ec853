/*
 * Drives two kinds of signing-desk device. The 安成 methods post form pairs to the address in
 * CommonSetting.XT_MQ_IP and read a JSON reply in which STATE "00" means success. The 云时通 methods
 * first call MQClient.Instane.Start on port 8004 and then use typed actions. Inquiry and signature
 * each have a start call and a separate result call, and the two are linked only through the
 * device and the document number passed in; ID comparison does both steps in one call. Every bool
 * method reports through the ref string: on failure it holds a prefixed message, and on a
 * successful result it holds a JSON reply. The 云时通 methods build that reply themselves with the 安成
 * CODE, STATE and field names, so callers can parse both paths the same way.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using MQDomain;
using MQSdk;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Data;
using System.Threading.Tasks;
using System.Windows;

namespace VelsaTo.Pages.Project.ObveBex.MianQian.Serivces
{
    /// <summary>
    /// 面签辅助类
    /// </summary>
    public class MQHelper
    {



        #region 安成处理

        #region 开始询问
        /// <summary>
        /// 开始询问
        /// </summary>
        /// <returns></returns>
        public bool AC_StartWx(string peoplelx, string djbh, string people, string ywlx, string ANSWER, ref string strResresult)
        {
            // On success the start calls never write strResresult, so the caller still sees
            // whatever it passed in; only failures set a message.
            try
            {
                string strResult = string.Empty;
                List<KeyValuePair<string, string>> postData = new List<KeyValuePair<string, string>>();
                // The pair code 0501 with TYPE 0 opens an inquiry, and AC_GetWxResult sends the
                // same code with TYPE 1 to read it back; signature (0201) and ID comparison (0103)
                // use the same 0/1 split.
                postData.Add(new KeyValuePair<string, string>("code", "0501"));
                postData.Add(new KeyValuePair<string, string>("TYPE", "0"));
                // Worked example: peoplelx "A" and people "B" produce the spoken text
                // "现在对A(B)发起询问".
                postData.Add(new KeyValuePair<string, string>("SPEECH_TEXT", "现在对" + peoplelx + "(" + people + ")发起询问"));
                postData.Add(new KeyValuePair<string, string>("YWZH", djbh));
                postData.Add(new KeyValuePair<string, string>("YWLX", ywlx));
                postData.Add(new KeyValuePair<string, string>("PEOPLE_TEXT", people));
                // Here ANSWER goes out as the caller's raw string, while YST_StartWx parses the
                // same parameter as a JSON array of question texts.
                postData.Add(new KeyValuePair<string, string>("ANSWER", ANSWER));
                postData.Add(new KeyValuePair<string, string>("SITE", "示例单位"));
                postData.Add(new KeyValuePair<string, string>("TIME", "90"));
                // When the request fails, the helper's own text in strResult is passed back
                // without a prefix and is not logged, unlike the STATE failures further down.
                bool bResult = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_IP, ref strResult, postData);
                if (!bResult)
                {
                    strResresult = strResult;
                    return false;
                }
                // A reply that is not a JSON object leaves jo null, the indexer below then throws,
                // and the catch reports it as an error.
                JObject jo = JsonConvert.DeserializeObject(strResult.ToString()) as JObject;
                // A missing STATE or MSG becomes an empty string through the ?? fallback, so only
                // an explicit "00" counts as success.
                string State = (jo["STATE"] ?? "").ToString();
                string Msg = (jo["MSG"] ?? "").ToString();
                if (State == "00")
                {
                    return true;
                }
                MyLog.Log("发起问询异常(安成):" + Msg);
                strResresult = "发起问询异常(安成):" + Msg;
                return false;
            }
            catch (Exception ex)
            {
                // The log keeps the full exception with its stack trace, while the caller only
                // receives ex.Message.
                MyLog.Log("发起问询出错(安成):" + ex.ToString());
                strResresult = "发起问询出错(安成):" + ex.Message;
                return false;
            }
        }
        #endregion

        #region 获取问询结果
        /// <summary>
        /// 获取问询结果
        /// </summary>
        /// <returns></returns>
        public bool AC_GetWxResult(ref string strResresult)
        {
            try
            {
                string strResult = string.Empty;
                List<KeyValuePair<string, string>> postData = new List<KeyValuePair<string, string>>() {
                               new KeyValuePair<string,string>("code","0501"),
                               new KeyValuePair<string,string>("TYPE","1")
                           };
                // The result request carries only code and TYPE, with no document number, so it
                // names no particular inquiry.
                bool bResult = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_IP, ref strResult, postData);
                if (!bResult)
                {
                    strResresult = strResult;
                    return false;
                }
                JObject jo = JsonConvert.DeserializeObject(strResult.ToString()) as JObject;
                string State = (jo["STATE"] ?? "").ToString();
                string Msg = (jo["MSG"] ?? "").ToString();
                if (State == "00")
                {
                    // On success the caller gets the whole raw reply to parse, not just MSG.
                    strResresult = strResult;
                    return true;
                }
                MyLog.Log("获取问询结果异常-安成反馈:" + Msg);
                strResresult = "获取问询结果异常-安成反馈:" + Msg;
                return false;
            }
            catch (Exception ex)
            {
                MyLog.Log("获取问询结果出错(安成):" + ex.ToString());
                strResresult = "获取问询结果出错(安成):" + ex.Message;
                return false;
            }
        }
        #endregion

        #region 发起签章
        /// <summary>
        /// 发起签章
        /// </summary>
        /// <returns></returns>
        public bool AC_StartQz(string pdf, ref string strResresult)
        {
            try
            {
                string strResult = string.Empty;
                // Here pdf goes out unparsed, whereas YST_StartQz parses its pdf argument as a
                // JSON array of NAME/DATA objects.
                List<KeyValuePair<string, string>> postData = new List<KeyValuePair<string, string>>() {
                               new KeyValuePair<string,string>("code","0201"),
                               new KeyValuePair<string,string>("TYPE","0"),
                               new KeyValuePair<string,string>("PDF",pdf)
                           };
                bool bResult = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_IP, ref strResult, postData);
                if (!bResult)
                {
                    strResresult = strResult;
                    return false;
                }
                JObject jo = JsonConvert.DeserializeObject(strResult) as JObject;
                string State = (jo["STATE"] ?? "").ToString();
                string Code = (jo["CODE"] ?? "").ToString();
                string Msg = (jo["MSG"] ?? "").ToString();
                if (State == "00")
                {
                    return true;
                }
                MyLog.Log("发起签章异常(安成):" + Msg);
                strResresult = "发起签章异常(安成):" + Msg;
                return false;
            }
            catch (Exception ex)
            {
                MyLog.Log("发起签章出错(安成):" + ex.ToString());
                strResresult = "发起签章出错(安成):" + ex.Message;
                return false;
            }
        }
        #endregion

        #region 获取签章结果
        /// <summary>
        /// 获取签章结果
        /// </summary>
        /// <returns></returns>
        public bool AC_GetQZResult(ref string strResresult)
        {
            try
            {
                string strResult = string.Empty;
                List<KeyValuePair<string, string>> postData = new List<KeyValuePair<string, string>>() {
                               new KeyValuePair<string,string>("code","0201"),
                               new KeyValuePair<string,string>("TYPE","1")
                           };
                // 0201 with TYPE 1 fetches the signing result, and as with the inquiry result,
                // success hands back the raw reply JSON.
                bool bResult = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_IP, ref strResult, postData);
                if (!bResult)
                {
                    strResresult = strResult;
                    return false;
                }
                JObject jo = JsonConvert.DeserializeObject(strResult.ToString()) as JObject;
                string State = (jo["STATE"] ?? "").ToString();
                string Msg = (jo["MSG"] ?? "").ToString();
                if (State == "00")
                {
                    strResresult = strResult;
                    return true;
                }
                MyLog.Log("取回签章结果异常(安成):" + Msg);
                strResresult = "取回签章结果异常(安成):" + Msg;
                return false;
            }
            catch (Exception ex)
            {
                MyLog.Log("取回签章结果出错(安成):" + ex.ToString());
                strResresult = "取回签章结果出错(安成):" + ex.Message;
                return false;
            }
        }
        #endregion


        #region 人证比对
        /// <summary>
        /// 人证比对
        /// </summary>
        /// <returns></returns>
        public bool AC_StartRZDB(string sfzh, string name, ref string strResresult)
        {
            try
            {
                string strResult = string.Empty;
                // The start request carries only code and TYPE; sfzh and name are used solely to
                // check the NAME and IDC fields of the final reply.
                List<KeyValuePair<string, string>> postData = new List<KeyValuePair<string, string>>() {
                               new KeyValuePair<string,string>("code","0103"),
                               new KeyValuePair<string,string>("TYPE","0")
                           };
                bool bResult = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_IP, ref strResult, postData);
                if (!bResult)
                {
                    // Unlike the other 安成 calls, a failed request here is both logged and
                    // prefixed.
                    MyLog.Log("发起人证比对异常-安成反馈:" + strResult);
                    strResresult = "发起人证比对异常-安成反馈:" + strResult;
                    return false;
                }
                JObject jo = JsonConvert.DeserializeObject(strResult) as JObject;
                string Code = (jo["CODE"] ?? "").ToString();
                string Msg = (jo["MSG"] ?? "").ToString();
                string Stare = (jo["STATE"] ?? "").ToString();
                // STATE "00" on the start only means the comparison has begun; the outcome is then
                // read with TYPE 1.
                if (Stare == "00")
                {
                    strResult = string.Empty;
                    // The same list is reused for every poll, so it is cleared and refilled once
                    // instead of being rebuilt inside the loop.
                    postData.Clear();
                    postData.Add(new KeyValuePair<string, string>("code", "0103"));
                    postData.Add(new KeyValuePair<string, string>("TYPE", "1"));

                    bResult = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_IP, ref strResult, postData);
                    if (!bResult)
                    {
                        MyLog.Log("获取人证比对结果异常(安成):" + strResult);
                        strResresult = "获取人证比对结果异常(安成):" + strResult;
                        return false;
                    }

                    // The first result read may already be "00" or "99"; the loop then checks it
                    // without polling again.
                    jo = JsonConvert.DeserializeObject(strResult) as JObject;
                    Code = (jo["CODE"] ?? "").ToString();
                    Msg = (jo["MSG"] ?? "").ToString();
                    Stare = (jo["STATE"] ?? "").ToString();
                    int i = 0;
                    // STATE "01" means still in progress and triggers another poll, and "00" or
                    // "99" end the loop on the same pass. Any other value drops out to the final
                    // return false and leaves strResresult unchanged.
                    while (Stare.Equals("01") || Stare.Equals("00") || Stare.Equals("99"))
                    {
                        if (Stare.Equals("01"))
                        {
                            // The shown loop has no delay between polls, so the 1300 limit counts
                            // requests, not seconds.
                            bResult = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_IP, ref strResult, postData);
                            if (!bResult)
                            {
                                MyLog.Log("获取人证比对结果异常(安成):" + strResult);
                                strResresult = "获取人证比对结果异常(安成):" + strResult;
                                return false;
                            }
                            jo = JsonConvert.DeserializeObject(strResult) as JObject;
                            Code = (jo["CODE"] ?? "").ToString();
                            Msg = (jo["MSG"] ?? "").ToString();
                            Stare = (jo["STATE"] ?? "").ToString();
                        }
                        i++;
                        // The cap is checked before the state test, so if the 1300th poll is the
                        // one that returns "00", the method still returns the timeout message.
                        if (i == 1300)
                        {
                            strResresult = "请确认面签仪器是否放置身份证或者人证是否一致(安成)";
                            return false;
                        }
                        if (Stare == "00")
                        {
                            string nameStr = (jo["NAME"] ?? "").ToString();
                            string sfzhStr = (jo["IDC"] ?? "").ToString();
                            // Both values must match exactly by ordinal comparison; for example,
                            // an ID number ending in lowercase x fails against the same number
                            // with uppercase X in sfzh.
                            if (!nameStr.Equals(name) || !sfzhStr.Equals(sfzh))
                            {
                                strResresult = "当前人证比对的姓名【" + name + "】跟【" + nameStr + "】或者证件号【" + sfzh + "】跟【" + sfzhStr + "】不符,请重试(安成)";
                                return false;
                            }
                            // Success returns the raw final reply with all its card fields, and
                            // YST_StartRZDB reproduces these fields by name.
                            strResresult = strResult;
                            return true;
                        }
                        else if (Stare == "99")
                        {
                            strResresult = "人证比对反馈(安成):" + Msg;
                            return false;
                        }
                    }
                }
                else
                {
                    MyLog.Log("发起人证比对异常(安成):" + strResult);
                    strResresult = "发起人证比对异常(安成):" + strResult;
                    return false;
                }
                // Reached when a STATE other than "01", "00" or "99" arrives, leaving strResresult
                // as the caller passed it.
                return false;
            }
            catch (Exception ex)
            {
                MyLog.Log("人证比对出错(安成):" + ex.ToString());
                strResresult = "人证比对出错(安成):" + ex.Message;
                return false;
            }
        }
        #endregion

        #endregion

        #region  云时通处理

        #region 开始询问
        /// <summary>
        /// 开始询问
        /// </summary>
        /// <returns></returns>
        public bool YST_StartWx(string peoplelx, string djbh, string people, string ywlx, string ANSWER, ref string strResresult)
        {
            try
            {
                // Each 云时通 method calls Start before doing anything else; any return other than
                // the string "200" is treated as a connection failure and quoted verbatim in the
                // message.
                string strResult = MQClient.Instane.Start(MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_IP, 8004);
                if (strResult == "200")
                {
                    var mqAction = MQClient.Instane.CreateAction<MQInquiryAction>();
                    // VideoMode, IsCreatePDF and IsReadalout are fixed for every inquiry, and
                    // Category joins the two labels, so "A" and "B" give "A-B".
                    MQInquiryRequest mqNewIR = new MQInquiryRequest
                    {
                        DocNo = djbh,
                        Category = peoplelx + "-" + people,
                        DocNoType = ywlx,
                        VideoMode = 1,
                        IsCreatePDF = false,
                        IsReadalout = true
                    };
                    // ANSWER must be a JSON array; any other value leaves jaAnswer null, and the
                    // foreach then throws into the catch.
                    var jaAnswer = JsonConvert.DeserializeObject(ANSWER) as JArray;
                    foreach (var t in jaAnswer)
                    {
                        // Ids are 1-based positions, so ["Q1","Q2"] yields questions "1" and "2",
                        // each with the fixed options 是/否 and empty abort and jump fields.
                        int index = jaAnswer.IndexOf(t) + 1;
                        mqNewIR.Questions.Add(new MQQuestion { Id = index.ToString(), Content = t.ToString(), Options = new List<string> { "是", "否" }, AbortAnswer = "", JumpIndex = "" });
                    }
                    // Only the start is sent here; YST_GetWxResult collects the answers later
                    // using the same DocNo.
                    var mqNewIRrsp = mqAction.Start(mqNewIR, false);
                    if (mqNewIRrsp.Code == 200)
                    {
                        return true;
                    }
                    else
                    {
                        MyLog.Log("发起询问异常(云时通):" + mqNewIRrsp.Message);
                        strResresult = "发起询问异常(云时通):" + mqNewIRrsp.Message;
                        return false;
                    }
                }
                else
                {
                    MyLog.Log("发起询问时链接面签设备异常(云时通):" + strResult);
                    strResresult = "发起询问时链接面签设备异常(云时通):" + strResult;
                    return false;
                }
            }
            catch (Exception ex)
            {
                MyLog.Log("发起询问出错(云时通):" + ex.ToString());
                strResresult = "发起问询出错(云时通):" + ex.Message;
                return false;
            }
        }
        #endregion

        #region 获取问询结果
        /// <summary>
        /// 获取问询结果
        /// </summary>
        /// <returns></returns>
        public bool YST_GetWxResult(string djbh, ref string strResresult)
        {
            try
            {
                string strResult = MQClient.Instane.Start(MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_IP, 8004);
                if (strResult == "200")
                {
                    MQInquiryAction mqNewIA = MQClient.Instane.CreateAction<MQInquiryAction>();
                    // The inquiry is looked up by DocNo alone, so djbh must equal the value given
                    // to YST_StartWx.
                    var newIquiryResponse = mqNewIA.GetInquiryResult(new MQInquiryRequest { DocNo = djbh });
                    if (newIquiryResponse.Code == 200)
                    {
                        List<MQQuestion> questions = newIquiryResponse.Questions;
                        string videoBase64 = newIquiryResponse.VideoBase64;
                        // Rebuilds the 安成 reply shape. Two answers 是 and 否 give ANSWER ["是","否"],
                        // and no questions give [] because TrimEnd finds no comma to remove.
                        string answerStr = "[";
                        foreach (var t in questions)
                        {
                            answerStr += "\"" + t.Answer + "\",";
                        }
                        answerStr = answerStr.TrimEnd(',') + "]";
                        // The answer and video strings are placed into the JSON text as they are,
                        // without escaping.
                        strResresult = "{\"CODE\": \"0501\", \"STATE\": \"00\", \"MSG\": \"智能问询已办理完成！\",\"ANSWER\": " + answerStr + ",\"VIDEO\": \"" + videoBase64 + "\"}";
                        return true;
                    }
                    else
                    {
                        MyLog.Log("获取问询结果异常(云时通):" + newIquiryResponse.Message);
                        strResresult = "获取问询结果异常(云时通):" + newIquiryResponse.Message;
                        return false;
                    }

                }
                else
                {
                    MyLog.Log("链接面签设备异常(云时通):" + strResult);
                    strResresult = "链接面签设备异常(云时通):" + strResult;
                    return false;
                }
            }
            catch (Exception ex)
            {
                MyLog.Log("获取问询结果出错(云时通):" + ex.ToString());
                strResresult = "获取问询结果出错(云时通):" + ex.Message;
                return false;
            }
        }
        #endregion

        #region 发起签章
        /// <summary>
        /// 发起签章
        /// </summary>
        /// <returns></returns>
        public bool YST_StartQz(string djbh, string pdf, DataTable qzszDT, DataTable rylbDT, ref string strResresult)
        {
            try
            {
                string strResult = MQClient.Instane.Start(MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_IP, 8004);
                if (strResult == "200")
                {
                    var fingerAction = MQClient.Instane.CreateAction<MQFingerSignAction>();
                    // AutoClose and VideoMode are fixed, and DocNo is the key YST_GetQZResult
                    // later uses to fetch this signing.
                    MQFingerSignRequest fingerRequest = new MQFingerSignRequest
                    {
                        DocNo = djbh,
                        VideoMode = 1,
                        AutoClose = 1,
                    };
                    // pdf is a JSON array of objects with NAME and DATA; each element is re-parsed
                    // from its text into a JObject and turned into one signing document.
                    var jaPDF = JsonConvert.DeserializeObject(pdf) as JArray;
                    foreach (var t in jaPDF)
                    {
                        var jo = JsonConvert.DeserializeObject(t.ToString()) as JObject;
                        // Both DataTables are shared across documents, so every document receives
                        // the full person list from rylbDT.
                        fingerRequest.Documents.Add(GetFSDocumentOne(jo, qzszDT, rylbDT));
                    }
                    var fingerResponse = fingerAction.Start(fingerRequest, false);
                    if (fingerResponse.Code == 200)
                    {
                        return true;
                    }
                    else
                    {
                        MyLog.Log("发起签章异常(云时通):" + fingerResponse.Message);
                        strResresult = "发起签章异常(云时通):" + fingerResponse.Message;
                        return false;
                    }
                }
                else
                {
                    MyLog.Log("链接面签设备异常(云时通):" + strResult);
                    strResresult = "链接面签设备异常(云时通):" + strResult;
                    return false;
                }

            }
            catch (Exception ex)
            {
                MyLog.Log("发起签章出错(云时通):" + ex.ToString());
                strResresult = "发起签章出错(云时通):" + ex.Message;
                return false;
            }
        }

        /// <summary>
        /// Builds one finger-sign document from a NAME/DATA pair: the base name selects keyword
        /// rows in qzszDT, and every row of rylbDT becomes a signer.
        /// </summary>
        private MQFingerSignDoc GetFSDocumentOne(JObject pdfJO, DataTable qzszDT, DataTable rylbDT)
        {
            string pdfName = (pdfJO["NAME"] ?? "").ToString();
            string pdfData = (pdfJO["DATA"] ?? "").ToString();
            // The name is cut at its first dot, so "合同.v2.pdf" becomes "合同". A name with no dot
            // makes IndexOf return -1, Substring then throws, and YST_StartQz's catch handles it.
            string pdfNameStr = pdfName.Substring(0, pdfName.IndexOf('.'));
            MQFingerSignDoc mqFSDoc = new MQFingerSignDoc();
            MQDocument mqDoc = new MQDocument { Name = pdfNameStr, Base64 = pdfData };

            mqFSDoc.Document = mqDoc;

            foreach (DataRow dr in rylbDT.Rows)
            {

                // Each row must have USERNAME, IDNUMBER and USERTYPE columns; indexing a missing
                // column throws.
                mqFSDoc.Persons.Add(new MQPerson
                {
                    Name = dr["USERNAME"].ToString(),
                    IdCard = dr["IDNUMBER"].ToString(),
                    Type = dr["USERTYPE"].ToString()
                });
            }
            // Single quotes are doubled to keep the DataTable filter expression valid; for
            // example, the name a'b becomes CLMC='a''b'.
            DataRow[] dra = qzszDT.Select("CLMC='" + pdfNameStr.Replace("'", "''") + "'");
            foreach (DataRow dr in dra)
            {
                // QZSXH must parse as an int, otherwise int.Parse throws and the whole start
                // fails.
                var jgjData = new MQKeyword { Keyword = dr["QZGJZ"].ToString(), Position = int.Parse(dr["QZSXH"].ToString()) };
                // QZDX lists person types separated by '|', so "A|B" adds two types to this
                // keyword; an empty value still adds one empty type.
                var strArray = dr["QZDX"].ToString().Split('|');
                foreach (var str in strArray)
                {
                    jgjData.PersonTypes.Add(str);
                }
                mqFSDoc.Keywords.Add(jgjData);
            }

            return mqFSDoc;
        }
        #endregion

        #region 获取签章结果
        /// <summary>
        /// 获取签章结果
        /// </summary>
        /// <returns></returns>
        public bool YST_GetQZResult(string sDJBHParam, ref string strResresult)
        {
            try
            {
                string strResult = MQClient.Instane.Start(MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_IP, 8004);
                if (strResult == "200")
                {
                    var fingerAction = MQClient.Instane.CreateAction<MQFingerSignAction>();
                    // Looked up by DocNo, which must equal the djbh given to YST_StartQz.
                    var fingerResponse = fingerAction.GetFingerSignResult(new MQFingerSignRequest { DocNo = sDJBHParam });
                    if (fingerResponse.Code == 200)
                    {

                        // A close request is sent once the result is in hand and before the reply
                        // is built; its response is ignored, so a failed close does not change the
                        // returned result.
                        var closeAction = MQClient.Instane.CreateAction<MQCloseAction>();
                        var mqCloseRequest = new MQCloseRequest();
                        closeAction.Start(mqCloseRequest, false);
                        List<MQDocument> mqDocs = fingerResponse.Documents;

                        string pdfStr = "[";
                        foreach (var t in mqDocs)
                        {
                            // Each document comes back as a NAME/DATA pair with ".PDF" appended,
                            // undoing the extension cut in GetFSDocumentOne, so "合同" becomes
                            // '合同.PDF'. Single-quoted values are accepted by Json.NET's parser.
                            pdfStr += "{ 'NAME':'" + t.Name + ".PDF','DATA':'" + t.Base64 + "'},";
                        }
                        pdfStr = pdfStr.TrimEnd(',') + "]";
                        // Only the first video is kept, and with no videos the field is an empty
                        // string.
                        strResresult = "{\"CODE\": \"0201\", \"STATE\": \"00\", \"MSG\": \"获取签章完成！\",\"PDF\": " + pdfStr + ",\"MQTrace\": \"" + fingerResponse.MQTracePdfBase64 + "\",\"Videos\": \"" + (fingerResponse.Videos.Count == 0 ? "" : fingerResponse.Videos[0].Content) + "\"}";
                        return true;
                    }
                    else
                    {
                        MyLog.Log("取回签章结果异常(云时通):" + fingerResponse.Message);
                        strResresult = "取回签章结果异常(云时通):" + fingerResponse.Message;
                        return false;
                    }
                }
                else
                {
                    MyLog.Log("链接面签设备异常(云时通):" + strResult);
                    strResresult = "链接面签设备异常(云时通):" + strResult;
                    return false;
                }

            }
            catch (Exception ex)
            {
                MyLog.Log("取回签章结果出错(云时通):" + ex.ToString());
                strResresult = "取回签章结果出错(云时通):" + ex.Message;
                return false;
            }
        }
        #endregion


        #region 人证比对
        /// <summary>
        /// Wraps the asynchronous ID-card check. It does not call MQClient.Instane.Start itself, so
        /// YST_StartRZDB connects first.
        /// </summary>
        public static async Task<MQIdCardVerificationResponse> StartRZDB(string sDJBH, string sfzh, string Name)
        {
            var idcardAction = MQClient.Instane.CreateAction<MQIdCardVerificationAction>();
            // The ID number and name go to the device in the request, instead of being compared
            // against the reply here as AC_StartRZDB does.
            var idcardRequest = new MQIdCardVerificationRequest { DocNo = sDJBH, Duration = 60, IdCard = sfzh, Name = Name };
            var response = await idcardAction.StartAsync(idcardRequest);
            return response;
        }
        public bool YST_StartRZDB(string sDJBH, string sfzh, string name, ref string strResresult)
        {
            try
            {
                string strResult = MQClient.Instane.Start(MySetting.Get<CommonSetting>(new CommonSetting()).XT_MQ_IP, 8004);
                if (strResult == "200")
                {
                    // Task.Run keeps the awaited call off the calling thread's synchronization
                    // context, so blocking with GetResult does not wait on a continuation queued
                    // to that same thread.
                    var response = Task.Run(() => StartRZDB(sDJBH, sfzh, name )).GetAwaiter().GetResult();
                    if (response.Code == 200)
                    {
                        var verfication = response.Verification;
                        // Uses the field names of the 安成 0103 reply so callers can read either
                        // path; CARD_TYPE is fixed to 居民身份证, and the values are inserted
                        // unescaped.
                        strResresult = "{\"CODE\": \"0103\",\"STATE\": \"00\",\"MSG\": \"人证比对成功！\",\"NAME\": \"" + verfication.IDCard.Name + "\",\"SEX_CNAME\": \"" + verfication.IDCard.Gender + "\",\"NATION_CName\": \"" + verfication.IDCard.Nation + "\",\"BIRTH\": \"" + verfication.IDCard.Born + "\",\"ADDRESS\": \"" + verfication.IDCard.Address + "\",\"IDC\": \"" + verfication.IDCard.IdCard + "\",\"REGORG\": \"" + verfication.IDCard.Dept + "\",\"CARD_TYPE\": \"居民身份证\",\"CARD_PHOTO\": \"" + verfication.IDCard.IdCardHeadImg + "\",\"CARD_CATCH_PHOTO\": \"" + verfication.EnviromentImageBase64 + "\",\"CARD_PDF\": \"" + verfication.MergeImageBase64 + "\"}";
                        return true;
                    }
                    else
                    {
                        MyLog.Log("人证比对异常(云时通):" + response.Message);
                        strResresult = "人证比对异常(云时通):" + response.Message;
                        return false;
                    }
                }
                else
                {
                    MyLog.Log("链接面签设备异常(云时通):" + strResult);
                    strResresult = "链接面签设备异常(云时通):" + strResult;
                    return false;
                }

            }
            catch (Exception ex)
            {
                MyLog.Log("人证比对出错(云时通):" + ex.ToString());
                strResresult = "人证比对出错(云时通):" + ex.Message;
                return false;
            }
        }
        #endregion

        #endregion

    }
}
