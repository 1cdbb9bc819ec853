/*
 * Static desktop helpers. They turn an enum into a two-column DataTable; add, clear or check a
 * startup value under the current user's Run registry key; decode and verify a JWT into an
 * ApplicationUser; and test whether a file can be opened. SetAutoRun, CheckAutoRun and
 * DeserialiseUser share the static LastError: each clears it on entry and fills it on failure
 * while also logging through MyLog. Read it straight after a false or null result, before another
 * call replaces it.
 */
using System;
using System.Data;
using System.IO;
using Microsoft.Win32;
using Newtonsoft.Json.Linq;
using Newtonsoft.Json;
using VelsaTo.Common.Models;
using JWT;

namespace VelsaTo.Common.Helpers
{
    public class FunHelper
    {
        /// <summary>
        /// Secret handed to the JWT decoder in DeserialiseUser; a token signed with a different
        /// secret fails verification there.
        /// </summary>
        internal const string g_tokenpassword = "YOUR_TOKEN_SECRET";
        /// <summary>
        /// Process-wide with no locking, so when several threads make calls it shows whichever
        /// failure wrote last.
        /// </summary>
        public static string LastError = string.Empty;

        /// <summary>
        /// Returns null when t is not an enum type. Each enum name becomes one row with MC and DM
        /// both set to the name, so enum E { A, B } gives rows (A, A) and (B, B). Numeric values
        /// are not used, and names sharing a value still get separate rows.
        /// </summary>
        public static DataTable EnumToTable(Type t)
        {
            if (t.IsEnum)
            {
                var list = Enum.GetNames(t);
                DataTable dtEnum = new DataTable();
                dtEnum.Columns.Add("MC", typeof(string));
                dtEnum.Columns.Add("DM", typeof(string));
                DataRow dr = null;
                foreach(var item in list)
                {
                    dr = dtEnum.NewRow();
                    dr["MC"] = dr["DM"] = item;
                    dtEnum.Rows.Add(dr);
                }
                // Marks all rows Unchanged, so GetChanges on the returned table yields nothing
                // until the caller edits it.
                dtEnum.AcceptChanges();
                return dtEnum;
            }
            else
                return null;
        }

        /// <summary>
        /// 设置程序的开机启动
        /// </summary>
        /// <param name="strFilePath">要开机启动文件的路径</param>
        /// <param name="isAutoRun">是否开机启动该程序（true:是；false:否）</param>
        /// <param name="strKeyName">为启动项目所起的名字，一般情况下会设置成与应用程序同名</param>
        /// <returns></returns>
        public static bool SetAutoRun(string strFilePath, bool isAutoRun,string strKeyName="")
        {
            RegistryKey reg = null;
            LastError = string.Empty;
            try
            {
                // The existence check runs before isAutoRun is read, so clearing the entry also
                // fails once the file has been removed.
                if (!File.Exists(strFilePath))
                    throw new Exception("该文件不存在!");

                // The default name is the file name without extension, e.g. C:\App\Client.exe
                // gives Client. CheckAutoRun uses the same fallback, so the two agree when both
                // omit the name.
                if (string.IsNullOrEmpty(strKeyName))
                {
                    strKeyName = Path.GetFileNameWithoutExtension(strFilePath);
                }

                // Opened writable; when the Run key is absent it is created so that SetValue has a
                // target.
                reg = Registry.CurrentUser.OpenSubKey(@"SOFTWARE\Microsoft\Windows\CurrentVersion\Run", true);
                if (reg == null)
                    reg = Registry.CurrentUser.CreateSubKey(@"SOFTWARE\Microsoft\Windows\CurrentVersion\Run");
                // Disabling writes an empty string under the name instead of deleting the value.
                // The entry stays with empty data, and CheckAutoRun then reports false for it.
                if (isAutoRun)
                    reg.SetValue(strKeyName, strFilePath);
                else
                    reg.SetValue(strKeyName, "");
                return true;
            }
            catch (Exception ex)
            {
                LastError = "设置开机启动项出现异常：" + ex.Message;
                MyLog.Log("设置开机启动项出现异常", ex);
                return false;
            }
            finally
            {
                // Runs on both success and exception, releasing the key handle either way.
                if (reg != null)
                    reg.Close();
            }
        }

        /// <summary>
        /// 检查是否开机启动
        /// </summary>
        /// <param name="strFilePath"></param>
        /// <param name="strKeyName"></param>
        /// <param name="bResult"></param>
        /// <returns></returns>
        public static bool CheckAutoRun(string strFilePath, ref bool bResult, string strKeyName = "")
        {
            RegistryKey reg = null;
            LastError = string.Empty;
            try
            {
                if (string.IsNullOrEmpty(strKeyName))
                {
                    strKeyName = Path.GetFileNameWithoutExtension(strFilePath);
                }

                reg = Registry.CurrentUser.OpenSubKey(@"SOFTWARE\Microsoft\Windows\CurrentVersion\Run", true);
                // A missing Run key counts as a completed check with bResult false, not as an
                // error.
                if (reg == null)
                {
                    bResult = false;
                    return true;
                }
                // A missing value reads as empty. The comparison is exact and case-sensitive, so
                // the same path written in different letter case or in relative form counts as not
                // registered.
                string strExsitingFilePath = (reg.GetValue(strKeyName) ?? "").ToString();
                if (strExsitingFilePath == strFilePath)
                    bResult = true;
                else
                    bResult = false;
                // The return value only says the check ran; the answer itself is in bResult.
                return true;
            }
            catch (Exception ex)
            {
                LastError = "检查开机启动出现异常" + ex.Message;
                MyLog.Log("检查开机启动出现异常", ex);
                bResult = false;
                return false;
            }
            finally
            {
                if (reg != null)
                    reg.Close();
            }
        }

        /// <summary>
        /// 反序列化用户信息
        /// </summary>
        /// <param name="strToken"></param>
        /// <returns></returns>
        public static ApplicationUser DeserialiseUser(string strToken)
        {
            try
            {
                // The text is passed as the exception's parameter name, so LastError receives the
                // framework's standard null-argument message with that text attached.
                if (string.IsNullOrEmpty(strToken))
                    throw new ArgumentNullException("传入的token为空");
                // Decodes with verify set to true. The signature must match g_tokenpassword, and
                // the validator checks time claims against the current UTC time, so a tampered or
                // expired token throws and the method returns null.
                ApplicationUser user = new JwtDecoder(new JWT.Serializers.JsonNetSerializer(), new JwtValidator(new JWT.Serializers.JsonNetSerializer(), new UtcDateTimeProvider()), new JwtBase64UrlEncoder()).DecodeToObject<ApplicationUser>(strToken, g_tokenpassword, true);
                return user;
            }
            catch (Exception ex)
            {
                LastError = ex.Message ?? "";
                MyLog.Log("反序列化用户信息出现异常", ex);
                return null;
            }
        }

        //判断文件是否使用
        public static bool IsFileUsed(string strFilePath)
        {
            // A missing file is reported as not in use.
            if (!File.Exists(strFilePath))
                return false;

            bool bReturn = false;
            try
            {
                // The two-argument FileStream constructor asks for read-write access and lets
                // others only read. The open therefore fails if another process holds the file for
                // writing or without sharing; the stream is closed at once.
                using (new FileStream(strFilePath, FileMode.Open))
                {
                    bReturn = false;
                }
            }
            catch
            {
                // Any exception counts as in use, including a read-only file or denied access, not
                // only a lock held elsewhere.
                bReturn = true;
            }
            return bReturn;
        }
    }
}
