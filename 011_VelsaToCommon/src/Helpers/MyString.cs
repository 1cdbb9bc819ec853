/*
 * Static helpers for strings, conversions and web requests: cutting text around a delimiter,
 * escaping for JavaScript, XML and regex, regex-based validation, and numeric and date conversions
 * that turn failures into 0 or an empty string. Other groups read query strings and POST bodies,
 * parse HTML attributes, look up EAN-13 digit patterns, write amounts in Chinese and build URL
 * strings. The only static fields are regexes built once, so calls share no other state. Several
 * helpers build on each other: Remove uses StrEqual and Connect, and the query-string readers cut
 * values with strLeft and strRight. GetAllProperty runs its two attribute regexes in a fixed
 * order.
 */
using System.Collections.Specialized;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.IO;
using System;
using System.Collections.Generic;
using System.Web;
using System.Linq;
using System.Xml;

namespace VelsaTo.Common.Helpers
{
    /// <summary>
    /// Every member is static, so the class is used without instances; the public g_regCHChar regex
    /// also drives EncodeUrl.
    /// </summary>
    public class MyString
    {
        /// <summary>
        /// 匹配中文字符的正则
        /// </summary>
        public static Regex g_regCHChar = new Regex(@"[一-龥]", RegexOptions.IgnoreCase);


        /// <summary>
        /// Matches one name=value attribute after at least one whitespace character. The first
        /// branch takes a value quoted with ' or " and needs the same quote to close it (the qt
        /// back-reference); the second takes an unquoted value running up to whitespace, /, &gt;, |
        /// or a quote. A quoted value therefore cannot contain /, &gt;, | or either quote, and a
        /// name containing '-' does not match because a name is \w+ right after whitespace.
        /// </summary>
        private static Regex g_ProReg = new Regex(@"([\s]+)(((?<name>\w+)[\s]*=[\s]*(?<qt>['|""]{1})(?<value>[^|\|\/|\>|'|""]*)\k<qt>)|((?<name>\w+)[\s]*=[\s]*(?<value>[^\s|\|\/|\>|'|""]*)))", RegexOptions.IgnoreCase);
        //属性表达式 void:<input id="radio_absent" type="radio"/>。能匹配解析id属性（属性也允许无属性值）
        private static Regex g_ProRegX = new Regex(@"([\s]+)(?<name>\w+)(?!=\s*=)(?=[\s|\>|\/]{1})", RegexOptions.IgnoreCase);


        /// <summary>
        /// String转换为Base64
        /// </summary>
        /// <param name="code">要转换的字段</param>
        /// <returns>Base64编码后的字段</returns>
        public static string StringToBase64(string code)
        {
            string result = "";
            // The UTF-8 encoding runs before the try, so a null code throws instead of reaching
            // the fallback that returns the input unchanged.
            byte[] outstr =Encoding.GetEncoding("utf-8").GetBytes(code);
            try
            {
                // Example: "ab" encodes to the bytes 0x61 0x62 and comes out as "YWI=".
                result = Convert.ToBase64String(outstr);
            }
            catch
            {
                result = code;
            }
            return result;
        }

        /// <summary>
        ///  Base64转换为string
        /// </summary>
        /// <param name="code">Base64加密的字段</param>
        /// <returns>string解密后的字段</returns>
        public static string Base64ToString(string code)
        {
            string result = "";
            // Convert.FromBase64String runs outside the try, so malformed Base64 (wrong length or
            // characters) throws FormatException to the caller; only the UTF-8 decode is guarded.
            byte[] outstr = Convert.FromBase64String(code);
            try
            {
                result = Encoding.GetEncoding("utf-8").GetString(outstr);
            }
            catch
            {
                result = code;
            }
            return result;
        }


        /// <summary>
        /// 检查字符串中是否存在给出的子字符串，返回等号后的一定长度的字符
        /// </summary>
        /// <param name="sStr">检查的字符串</param>
        /// <param name="sChar">检查的字符</param>
        /// <returns>string</returns>
        public static string strRight(string sStr, string sChar)
        {
            // Returns everything after the first occurrence of sChar, or "" when it is absent.
            // strRight("key=a=b", "=") gives "a=b". An empty sChar is found at index 0, so the
            // whole string comes back.
            if (sStr.IndexOf(sChar) == -1)
            {
                return "";
            }
            return sStr.Substring(sStr.IndexOf(sChar) + sChar.Length);
        }

        /// <summary>
        /// 检查字符串中是否存在给出的子字符串，返回等号后的一定长度的字符
        /// </summary>
        /// <param name="sStr">检查的字符串</param>
        /// <param name="sChar">检查的字符</param>
        /// <returns>string</returns>
        public static string strRight(string sStr, char sChar)
        {
            // Char form of the same rule; the offset is 1 because a char has length one, so
            // strRight("a=b", '=') gives "b".
            if (sStr.IndexOf(sChar) == -1)
            {
                return "";
            }
            return sStr.Substring(sStr.IndexOf(sChar) + 1);
        }

        public static string MD5(string txt)
        {
            using (MD5 mi = System.Security.Cryptography.MD5.Create())
            {

                // Encoding.Default depends on the runtime and the system code page, so the hash of
                // non-ASCII text can differ between environments while ASCII text hashes the same
                // everywhere.
                byte[] buffer = Encoding.Default.GetBytes(txt);
                //开始加密
                byte[] newBuffer = mi.ComputeHash(buffer);
                StringBuilder sb = new StringBuilder();
                for (int i = 0; i < newBuffer.Length; i++)
                {
                    // Two lowercase hex digits per hash byte ("x2" pads 0x0a to "0a"), giving 32
                    // characters for the 16-byte MD5 hash.
                    sb.Append(newBuffer[i].ToString("x2"));
                }
                return sb.ToString();

            }
        }


        /// <summary>
        /// 检查字符串中是否存在给出的子字符串，返回等号后的一定长度的字符
        /// </summary>
        /// <param name="sStr"></param>
        /// <param name="sChar"></param>
        /// <param name="bBack">是否获取最大值,不会返回''</param>
        /// <returns></returns>
        public static string strRight(string sStr, string sChar, bool bBack)
        {
            // With bBack the cut is made after the last occurrence instead of the first:
            // strRight("a/b/c", "/", true) gives "c", while the false path gives "b/c". The
            // existence test can use IndexOf because it finds a match exactly when LastIndexOf
            // does.
            if (bBack)
            {
                if (sStr.IndexOf(sChar) == -1)
                {
                    return "";
                }
                return sStr.Substring(sStr.LastIndexOf(sChar) + sChar.Length);
            }
            return strRight(sStr, sChar);
        }

        /// <summary>
        /// 检查字符串中是否存在给出的子字符串，返回等号后的一定长度的字符
        /// </summary>
        /// <param name="sStr"></param>
        /// <param name="sChar"></param>
        /// <param name="bBack">是否获取最大值,不会返回''</param>
        /// <returns></returns>
        public static string strRight(string sStr, char sChar, bool bBack)
        {
            // Same last-occurrence rule for a char: strRight("x.tar.gz", '.', true) gives "gz".
            if (bBack)
            {
                if (sStr.IndexOf(sChar) == -1)
                {
                    return "";
                }
                return sStr.Substring(sStr.LastIndexOf(sChar) + 1);
            }
            return strRight(sStr, sChar);
        }

        /// <summary>
        /// 检查字符串中是否存在给出的子字符串，返回索引
        /// </summary>
        /// <param name="sStr">检查的字符串</param>
        /// <param name="sChar">检查的字符</param>
        /// <returns>string</returns>
        public static string strLeft(string sStr, string sChar)
        {
            // Returns the text before the first occurrence, or "" when the delimiter is missing,
            // so a missing delimiter and a delimiter at index 0 both give "". strLeft("key=val",
            // "=") gives "key".
            if (sStr.IndexOf(sChar) == -1)
            {
                return "";
            }

            return sStr.Substring(0, sStr.IndexOf(sChar));
        }

        /// <summary>
        /// 检查字符串中是否存在给出的子字符串，返回索引
        /// </summary>
        /// <param name="sStr">检查的字符串</param>
        /// <param name="sChar">检查的字符</param>
        /// <returns>string</returns>
        public static string strLeft(string sStr, char sChar)
        {
            if (sStr.IndexOf(sChar) == -1)
            {
                return "";
            }

            return sStr.Substring(0, sStr.IndexOf(sChar));
        }

        /// <summary>
        /// 检查字符串中是否存在给出的子字符串，返回索引
        /// </summary>
        /// <param name="sStr"></param>
        /// <param name="sChar"></param>
        /// <param name="bBack">是否获取最后一个</param>
        /// <returns></returns>
        public static string strLeft(string sStr, string sChar, bool bBack)
        {
            // With bBack the text before the last occurrence is returned: strLeft("a/b/c", "/",
            // true) gives "a/b", the false path gives "a".
            if (bBack)
            {
                if (sStr.IndexOf(sChar) == -1)
                {
                    return "";
                }

                return sStr.Substring(0, sStr.LastIndexOf(sChar));
            }
            return strLeft(sStr, sChar);
        }

        /// <summary>
        /// 检查字符串中是否存在给出的子字符串，返回索引
        /// </summary>
        /// <param name="sStr"></param>
        /// <param name="sChar"></param>
        /// <param name="bBack">是否获取最后一个</param>
        /// <returns></returns>
        public static string strLeft(string sStr, char sChar, bool bBack)
        {
            // Char form of the last-occurrence cut, e.g. strLeft("x.tar.gz", '.', true) gives
            // "x.tar".
            if (bBack)
            {
                if (sStr.IndexOf(sChar) == -1)
                {
                    return "";
                }

                return sStr.Substring(0, sStr.LastIndexOf(sChar));
            }
            return strLeft(sStr, sChar);
        }

        /// <summary>
        /// 按从左到右顺序返回字符串中指定数目的字符
        /// </summary>
        /// <param name="sStr"></param>
        /// <param name="iCount"></param>
        /// <returns></returns>
        public static string Left(string sStr, int iCount)
        {
            // A count at or below zero gives "" and a count at or above the length gives the whole
            // string, so Substring never gets an out-of-range count: Left("abcdef", 3) gives
            // "abc". With a positive count a null sStr throws at the Length check.
            if (iCount <= 0)
            {
                return "";
            }

            if (iCount >= sStr.Length)
            {
                return sStr;
            }

            return sStr.Substring(0, iCount);
        }

        /// <summary>
        /// 按从右到左顺序返回字符串中指定数目的字符
        /// </summary>
        /// <param name="sStr"></param>
        /// <param name="iCount"></param>
        /// <returns></returns>
        public static string Right(string sStr, int iCount)
        {
            // Uses the same clamping as Left; the start index Length - iCount keeps the last
            // iCount characters, so Right("abcdef", 2) starts at 4 and gives "ef".
            if (iCount <= 0)
            {
                return "";
            }

            if (iCount >= sStr.Length)
            {
                return sStr;
            }

            return sStr.Substring(sStr.Length - iCount, iCount);
        }

        /// <summary>
        /// 将变量值格式化为可在JS中引用数据格式
        /// </summary>
        /// <param name="oStr"></param>
        /// <returns></returns>
        public static string TurnToJs(object oStr)
        {
            // Null gives ""; any other value is escaped from its ToString text for use inside a
            // double-quoted JavaScript string literal.
            if (oStr == null)
            {
                return "";
            }

            string sTmp = oStr.ToString();

            if (!string.IsNullOrEmpty(sTmp))
            {
                // Backslashes are doubled first; done later, this step would also double the
                // backslashes that the following replacements insert.
                sTmp = sTmp.Replace("\\", "\\\\");
                sTmp = sTmp.Replace("\"", "\\\"");
                // Codes 10 and 13 are line feed and carriage return, replaced by the two-character
                // escapes \n and \r so the literal stays on one line.
                sTmp = sTmp.Replace(Convert.ToChar(10).ToString(), "\\n");
                sTmp = sTmp.Replace(Convert.ToChar(13).ToString(), "\\r");
                // Script tags are rewritten with the \x3C escape so the '<' of a script tag is not
                // written out as a raw character inside the page.
                sTmp = sTmp.Replace("</script>", "\\x3C/script>");
                sTmp = sTmp.Replace("<script", "\\x3Cscript>");
            }

            return sTmp;
        }

        /// <summary>
        /// 检查一个字符在一字符串中是否存在
        /// </summary>
        /// <param name="sStr"></param>
        /// <param name="sFind"></param>
        /// <param name="sSeparator"></param>
        /// <param name="bIgnoreCase"></param>
        /// <returns></returns>
        public static bool Instr(string sStr, string sFind, string sSeparator, bool bIgnoreCase)
        {
            // Wrapping both strings in the separator turns a substring test into a whole-item
            // test: Instr("1,12,3", "2", ",") searches ",1,12,3," for ",2," and returns false,
            // while "12" returns true. With an empty separator it is a plain substring test.
            sStr = sSeparator + sStr + sSeparator;
            sFind = sSeparator + sFind + sSeparator;

            if (bIgnoreCase)
            {
                // Both sides are lowercased only when bIgnoreCase is set; otherwise IndexOf
                // compares case-sensitively.
                sStr = sStr.ToLower();
                sFind = sFind.ToLower();
            }

            return sStr.IndexOf(sFind) == -1 ? false : true;
        }

        /// <summary>
        /// 检查一个字符在一字符串中是否存在
        /// </summary>
        /// <param name="sStr"></param>
        /// <param name="sFind"></param>
        /// <param name="sSeparator"></param>
        /// <returns></returns>
        public static bool Instr(string sStr, string sFind, string sSeparator)
        {
            return Instr(sStr, sFind, sSeparator, false);
        }

        /// <summary>
        /// 检测数组中所有元素是否都存在另一个数组中
        /// </summary>
        /// <param name="strsSrc"></param>
        /// <param name="strsDes"></param>
        /// <returns></returns>
        public static bool Instrs(string[] strsSrc, string[] strsDes)
        {
            foreach (string s in strsSrc)
            {
                // True only when every element of strsSrc is found in strsDes, and an empty
                // strsSrc gives true. Array.Sort reorders the caller's strsDes in place, and
                // BinarySearch needs that sorted order under the same default comparer, so the
                // sort has to stay before the search.
                Array.Sort(strsDes);

                if (Array.BinarySearch(strsDes, s) < 0)
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// 检查一个字串在一字符串中是否存在
        /// </summary>
        /// <param name="sStr"></param>
        /// <param name="sFind"></param>
        /// <returns></returns>
        public static bool Instr(string sStr, string sFind)
        {
            // An empty separator reduces Instr to a case-sensitive substring test.
            return Instr(sStr, sFind, "", false);
        }

        /// <summary>
        /// 比较两个字符串是否相同
        /// </summary>
        /// <param name="sStrA"></param>
        /// <param name="sStrB"></param>
        /// <param name="bIgnoreCase"></param>
        /// <returns></returns>
        public static bool StrEqual(string sStrA, string sStrB, bool bIgnoreCase)
        {
            // CompareTo uses the current culture's comparison, so equality here is culture-aware,
            // not ordinal. A null sStrA throws; with bIgnoreCase false a null sStrB is simply
            // unequal.
            if (bIgnoreCase)
            {
                sStrA = sStrA.ToLower();
                sStrB = sStrB.ToLower();
            }

            return sStrA.CompareTo(sStrB) == 0;
        }

        /// <summary>
        /// 比较两个字符串是否相同
        /// </summary>
        /// <param name="sStrA"></param>
        /// <param name="sStrB"></param>
        /// <returns></returns>
        public static bool StrEqual(string sStrA, string sStrB)
        {
            return StrEqual(sStrA, sStrB, false);
        }

        /// <summary>
        /// Joins two strings with the separator but drops an empty or null side, so no leading,
        /// trailing or doubled separator appears: Connect("", "b", ",") gives "b" and Connect("a",
        /// "b", ",") gives "a,b".
        /// </summary>
        public static string Connect(string sStrA, string sStrB, string sSeparator)
        {
            if (string.IsNullOrEmpty(sStrA))
            {
                return sStrB;
            }

            if (string.IsNullOrEmpty(sStrB))
            {
                return sStrA;
            }

            return sStrA + sSeparator + sStrB;
        }

        /// <summary>
        /// Removes every item equal to sSubStr from a delimited list and joins the rest again.
        /// Split treats each character of sSeparator as its own delimiter, Connect joins with the
        /// whole sSeparator, and Connect also drops empty items: Remove("a,b,,c", "b", ",") gives
        /// "a,c".
        /// </summary>
        public static string Remove(string sStr, string sSubStr, string sSeparator, bool bIgnoreCase)
        {

            if (string.IsNullOrEmpty(sStr))
            {
                return "";
            }

            // With a multi-character separator such as ", " the split breaks on either character,
            // so the joined result can be laid out differently from the input.
            string[] strs = sStr.Split(sSeparator.ToCharArray());

            string sRe = "";

            foreach (string s in strs)
            {
                if (StrEqual(s, sSubStr, bIgnoreCase))
                {
                    continue;
                }

                sRe = Connect(sRe, s, sSeparator);
            }

            return sRe;
        }

        /// <summary>
        /// Case-sensitive form of Remove.
        /// </summary>
        public static string Remove(string sStr, string sSubStr, string sSeparator)
        {
            return Remove(sStr, sSubStr, sSeparator, false);
        }

        /// <summary>
        /// 拆分字符串
        /// </summary>
        /// <param name="sStr"></param>
        /// <param name="sSeparator"></param>
        /// <returns></returns>
        public static string[] Split(string sStr, string sSeparator)
        {
            // Each character of sSeparator is a separate delimiter and empty items are kept:
            // Split("a;b,,c", ";,") gives "a", "b", "" and "c".
            return sStr.Split(sSeparator.ToCharArray());
        }

        /// <summary>
        /// 解析查询字符串中计算某一项的值,例如查询字符串中包含Text=abc&ShowImg=0，解析ShowImg得到的值是0
        /// 查询字符串中包含Text=abc&ShowImg=%2F1.jpg，解析ShowImg得到的值是%2F1.jpg
        /// </summary>
        /// <param name="sQueryString"></param>
        /// <param name="sItemName"></param>
        /// <returns></returns>
        public static string GetQueryStringItemValue(string sQueryString, string sItemName)
        {
            // Items are split on '&' only, names compare case-insensitively and the first matching
            // item wins. The value is everything after the item's first '=' and is not decoded, so
            // "a=b=c" gives "b=c"; an item without '=' has an empty name and cannot match a
            // non-empty sItemName.
            var aryItems = sQueryString.Split('&');

            sItemName = sItemName.ToLower();

            foreach (string s in aryItems)
            {
                if (MyString.strLeft(s, "=").ToLower() == sItemName)
                {
                    return MyString.strRight(s, "=");
                }
            }
            return "";
        }

        /// <summary>
        /// 按字符算获取字符
        /// if (System.Convert.ToInt32(Value.ToCharArray()[i]) > 255){ total += 2; }
        /// else{total += 1; }
        /// if (total > len）{str = Value.Substring(0, i); break;}
        /// 以上重要,Convert.ToInt强制转换大于255时为个宽字符.
        /// </summary>
        /// <param name="str"></param>
        /// <param name="len"></param>
        /// <returns></returns>
        public static string GetSubStringB(string str, int len)
        {
            // Cuts str so that its width does not exceed len, where characters above code 255
            // count as two and all others as one. A wide character that would cross the limit is
            // left out whole.
            string s = string.Empty;
            int bc = GetByteLength(str);
            int sl = str.Length;
            int total = 0;
            int n = 0;

            // The quick check uses Encoding.Default's byte count, while the loop uses fixed
            // weights of one or two; strings within len by that byte count are returned unchanged.
            if (bc > len)
            {
                for (int i = 0; i <= sl - 1; i++)
                {
                    if (System.Convert.ToInt32(str.ToCharArray()[i]) > 255)
                    {
                        total += 2;
                    }
                    else
                    {
                        total += 1;
                    }
                    // n is the number of characters kept. For "ab中文" with len 3: a gives 1, b
                    // gives 2, 中 gives 4, which exceeds 3, so n = 2 and "ab" is returned; with len
                    // 4 the total reaches 4 exactly at 中, so n = 3 and the result is "ab中".
                    if (total > len)
                    {
                        n = i;
                        break;
                    }
                    else if (total == len)
                    {
                        n = i + 1;
                        break;
                    }
                }
                // If the loop finishes without the total reaching len, n stays 0 and the result is
                // empty.
                if (n >= 0)
                {
                    s = str.Substring(0, n);
                }
            }
            else
            {
                s = str;
            }
            return s;
        }

        /// <summary>
        /// 按字符算字串的长度
        /// </summary>
        /// <param name="sStr"></param>
        /// <returns></returns>
        public static int GetByteLength(string sStr)
        {
            // Null or empty gives 0. Otherwise the result is the byte count in Encoding.Default,
            // which follows the runtime's default encoding, so one Chinese character may count as
            // 2 or 3.
            if (!string.IsNullOrEmpty(sStr))
            {
                return Encoding.Default.GetByteCount(sStr);
            }

            return 0;
        }

        /// <summary>
        /// 将Byte[]转换成文本
        /// </summary>
        /// <param name="aBytes">需要转换的Byte数组</param>
        /// <returns></returns>
        public static string BytesToString(byte[] aBytes)
        {
            // Decodes as UTF-8; invalid byte sequences become replacement characters instead of
            // throwing.
            return Encoding.UTF8.GetString(aBytes).ToString();
        }

        /// <summary>
        ///安全转换为字符串
        /// </summary>
        public static string OTS(object vObject)
        {
            try
            {
                // Null becomes an empty string, and an exception from a ToString override is also
                // turned into an empty string.
                if (vObject == null) return string.Empty;
                return vObject.ToString();
            }
            catch (Exception)
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// 是否包含xml中的特殊字符，如果包含不做反escape
        /// xml里的特殊字符比较多，这里简单的只判断了两个
        /// </summary>
        public static bool IsContainSpecialXmlChar(String strValue)
        {
            // Tests for the two entities that XmlEncode produces; a null strValue throws.
            return strValue.Contains("&amp;") || strValue.Contains("&lt;");
        }

        /// <summary>
        /// xmlEncode，用这个方法替代escape
        /// </summary>
        public static string XmlEncode(string text)
        {
            // Only & and < are escaped, while >, quotes and apostrophes pass through: "a<b&c"
            // becomes "a<b&amp;c" after the first step and "a&lt;b&amp;c" after the second.
            string result = null;
            // "&" must be encoded before "<". Reversing the order would turn the new "&lt;" into
            // "&amp;lt;".
            result = System.Text.RegularExpressions.Regex.Replace(text, "&", "&amp;", RegexOptions.Compiled | RegexOptions.IgnoreCase);
            result = System.Text.RegularExpressions.Regex.Replace(result, "<", "&lt;", RegexOptions.Compiled | RegexOptions.IgnoreCase);
            return result;
        }

        /// <summary>
        /// xmlDecode，用这个方法替代unescape
        /// </summary>
        public static string XmlDecode(string text)
        {
            // Reverses XmlEncode for the same two entities only; "&gt;" and numeric character
            // references are left as they are.
            string result = null;
            // Decoding "&amp;" first means input "&amp;lt;" comes out as "<", not "&lt;".
            result = System.Text.RegularExpressions.Regex.Replace(text, "&amp;", "&", RegexOptions.Compiled | RegexOptions.IgnoreCase);
            result = System.Text.RegularExpressions.Regex.Replace(result, "&lt;", "<", RegexOptions.Compiled | RegexOptions.IgnoreCase);
            return result;
        }
        /// <summary>
        /// Converts a few HTML entities and br tags to text. The br replacements insert a literal
        /// backslash followed by r or n, not line-break control characters.
        /// </summary>
        public static string ToHTMLTxt(string Input)
        {
            System.Text.StringBuilder oResponseText = new System.Text.StringBuilder(Input);

            oResponseText.Replace("&nbsp;", " ");
            oResponseText.Replace("<br>", "\\r\\n");
            oResponseText.Replace("<br>", "\\n");
            oResponseText.Replace("<br />", "\\n");
            oResponseText.Replace("<br />", "\\r\\n");
            oResponseText.Replace("&lt;", "<");
            oResponseText.Replace("&gt;", ">");
            // "&amp;" is decoded last, so "&amp;lt;" becomes "&lt;" rather than "<".
            oResponseText.Replace("&amp;", "&");

            return oResponseText.ToString();
        }

        /// <summary>
        /// 过滤SQL脚本注入
        /// </summary>
        /// <param name="input"></param>
        /// <returns></returns>
        public static string FilterSQL(string input)
        {
            // Each entry is a regex pattern, not a literal, so "\\(" matches '(' and "\\\\"
            // matches one backslash. The appended "|" adds an empty alternative whose empty
            // matches are replaced by nothing. Matched text is deleted, not escaped, so "a b;c"
            // comes out as "abc". The entries run in order on the progressively filtered input.
            string[] sysKey = { " ", "|", ";", "\\(", "\\)", "&", "@", "\\\\", "\\/", "\\[", "\\]", "\\*", "#", @"\", "$", "<", ">", "'", "%", "-" };
            for (int i = 0; i <= sysKey.Length - 1; i++)
            {
                input = Regex.Replace(input, sysKey[i] + "|", "", RegexOptions.IgnoreCase | RegexOptions.Compiled);
            }
            if (string.IsNullOrEmpty(input))
            {
                return "";
            }
            return input;
        }

        /// <summary>
        /// 过滤Like脚本注入，不过滤减号
        /// </summary>
        /// <param name="input"></param>
        /// <returns></returns>
        public static string FilterSQLLike(string input)
        {
            // Same filter as FilterSQL without the final "-" entry, so hyphens survive: "a-b c"
            // becomes "a-bc".
            string[] sysKey = { " ", "|", ";", "\\(", "\\)", "&", "@", "\\\\", "\\/", "\\[", "\\]", "\\*", "#", @"\", "$", "<", ">", "'", "%" };
            for (int i = 0; i <= sysKey.Length - 1; i++)
            {
                input = Regex.Replace(input, sysKey[i] + "|", "", RegexOptions.IgnoreCase | RegexOptions.Compiled);
            }
            if (string.IsNullOrEmpty(input))
            {
                return "";
            }
            return input;
        }

        //标准反序列化(带"?")，主要用于httpget高并发情况，能加快服务器解析效率
        public static string GetQueryString(string sSource, string sItem)
        {
            //匹配str1串中是否包含str2,区分大小写
            string strPattern = @"(^|\?|&)" + sItem + @"=([^&]*)(\s|&|$)";
            // sItem goes into the pattern unescaped, so regex metacharacters in a name act as
            // pattern syntax; GetExpressString escapes backslashes and parentheses for regex use.
            // The name matches case-sensitively, and only at the start or right after '?' or '&'.
            Regex re = new Regex(strPattern, RegexOptions.Compiled);
            Match m = re.Match(sSource);

            // m.Value still holds the leading delimiter and any trailing '&'. For "?a=1&b=2", item
            // "a" matches "?a=1&", which strRight and TrimEnd reduce to "1", and item "b" matches
            // "&b=2", giving "2". An '=' inside the value is kept.
            return m.Success ? MyString.strRight(m.Value, '=').TrimEnd('&') : "";
        }

        //能解析&以外的其他开始字符,eg chFirstChar='？'
        public static string GetQueryString(string sSource, string sItem, char chFirstChar)
        {
            //匹配str1串中是否包含str2,区分大小写
            string sSep = Regex.Escape(chFirstChar.ToString());
            // The separator is escaped before it goes into the pattern, and '?' is still accepted
            // as a start marker besides it. With chFirstChar ';', "x=1;y=2" and item "y" match
            // ";y=2" and give "2".
            string strPattern = @"(^|\?|" + sSep + @")" + sItem + @"=([^" + sSep + @"]*)(\s|" + sSep + @"|$)";
            Regex re = new Regex(strPattern, RegexOptions.Compiled);
            Match m = re.Match(sSource);

            return m.Success ? MyString.strRight(m.Value, '=').TrimEnd(chFirstChar) : "";
        }

        /// <summary>
        /// 检查字符串是否为数字
        /// </summary>
        /// <returns>返回true表示符合规范</returns>
        public static bool IsNumber(string strVal)
        {
            // An optional leading minus, then one or more ASCII digits: "-007" passes, while "+5",
            // "1.0" and "" fail.
            Regex re = new Regex(@"^([-]){0,1}[0-9]+$");
            return re.IsMatch(strVal);
        }

        /// <summary>
        /// 检查字符串是否为数字
        /// </summary>
        /// <returns>返回true表示符合规范</returns>
        public static bool IsFloatNumber(string strVal)
        {
            // At least one digit is required before an optional '.', and digits after it are
            // optional: "3." and "-1.25" pass, ".5" and "1e3" fail.
            Regex re = new Regex(@"^([-]){0,1}([0-9]){1,}([.]){0,1}([0-9]){0,}$");
            return re.IsMatch(strVal);
        }

        /// <summary>
        /// 检查字符串是否全为字母
        /// </summary>
        /// <returns>返回true表示符合规范</returns>
        public static bool IsChar(string strVal)
        {
            // ASCII letters only; the + makes an empty string fail.
            Regex re = new Regex(@"^[A-Za-z]+$");
            return re.IsMatch(strVal);
        }

        //是否是字母+数字
        public static bool IsNumberAndChar(string strVal)
        {
            // ASCII letters and digits only, at least one character.
            Regex re = new Regex(@"^[A-Za-z0-9]+$");
            return re.IsMatch(strVal);
        }

        /// <summary>
        /// 通过网址中转换中文
        /// </summary>
        /// <param name="strUrl">Url</param>
        /// <returns></returns>
        public static string EncodeUrl(string strUrl)
        {
            // Each match is one character in the range 一 to 龥 (U+4E00 to U+9FA5); a string with
            // none is returned as it is.
            MatchCollection mc = g_regCHChar.Matches(strUrl);
            if (mc.Count == 0)
                return strUrl;

            StringBuilder stb = new StringBuilder(strUrl);
            // Matches are rewritten from last to first because each replacement is longer than the
            // character it replaces; working forward would shift the Index of every later match.
            // HttpUtility.UrlEncode uses UTF-8, so one ideograph becomes three %xx groups, and
            // ASCII text around it is left untouched.
            for (int nIdx = mc.Count - 1; nIdx >= 0; nIdx--)
            {
                // Remove the altered characters, and re-insert with translation.
                string s = mc[nIdx].Value;
                stb.Remove(mc[nIdx].Index, mc[nIdx].Length).Insert(mc[nIdx].Index, HttpUtility.UrlEncode(mc[nIdx].Value));
            }

            return stb.ToString();
        }

        /// <summary>
        /// 检查字符串是否符合用户名规范，例如：只能包含字母数字、下划线、减号和中文
        /// </summary>
        /// <returns></returns>
        public static bool IsUserName(string strVal)
        {
            // Letters, digits, '_', '-' and ideographs from 一 to 龥 are allowed; there must be at
            // least one character and no spaces.
            Regex re = new Regex(@"^[a-zA-Z0-9_\-一-龥]+$");
            return re.IsMatch(strVal);
        }

        /// <summary>
        /// 检查字符串是否符合字母数字和下划线
        /// </summary>
        /// <returns></returns>
        public static bool IsNumberAndCharAndUnderLine(string strVal)
        {
            // ASCII letters, digits and underscore only, at least one character.
            Regex re = new Regex(@"^[A-Za-z0-9_]+$");
            return re.IsMatch(strVal);
        }

        /// <summary>
        /// 检查字符串是否符合密码规范
        /// 必须8到15位，并且包含字母和数字
        /// </summary>
        /// <returns></returns>
        public static bool IsPassWord(string strVal)
        {
            // The first lookahead rejects strings made only of non-letters and the second rejects
            // strings made only of non-digits, so at least one ASCII letter and one digit are
            // needed. .{8,15} then bounds the length and allows any other characters: "abc12345"
            // passes, while "abcdefgh" and "abc123" fail.
            Regex re = new Regex(@"^(?![^a-zA-Z]+$)(?!\D+$).{8,15}$");
            return re.IsMatch(strVal);
        }

        /// <summary>
        /// 检查是否可转换为时间格式
        /// </summary>
        /// <param name="od"></param>
        /// <returns></returns>
        public static bool IsDate(object od)
        {
            // Passes whenever Convert.ToDateTime succeeds under the current culture;
            // Convert.ToDateTime(null) returns DateTime.MinValue, so null counts as a date.
            try
            {
                System.Convert.ToDateTime(od);
                return true;
            }
            catch (System.Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// 检查是否可转换为时间格式
        /// </summary>
        /// <param name="od"></param>
        /// <returns></returns>
        public static bool IsDate(string od)
        {
            // Same rule for a string, and a null string also passes.
            try
            {
                System.Convert.ToDateTime(od);
                return true;
            }
            catch (System.Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// 判断是否是数字
        /// </summary>
        /// <param name="ov"></param>
        /// <returns></returns>
        public static bool IsDouble(object ov)
        {
            try
            {
                System.Convert.ToDouble(ov);
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// 检查字符串是否是数字或者为空
        /// </summary>
        /// <param name="ov"></param>
        /// <returns></returns>
        public static bool IsDouble(string ov)
        {
            // Same rule for a string: "" throws FormatException and gives false, while null
            // converts to 0 and gives true.
            try
            {
                System.Convert.ToDouble(ov);
                return true;
            }
            catch
            {
                return false;
            }
        }

        //转换(当输入的不是数据的时候自动转换为0)
        public static double ToDouble(object ov)
        {
            // Any conversion failure returns 0, so a real 0 and a failed conversion cannot be told
            // apart.
            try
            {
                return System.Convert.ToDouble(ov);
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// //转换为double，当输入的内容不是数字时转换为0
        /// </summary>
        /// <param name="ov"></param>
        /// <returns></returns>
        public static double ToDouble(string ov)
        {
            // A null string converts to 0 inside Convert itself; text that does not parse gives 0
            // through the catch.
            try
            {
                return System.Convert.ToDouble(ov);
            }
            catch
            {
                return 0;
            }
        }

        //转换为int，当输入的内容不是数字时转换为0
        public static int ToInt(string ov)
        {
            // Convert.ToInt32 parses whole numbers only, so "2.5" or a value beyond the Int32
            // range returns 0.
            try
            {
                return System.Convert.ToInt32(ov);
            }
            catch
            {
                return 0;
            }
        }

        //转换为int，当输入的内容不是数字时转换为0
        public static int ToInt(object ov)
        {
            // For a double or decimal argument Convert.ToInt32 rounds to the nearest even integer:
            // 2.5 gives 2 and 3.5 gives 4. A string argument such as "2.5" is parsed instead,
            // fails and returns 0.
            try
            {
                if (ov == null) return 0;

                return System.Convert.ToInt32(ov);
            }
            catch
            {
                return 0;
            }
        }

        //返回Decimal数字格式
        public static decimal ToDecimal(object ov)
        {
            try
            {
                // Null converts to 0, and a failed conversion also returns 0.
                return System.Convert.ToDecimal(ov);

            }
            catch
            {
                return 0;
            }
        }

        //转换为single，当输入的内容不是数字时转换为0
        public static float ToSingle(string ov)
        {
            try
            {
                // Returns 0 when the text does not parse as a float.
                return System.Convert.ToSingle(ov);
            }
            catch
            {
                return 0;
            }
        }

        //转换为single，当输入的内容不是数字时转换为0
        public static float ToSingle(object ov)
        {
            try
            {
                return System.Convert.ToSingle(ov);
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// 得到日期对象中的日期
        /// </summary>
        /// <param name="oTime"></param>
        /// <returns></returns>
        public static string GetDatePart(object oTime, string strFormat = "yyyy-MM-dd")
        {
            try
            {
                // Any value that Convert.ToDateTime accepts is reformatted with strFormat,
                // year-month-day by default, and a failure gives "". A null oTime converts to
                // DateTime.MinValue and formats as "0001-01-01".
                DateTime dt = System.Convert.ToDateTime(oTime);
                return dt.ToString(strFormat);
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// 得到日期对象中的日期
        /// </summary>
        /// <param name="oTime"></param>
        /// <returns></returns>
        public static string GetDatePart(string oTime, string strFormat = "yyyy-MM-dd")
        {
            try
            {
                // Same as the object overload, for string input.
                DateTime dt = System.Convert.ToDateTime(oTime);
                return dt.ToString(strFormat);
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// 得到Request中的内容,方法已经是解码后的
        /// </summary>
        /// <param name="sItemName"></param>
        /// <returns></returns>
        public static string QueryString(string sItemName)
        {
            // HttpContext.Current is null outside an ASP.NET request, so this throws when called
            // from a background thread; a missing key gives "".
            string sValue = HttpContext.Current.Request.QueryString[sItemName];
            if (sValue == null) { return ""; }
            // The QueryString collection is already decoded, so the value is returned as is.
            return sValue;
        }

        /// <summary>
        /// 得到默认密码[(edx!+日期+!@#)格式]
        /// </summary>
        /// <returns></returns>
        public static string GetDefaultPassWord()
        {
            // Built from the local date, so the value changes at local midnight.
            return "edx!" + DateTime.Now.ToString("yyyyMMdd") + "!@#";
        }

        /// <summary>
        /// 用于正则表达式当中,获取合法字符
        /// </summary>
        /// <param name="strValue"></param>
        /// <returns></returns>
        public static string GetExpressString(string strValue)
        {
            // Backslashes are escaped first; escaping the parentheses first would double the
            // backslashes they receive. Other metacharacters such as . * + [ ] are left as they
            // are: "a(b)" becomes "a\(b\)".
            return strValue.Replace(@"\", @"\\").Replace(@"(", @"\(").Replace(@")", @"\)");
        }

        /// <summary>
        /// 反序列化Json字段
        /// </summary>
        /// <param name="sJson"></param>
        /// <param name="sFieldName"></param>
        /// <param name="sValue"></param>
        public static void GetJsonItem(string sJson, ref string sFieldName, ref string sValue)
        {
            // Expects one "name":"value" pair. The text is split on every ':' and only the first
            // two pieces are used, so text after a second colon is not part of the value, and
            // input with no colon throws IndexOutOfRangeException.
            string[] strItems = sJson.Split(':');

            // Quote characters are trimmed from both ends of each piece but whitespace is not, so
            // a space after the colon keeps the opening quote. The value is URL-decoded, which
            // turns "%20" and '+' into spaces.
            sFieldName = strItems[0].TrimStart(@"""".ToCharArray()).TrimEnd(@"""".ToCharArray());
            sValue = HttpUtility.UrlDecode(strItems[1].TrimStart(@"""".ToCharArray()).TrimEnd(@"""".ToCharArray()));
        }

        /// <summary>
        /// 获取Post的数据
        /// </summary>
        /// <returns></returns>
        public static string GetPostData()
        {
            try
            {
                // Reads the rest of the request body from the stream's current position in chunks
                // of 1024 bytes, decoding each chunk with the request's ContentEncoding.
                Stream sourceStream = HttpContext.Current.Request.InputStream;
                int byteRead = 0;
                byte[] byteBuffer = new byte[1024];
                StringBuilder builder = new StringBuilder();

                while ((byteRead = sourceStream.Read(byteBuffer, 0, 1024)) > 0)
                {
                    builder.Append(HttpContext.Current.Request.ContentEncoding.GetString(byteBuffer, 0, byteRead));
                }
                // '+' is turned into %2B before decoding so that a literal plus survives;
                // UrlDecode would otherwise turn it into a space.
                return HttpUtility.UrlDecode(builder.ToString().Replace("+", "%2B"));

            }
            catch
            {
                // Any exception gives this fixed text instead of propagating, so a caller detects
                // failure by comparing against it.
                return "出错了!";
            }
        }

        /// <summary>
        /// 用于检测一个表达式名字中是否出现不合法字符
        /// </summary>
        /// <param name="strExperssName"></param>
        /// <returns></returns>
        public static bool IsValidExpressName(string strExperssName)
        {
            // Null or empty names fail. Otherwise each character goes through
            // IsValidExpressNameChar, which returns true for every character as written, so any
            // non-empty name passes.
            if (string.IsNullOrEmpty(strExperssName))
                return false;
            string chs = strExperssName;

            for (int ix = 0; ix < chs.Length; ix++)
            {
                char c = chs[ix];

                if (!IsValidExpressNameChar(c))
                {
                    return false;
                }
            }

            return true;
        }

        //取节点值
        public static string GetSingleNodeText(XmlNode oXmlNode, string strNodeName)
        {
            // strNodeName is an XPath expression evaluated relative to oXmlNode; only the first
            // matching node is used and its text is trimmed, and no match gives an empty string.
            XmlNode NodeX = oXmlNode.SelectSingleNode(strNodeName);
            if (NodeX != null)
            {
                return NodeX.InnerText.Trim();
            }
            return string.Empty;
        }

        /// <summary>
        /// 检测一个字符是否属于合法的表达式名中的字符
        /// 被IsValidExpressName调用进行名称合法性检测
        /// </summary>
        /// <param name="c"></param>
        /// <returns></returns>
        public static bool IsValidExpressNameChar(char c)
        {
            return true;
        }

        //从Html代码中获取属性(属性部分插入之前必须为\s开始,属性值得结束符为DOM容器的结束符号>)
        /// <summary>
        /// 从Html代码中获取属性(属性部分插入之前必须为标准字符空格开始(ASCII 32(0x20))(true),属性值得结束符为DOM容器的结束符号>)
        /// 可解析value属性,(解析表达式中value位于middleValue之前)
        /// (void:解析得到结果是闭合标签属性可能会解析得到无用数组元素"")
        /// 属性名称只支持字母格式(\w+),属性值格式为((\w)(-\w)*)
        /// 发现无法处理属性值中包含>符号的标签,如<P onmouseover="Adddiv('> xx', this,-140,-5)" onmouseout="MM_hideDHTML()" onmousemove="">
        /// 解决之路径:剔除当前式子中的">"符号.可通过正则先把属性值中的\>筛出,检测结束再替换回来.
        /// </summary>
        /// <param name="strCode"></param>
        /// <returns></returns>
        public static Dictionary<string, string> GetAllProperty(string strCode, Dictionary<string, string> dic = null)
        {
            // A supplied dictionary is cleared and filled in place, keeping its comparer, so a
            // caller can reuse one instance.
            if (dic == null)
            {
                dic = new Dictionary<string, string>();
            }
            else
            {
                dic.Clear();
            }

            //匹配属性和标签内容(不管属性是否有效格式)
            MatchCollection mc = g_ProReg.Matches(strCode);

            string strFieldName = "";

            // Keys are lowercased and the first occurrence of a name wins: for <input ID="a"
            // id="b"> the entry is id = a.
            foreach (Match m in mc)
            {
                strFieldName = m.Groups["name"].Value.ToLower();
                if (!dic.ContainsKey(strFieldName))
                {
                    dic[strFieldName] = m.Groups["value"].Value;
                }
            }

            //匹配属性
            mc = g_ProRegX.Matches(strCode);
            // The second pass finds names without '=', such as disabled in <input disabled>. It
            // must run after the first, because g_ProRegX also matches a name followed by a space
            // before '=' (id = "x"), and ContainsKey keeps the value found earlier. The check uses
            // the lowercased name but the entry is stored under the name as written, so <input
            // Disabled> gives the key "Disabled".
            foreach (Match m in mc)
            {
                strFieldName = m.Groups["name"].Value.ToLower();
                if (!dic.ContainsKey(strFieldName))
                {
                    //属性只有名称没有内容的情况下,以string.Empty存储
                    dic[m.Groups["name"].Value] = string.Empty;
                }
            }

            return dic;
        }

        //从Html代码中获取属性(属性部分插入之前必须为\s开始,属性值得结束符为DOM容器的结束符号>)
        /// <summary>
        /// 从Html代码中获取属性(属性部分插入之前必须为标准字符空格开始(ASCII 32(0x20))(true),属性值得结束符为DOM容器的结束符号>)
        /// 可解析value属性,(解析表达式中value位于middleValue之前)
        /// (void:解析得到结果是闭合标签属性可能会解析得到无用数组元素"")
        /// 属性名称只支持字母格式(\w+),属性值格式为((\w)(-\w)*)
        /// 发现无法处理属性值中包含>符号的标签,如<P onmouseover="Adddiv('> xx', this,-140,-5)" onmouseout="MM_hideDHTML()" onmousemove="">
        /// 解决之路径:剔除当前式子中的">"符号.可通过正则先把属性值中的\>筛出,检测结束再替换回来.
        /// </summary>
        /// <param name="strCode"></param>
        /// <returns></returns>
        /// <param name="ValueIndex"> 如果解析的值value为空，则可通过此参数获取其准确位置</param>
        /// <param name="ValueLenth"> 获取value属性在字符串中的位置</param>
        public static Dictionary<string, string> GetAllPropertyDiyForm(string strCode, ref int ValueIndex, ref int ValueLenth, Dictionary<string, string> dic = null)
        {
            // ValueIndex and ValueLenth keep -1 and 0 unless an entry named value is added.
            ValueIndex = -1;
            ValueLenth = 0;

            if (dic == null)
            {
                dic = new Dictionary<string, string>();
            }
            else
            {
                dic.Clear();
            }

            //匹配属性和标签内容(不管属性是否有效格式)
            MatchCollection mc = g_ProReg.Matches(strCode);

            string strFieldName = "";

            foreach (Match m in mc)
            {
                strFieldName = m.Groups["name"].Value.ToLower();
                if (!dic.ContainsKey(strFieldName))
                {
                    dic[strFieldName] = m.Groups["value"].Value;

                    // The recorded span is the whole match, which begins at the whitespace before
                    // the name: for <input value="ab"> ValueIndex is 6 and ValueLenth is 11.
                    if (strFieldName == "value")
                    {
                        ValueIndex = m.Index;
                        ValueLenth = m.Length;
                    }
                }
            }

            //匹配属性
            mc = g_ProRegX.Matches(strCode);
            foreach (Match m in mc)
            {
                strFieldName = m.Groups["name"].Value.ToLower();
                if (!dic.ContainsKey(strFieldName))
                {
                    //属性只有名称没有内容的情况下,以string.Empty存储
                    dic[m.Groups["name"].Value] = string.Empty;

                    // A value attribute with no '=' records its span the same way, leading
                    // whitespace included.
                    if (strFieldName == "value")
                    {
                        ValueIndex = m.Index;
                        ValueLenth = m.Length;
                    }
                }
            }

            return dic;
        }

        /// <summary>
	    /// 根据EAN13左侧的第一个字符取得左侧数字的编码模式序列
	    /// A-B-C 条码的左侧数字有A和B两种模式.右侧数字只有C一种
	    /// 
	    /// 参数 c:EAN13左侧的第一个字符
	    /// 结果:A-B-C
	    /// </summary>
	    /// <param name="c">EAN13左侧的第一个字符</param>
	    /// <returns>代表条码数字排列的字符中序列</returns>
	    private static string ean13type(char c)
        {
            // Maps the leading digit to six letters, A or B, one for each left-half digit, naming
            // the ean13 table used for that digit; any other character gives "Error!".
            switch (c)
            {
                case '0': return "AAAAAA";
                case '1': return "AABABB";
                case '2': return "AABBAB";
                case '3': return "AABBBA";
                case '4': return "ABAABB";
                case '5': return "ABBAAB";
                case '6': return "ABBBAA";
                case '7': return "ABABAB";
                case '8': return "ABABBA";
                case '9': return "ABBABA";
                default: return "Error!";
            }
        }
        /// <summary>
        /// 根据EAN字符及编码模式得到条码数字
        /// EAN是一个二进制的条形码。
        /// 当二进制数位为0时，用浅色(条码阅读器不可识别的)编码表示；
        /// 当二进制数位为1时，用深色(条码阅读器可识别的)编码来表示
        /// </summary>
        /// <param name="c">EAN字符</param>
        /// <param name="type">编码模式(A-B-C)</param>
        /// <returns>EAN 字符的二进制代码</returns>
        private static string ean13(char c, char type)
        {
            // Looks up the 7-character string of '0' and '1' for digit c in table A, B or C; an
            // unknown digit or table letter gives "Error!", which is not a bit string.
            switch (type)
            {
                case 'A':
                    switch (c)
                    {
                        case '0': return "0001101";
                        case '1': return "0011001";
                        case '2': return "0010011";
                        case '3': return "0111101";
                        case '4': return "0100011";
                        case '5': return "0110001";
                        case '6': return "0101111";
                        case '7': return "0111011";
                        case '8': return "0110111";
                        case '9': return "0001011";
                        default: return "Error!";
                    }
                case 'B':
                    switch (c)
                    {
                        case '0': return "0100111";
                        case '1': return "0110011";
                        case '2': return "0011011";
                        case '3': return "0100001";
                        case '4': return "0011101";
                        case '5': return "0111001";
                        case '6': return "0000101";
                        case '7': return "0010001";
                        case '8': return "0001001";
                        case '9': return "0010111";
                        default: return "Error!";
                    }
                case 'C':
                    switch (c)
                    {
                        case '0': return "1110010";
                        case '1': return "1100110";
                        case '2': return "1101100";
                        case '3': return "1000010";
                        case '4': return "1011100";
                        case '5': return "1001110";
                        case '6': return "1010000";
                        case '7': return "1000100";
                        case '8': return "1001000";
                        case '9': return "1110100";
                        default: return "Error!";
                    }
                default: return "Error!";
            }
        }

        /// <summary>
        /// 金额转换为中文大写
        /// "#L#E#D#C#K#E#D#C#J#E#D#C#I#E#D#C#H#E#D#C#G#E#D#C#F#E#D#C#.0B0A"
        /// </summary>
        /// <param name="fmoney"></param>
        /// <returns></returns>
        public static string moneyToChinese(double fmoney)
        {
            // The custom numeric format places a unit letter after each integer digit position and
            // rounds to two decimals, following the first decimal with B and the second with A, so
            // each kept digit is tagged with its unit.
            string s1 = fmoney.ToString("#L#E#D#C#K#E#D#C#J#E#D#C#I#E#D#C#H#E#D#C#G#E#D#C#F#E#D#C#.0B0A");
            string digit = ("负元空零壹贰叁肆伍陆柒捌玖空空空空空空空分角拾佰仟万億兆京垓秭穰");
            // The first alternative deletes everything before the first non-zero digit, keeping a
            // leading minus. The other two shorten runs that start with a zero, keeping at most a
            // group letter (F to L) captured as b and one zero captured as z for the replacement
            // "${b}${z}".
            string s2 = Regex.Replace(s1, @"((?<=-|^)[^1-9]*)|((?'z'0)[0A-E]*((?=[1-9])|(?'-z'(?=[F-L.]|$))))|((?'b'[F-L])(?'z'0)[0A-L]*((?=[1-9])|(?'-z'(?=[.]|$))))", "${b}${z}");
            // Each remaining character is mapped by its code minus '-' into digit: '-' is 负, '.'
            // is 元, '0' to '9' are 零 to 玖, 'A' is 分, 'B' is 角, 'C' to 'E' are 拾, 佰 and 仟, and 'F'
            // to 'L' are 万, 億, 兆 and the larger units.
            string s3 = Regex.Replace(s2, @".", m => digit[m.Value[0] - '-'].ToString());
            // An amount that ends in 元, with no 角 or 分 after it, gets 整 appended.
            if (s3.EndsWith("元"))
                s3 += "整";
            return s3;
        }
        ///   <summary>   
        ///   Convert   ASCII   to   Char   
        ///   </summary>   
        public static string Character(int asc)
        {
            // asc is read as a GB18030 code: values from 0 to 255 become one byte, and any other
            // value becomes two bytes with the high byte first.
            Encoding objTextEncoding = Encoding.GetEncoding("GB18030");
            // The Int16 cast keeps the low 16 bits, and BitConverter returns them in machine byte
            // order, low byte first on little-endian hardware, which is the order the swap below
            // relies on. Example: 0xB0A1 gives the bytes A1, B0, reordered to B0, A1 for decoding.
            byte[] byteInfo = BitConverter.GetBytes((Int16)asc);
            String ouput = String.Empty;
            if (asc < 0 || asc > 255)
            {
                byte[] bytes = new byte[2];
                bytes[0] = byteInfo[1];
                bytes[1] = byteInfo[0];
                ouput = objTextEncoding.GetString(bytes);
            }
            else
            {
                byte[] bytes = new byte[1];
                bytes[0] = byteInfo[0];
                ouput = objTextEncoding.GetString(bytes);
            }
            return ouput;
        }

        /// <summary>   
        /// 把集合转换成url的形式   
        /// </summary>   
        /// <param name="nvc"></param>   
        /// <returns></returns>   
        public static string CollectionToUrlString(NameValueCollection nvc)
        {
            // Keys and values are appended without URL encoding, and a key holding several values
            // gets them comma-joined by the NameValueCollection indexer. Example: a=1 and b=2 give
            // "a=1&b=2".
            StringBuilder sb = new StringBuilder();
            for (int i = 0; i < nvc.Count; i++)
            {
                sb.Append(nvc.GetKey(i)).Append("=").Append(nvc[i]);
                if (i != nvc.Count - 1) sb.Append("&");
            }
            return sb.ToString();
        }

        /// <summary>   
        /// 把Dictionary转换成url的形式
        /// </summary>   
        /// <param name="param"></param>   
        /// <returns></returns>   
        public static string CollectionToUrlString(Dictionary<string, string> param)
        {
            // Same format for a Dictionary, in its enumeration order; the counter only decides
            // whether '&' goes before an item.
            StringBuilder sb = new StringBuilder();
            int i = 0;
            foreach (KeyValuePair<string, string> item in param)
            {
                if (i > 0) sb.Append("&");
                sb.Append(item.Key).Append("=").Append(item.Value);
                i++;
            }
            return sb.ToString();
        }
    }
}

namespace VelsaTo.Common.Helpers
{
    /// <summary>
    /// MyString 的截取方法的扩展方法写法
    /// </summary>
    public static class MyStringExtensions
    {
        /// <summary>
        /// Forwards to the two-string overloads, so "a=b".strLeft("=") gives "a" and
        /// "a=b".strRight("=") gives "b".
        /// </summary>
        public static string strLeft(this string sStr, string sChar) => MyString.strLeft(sStr, sChar);
        public static string strRight(this string sStr, string sChar) => MyString.strRight(sStr, sChar);
    }
}
