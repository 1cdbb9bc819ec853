/*
 * Row model for an applicant, whose two color properties derive display colors from the status
 * texts.
 */
using System;

namespace VelsaTo.Common.Models.MianQian
{
    /// <summary>
    /// 用户信息
    /// </summary>
    public class UserInfoModel
    {
        /// <summary>
        /// 序号
        /// </summary>
        public int SerialNumber { get; set; }
        /// <summary>
        /// 申请人编号
        /// </summary>
        public string Sqrbh { get; set; }
        /// <summary>
        /// 申请人类型
        /// </summary>
        public string UserType { get; set; }
        /// <summary>
        /// 证件类型
        /// </summary>
        public string IDType { get; set; }
        /// <summary>
        /// 证件号码
        /// </summary>
        public string IDNumber { get; set; }
        /// <summary>
        /// 申请人姓名
        /// </summary>
        public string UserName { get; set; }
        /// <summary>
        /// 身份验证状态
        /// </summary>
        public string UserIDState { get; set; }
        /// <summary>
        /// 合同签署状态
        /// </summary>
        public string UserHTState { get; set; }

        /// <summary>
        /// "#00BEA0" when the trimmed status is exactly "已完成" (e.g. " 已完成 "); any other text or
        /// null gives "red".
        /// </summary>
        public string UserIDStateColor
        {
            get
            {
                if (UserIDState?.Trim() == "已完成")
                {
                    return "#00BEA0";
                }
                return "red";
            }
        }
        /// <summary>
        /// Same test on the contract status, with "#000000" as the fallback.
        /// </summary>
        public string UserHTStateColor
        {
            get
            {
                if (UserHTState?.Trim() == "已完成")
                {
                    return "#00BEA0";
                }
                return "#000000";
            }
        }
    }
}
