/*
 * Holds one person row for the list grid and derives display colors from its two state strings.
 * UserCertificationListUI fills it from a DataTable row, and its details button copies the fields
 * into a detail window.
 */
using System;

namespace VelsaTo.Pages.Project.GalneBex.MianQian.Models
{
    public class UserInfoModel
    {
        public int SerialNumber { get; set; }
        public string Sqrbh { get; set; }
        public string UserType { get; set; }
        public string IDType { get; set; }
        public string IDNumber { get; set; }
        public string UserName { get; set; }
        public string UserIDState { get; set; }
        public string UserHTState { get; set; }

        /// <summary>
        /// Returns #00BEA0 only when the trimmed UserIDState equals 已完成, so " 已完成 " also matches.
        /// Null, empty or any other text gives red.
        /// </summary>
        public string UserIDStateColor
        {
            get
            {
                if (UserIDState?.Trim() == "已完成")
                {
                    return "#00BEA0";
                }
                else
                    return "red";
            }
        }

        /// <summary>
        /// Applies the same test to UserHTState, but any other value, null included, falls back to
        /// black instead of red.
        /// </summary>
        public string UserHTStateColor
        {
            get
            {
                if (UserHTState?.Trim() == "已完成")
                {
                    return "#00BEA0";
                }
                else
                {
                    return "#000000";
                }
            }
        }
    }
}
