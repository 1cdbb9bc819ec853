using System;

namespace MQDomain
{
    /// <summary>
    /// Gender is 0 or 1 as noted below; other values have no meaning given here.
    /// </summary>
    public class MQEmployee
    {
        /// <summary>
        /// 姓名
        /// </summary>
        public String Name { get; set; }

        /// <summary>
        /// 0-男 1-女
        /// </summary>
        public int Gender { get; set; }

        /// <summary>
        /// 部门
        /// </summary>
        public String Deparment { get; set; }

        /// <summary>
        /// 满意度评分
        /// </summary>
        public int Rate { get; set; }

        /// <summary>
        /// 头像base64
        /// </summary>
        public String Avatar { get; set; }
    }
}
