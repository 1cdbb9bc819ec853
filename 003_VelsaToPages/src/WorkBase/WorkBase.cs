/*
 * Base class for work types started from a page command, plus thin bases for scan, photo, living,
 * compare, upload, print and project work. Setting QueryString parses the host, user and tab key
 * through the virtual ExtractQuery. Setting KeyID marks the concrete type as running in a static
 * set shared by all instances, and DoClear removes it, so isRunning tells whether a tab of that
 * type is open. The constructor fixes the device ScanType from saved settings when a subclass
 * supplies a selector.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Windows.Controls;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Common.Services;

namespace VelsaTo.Pages.WorkBase
{
    /// <summary>
    /// 工作类：CmdDispatch 设置 QueryString 后依次调用 PreWork、DoWork、UIForm，标签页关闭时调用 DoClear。
    /// </summary>
    public class WorkBase
    {
        // 已打开标签页的工作类型（一次只能开展一个同类工作）
        private static readonly HashSet<Type> m_runningTypes = new HashSet<Type>();

        protected NameValueCollection m_QueryColl = null;
        public NameValueCollection QueryString
        {
            get { return m_QueryColl; }
            // The setter calls ExtractQuery, so subclass overrides run on assignment; in the base,
            // assigning null leaves the host, user and key unchanged.
            set { m_QueryColl = value; ExtractQuery(); }
        }
        public string OriginQueryString { get; set; } = string.Empty;
        public string Title { get; set; } = string.Empty;

        /// <summary>
        /// Print workers replace the DJBH key with their own parameter; the key is empty when that
        /// parameter is absent.
        /// </summary>
        protected string m_strKeyWorld = string.Empty;
        public string KeyWorld { get { return m_strKeyWorld; } }
        /// <summary>
        /// Holds the concrete type's full name, set in the constructor.
        /// </summary>
        protected string m_strCheckWorld = string.Empty;
        public string CheckWorld { get { return m_strCheckWorld; } }

        protected bool m_bShutDownForce = false;
        public bool ShutDownForce { get { return m_bShutDownForce; } set { m_bShutDownForce = value; } }
        /// <summary>
        /// True by default; XpsPrintWorker clears it when the file opens in an external program.
        /// </summary>
        protected bool m_bShowUCInTab = true;
        public bool ShowUCInTab { get { return m_bShowUCInTab; } }
        protected string m_strErrorMsg = string.Empty;
        public string ErrorMsg { get { return m_strErrorMsg; } }
        protected string m_strHost = string.Empty;
        public string Host { get { return m_strHost; } set { m_strHost = value; } }
        protected string m_strUser = string.Empty;
        protected string m_strUserID = string.Empty;
        public ScanType ScanType { get; set; }

        private int m_iKeyID;
        /// <summary>标签页序号；设置后（标签页已打开）本类型工作即在执行中，直到 DoClear。</summary>
        public int KeyID
        {
            get { return m_iKeyID; }
            // A HashSet ignores duplicates, so a second tab of the same type leaves one entry, and
            // the first DoClear clears the mark for both.
            set { m_iKeyID = value; lock (m_runningTypes) m_runningTypes.Add(GetType()); }
        }
        public bool isRunning
        {
            // Checked per concrete type, so different subclasses of one base are tracked
            // separately.
            get { lock (m_runningTypes) return m_runningTypes.Contains(GetType()); }
        }

        /// <summary>
        /// With no selector, the device type comes from DeviceConfig.
        /// </summary>
        public WorkBase() : this(null) { }

        /// <param name="specified">本类工作在指定配置中的设备类型</param>
        protected WorkBase(Func<CommonSetting, ScanType> specified)
        {
            // GetType returns the concrete subclass even inside the base constructor.
            m_strCheckWorld = GetType().FullName;
            ScanType = SettingScanType(specified);
        }

        /// <summary>
        /// 地址、用户取自调用参数（与主程序读取 origin 的方式相同）；同一业务（DJBH）的同类工作共用一个标签页。
        /// </summary>
        protected virtual void ExtractQuery()
        {
            if (m_QueryColl == null) return;
            m_strHost = string.IsNullOrEmpty(m_QueryColl["origin"]) ? "http://" + m_QueryColl["hostname"] + ":" + m_QueryColl["port"] : m_QueryColl["origin"];
            m_strUser = m_QueryColl["user"];
            m_strUserID = m_QueryColl["userid"];
            m_strKeyWorld = m_QueryColl["DJBH"] ?? string.Empty;
        }

        /// <summary>
        /// 设备类型：指定配置（CommonSetting）保存过时取其中对应的一项，否则取设备型号（DeviceConfig）。
        /// </summary>
        private static ScanType SettingScanType(Func<CommonSetting, ScanType> specified)
        {
            // Settings are read only when a selector is given; a null result, meaning nothing was
            // saved, falls back to DeviceConfig.
            CommonSetting setting = specified == null ? null : MySetting.Get<CommonSetting>(null, nameof(CommonSetting), "");
            return setting != null ? specified(setting) : SettingsService.Instance.GetSetting<DeviceConfig>().ScanType;
        }

        public virtual void SetKeyID(int id)
        {
            KeyID = id;
        }

        public virtual bool IsForbidden()
        {
            return CurrentUserInfo.instance.IsForbidden();
        }

        /// <summary>
        /// The default steps succeed and show nothing; subclasses override only the steps they
        /// need.
        /// </summary>
        public virtual bool PreWork() { return true; }
        public virtual bool DoWork() { return true; }
        public virtual ContentControl UIForm() { return null; }
        public virtual bool DoClear()
        {
            // Subclasses release their own resources first and call this last.
            lock (m_runningTypes) m_runningTypes.Remove(GetType());
            return true;
        }
    }

    public class ProjectWorkBase : WorkBase
    {
        /// <summary>
        /// Takes the device type from the project entry of CommonSetting when that setting was
        /// saved.
        /// </summary>
        public ProjectWorkBase() : base(s => s.ScanType_Project) { }
    }
}

namespace VelsaTo.Pages
{
    public class ScanWorkBase : WorkBase.WorkBase
    {
        protected string m_strDJBH;
        protected string strOperation_id; //操作编码
        public UserControl ScanView { get; set; }

        /// <summary>
        /// Takes the device type from the scan entry of CommonSetting when that setting was saved.
        /// </summary>
        public ScanWorkBase() : base(s => s.ScanType_Scan) { }
    }

    public class PhotoWorkBase : WorkBase.WorkBase
    {
        /// <summary>
        /// Takes the device type from the ScanType_Phtoto entry when that setting was saved.
        /// </summary>
        public PhotoWorkBase() : base(s => s.ScanType_Phtoto) { }
    }

    /// <summary>
    /// Living, compare and upload work pass no selector, so they use DeviceConfig's device type.
    /// </summary>
    public class LivingWorkBase : WorkBase.WorkBase { }

    public class CompareWorkBase : WorkBase.WorkBase { }

    public class UploadWorkBase : WorkBase.WorkBase { }

    public class PrintWorkBase : WorkBase.WorkBase
    {
        // 下载文件所在目录（主程序退出时清理 temp）与待清理的文件
        protected string m_strFileDir = AppDomain.CurrentDomain.BaseDirectory + "temp";
        protected List<string> m_lsFilesToClear = new List<string>();

        /// <summary>
        /// Deletes each recorded file through MyIO.FileDel and empties the list, so a second call
        /// does nothing.
        /// </summary>
        protected void ClearUpFiles()
        {
            foreach (string file in m_lsFilesToClear)
                MyIO.FileDel(file);
            m_lsFilesToClear.Clear();
        }
    }
}
