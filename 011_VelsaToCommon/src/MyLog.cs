/*
 * Appends timestamped, leveled lines to a per-day log file under the application's base directory.
 * Every public method funnels into Write, which serializes writers with one lock and silently
 * drops any failure.
 */
using System;
using System.IO;

namespace VelsaTo.Common
{
    /// <summary>
    /// 日志：写入程序目录下 log\yyyy-MM-dd.log
    /// </summary>
    public static class MyLog
    {
        /// <summary>
        /// One lock shared by all callers in the process, so lines from concurrent threads are
        /// written one at a time.
        /// </summary>
        private static readonly object m_lock = new object();

        public static string LogDir => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log");

        public static void Log(string strMsg) => Write("INFO", strMsg);

        /// <summary>
        /// A null exception produces a line with an empty message, because string.Format prints
        /// null as empty text.
        /// </summary>
        public static void Log(Exception ex) => Write("ERROR", ex?.ToString());

        public static void Log(string strMsg, Exception ex) => Write("ERROR", strMsg + Environment.NewLine + ex);

        public static void Debug(string strMsg) => Write("DEBUG", strMsg);

        private static void Write(string strLevel, string strMsg)
        {
            try
            {
                lock (m_lock)
                {
                    Directory.CreateDirectory(LogDir);
                    File.AppendAllText(Path.Combine(LogDir, DateTime.Now.ToString("yyyy-MM-dd") + ".log"),
                        string.Format("{0:yyyy-MM-dd HH:mm:ss.fff} [{1}] {2}{3}", DateTime.Now, strLevel, strMsg, Environment.NewLine));
                }
            }
            catch
            {
                // 日志写入失败不影响业务
            }
        }
    }
}
