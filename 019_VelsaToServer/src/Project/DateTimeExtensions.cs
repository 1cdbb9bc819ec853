/*
 * Extension that returns the current Unix time in milliseconds, counted from the UTC epoch held in
 * Jan1st1970.
 */
using System;
namespace VelsaTo.Server.Project {
    /// <summary>
    /// 时间的扩展类
    /// </summary>
    public static class DateTimeExtensions {
        /// <summary>
        /// Unix时间戳
        /// </summary>
        /// <param name="d"></param>
        /// <returns></returns>
        private static DateTime Jan1st1970 = new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc);
        public static long currentTimeMillis(this DateTime d) {
            // The value comes from DateTime.UtcNow; d is not read.
            return (long) (DateTime.UtcNow - Jan1st1970).TotalMilliseconds;
        }
    }
}
