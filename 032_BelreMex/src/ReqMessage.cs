/*
 * Assembles a signing request: business info, a list of per-document ClientSignMessage jobs, seal
 * size and image, certificate, policy, template and watermark names, and extra
 * handwriting-signature data. Every member reads or assigns one field, except the bool overload of
 * setTemplateNum, which turns a flag into text. Fields start null or 0, so a request holds only
 * what the caller sets.
 */
using BelreMex.anysign;
using System.Collections.Generic;

namespace BelreMex
{
    public class ReqMessage
    {
        public AnyWriteChallengeCodeReqMessage anyWriteChallengeCodeReqMessage;
        public BusinessInfo businessInfo;
        /// <summary>
        /// Each ClientSignMessage keeps its own ruleNum, ruleNumList, sealHeight and sealWidth. The
        /// request-level fields with the same names are stored separately and are not reconciled in
        /// this class.
        /// </summary>
        public List<ClientSignMessage> clientSignMessages;
        public string contents;
        public ExtentionBean extentionBean;
        public List<ExternalAnyWriteInfo> externalAnyWriteInfoList;
        /// <summary>
        /// Holds raw byte arrays, and both the list and its arrays are kept by reference.
        /// </summary>
        public List<byte[]> messageList;
        public string orgCode;
        public string ruleNum;
        public List<string> ruleNumList;
        public float sealHeight;
        /// <summary>
        /// sealImg is text and is stored as given, with no decoding.
        /// </summary>
        public string sealImg;
        public float sealWidth;
        public const long serialVersionUID = -5384854908550856921L;
        public string serverSealNum;
        public string signCert;
        public string signPolicyNum;
        public SignSealImageBean signSealImageBean;
        public string signType;
        /// <summary>
        /// Written by both setTemplateNum overloads, so it holds either arbitrary text or "1"/"0".
        /// </summary>
        public string templateNum;
        /// <summary>
        /// type and signType are two independent strings.
        /// </summary>
        public string type;
        public string waterMarkTemplate;

        public AnyWriteChallengeCodeReqMessage getAnyWriteChallengeCodeReqMessage()
        {
            return this.anyWriteChallengeCodeReqMessage;
        }

        public BusinessInfo getBusinessInfo()
        {
            return this.businessInfo;
        }

        public List<ClientSignMessage> getClientSignMessages()
        {
            return this.clientSignMessages;
        }

        public string getContents()
        {
            return this.contents;
        }

        public ExtentionBean getExtentionBean()
        {
            return this.extentionBean;
        }

        public List<ExternalAnyWriteInfo> getExternalAnyWriteInfoList()
        {
            return this.externalAnyWriteInfoList;
        }

        public List<byte[]> getMessageList()
        {
            return this.messageList;
        }

        public string getOrgCode()
        {
            return this.orgCode;
        }

        public string getRuleNum()
        {
            return this.ruleNum;
        }

        public List<string> getRuleNumList()
        {
            return this.ruleNumList;
        }

        public float getSealHeight()
        {
            return this.sealHeight;
        }

        public string getSealImg()
        {
            return this.sealImg;
        }

        public float getSealWidth()
        {
            return this.sealWidth;
        }

        public string getServerSealNum()
        {
            return this.serverSealNum;
        }

        public string getSignCert()
        {
            return this.signCert;
        }

        public string getSignPolicyNum()
        {
            return this.signPolicyNum;
        }

        public SignSealImageBean getSignSealImageBean()
        {
            return this.signSealImageBean;
        }

        public string getSignType()
        {
            return this.signType;
        }

        public string getTemplateNum()
        {
            return this.templateNum;
        }

        public string getType()
        {
            return this.type;
        }

        public string getWaterMarkTemplate()
        {
            return this.waterMarkTemplate;
        }
        /// <summary>
        /// Setters assign without copying or validation, so passing null clears the field.
        /// </summary>
        public void setAnyWriteChallengeCodeReqMessage(AnyWriteChallengeCodeReqMessage anyWriteChallengeCodeReqMessage)
        {
            this.anyWriteChallengeCodeReqMessage = anyWriteChallengeCodeReqMessage;
        }

        public void setBusinessInfo(BusinessInfo businessInfo)
        {
            this.businessInfo = businessInfo;
        }

        public void setClientSignMessages(List<ClientSignMessage> clientSignMessages)
        {
            this.clientSignMessages = clientSignMessages;
        }

        public void setContents(string contents)
        {
            this.contents = contents;
        }

        public void setExtentionBean(ExtentionBean extentionBean)
        {
            this.extentionBean = extentionBean;
        }

        public void setExternalAnyWriteInfoList(List<ExternalAnyWriteInfo> externalAnyWriteInfoList)
        {
            this.externalAnyWriteInfoList = externalAnyWriteInfoList;
        }

        public void setMessageList(List<byte[]> messageList)
        {
            this.messageList = messageList;
        }

        public void setOrgCode(string orgCode)
        {
            this.orgCode = orgCode;
        }

        public void setRuleNum(string ruleNum)
        {
            this.ruleNum = ruleNum;
        }

        public void setRuleNumList(List<string> ruleNumList)
        {
            this.ruleNumList = ruleNumList;
        }

        public void setSealHeight(float sealHeight)
        {
            this.sealHeight = sealHeight;
        }

        public void setSealImg(string sealImg)
        {
            this.sealImg = sealImg;
        }

        public void setSealWidth(float sealWidth)
        {
            this.sealWidth = sealWidth;
        }

        public void setServerSealNum(string serverSealNum)
        {
            this.serverSealNum = serverSealNum;
        }

        public void setSignCert(string signCert)
        {
            this.signCert = signCert;
        }

        public void setSignPolicyNum(string signPolicyNum)
        {
            this.signPolicyNum = signPolicyNum;
        }

        public void setSignSealImageBean(SignSealImageBean signSealImageBean)
        {
            this.signSealImageBean = signSealImageBean;
        }

        public void setSignType(string signType)
        {
            this.signType = signType;
        }

        /// <summary>
        /// This string overload stores any text, including null.
        /// </summary>
        public void setTemplateNum(string templateNum)
        {
            this.templateNum = templateNum;
        }

        /// <summary>
        /// A bool argument selects this overload. For example, setTemplateNum(true) makes
        /// getTemplateNum() return "1", and false makes it return "0".
        /// </summary>
        public void setTemplateNum(bool templateNum)
        {
            this.templateNum = templateNum ? "1" : "0";
        }

        public void setType(string type)
        {
            this.type = type;
        }

        public void setWaterMarkTemplate(string waterMarkTemplate)
        {
            this.waterMarkTemplate = waterMarkTemplate;
        }
    }
}
