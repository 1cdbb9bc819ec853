/*
 * Holds the placement and details of one seal area on a page: four float edges, a page number, a
 * seal size, an image as bytes or as a string, certificate and rule strings, and move settings.
 * Each getter and setter reads or writes one public field directly, with no checks or conversion.
 * ExtentionBean refers to one of these through its rectangleBean field.
 */
namespace BelreMex
{
    public class RectangleBean
    {
        /// <summary>
        /// The four edges are stored independently. Nothing here requires left &lt; right or bottom
        /// &lt; top, or derives sealWidth and sealHeight from the edges.
        /// </summary>
        public float bottom;

        public string certSN;
        /// <summary>
        /// Separate from sealImg, and setting one does not clear the other. setImageBty stores the
        /// caller's array reference, so later writes to that array show here.
        /// </summary>
        public byte[] imageBty;
        /// <summary>
        /// A string rather than a bool, and any text is accepted.
        /// </summary>
        public string isPrint;
        public float left;
        /// <summary>
        /// Starts at 0 and has no range check.
        /// </summary>
        public int pageNo;
        public float right;

        public string ruleNum;
        public float sealHeight;
        public string sealImg;
        public float sealWidth; //设置签章盖章区域动态印章宽

        public const long serialVersionUID = 6519675827605368967L;
        public string serverSealNum; //设置签章盖章区域动态印章ServerSealNum

        public float top;

        public string tssCertSN;
        /// <summary>
        /// The only instance fields with explicit initializers: both move sizes start at 0 and
        /// moveType starts at the string "3".
        /// </summary>
        public int heightMoveSize = 0;
        public int moveSize = 0;
        public string moveType = "3";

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
        /// Returns the stored array itself, so a caller who writes into it changes this bean.
        /// </summary>
        public byte[] getImageBty()
        {
            return imageBty;
        }

        public string getIsPrint()
        {
            return isPrint;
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

        public void setImageBty(byte[] imageBty)
        {
            this.imageBty = imageBty;
        }

        public void setIsPrint(string isPrint)
        {
            this.isPrint = isPrint;
        }

        public void setLeft(float left)
        {
            this.left = left;
        }

        public void setMoveSize(int moveSize)
        {
            this.moveSize = moveSize;
        }

        /// <summary>
        /// Accepts any string, including null, which replaces the "3" default.
        /// </summary>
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

        /// <summary>
        /// Leaves left and right untouched, so the width and the edges can disagree.
        /// </summary>
        public void setSealWidth(float sealWidth)
        {
            this.sealWidth = sealWidth;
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
