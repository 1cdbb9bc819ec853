/*
 * Holds the settings for one keyword-based placement rule: a keyword, page number, edge
 * coordinates, seal size and image, certificate serial strings and movement values, all as public
 * fields with get and set pairs. The class does no checks or work of its own; a caller fills an
 * instance and hands it on, for example as the keywordBean of a SignRuleBean.
 */
namespace BelreMex
{
    public class KeywordBean
    {

        /// <summary>
        /// The two move sizes start at 0 and keywordNum, moveType and searchOrder start at "1", "3"
        /// and "1", so an instance whose setters are never called still carries these values.
        /// </summary>
        public int heightMoveSize = 0;

        public string keywordNum = "1";

        public int moveSize = 0;

        public string moveType = "3";

        public string searchOrder = "1";

        /// <summary>
        /// The four edge coordinates and the seal width and height are floats that default to 0;
        /// nothing here checks that left is below right, that bottom and top are ordered, or that
        /// any value is positive.
        /// </summary>
        public float bottom;
        public string certSN;
        public byte[] imageBty;

        public string isPrint;
        public string keyword;

        public float left;
        /// <summary>
        /// The same number is declared in SignRuleBean; being const, it is fixed at compile time
        /// and is also read through the static getSerialversionuid.
        /// </summary>
        public const long serialVersionUID = -7778783392598595449L;

        public int pageNo;
        public float right;
        public string ruleNum;
        public float sealHeight;
        public string sealImg;
        public float sealWidth;

        public string serverSealNum;

        public float top;

        public string tssCertSN;

        public float getBottom()
        {
            return bottom;
        }

        public string getCertSN()
        {
            return certSN;
        }

        public int getHeightMoveSize()
        {
            return heightMoveSize;
        }

        /// <summary>
        /// Returns the stored array itself, so changes made through the returned reference also
        /// change this instance's image bytes.
        /// </summary>
        public byte[] getImageBty()
        {
            return imageBty;
        }

        public string getIsPrint()
        {
            return isPrint;
        }

        public string getKeyword()
        {
            return keyword;
        }

        public string getKeywordNum()
        {
            return keywordNum;
        }

        public float getLeft()
        {
            return left;
        }

        public int getMoveSize()
        {
            return moveSize;
        }

        public string getMoveType()
        {
            return moveType;
        }

        public int getPageNo()
        {
            return pageNo;
        }

        public float getRight()
        {
            return right;
        }

        public string getRuleNum()
        {
            return ruleNum;
        }

        public float getSealHeight()
        {
            return sealHeight;
        }

        public string getSealImg()
        {
            return sealImg;
        }

        public float getSealWidth()
        {
            return sealWidth;
        }

        public string getSearchOrder()
        {
            return searchOrder;
        }

        public static long getSerialversionuid()
        {
            return serialVersionUID;
        }

        public string getServerSealNum()
        {
            return serverSealNum;
        }

        public float getTop()
        {
            return top;
        }

        public string getTssCertSN()
        {
            return tssCertSN;
        }

        /// <summary>
        /// Each setter stores its argument as given, including null or out-of-range values, and
        /// because the fields are public a caller can also bypass these methods entirely.
        /// </summary>
        public void setBottom(float bottom)
        {
            this.bottom = bottom;
        }

        public void setCertSN(string certSN)
        {
            this.certSN = certSN;
        }

        public void setHeightMoveSize(int heightMoveSize)
        {
            this.heightMoveSize = heightMoveSize;
        }

        /// <summary>
        /// Keeps a reference to the caller's array rather than a copy, so later writes by the
        /// caller show up here.
        /// </summary>
        public void setImageBty(byte[] imageBty)
        {
            this.imageBty = imageBty;
        }

        public void setIsPrint(string isPrint)
        {
            this.isPrint = isPrint;
        }

        public void setKeyword(string keyword)
        {
            this.keyword = keyword;
        }

        public void setKeywordNum(string keywordNum)
        {
            this.keywordNum = keywordNum;
        }

        public void setLeft(float left)
        {
            this.left = left;
        }

        public void setMoveSize(int moveSize)
        {
            this.moveSize = moveSize;
        }

        public void setMoveType(string moveType)
        {
            this.moveType = moveType;
        }

        public void setPageNo(int pageNo)
        {
            this.pageNo = pageNo;
        }

        public void setRight(float right)
        {
            this.right = right;
        }

        public void setRuleNum(string ruleNum)
        {
            this.ruleNum = ruleNum;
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

        public void setSearchOrder(string searchOrder)
        {
            this.searchOrder = searchOrder;
        }

        public void setServerSealNum(string serverSealNum)
        {
            this.serverSealNum = serverSealNum;
        }

        public void setTop(float top)
        {
            this.top = top;
        }

        public void setTssCertSN(string tssCertSN)
        {
            this.tssCertSN = tssCertSN;
        }

    }
}
