/*
 * Builds random strings. Next cuts cryptographic non-zero bytes out of their Base64 form, and
 * NextIntStr pads a System.Random value with zeros.
 */
using System;
using System.Security.Cryptography;

namespace VelsaTo.Common.ReadKey.HeBeiCA
{
    public static class RandomString
    {
        private static readonly Random r = new Random();
        private static readonly RNGCryptoServiceProvider rng = new RNGCryptoServiceProvider();

        public static string Next(int length)
        {
            if (length <= 0)
                return "";

            byte[] randomnumber = new byte[length];
            rng.GetNonZeroBytes(randomnumber);
            // Base64 of n bytes has at least n characters, so the cut is always valid: 32 bytes
            // give 44 characters, trimmed to 32.
            return Convert.ToBase64String(randomnumber).Substring(0, length);
        }

        public static string Next()
        {
            return Next(32);
        }

        /// <summary>
        /// 随机数字字符串（长度受随机范围控制）
        /// </summary>
        /// <param name="length"></param>
        /// <returns></returns>
        public static string NextIntStr(int length)
        {
            if (length <= 0)
                return "";

            // Pads on the left to length and never truncates: length 8 with 12345 gives
            // "00012345".
            string @str = string.Format("{0," + length + "}", r.Next());
            @str = @str.Replace(' ', '0');
            return @str;
        }
    }
}
