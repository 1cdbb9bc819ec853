/*
 * BaseSetting holds application-wide options with defaults. AutoStart is cached but re-read from
 * the system through FunHelper on every get. SetAutoStart is the member that changes the system
 * setting. GetCrashDir resolves and creates the crash folder under the application base directory.
 * ConfigBase is an empty base shared with DeviceConfig and ServerSetting.
 */
using VelsaTo.Common.Helpers;
using System;

namespace VelsaTo.Common.Models
{
    /// <summary>
    /// 基础配置
    /// </summary>
    public class BaseSetting : ConfigBase
    {
        #region 字段

        /// <summary>
        /// 高拍仪启动路径
        /// </summary>
        private string m_strBMFStartPath = null;

        /// <summary>
        /// 系统标题
        /// </summary>
        private string m_strTitle = string.Empty;

        /// <summary>
        /// 是否自动更新
        /// </summary>
        public bool AutoUpdate { get; set; } = false;

        /// <summary>
        /// 保存临时证据
        /// </summary>
        public bool SaveTemp { get; set; } = false;

        /// <summary>
        /// Office文档打开方式
        /// </summary>
        private OfficeOpenType m_OpenOfficeWith = OfficeOpenType.插件打开;

        /// <summary>
        /// 扫描仪的类型
        /// </summary>
        private ScanType m_defaultScanType = ScanType.捷宇;

        /// <summary>
        /// 是否开机启动
        /// </summary>
        private bool m_bIsAutoStart = false;

        /// <summary>
        /// 崩溃目录名
        /// </summary>
        private string m_strCrashDir = "crash";
        #endregion

        #region 属性
        /// <summary>
        /// 系统的标题
        /// </summary>
        public string Title
        {
            get { return m_strTitle; }
            set { m_strTitle = value; }
        }
        /// <summary>
        /// Office翻看方式
        /// </summary>
        public OfficeOpenType OpenOfficeWith
        {
            get { return m_OpenOfficeWith; }
            set { m_OpenOfficeWith = value; }
        }
        /// <summary>
        /// 扫描仪类型
        /// </summary>
        public ScanType DefaultScanType
        {
            get { return m_defaultScanType; }
            set
            {
                m_defaultScanType = value;
            }
        }
        /// <summary>
        /// 是否开机启动
        /// </summary>
        public bool AutoStart
        {
            get
            {
                // Each get refreshes the cache from the system, so a value set through the setter
                // holds only until the next successful check.
                CheckAutoStart();
                return m_bIsAutoStart;
            }
            set { m_bIsAutoStart = value; }
        }

        /// <summary>
        /// If FunHelper.CheckAutoRun fails, the cached value is kept as it was.
        /// </summary>
        private void CheckAutoStart()
        {
            bool bHaveSet = false;
            bool bSuccess = FunHelper.CheckAutoRun(System.Windows.Forms.Application.ExecutablePath, ref bHaveSet);
            if (bSuccess)
                m_bIsAutoStart = bHaveSet;
        }

        /// <summary>
        /// On failure strMessage receives FunHelper.LastError and the cache is left alone; on
        /// success the cache follows the new state.
        /// </summary>
        public bool SetAutoStart(ref string strMessage, bool bAutoStart)
        {
            bool bSuccess = FunHelper.SetAutoRun(System.Windows.Forms.Application.ExecutablePath, bAutoStart);
            if (!bSuccess)
                strMessage = FunHelper.LastError;
            else
                m_bIsAutoStart = bAutoStart;
            return bSuccess;
        }
        /// <summary>
        /// 崩溃文件目录
        /// </summary>
        public string CrashDir
        {
            get { return m_strCrashDir; }
            set { m_strCrashDir = value; }
        }
        /// <summary>
        /// 获得崩溃文件目录
        /// </summary>
        /// <returns></returns>
        public string GetCrashDir()
        {
            // A null or empty name falls back to "crash" and is written back to the field.
            if (string.IsNullOrEmpty(m_strCrashDir))
                m_strCrashDir = "crash";
            // A relative name such as "crash" becomes "<base directory>\crash"; Path.Combine
            // returns a rooted name unchanged.
            string strCrashDir = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, m_strCrashDir);
            // The directory is created if missing, so callers can write to the returned path at
            // once.
            if (!System.IO.Directory.Exists(strCrashDir))
                System.IO.Directory.CreateDirectory(strCrashDir);
            return strCrashDir;
        }
        public string BMFStartPath
        {
            get { return m_strBMFStartPath; }
            set { m_strBMFStartPath = value; }
        }
        #endregion
    }
    /// <summary>
    /// Empty common base type for the setting classes.
    /// </summary>
    public class ConfigBase
    {
        public ConfigBase()
        {
        }
    }
}
