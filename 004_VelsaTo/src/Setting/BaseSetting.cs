/*
 * Holds general application settings inherited from ConfigBase: title, how Office documents open,
 * default scan type, update and temp-file flags, auto-start and the crash folder. Auto-start is
 * kept in step with the system through FunHelper, read on each get and written by SetAutoStart.
 * GetCrashDir turns the folder name into a directory that exists.
 */
using System;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
namespace VelsaTo.Setting
{
    public class BaseSetting : ConfigBase
    {
        private string m_strTitle = string.Empty;
        private OfficeOpenType m_OpenOfficeWith = OfficeOpenType.Beside;
        private ScanType m_defaultScanType = ScanType.Scan;
        private bool m_bIsAutoStart = false;
        public bool AutoUpdate {get;set;}=false;
        public bool SaveTemp { get; set; } = false;
        private string m_strCrashDir = "crash";

        public BaseSetting()
        {
        }
        public string Title
        {
            get { return m_strTitle; }
            set { m_strTitle = value; }
        }
        public OfficeOpenType OpenOfficeWith
        {
            get { return m_OpenOfficeWith; }
            set { m_OpenOfficeWith = value; }
        }

        public ScanType DefaultScanType
        {
            get { return m_defaultScanType; }
            set { m_defaultScanType = value; }
        }
        public bool AutoStart
        {
            get
            {
                // Each read re-checks the executable's auto-run state, so the value can differ
                // from the last assignment.
                CheckAutoStart();
                return m_bIsAutoStart;
            }
            set
            {
                // Only changes the cached flag; SetAutoStart performs the actual registration.
                m_bIsAutoStart = value;
            }
        }
        private void CheckAutoStart()
        {
            bool bAutoRun = false;
            bool bRc = FunHelper.CheckAutoRun(System.Windows.Forms.Application.ExecutablePath, ref bAutoRun, "");
            // If the check fails, the previously cached value is returned.
            if (bRc) m_bIsAutoStart = bAutoRun;
        }

        public bool SetAutoStart(ref string strMessage, bool bAutoStart)
        {
            bool bRc = FunHelper.SetAutoRun(System.Windows.Forms.Application.ExecutablePath, bAutoStart, "");
            // On failure the cached flag stays unchanged and the caller must test the return
            // value.
            if (!bRc) strMessage = FunHelper.LastError;
            else m_bIsAutoStart = bAutoStart;
            return bRc;
        }

        public string CrashDir
        {
            get { return m_strCrashDir; }
            set { m_strCrashDir = value; }
        }

        public string GetCrashDir()
        {
            // Rewriting the field means CrashDir also reads back "crash" afterwards.
            if (string.IsNullOrEmpty(m_strCrashDir))
                m_strCrashDir = "crash";
            // A relative name such as "crash" resolves under the application base directory.
            string strCrashDir = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, m_strCrashDir);
            if (!System.IO.Directory.Exists(strCrashDir)) System.IO.Directory.CreateDirectory(strCrashDir);
            return strCrashDir;
        }
    }
    
    }
