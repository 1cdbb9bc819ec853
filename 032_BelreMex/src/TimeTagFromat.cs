/*
 * Wraps a date format string and reports whether it exactly equals one of three fixed patterns.
 */
using System;

namespace BelreMex {
        public class TimeTagFromat {
            /// <summary>
            /// These fields are static but not readonly, so reassigning one changes what
            /// checkFormat accepts for every instance.
            /// </summary>
            public static string CHINESE_FORMAT = "yyyy年MM月dd日";
            public static string ENGLISH_FORMAT_1 = "yyyy-MM-dd";
            public static string ENGLISH_FORMAT_2 = "yyyy.MM.dd";
            private string dateFormat;

            public TimeTagFromat (string dateFormat) {
                this.dateFormat = dateFormat;
            }

            /// <summary>
            /// Uses an exact, case-sensitive match: "yyyy-MM-dd" gives true, but "YYYY-MM-DD" gives
            /// false. A null format throws NullReferenceException.
            /// </summary>
            public bool checkFormat () {
                bool flag = false;

                if (dateFormat.Equals(CHINESE_FORMAT) || dateFormat.Equals(ENGLISH_FORMAT_1) ||
                    dateFormat.Equals(ENGLISH_FORMAT_2)) {
                    flag = true;
                }

                return flag;
            }

            public string getDateFormat () {
                return dateFormat;
            }
        }
    }
