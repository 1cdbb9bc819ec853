/*
 * Text encryption, hashing and request-signing helpers. Encrypt and Decrypt derive a 16-byte
 * TripleDES key by MD5-hashing the key text, use ECB mode with the provider's default PKCS7
 * padding, and exchange Base64 text, so a string encrypted with a key decrypts with the same key.
 * The one-argument overloads both use the class's built-in key. Encrypt_Dog follows the same
 * steps, while Decrypt_Dog uses single DES with the key bytes as both key and IV. MyEnCode maps
 * bytes to capital-letter pairs, MD5Hash returns lowercase hex, and getSignature hashes sorted
 * parameters plus a secret.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace VelsaTo.Common.Helpers
{
    public class MyEncrypt
    {
        public static string Encrypt(string original)
        {
            return MyEncrypt.Encrypt(original, "YOUR_ENCRYPTION_KEY");
        }
        public static string Decrypt(string original)
        {
            return MyEncrypt.Decrypt(original, "YOUR_ENCRYPTION_KEY", Encoding.Default);
        }

        public static string Encrypt(string original, string key)
        {
            // Encoding.Default depends on the runtime and system: the ANSI code page on .NET
            // Framework, UTF-8 on .NET Core. Encrypt and decrypt must run under the same setting
            // for non-ASCII text to survive.
            byte[] buff = System.Text.Encoding.Default.GetBytes(original);
            byte[] kb = System.Text.Encoding.Default.GetBytes(key);
            return Convert.ToBase64String(Encrypt(buff, kb));
        }
        public static byte[] Encrypt(byte[] original, byte[] key)
        {
            // No IV is set because ECB does not use one. PKCS7 padding rounds up to whole 8-byte
            // blocks and adds a full block when the input is already aligned: 5 bytes become 8 and
            // 8 become 16, which Base64 turns into 12 and 24 characters.
            TripleDESCryptoServiceProvider des = new TripleDESCryptoServiceProvider();
            // The MD5 digest is 16 bytes, which TripleDES accepts as a two-part key, so key text
            // of any length yields a usable key.
            des.Key = MakeMD(key);
            des.Mode = System.Security.Cryptography.CipherMode.ECB;
            return des.CreateEncryptor().TransformFinalBlock(original, 0, original.Length);
        }

        /// <summary>
        /// 加密(加密狗专用)
        /// </summary>
        /// <param name="original"></param>
        /// <param name="key"></param>
        /// <returns></returns>
        public static string Encrypt_Dog(string original, string key)
        {
            // Same steps as Encrypt(original, key): MD5-derived key, ECB, Default encoding and
            // Base64 output. Decrypt(encrypted, key, Encoding.Default) reverses it.
            TripleDESCryptoServiceProvider des = new TripleDESCryptoServiceProvider();
            des.Key = MakeMD(System.Text.Encoding.Default.GetBytes (key));
            des.Mode = System.Security.Cryptography.CipherMode.ECB;
            byte[] buff = System.Text.Encoding.Default.GetBytes(original);
            return Convert.ToBase64String(des.CreateEncryptor().TransformFinalBlock(buff, 0, buff.Length));
        }

        /// <summary>
        /// Returns the raw 16-byte MD5 digest; every TripleDES method here uses it as the key.
        /// </summary>
        public static byte[] MakeMD(byte[] original)
        {
            MD5CryptoServiceProvider hashmd5 = new MD5CryptoServiceProvider();
            byte[] keyhash = hashmd5.ComputeHash(original);
            hashmd5 = null;
            return keyhash;
        }

        /// <summary>
        /// encoding applies only to the recovered plaintext bytes; the key is always read with
        /// Encoding.Default to match Encrypt. Bad Base64 throws FormatException, and a wrong key
        /// typically throws CryptographicException on padding; neither is caught here.
        /// </summary>
        public static string Decrypt(string encrypted, string key, Encoding encoding)
        {
            byte[] buff = System.Convert.FromBase64String(encrypted);
            byte[] kb = System.Text.Encoding.Default.GetBytes(key);
            return encoding.GetString(Decrypt(buff, kb));
        }
        public static byte[] Decrypt(byte[] encrypted, byte[] key)
        {
            TripleDESCryptoServiceProvider des = new TripleDESCryptoServiceProvider();
            des.Key = MakeMD(key);
            des.Mode = System.Security.Cryptography.CipherMode.ECB;
            return des.CreateDecryptor().TransformFinalBlock(encrypted, 0, encrypted.Length);
        }

        /// <summary>
        /// 解密(加密狗专用)
        /// </summary>
        /// <param name="pToDecrypt"></param>
        /// <param name="sKey"></param>
        /// <returns></returns>
        public static string Decrypt_Dog(string pToDecrypt, string sKey)
        {
            byte[] inputByteArray = Convert.FromBase64String(pToDecrypt);
            using (DESCryptoServiceProvider des = new DESCryptoServiceProvider())
            {
                // DES requires exactly 8 key bytes, so sKey must be eight characters, and any
                // non-ASCII character becomes '?'. The same bytes serve as the IV, and the mode
                // stays the default CBC.
                des.Key = System.Text.Encoding.ASCII.GetBytes(sKey);
                des.IV = System.Text.Encoding.ASCII.GetBytes(sKey);
                System.IO.MemoryStream ms = new System.IO.MemoryStream();
                using (CryptoStream cs = new CryptoStream(ms, des.CreateDecryptor(), CryptoStreamMode.Write))
                {
                    cs.Write(inputByteArray, 0, inputByteArray.Length);
                    // Completes the last block and strips the padding before the plaintext is read
                    // from ms.
                    cs.FlushFinalBlock();
                    cs.Close();
                }
                // Plaintext is decoded as UTF-8 here, whereas the TripleDES methods use
                // Encoding.Default.
                string str = Encoding.UTF8.GetString(ms.ToArray());
                ms.Close();
                return str;
            }
        }

        /// <summary>
        /// 电子签章密钥加密
        /// </summary>
        /// <param name="S"></param>
        /// <param name="Key"></param>
        /// <returns></returns>
        public static string MyEnCode(string S, ushort Key = 12543)
        {
            int c1 = 52845;
            int c2 = 22719;

            byte[] B = System.Text.Encoding.Default.GetBytes(S);
            byte[] outByte = null;
            int i;

            outByte = new byte[B.Length * 2];
            int j = 0;

            for (i = 0; i <= B.Length - 1; i++)
            {
                // With the default Key 12543, the first byte is XORed with Key >> 8 = 48, so the
                // character '1' (49) becomes 1.
                byte n = (byte)(Key >> 8);
                B[i] = (byte)(B[i] ^ n);

                Key = (byte)(((B[i] + (int)Key) * c1 + c2) % 36000);
                // Each byte b becomes two capitals, 'A' + b / 26 and 'A' + b % 26, so the output
                // is twice the input length and the first letter never passes 'J'. The byte 1 from
                // the example above is written as AB.
                outByte[j] = (byte)(65.0 + Math.Floor((double)(B[i] / 26)));
                outByte[j + 1] = (byte)(65 + B[i] % 26);
                j += 2;
            }

            return System.Text.Encoding.Default.GetString(outByte);
        }

        /// <summary>
        /// 电子签章MD5加密
        /// </summary>
        /// <param name="input"></param>
        /// <returns></returns>
        public static string MD5Hash(string input)
        {
            MD5CryptoServiceProvider md = new MD5CryptoServiceProvider();
            byte[] result = Encoding.UTF8.GetBytes(input);
            result = md.ComputeHash(result);
            // Hashes the UTF-8 input into 32 lowercase hex characters: BitConverter gives
            // dash-separated uppercase pairs, then the dashes are removed and the text lowered.
            return BitConverter.ToString(result).Replace("-", "").ToLower();
        }

        /// <summary>
        /// 接口签名获取
        /// </summary>
        /// <param name="parameters"></param>
        /// <param name="secret"></param>
        /// <returns></returns>
        public static string getSignature(IDictionary<string, string> parameters, string secret= "YOUR_SIGNATURE_SECRET")
        {
            // SortedDictionary orders keys with the default string comparer, which is
            // culture-sensitive. A null parameters argument throws here.
            IDictionary<string, string> DicSorted = new SortedDictionary<string, string>(parameters);
            IEnumerator<KeyValuePair<string, string>> dem = DicSorted.GetEnumerator();
            StringBuilder query = new StringBuilder();
            while (dem.MoveNext())
            {
                string key = dem.Current.Key;
                string value = dem.Current.Value;
                // Pairs with an empty key or value are dropped, and pairs are joined with no
                // separator: {b=2, a=1, c=} gives a=1b=2, followed by the secret before hashing.
                if (!string.IsNullOrEmpty(key) && !string.IsNullOrEmpty(value))
                {
                    query.Append(key).Append("=").Append(value);
                }
            }
            query.Append(secret);
            var md5 = System.Security.Cryptography.MD5.Create();
            var bytes = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(query.ToString()));
            var sb = new StringBuilder();
            foreach (var o in bytes)
            {
                // Format x gives no leading zero, so single-digit bytes are padded by hand: 0x0a
                // becomes 0a, the same as format x2.
                var b = o.ToString("x");
                if (b.Length == 1)
                {
                    sb.Append("0");
                }
                sb.Append(b);
            }
            return sb.ToString();
        }
    }
}
