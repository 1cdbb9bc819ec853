/*
 * Groups one rule number with up to four optional sub-settings (extension, field, keyword and
 * rectangle beans), each a public field with a get and set pair.
 */
namespace BelreMex
{
    public class SignRuleBean
    {
        /// <summary>
        /// All four bean references start as null and nothing requires any of them to be set, so a
        /// reader must check each for null before use.
        /// </summary>
        public ExtentionBean extentionBean;

        public FieldBean fieldBean;

        public KeywordBean keywordBean;

        public RectangleBean rectangleBean;

        public string ruleNum;

        /// <summary>
        /// Same value as the constant in KeywordBean.
        /// </summary>
        public const long serialVersionUID = -7778783392598595449L;

        public ExtentionBean getExtentionBean()
        {
            return extentionBean;
        }

        public FieldBean getFieldBean()
        {
            return fieldBean;
        }

        public KeywordBean getKeywordBean()
        {
            return keywordBean;
        }

        public RectangleBean getRectangleBean()
        {
            return rectangleBean;
        }

        public string getRuleNum()
        {
            return ruleNum;
        }

        public void setExtentionBean(ExtentionBean extentionBean)
        {
            this.extentionBean = extentionBean;
        }

        public void setFieldBean(FieldBean fieldBean)
        {
            this.fieldBean = fieldBean;
        }

        public void setKeywordBean(KeywordBean keywordBean)
        {
            this.keywordBean = keywordBean;
        }

        public void setRectangleBean(RectangleBean rectangleBean)
        {
            this.rectangleBean = rectangleBean;
        }

        public void setRuleNum(string ruleNum)
        {
            this.ruleNum = ruleNum;
        }

    }
}
