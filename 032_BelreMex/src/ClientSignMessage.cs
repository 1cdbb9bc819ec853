/*
 * Carries the settings for one signing job: the input document as raw bytes or file paths, a
 * certificate serial, seal size, the keywords or rule numbers that locate the seal, and pixel
 * offsets that shift it. Every method reads or assigns exactly one field, with no checks and no
 * required call order, so values arrive exactly as the caller set them. Fields without an
 * initializer start as null, 0 or 0f. ReqMessage holds a list of these objects, one per document.
 */
using System.Collections.Generic;

namespace BelreMex
{
    public class ClientSignMessage
    {
        public string certSN;
        public ENTITYType entityType;
        /// <summary>
        /// fileBty, imageBty, pdfBty and wordBty are separate slots. Nothing here requires that
        /// only one is filled, or that fileSize matches any of their lengths.
        /// </summary>
        public byte[] fileBty;
        public int fileSize;
        public string fileType;
        public string fileUniqueId;
        public byte[] imageBty;
        public string keyword;
        /// <summary>
        /// keywordBeanList stays null until setKeywordBeanList is called, so callers must check for
        /// null before iterating it.
        /// </summary>
        public List<KeywordBean> keywordBeanList;
        public int num;
        public byte[] pdfBty;
        public RectangleBean rectangleBean;
        public string ruleNum;
        /// <summary>
        /// ruleNumList and the single ruleNum are stored independently, and neither one is derived
        /// from the other.
        /// </summary>
        public List<string> ruleNumList;
        /// <summary>
        /// sealHeight and sealWidth are floats that default to 0 when never set.
        /// </summary>
        public float sealHeight;
        public float sealWidth;
        public const long serialVersionUID = 2083681711218342137L;
        public List<SignRuleBean> signRuleBeanList;
        public byte[] wordBty;
        /// <summary>
        /// docFilePath and docOutFilePath start as empty strings, not null, unlike certSN, keyword
        /// and the other uninitialised string fields.
        /// </summary>
        public string docFilePath = "";
        public string docOutFilePath = "";
        /// <summary>
        /// The code is kept as text, so any string is accepted, including "9" or "". The default
        /// "3" picks the fourth entry in the list above.
        /// </summary>
        public string moveType = "3"; //(0,坐上，1,左中，2,坐下,3,中上,4,中中，5,中下，6,右上，7,右中，8,右下)
        /// <summary>
        /// ruleType and searchOrder both default to the text "1", not a number.
        /// </summary>
        public string ruleType = "1";
        public string searchOrder = "1";
        /// <summary>
        /// moveSize and heightMoveSize both default to 0, which means no offset.
        /// </summary>
        public int moveSize = 0;//往左，往右移动的象素
        public int heightMoveSize = 0;//往上，往下移动的象素
        /// <summary>
        /// Defaults to false until setIsUserStorage(true) is called.
        /// </summary>
        public bool isUserStorage = false;

        public string getCertSN()
        {
            return this.certSN;
        }

        public string getDocFilePath()
        {
            return this.docFilePath;
        }

        public string getDocOutFilePath()
        {
            return this.docOutFilePath;
        }

        public ENTITYType getEntityType()
        {
            return this.entityType;
        }

        /// <summary>
        /// Byte-array and list getters return the stored reference itself, so changes made through
        /// the result also change this message.
        /// </summary>
        public byte[] getFileBty()
        {
            return this.fileBty;
        }

        public int getFileSize()
        {
            return this.fileSize;
        }

        public string getFileType()
        {
            return this.fileType;
        }

        public string getFileUniqueId()
        {
            return this.fileUniqueId;
        }

        public int getHeightMoveSize()
        {
            return this.heightMoveSize;
        }

        public byte[] getImageBty()
        {
            return this.imageBty;
        }

        public bool getIsUserStorage()
        {
            return this.isUserStorage;
        }

        public string getKeyword()
        {
            return this.keyword;
        }

        public List<KeywordBean> getKeywordBeanList()
        {
            return this.keywordBeanList;
        }

        public int getMoveSize()
        {
            return this.moveSize;
        }

        public string getMoveType()
        {
            return this.moveType;
        }

        public int getNum()
        {
            return this.num;
        }

        public byte[] getPdfBty()
        {
            return this.pdfBty;
        }

        public RectangleBean getRectangleBean()
        {
            return this.rectangleBean;
        }

        public string getRuleNum()
        {
            return this.ruleNum;
        }

        public List<string> getRuleNumList()
        {
            return this.ruleNumList;
        }

        public string getRuleType()
        {
            return this.ruleType;
        }

        public float getSealHeight()
        {
            return this.sealHeight;
        }

        public float getSealWidth()
        {
            return this.sealWidth;
        }

        public string getSearchOrder()
        {
            return this.searchOrder;
        }

        public List<SignRuleBean> getSignRuleBeanList()
        {
            return this.signRuleBeanList;
        }

        public byte[] getWordBty()
        {
            return this.wordBty;
        }

        /// <summary>
        /// Setters store what they are given without validation. Arrays and lists are kept by
        /// reference, so later edits by the caller show through the getters.
        /// </summary>
        public void setCertSN(string certSN)
        {
            this.certSN = certSN;
        }

        public void setDocFilePath(string docFilePath)
        {
            this.docFilePath = docFilePath;
        }

        public void setDocOutFilePath(string docOutFilePath)
        {
            this.docOutFilePath = docOutFilePath;
        }

        public void setEntityType(ENTITYType entityType)
        {
            this.entityType = entityType;
        }

        public void setFileBty(byte[] fileBty)
        {
            this.fileBty = fileBty;
        }

        public void setFileSize(int fileSize)
        {
            this.fileSize = fileSize;
        }

        public void setFileType(string fileType)
        {
            this.fileType = fileType;
        }

        public void setFileUniqueId(string fileUniqueId)
        {
            this.fileUniqueId = fileUniqueId;
        }

        public void setHeightMoveSize(int heightMoveSize)
        {
            this.heightMoveSize = heightMoveSize;
        }

        public void setImageBty(byte[] imageBty)
        {
            this.imageBty = imageBty;
        }

        public void setIsUserStorage(bool isUserStorage)
        {
            this.isUserStorage = isUserStorage;
        }

        public void setKeyword(string keyword)
        {
            this.keyword = keyword;
        }

        public void setKeywordBeanList(List<KeywordBean> keywordBeanList)
        {
            this.keywordBeanList = keywordBeanList;
        }

        public void setMoveSize(int moveSize)
        {
            this.moveSize = moveSize;
        }

        public void setMoveType(string moveType)
        {
            this.moveType = moveType;
        }

        public void setNum(int num)
        {
            this.num = num;
        }

        public void setPdfBty(byte[] pdfBty)
        {
            this.pdfBty = pdfBty;
        }

        public void setRectangleBean(RectangleBean rectangleBean)
        {
            this.rectangleBean = rectangleBean;
        }

        public void setRuleNum(string ruleNum)
        {
            this.ruleNum = ruleNum;
        }

        public void setRuleNumList(List<string> ruleNumList)
        {
            this.ruleNumList = ruleNumList;
        }

        public void setRuleType(string ruleType)
        {
            this.ruleType = ruleType;
        }

        public void setSealHeight(float sealHeight)
        {
            this.sealHeight = sealHeight;
        }

        public void setSealWidth(float sealWidth)
        {
            this.sealWidth = sealWidth;
        }

        public void setSearchOrder(string searchOrder)
        {
            this.searchOrder = searchOrder;
        }

        public void setSignRuleBeanList(List<SignRuleBean> signRuleBeanList)
        {
            this.signRuleBeanList = signRuleBeanList;
        }

        public void setWordBty(byte[] wordBty)
        {
            this.wordBty = wordBty;
        }
    }
}
