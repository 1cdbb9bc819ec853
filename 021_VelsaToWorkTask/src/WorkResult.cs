/*
 * Defines the result envelope the tasks serialize with Json.NET and the two payloads they put in
 * it. WorkResult carries either success 1 with the payload in message, or 0 with the error text in
 * lasterror. SFZXX holds ID card fields and KeyXX holds key certificate fields.
 */
namespace VelsaTo.WorkTask
{
    /// <summary>
    /// 操作反馈结果，success=1表示操作成功；
    /// </summary>
    public class WorkResult
    {
        /// <summary>
        /// 操作成功标志，success=1表示操作成功；
        /// </summary>
        public int success { get; set; }
        /// <summary>
        /// 失败原因
        /// </summary>
        public string lasterror { get; set; }
        /// <summary>
        /// 操作成功返回结果，根据具体情况而定义
        /// </summary>
        public object message { get; set; }
        /// <summary>
        /// 构造函数
        /// </summary>
        public WorkResult()
        {

        }
    }

    /// <summary>
    /// 身份证信息
    /// </summary>
    public class SFZXX
    {
        public string mc { get; set; }
        public string sfzh { get; set; }
        public string xb { get; set; }
        public string dz { get; set; }
        public string fzjg { get; set; }//发证机关
        public string qsrq { get; set; }//起始日期
        public string zzrq { get; set; }//终止日期
        public string mz { get; set; }//民族
        public string photopath { get; set; }//头像图片的文件路径
        public string photo_compare { get; set; }//对比照片
        public string photo_idcard { get; set; }//身份证照片
        public string photo_passFlag { get; set; }//比对是否成功
        /// <summary>
        /// 生日
        /// </summary>
        public string birth
        {
            // Computed on each read from sfzh, so it follows the number without being stored.
            get { return GetBirth(sfzh); }
        }

        private string GetBirth(string IDCard)
        {
            if (string.IsNullOrEmpty(IDCard))
                return "";
            // An ID number of any length other than 15 or 18 yields this single space; an empty or
            // null one yields an empty string instead.
            string strReturn = " ";
            string year, month, day;
            if (IDCard.Length == 15)
            {
                // A 15-character number has a two-digit year at characters 6-7, month at 8-9 and
                // day at 10-11; characters 6-11 reading 900307 give "90- 03- 07".
                year = IDCard.Substring(6, 2);
                month = IDCard.Substring(8, 2);
                day = IDCard.Substring(10, 2);
                strReturn = year + "- " + month + "- " + day;
            }

            if (IDCard.Length == 18)
            {
                // An 18-character number has a four-digit year at characters 6-9; characters 6-13
                // reading 19900307 give "1990- 03- 07", each separator keeping its trailing space.
                year = IDCard.Substring(6, 4);
                month = IDCard.Substring(10, 2);
                day = IDCard.Substring(12, 2);
                strReturn = year + "- " + month + "- " + day;
            }
            return strReturn;
        }
    }

    /// <summary>
    /// 加密狗信息
    /// </summary>
    public class KeyXX
    {
        public string num { get; set; }//加密狗的CA识别码
        public string keytype { get; set; } //加密狗类型
        public string application { get; set; }//加密狗内置厂商程序是否生效
        public string ca_cert { get; set; }//用于对加密狗中的证书进行解密的证书原文
        public string ca_sign { get; set; }//根据证书原文获得的签名值
    }
}
