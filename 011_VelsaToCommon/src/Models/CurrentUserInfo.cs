/*
 * Single process-wide holder of the current login, created by the static constructor. Setting
 * Origin pushes the origin and the test API URL into HttpHelper. Setting Token decodes it into an
 * ApplicationUser, keeping only decoded users with a newer timestamp, and keeps HttpHelper.Token
 * in step. UserName can be written only while no user has been decoded. The IsForbidden overloads
 * pass HttpHelper's answer straight through.
 */
using VelsaTo.Common.Helpers;
using System;
using System.Windows;
using System.Windows.Forms;
using Application = System.Windows.Application;

namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 当前用户的信息
    /// </summary>
    public class CurrentUserInfo
    {
        /// <summary>
        /// 单例对象
        /// </summary>
        public static CurrentUserInfo instance = null;
        /// <summary>
        /// 信息发生改变
        /// </summary>
        public Action EnsureUerInfo;
        /// <summary>
        /// 构造函数
        /// </summary>
        private CurrentUserInfo()
        { }

        /// <summary>
        /// Runs once before the first use of the type, so instance is set before any caller reads
        /// it.
        /// </summary>
        static CurrentUserInfo()
        {
            instance = new CurrentUserInfo();
        }

        private string m_Origin = string.Empty;
        /// <summary>
        /// 来源
        /// </summary>
        public string Origin
        {
            get { return m_Origin; }
            set
            {
                if (m_Origin != value)
                {
                    // Origin is stored before GetTestAPI runs because that method reads it: an
                    // origin of "X" yields "X/api/ClientAPI/Test".
                    m_Origin = value;
                    HttpHelper.Origin = Origin;
                    HttpHelper.TestAPIUrl = GetTestAPI();
                }
                else
                    m_Origin = value;
            }
        }

        /// <summary>
        /// 用户名
        /// </summary>
        public string m_strUserName = string.Empty;
        /// <summary>
        /// TOKEN值
        /// </summary>
        private string m_strToken = string.Empty;
        /// <summary>
        /// 用户名
        /// </summary>
        public string UserName
        {
            get { return m_strUserName; }
            set
            {
                // Once a token has produced an AppUser, writes here are ignored and the name comes
                // from the token.
                if (m_AppUser == null)
                {
                    m_strUserName = value;
                }
            }
        }
        /// <summary>
        /// 获取和设置TOKEN
        /// </summary>
        public string Token
        {
            get { return m_strToken; }
            set
            {
                // Setting the same token again does nothing.
                if (m_strToken != value)
                {
                    ApplicationUser user = FunHelper.DeserialiseUser(value);
                    // A token that does not decode is still stored and sent by HttpHelper, but
                    // AppUser is cleared, which unlocks the UserName setter.
                    if (user == null)
                    {
                        m_strToken = value;
                        HttpHelper.Token = value;
                        m_AppUser = null;
                    }
                    else if (m_AppUser == null || DateTime.Parse(m_AppUser.TimeStamp) < DateTime.Parse(user.TimeStamp))
                    {
                        m_AppUser = user;
                        m_strToken = value;
                        m_strUserName = user.UserName;
                        HttpHelper.Token = value;
                    }
                }
            }
        }
        /// <summary>
        /// 用户详情
        /// </summary>
        private ApplicationUser m_AppUser = null;
        /// <summary>
        /// 获得操作用户
        /// </summary>
        public ApplicationUser AppUser
        {
            get { return m_AppUser; }
        }
        /// <summary>
        /// 获得调用接口
        /// </summary>
        /// <returns></returns>
        public string GetTestAPI()
        {
            // Built from Origin at call time; the Origin setter stores the result in
            // HttpHelper.TestAPIUrl.
            string strApi = "/api/ClientAPI/Test";
            return Origin + strApi;
        }
        /// <summary>
        /// 用户是否可用
        /// </summary>
        /// <returns></returns>
        public bool IsForbidden()
        {
            // Returns whatever HttpHelper.IsForbidden reports.
            var bIsForbidden = HttpHelper.IsForbidden();
            if (bIsForbidden == false)
                return false;
            return true;
        }
        /// <summary>
        /// 用户是否可用
        /// </summary>
        /// <param name="strMsg">禁止原因</param>
        /// <returns></returns>
        public bool IsForbidden(ref string strMsg)
        {
            // Same as above, and strMsg receives the reason filled in by HttpHelper.
            var bIsForbidden = HttpHelper.IsForbidden(ref strMsg);
            if (bIsForbidden == false)
                return false;
            return true;
        }
    }
}
