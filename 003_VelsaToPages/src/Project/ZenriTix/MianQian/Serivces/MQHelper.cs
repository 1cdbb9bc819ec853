/*
 * Wraps two face-to-face signing back ends behind bool methods that return details through a ref
 * string. The first group calls HTTP endpoints at the host in CommonSetting.XT_MQ_IP. Each reads
 * the "code" and "message" fields of the JSON reply and treats only code "200" as success. The
 * second group drives the MQSdk client singleton, which each bool method connects on port 8004
 * before it creates an action. Start methods only report whether a step (inquiry, scan, signing,
 * identity check) was accepted, and the matching Get methods return its payload. Every bool method
 * catches exceptions and turns them into a false return with a logged message.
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

namespace VelsaTo.Pages.Project.ZenriTix.MianQian.Serivces
{
    /// <summary>
    /// The class has no fields, so calls share no state here. The only shared state is the
    /// MQClient.Instane singleton used by the second region. The strResresult ref argument is the
    /// single channel for both result payloads and error text.
    /// </summary>
    public class MQHelper
    {
        #region 睿拓信
        /// <summary>
        /// 发起问询
        /// </summary>
        /// <returns></returns>
        public bool RTX_StartWx(string paramStr, ref string strResresult)
        {
            // Posts paramStr unchanged as a JSON body. On success strResresult stays as the caller
            // passed it, since only acceptance is reported; the inquiry answers come from
            // RTX_GetWxResult.
            try
            {
                string ret = string.Empty;
                // XT_MQ_IP is used as a plain string prefix to the ApiUrl path, so the setting has
                // to contain whatever scheme and port the endpoint needs.
                bool success = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>().XT_MQ_IP + ApiUrl.XX_StartWX, ref ret, null, paramStr, "application/json", "POST");
                // When the HTTP call itself fails, the text HttpHelper placed in ret is handed
                // back without logging, unlike the non-200 branch below.
                if (!success)
                {
                    strResresult = ret;
                    return false;
                }

                // A reply that is not valid JSON throws. A reply that parses to something other
                // than an object makes job null, so the indexer throws; both cases land in the
                // catch. A missing "code" becomes an empty string, which fails the "200" test.
                JObject job = JsonConvert.DeserializeObject(ret.ToString()) as JObject;
                string retCode = (job["code"] ?? "").ToString();
                string retMsg = (job["message"] ?? "").ToString();

                if (retCode == "200")
                {
                    return true;
                }
                else
                {
                    Common.MyLog.Log("发起问询异常(睿拓信):" + retMsg);
                    strResresult = "发起问询异常(睿拓信):" + retMsg;
                    return false;
                }

            }
            catch (Exception ex)
            {
                // The log keeps the full exception text with its stack trace, while the caller
                // only receives ex.Message.
                Common.MyLog.Log("发起问询出错(睿拓信):" + ex.ToString());
                strResresult = "发起问询出错(睿拓信):" + ex.Message;
                return false;
            }
        }

        /// <summary>
        /// 发起扫描
        /// </summary>
        /// <returns></returns>
        public bool RTX_StartScan(string paramStr, ref string strResresult)
        {
            // Same flow as RTX_StartWx, but against the scan endpoint. The body is posted as is,
            // only code "200" counts as accepted, and nothing is written to strResresult on
            // success.
            try
            {
                string ret = string.Empty;
                bool success = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>().XT_MQ_IP + ApiUrl.XX_StartScan, ref ret, null, paramStr, "application/json", "POST");
                if (!success)
                {
                    strResresult = ret;
                    return false;
                }

                JObject job = JsonConvert.DeserializeObject(ret.ToString()) as JObject;
                string retCode = (job["code"] ?? "").ToString();
                string retMsg = (job["message"] ?? "").ToString();
                if (retCode == "200")
                {
                    return true;
                }
                else
                {
                    Common.MyLog.Log("发起扫描异常(睿拓信):" + retMsg);
                    strResresult = "发起扫描异常(睿拓信):" + retMsg;
                    return false;
                }
            }
            catch (Exception ex)
            {
                Common.MyLog.Log("发起扫描出错(睿拓信):" + ex.ToString());
                strResresult = "发起扫描出错(睿拓信):" + ex.Message;
                return false;
            }
        }

        /// <summary>
        /// 获取扫描结果
        /// </summary>
        /// <returns></returns>
        public bool RTX_GetScanResult(ref string strResresult)
        {
            // Sends a GET with an empty body. On code "200" the whole raw reply, not only its data
            // part, goes back in strResresult, so the caller has to parse it again.
            try
            {
                string ret = string.Empty;
                bool success = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>().XT_MQ_IP + ApiUrl.XX_GetScanResult, ref ret, null, "", "application/json", "GET");
                if (!success)
                {
                    strResresult = ret;
                    return false;
                }

                JObject job = JsonConvert.DeserializeObject(ret.ToString()) as JObject;
                string retCode = (job["code"] ?? "").ToString();
                string retMsg = (job["message"] ?? "").ToString();
                if (retCode == "200")
                {
                    strResresult = ret;
                    return true;
                }
                else
                {
                    Common.MyLog.Log("获取扫描结果异常-睿拓信反馈:" + retMsg);
                    strResresult = "获取扫描结果异常-睿拓信反馈:" + retMsg;
                    return false;
                }
            }
            catch (Exception ex)
            {
                Common.MyLog.Log("获取扫描结果出错(睿拓信):" + ex.ToString());
                strResresult = "获取扫描结果出错(睿拓信):" + ex.Message;
                return false;
            }
        }

        /// <summary>
        /// 获取问询结果
        /// </summary>
        /// <returns></returns>
        public bool RTX_GetWxResult(ref string strResresult)
        {
            // Mirrors RTX_GetScanResult for the inquiry result endpoint. Callers get the untouched
            // JSON text on success and a prefixed message otherwise.
            try
            {
                string ret = string.Empty;
                bool success = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>().XT_MQ_IP + ApiUrl.XX_GetWXResult, ref ret, null, "", "application/json", "GET");
                if (!success)
                {
                    strResresult = ret;
                    return false;
                }

                JObject job = JsonConvert.DeserializeObject(ret.ToString()) as JObject;
                string retCode = (job["code"] ?? "").ToString();
                string retMsg = (job["message"] ?? "").ToString();
                if (retCode == "200")
                {
                    strResresult = ret;
                    return true;
                }
                else
                {
                    Common.MyLog.Log("获取问询结果异常-睿拓信反馈:" + retMsg);
                    strResresult = "获取问询结果异常-睿拓信反馈:" + retMsg;
                    return false;
                }
            }
            catch (Exception ex)
            {
                Common.MyLog.Log("获取问询结果出错(睿拓信):" + ex.ToString());
                strResresult = "获取问询结果出错(睿拓信):" + ex.Message;
                return false;
            }
        }

        /// <summary>
        /// 发起签章
        /// </summary>
        /// <param name="pdf"></param>
        /// <param name="strResresult"></param>
        /// <returns></returns>
        public bool RTX_StartQz(string pdf, ref string strResresult)
        {
            // The pdf argument is sent as the POST body exactly as given, so it must already be
            // the JSON the endpoint expects. On success strResresult is not touched.
            try
            {
                string ret = string.Empty;
                bool success = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>().XT_MQ_IP + ApiUrl.XX_StarQZ, ref ret, null, pdf, "application/json", "POST");
                if (!success)
                {
                    strResresult = ret;
                    return false;
                }

                JObject job = JsonConvert.DeserializeObject(ret) as JObject;
                string retCode = (job["code"] ?? "").ToString();
                string retMsg = (job["message"] ?? "").ToString();

                if (retCode == "200")
                {
                    return true;
                }
                else
                {
                    Common.MyLog.Log("发起签章异常(睿拓信):" + retMsg);
                    strResresult = "发起签章异常(睿拓信):" + retMsg;
                    return false;
                }
            }
            catch (Exception ex)
            {
                Common.MyLog.Log("发起签章出错(睿拓信):" + ex.ToString());
                strResresult = "发起签章出错(睿拓信):" + ex.Message;
                return false;

            }
        }

        /// <summary>
        /// 获取签章结果
        /// </summary>
        /// <param name="strResresult"></param>
        /// <returns></returns>
        public bool RTX_GetQZResult(ref string strResresult)
        {
            // Unlike the other GET calls here, this one passes an empty content type. A "200"
            // reply is returned raw in strResresult.
            try
            {
                string ret = string.Empty;
                bool success = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>().XT_MQ_IP + ApiUrl.XX_GetQZResult, ref ret, null, "", "", "GET");
                if (!success)
                {
                    strResresult = ret;
                    return false;
                }

                JObject job = JsonConvert.DeserializeObject(ret.ToString()) as JObject;
                string retCode = (job["code"] ?? "").ToString();
                string retMsg = (job["message"] ?? "").ToString();
                if (retCode == "200")
                {
                    strResresult = ret;
                    return true;
                }
                else
                {
                    Common.MyLog.Log("取回签章结果异常(睿拓信):" + retMsg);
                    strResresult = "取回签章结果异常(睿拓信):" + retMsg;
                    return false;
                }
            }
            catch (Exception ex)
            {
                Common.MyLog.Log("取回签章结果出错(睿拓信):" + ex.ToString());
                strResresult = "取回签章结果出错(睿拓信):" + ex.Message;
                return false;
            }
        }

        /// <summary>
        /// 发起人证比对
        /// </summary>
        /// <param name="djbh"></param>
        /// <param name="sfzh"></param>
        /// <param name="name"></param>
        /// <param name="strResresult"></param>
        /// <returns></returns>
        public bool RTX_StartRZDB(string djbh, string sfzh, string name, ref string strResresult)
        {
            // Starts the identity check and waits for its result in the same call, so it can block
            // for a long time. All inputs go in the query string, with readCard fixed at 0. For
            // example, name N, sfzh X and djbh D append ?readCard=0&Name=N&IDCard=X&DocNo=D to the
            // start endpoint.
            try
            {
                string ret = "";
                bool success = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>().XT_MQ_IP + ApiUrl.XX_StartRZBD + "?readCard=0&Name=" + name + "&IDCard=" + sfzh + "&DocNo=" + djbh, ref ret, null, "", "", "GET");
                // A transport failure is logged here, unlike in the other methods of this region.
                if (!success)
                {
                    Common.MyLog.Log("发起人证比对异常-睿拓信反馈:" + ret);
                    strResresult = "发起人证比对异常-睿拓信反馈:" + ret;
                    return false;
                }

                JObject job = JsonConvert.DeserializeObject(ret) as JObject;
                string retCode = (job["code"] ?? "").ToString();
                string retMsg = (job["message"] ?? "").ToString();
                string data = (job["data"] ?? "").ToString();
                // Only a "200" from the start call moves on to fetching the result. Any other code
                // reports the whole raw reply rather than retMsg.
                if (retCode == "200")
                {
                    //验签改成200时取结果
                    System.Threading.Thread.Sleep(2000);
                    // ret is cleared because HttpRequestAsync writes the new reply into it by ref.
                    ret = string.Empty;
                    success = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>().XT_MQ_IP + ApiUrl.XX_GetRZBDResult, ref ret, null, "", "", "GET");
                    if (!success)
                    {
                        Common.MyLog.Log("获取人证比对结果异常(睿拓信):" + ret);
                        strResresult = "获取人证比对结果异常(睿拓信):" + ret;
                        return false;
                    }
                    job = JsonConvert.DeserializeObject(ret) as JObject;
                    retCode = (job["code"] ?? "").ToString();
                    retMsg = (job["message"] ?? "").ToString();
                    data = (job["data"] ?? "").ToString();

                    // A first fetch returning "200" finishes at once with the raw reply. Code
                    // "300" enters the polling loop below. Any other code skips the loop and
                    // reaches the unknown-error return at the end.
                    if (retCode == "200")
                    {
                        strResresult = ret;
                        return true;
                    }

                    int tempCode = 0;

                    // Re-polls with no delay while the service keeps answering "300". tempCode
                    // counts the re-polls, and the 1300th one returns false with that reply's
                    // message as strResresult. A transport failure during polling ends the call at
                    // once.
                    while (retCode.Equals("300"))
                    {
                        ret = string.Empty;
                        success = HttpHelper.HttpRequestAsync(MySetting.Get<CommonSetting>().XT_MQ_IP + ApiUrl.XX_GetRZBDResult, ref ret, null, "", "", "GET");
                        if (!success)
                        {
                            Common.MyLog.Log("获取人证比对结果异常(睿拓信):" + ret);
                            strResresult = "获取人证比对结果异常(睿拓信):" + ret;
                            return false;
                        }
                        job = JsonConvert.DeserializeObject(ret) as JObject;
                        retCode = (job["code"] ?? "").ToString();
                        retMsg = (job["message"] ?? "").ToString();
                        data = (job["data"] ?? "").ToString();
                        tempCode += 1;
                        if (tempCode == 1300)
                        {
                            strResresult = retMsg;
                            return false;
                        }
                        if (retCode == "200")
                        {
                            strResresult = ret;
                            return true;

                        }
                    }
                }
                else
                {
                    Common.MyLog.Log("发起人证比对异常(睿拓信):" + ret);
                    strResresult = "发起人证比对异常(睿拓信):" + ret;
                    return false;
                }
                // Reached when the first fetch or a later poll returns a code that is neither
                // "200" nor "300"; ret then holds that last reply.
                strResresult ="人证比对未知异常(睿拓信):"+ret;
                return false;
            }
            catch (Exception ex)
            {
                Common.MyLog.Log("人证比对出错(睿拓信):" + ex.ToString());
                strResresult = "人证比对出错(睿拓信):" + ex.Message;
                return false;

            }
        }
        #endregion

        #region 云时通
        /// <summary>
        /// 发起问讯（云时通）
        /// </summary>
        /// <returns></returns>
        public bool YST_StartWx(string paramStr, ref string strResresult)
        {
            // paramStr must be a JSON object, or the cast throws and the catch reports it. The
            // fields read from it are DocNo, PersonsType, Persons, ywlx and the Questions array.
            try
            {
                JObject paramJO = (JObject)JsonConvert.DeserializeObject(paramStr);

                // Every method in this region that talks to the device connects first, using the
                // same host as the HTTP group on port 8004. The returned string must equal "200"
                // before an action is created; any other value is reported as the connection
                // error.
                string initSuccess = MQClient.Instane.Start(MySetting.Get<CommonSetting>().XT_MQ_IP, 8004);
                if (initSuccess == "200")
                {
                    // The numbered log markers 6 to 13 trace progress through this method, so the
                    // last one written shows where a failure happened.
                    Common.MyLog.Log("发起询问(云时通)6");

                    Common.MyLog.Log("发起询问(云时通)7");
                    MQInquiryAction ins = MQClient.Instane.CreateAction<MQInquiryAction>();

                    Common.MyLog.Log("发起询问(云时通)8");
                    // Category joins the two person fields with a hyphen: PersonsType "A" and
                    // Persons "B" give "A-B", and a missing Persons gives "A-". VideoMode,
                    // IsCreatePDF and IsReadalout are fixed for every inquiry.
                    MQInquiryRequest req = new MQInquiryRequest
                    {
                        DocNo = paramJO.Value<string>("DocNo") ?? "",
                        Category = (paramJO.Value<string>("PersonsType") ?? "") + "-" + (paramJO.Value<string>("Persons") ?? ""),
                        DocNoType = paramJO.Value<string>("ywlx") ?? "",
                        VideoMode = 1,
                        IsCreatePDF = false,
                        IsReadalout = true,
                    };

                    Common.MyLog.Log("发起询问(云时通)9");
                    // If Questions is absent, questionsJA is null and the foreach throws, which
                    // the catch turns into a failure.
                    JArray questionsJA = paramJO.Value<JArray>("Questions");
                    foreach (var item in questionsJA)
                    {
                        // IndexOf gives a 1-based position that is used only in the progress log.
                        int currentIndex = questionsJA.IndexOf(item) + 1;
                        Common.MyLog.Log("发起询问(云时通)10" + currentIndex);
                        // Options is built from the token's JSON text. Brackets, spaces, carriage
                        // returns and tabs are removed first, then double quotes, and the rest is
                        // split on commas. For example, ["Yes", "No"] becomes "Yes","No", then
                        // Yes,No, and finally the two entries Yes and No.
                        req.Questions.Add(new MQQuestion
                        {
                            Id = (item["Id"] ?? "").ToString(),
                            Content = (item["Content"] ?? "").ToString(),
                            Options = new List<String>(System.Text.RegularExpressions.Regex.Replace((item["Options"] ?? "").ToString(), "[\\[\\]\\s\\r\\t]", "").Replace("\"", "").Split(',')),
                            AbortAnswer = (item["AbortAnswer"] ?? "").ToString(),
                            JumpIndex = (item["JumpIndex"] ?? "").ToString(),
                        });
                        Common.MyLog.Log("发起询问(云时通)11");
                    }

                    Common.MyLog.Log("发起询问(云时通)12");
                    // Start sends the whole request at once. Code 200 means the device accepted
                    // it; the answers are fetched later by YST_GetWxResult using the same DocNo.
                    MQInqiuryResponse rslt = ins.Start(req);

                    Common.MyLog.Log("发起询问(云时通)13");
                    if (rslt.Code == 200)
                    {
                        return true;
                    }
                    else
                    {
                        Common.MyLog.Log("发起询问异常(云时通):" + rslt.Message);
                        strResresult = "发起询问异常(云时通):" + rslt.Message;
                        return false;
                    }
                }
                else
                {
                    Common.MyLog.Log("发起询问时链接面签设备异常(云时通):" + initSuccess);
                    strResresult = "发起询问时链接面签设备异常(云时通):" + initSuccess;
                    return false;
                }
            }
            catch (Exception ex)
            {
                Common.MyLog.Log("发起询问出错(云时通):" + ex.ToString());
                strResresult = "发起问询出错(云时通):" + ex.Message;
                return false;
            }
        }

        /// <summary>
        /// 获取询问结果
        /// </summary>
        /// <returns></returns>
        public bool YST_GetWxResult(string djbh, ref string strResresult)
        {
            // Looks up answers by the document number djbh alone; the request carries no other
            // fields.
            try
            {
                string initSuccess = MQClient.Instane.Start(MySetting.Get<CommonSetting>().XT_MQ_IP, 8004);
                if (initSuccess == "200")
                {
                    // A fresh action is created on each call from the connected singleton.
                    MQInquiryAction ins = MQClient.Instane.CreateAction<MQInquiryAction>();
                    MQInquiryRequest req = new MQInquiryRequest
                    {
                        DocNo = djbh,
                    };
                    MQInqiuryResponse rslt = ins.GetInquiryResult(req);
                    if (rslt.Code == 200)
                    {
                        List<MQQuestion> questionsLI = rslt.Questions;
                        // Builds the reply JSON by hand. Each question adds an Id/Answer object
                        // plus a trailing comma, which TrimEnd removes. Two questions give [{"Id":
                        // "1","Answer": "A"},{"Id": "2","Answer": "B"}], and an empty list gives
                        // [].
                        string questionsStr = "[";
                        foreach (var q in questionsLI)
                        {
                            questionsStr += "{\"Id\": \"" + q.Id + "\",\"Answer\": \"" + q.Answer + "\"},";
                        }
                        questionsStr = questionsStr.TrimEnd(',') + "]";

                        // The result always carries code "200", the SDK message with a full-width
                        // exclamation mark appended, the Questions array, and the video as Base64
                        // under VIDEO.
                        strResresult = "{\"code\": \"200\", \"message\": \"" + rslt.Message + "！\",\"Questions\": " + questionsStr + ",\"VIDEO\": \"" + rslt.VideoBase64 + "\"}";
                        return true;
                    }
                    else
                    {
                        Common.MyLog.Log("获取问询结果异常(云时通):" + rslt.Message);
                        strResresult = "获取问询结果异常(云时通):" + rslt.Message;
                        return false;
                    }
                }
                else
                {
                    Common.MyLog.Log("链接面签设备异常(云时通):" + initSuccess);
                    strResresult = "链接面签设备异常(云时通):" + initSuccess;
                    return false;
                }

            }
            catch (Exception ex)
            {
                Common.MyLog.Log("获取问询结果出错(云时通):" + ex.ToString());
                strResresult = "获取问询结果出错(云时通):" + ex.Message;
                return false;
            }

        }

        /// <summary>
        /// 发起签章（云时通）
        /// </summary>
        /// <param name="strResresult"></param>
        /// <returns></returns>
        public bool YST_StartQz(string djbh, string pdf, DataTable qzszDT, DataTable rylbDT, ref string strResresult)
        {
            // pdf must be a JSON object whose "data" array lists the files. GetFSDocumentOne turns
            // each entry into one signing document, using the signing settings in qzszDT and the
            // persons in rylbDT. VideoMode and AutoClose are fixed at 1.
            try
            {
                string initSuccess = MQClient.Instane.Start(MySetting.Get<CommonSetting>().XT_MQ_IP, 8004);
                if (initSuccess == "200")
                {
                    MQFingerSignAction ins = MQClient.Instane.CreateAction<MQFingerSignAction>();
                    MQFingerSignRequest req = new MQFingerSignRequest
                    {
                        DocNo = djbh,
                        VideoMode = 1,
                        AutoClose = 1,
                    };

                    // A missing data array leaves pdfJA null, so the loop throws into the catch.
                    JObject pdfJO = (JObject)JsonConvert.DeserializeObject(pdf);
                    JArray pdfJA = pdfJO.Value<JArray>("data");

                    foreach (var item in pdfJA)
                    {
                        req.Documents.Add(GetFSDocumentOne((JObject)item, qzszDT, rylbDT));
                    }

                    // A 200 only means the signing session started; the signed files come from
                    // YST_GetQZResult with the same document number.
                    MQFingerSignResponse rslt = ins.Start(req);

                    if (rslt.Code == 200)
                    {
                        return true;
                    }
                    else
                    {
                        Common.MyLog.Log("发起签章异常(云时通):" + rslt.Message);
                        strResresult = "发起签章异常(云时通):" + rslt.Message;
                        return false;
                    }
                }
                else
                {
                    Common.MyLog.Log("链接面签设备异常(云时通):" + initSuccess);
                    strResresult = "链接面签设备异常(云时通):" + initSuccess;
                    return false;
                }
            }
            catch (Exception ex)
            {
                Common.MyLog.Log("发起签章出错(云时通):" + ex.ToString());
                strResresult = "发起签章出错(云时通):" + ex.Message;
                return false;
            }
        }

        /// <summary>
        /// 获取单个pdf文件精准签章参数
        /// </summary>
        /// <param name="pdfJO">pdf文件</param>
        /// <param name="qzszDT">所有签章设置</param>
        /// <param name="rylbDT">人员列表</param>
        /// <returns></returns>
        private MQFingerSignDoc GetFSDocumentOne(JObject pdfJO, DataTable qzszDT, DataTable rylbDT)
        {
            // A missing fileName or fileContent becomes an empty string. The name serves both as
            // the document name and as the key for matching settings rows.
            string FileName = (pdfJO["fileName"] ?? "").ToString();
            string pdfContent = (pdfJO["fileContent"] ?? "").ToString();

            MQFingerSignDoc msd = new MQFingerSignDoc();
            MQDocument d = new MQDocument() { Name = FileName, Base64 = pdfContent };
            msd.Document = d;
            // Every person in rylbDT is attached to every document, except rows whose USERTYPE
            // contains 债务人. USERTYPE is passed as the person type that keywords refer to.
            foreach (DataRow r in rylbDT.Rows)
            {
                if (r["USERTYPE"].ToString().Contains("债务人"))
                    continue;

                msd.Persons.Add(new MQPerson() { Name = r["USERNAME"].ToString(), IdCard = r["IDNUMBER"].ToString(), Type = r["USERTYPE"].ToString() });
            }
            // DataTable.Select uses filter syntax, so single quotes in the file name are doubled:
            // a'b.pdf yields the filter CLMC='a''b.pdf'. Only rows whose CLMC equals the file name
            // add keywords, so a file without settings rows gets none.
            DataRow[] dr = qzszDT.Select("CLMC='" + FileName.Replace("'", "''") + "'");
            foreach (DataRow r1 in dr)
            {
                // Each settings row becomes one keyword, with QZGJZ as the text to find and QZSXH
                // as the position. QZSXH goes through int.Parse, so a blank or non-numeric value
                // throws and fails the whole YST_StartQz call.
                MQKeyword k = new MQKeyword() { Keyword = r1["QZGJZ"].ToString(), Position = int.Parse(r1["QZSXH"].ToString()) };
                // QZDX lists the person types for that keyword, separated by |; for example, A|B
                // adds types A and B.
                string[] sSBArray = r1["QZDX"].ToString().Split('|');
                foreach (string s in sSBArray)
                {
                    k.PersonTypes.Add(s);

                }
                msd.Keywords.Add(k);
            }
            return msd;
        }

        /// <summary>
        /// 获取签章成件
        /// </summary>
        /// <param name="sDJBHParam"></param>
        /// <param name="strResresult"></param>
        /// <returns></returns>
        public bool YST_GetQZResult(string sDJBHParam, ref string strResresult)
        {
            // Fetches the signed results by document number only.
            try
            {
                string initSuccess = MQClient.Instane.Start(MySetting.Get<CommonSetting>().XT_MQ_IP, 8004);
                if (initSuccess == "200")
                {
                    MQFingerSignAction ins = MQClient.Instane.CreateAction<MQFingerSignAction>();
                    MQFingerSignRequest req = new MQFingerSignRequest
                    {
                        DocNo = sDJBHParam,
                    };
                    MQFingerSignResponse rslt = ins.GetFingerSignResult(req);
                    if (rslt.Code == 200)
                    {
                        //远程签章关闭界面
                        MQCloseAction ins1 = MQClient.Instane.CreateAction<MQCloseAction>();
                        // The close action runs only after a successful fetch, and its response is
                        // not checked, so the outcome of closing does not change the result.
                        MQCloseRequest req1 = new MQCloseRequest();
                        ins1.Start(req1);

                        // Each returned document adds a NAME/DATA pair holding its Base64 content.
                        // The trailing comma is trimmed, and no documents give [].
                        List<MQDocument> lsMQDocuments = rslt.Documents;
                        string lsMQDocumentsStr = "[";
                        foreach (var d in lsMQDocuments)
                        {
                            lsMQDocumentsStr += "{ 'NAME':'" + d.Name + "','DATA':'" + d.Base64 + "'}" + ",";
                        }
                        lsMQDocumentsStr = lsMQDocumentsStr.TrimEnd(',') + "]";

                        // Video takes the first entry's Content when any videos exist, and an
                        // empty string when the list is empty. MQTrace carries the trace PDF as
                        // Base64.
                        strResresult = "{\"code\": \"200\", \"message\": \"" + rslt.Message + "！\",\"PDF\": " + lsMQDocumentsStr + ",\"MQTrace\": \"" + rslt.MQTracePdfBase64 + "\",\"Video\": \"" + (rslt.Videos.Count == 0 ? "" : rslt.Videos[0].Content) + "\"}";
                        return true;
                    }
                    else
                    {
                        Common.MyLog.Log("取回签章结果异常(云时通):" + rslt.Message);
                        strResresult = "取回签章结果异常(云时通):" + rslt.Message;
                        return false;
                    }
                }
                else
                {
                    Common.MyLog.Log("链接面签设备异常(云时通):" + initSuccess);
                    strResresult = "链接面签设备异常(云时通):" + initSuccess;
                    return false;
                }
            }
            catch (Exception ex)
            {
                Common.MyLog.Log("取回签章结果出错(云时通):" + ex.ToString());
                strResresult = "取回签章结果出错(云时通):" + ex.Message;
                return false;

            }
        }

        /// <summary>
        /// 发起身份核验（云时通）
        /// </summary>
        /// <param name="sDJBH"></param>
        /// <param name="sfzh"></param>
        /// <param name="Name"></param>
        /// <returns></returns>
        public static async Task<MQIdCardVerificationResponse> StartRZDB(string sDJBH, string sfzh, string Name)
        {
            // Relies on MQClient.Instane being connected already; this method does not call Start,
            // which YST_StartRZDB does before calling it. Duration is set to 60 for every check.
            MQIdCardVerificationAction ins = MQClient.Instane.CreateAction<MQIdCardVerificationAction>();//实例化
            MQIdCardVerificationRequest req = new MQIdCardVerificationRequest()
            {
                DocNo = sDJBH, 
                Duration = 60, 
                IdCard = sfzh,
                Name = Name
            };



            // The awaited response is returned as is, without checking its code.
            MQIdCardVerificationResponse rsp = await ins.StartAsync(req);//这里开始核验

            return rsp;
        }

        /// <summary>
        /// Connects the device, then runs the async check on the thread pool and blocks until it
        /// finishes. Going through Task.Run means the await inside StartRZDB does not try to resume
        /// on the calling thread's synchronization context, which the blocking GetResult call is
        /// holding.
        /// </summary>
        public bool YST_StartRZDB(string sDJBH, string sfzh, string name, ref string strResresult)
        {
            try
            {
                string initSuccess = MQClient.Instane.Start(MySetting.Get<CommonSetting>().XT_MQ_IP, 8004);
                if (initSuccess == "200")
                {


                    MQIdCardVerificationResponse result = Task.Run<MQIdCardVerificationResponse>(() => StartRZDB(sDJBH, sfzh, name)).GetAwaiter().GetResult();

                    if (result.Code == 200)
                    {
                        MQDomain.MQVerification model = result.Verification;


                        // On code 200 the reply JSON is assembled from the verification model. It
                        // carries the card holder fields, the card head image, the environment
                        // image as faceImg and the merged image as cardpdf, with idCardThanResult
                        // always 1.
                        strResresult = "{\"code\": 200,\"message\": \"人证比对成功\",\"data\": {" +
                            "\"name\": \"" + model.IDCard.Name + "\"," +
                            "\"id_card\": \"" + model.IDCard.IdCard + "\"," +
                            "\"idCardImg\": \"" + model.IDCard.IdCardHeadImg + "\"," +
                            "\"faceImg\": \"" + model.EnviromentImageBase64 + "\"," +
                            "\"cardpdf\": \"" + model.MergeImageBase64 + "\"," +
                            "\"idCardThanResult\": 1," +
                            "\"sex\": \"" + model.IDCard.Gender + "\"," +
                            "\"nation\": \"" + model.IDCard.Nation + "\"," +

                            "\"born\": \"" + model.IDCard.Born + "\"," +
                            "\"address\": \"" + model.IDCard.Address + "\"," +
                            "\"userlifeBegin\": \"" + model.IDCard.BeginDate + "\"," +
                            "\"userlifeEnd\": \"" + model.IDCard.EndDate + "\"" +
                            "}}";

                        return true;
                    }
                    else
                    {
                        // A non-200 result and a failed connection both set strResresult and fall
                        // through to the single false return below.
                        Common.MyLog.Log("人证比对异常(云时通):" + result.Message);
                        strResresult = "人证比对异常(云时通):" + result.Message;
                    }
                }
                else
                {
                    Common.MyLog.Log("链接面签设备异常(云时通):" + initSuccess);
                    strResresult = "链接面签设备异常(云时通):" + initSuccess;
                }

                return false;

            }
            catch (Exception ex)
            {
                Common.MyLog.Log("人证比对出错(云时通):" + ex.ToString());
                strResresult = "人证比对出错(云时通):" + ex.Message;
                return false;
            }
        }

        #endregion
    }
}
