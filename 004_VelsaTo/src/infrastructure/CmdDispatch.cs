/*
 * Turns a launch URI into a worker and shows it. DispatchWork parses the query, stores the user
 * and token, and picks a worker class from the cmd parameter. It then hands the worker to
 * OpenTabWithWorker. That method holds the main window's wait mask while it either reuses an open
 * tab with the same CheckWorld, or runs the forbidden-user check, PreWork and DoWork. A worker
 * that shows a tab is registered under a fresh counter, and DoClear later removes that entry once
 * the worker agrees.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Security.AccessControl;
using System.Web;
using Hardcodet.Wpf.TaskbarNotification.Interop;
using VelsaTo.Common;
using VelsaTo.Common.Models;
using VelsaTo.Notify;
using VelsaTo.Pages;
using VelsaTo.Pages.Print;
using VelsaTo.Pages.Scan.Work;
using VelsaTo.Pages.Upload.Work;
using VelsaTo.Pages.WorkBase;
using Newtonsoft.Json;
using DalteTia;
using static DalteTia.LogModule;
using Path = System.IO.Path;
namespace VelsaTo.infrastructure
{
    /// <summary>
    /// Kinds of worker; WorkBase1 starts every instance at 空 until a subclass sets m_workType.
    /// </summary>
    public enum WorkerType
    {
        空,
        打印,
        扫描,
        人像,
        活体检测,
        人像对比,
        CAD,
    }
    /// <summary>
    /// 接收命令行参数，并调度相关功能让主程序执行
    /// </summary>
    public class CmdDispatch
    {
        /// <summary>
        /// Process-wide shared dispatcher; MainWin has to be assigned before DispatchWork or
        /// OpenTabWithWorker run, since both call methods on it.
        /// </summary>
        public static CmdDispatch Instance = new CmdDispatch();
        private MainWindow m_mainWin;
        public MainWindow MainWin { get { return m_mainWin; } set { m_mainWin = value; } }
        public Dictionary<int, WorkBase> GetAllWorkers()
        {
            return m_dicWorkers;
        }
        public string ErrorMsg { get { return m_strErrorMsg; } }
        public bool DispatchWork(string strArgs)
        {
            try
            {
                Uri uri = new Uri(strArgs);
                string strQuery = uri.Query;
                NameValueCollection nvcQuery =
                    HttpUtility.ParseQueryString(strQuery);
                // The user and token are stored on the shared user info before any worker exists,
                // so a later failure still leaves them updated.
                CurrentUserInfo.instance.UserName = nvcQuery["user"];
                CurrentUserInfo.instance.Token = nvcQuery["token"];
                CurrentUserInfo.instance.EnsureUerInfo?.Invoke();
                WorkBase worker = null;
                string strExchangeMode = nvcQuery["cmd"];
                // Matching is case-insensitive on cmd; a missing cmd makes ToLower throw, which
                // the catch turns into an error message and false.
                switch (strExchangeMode.ToLower())
                {
                    case "print":
                        if (string.IsNullOrEmpty(nvcQuery["CellName"]))
                        {
                            nvcQuery["CellName"] = nvcQuery["FILE"];
                        }

                        // The extension picks the print engine: for example, "Report.DOCX" becomes
                        // ".docx" and goes to XpsPrintWorker; any extension other than .cll, .docx
                        // or .xlsx fails here.
                        string ext = Path.GetExtension(nvcQuery["CellName"]).ToLower();
                        if (ext == ".cll")
                        {
                            worker = new CllPrintWorker();
                        }
                        else if (ext == ".docx" || ext == ".xlsx")
                        {
                            worker = new XpsPrintWorker();
                        }
                        else
                        {
                            m_strErrorMsg = string.Format("没有找到文件类型[{0}]对应的处理类", ext);
                            return false;
                        }

                        break;
                    case "scan":
                        //医嘱参数
                        string dasm = nvcQuery["dasm"];
                        string ywlx = nvcQuery["ywlx"];
                        worker = new ScanWork();
                        break;
                    case "photo":
                        // Modes 2 and 3 select their own photo workers; any other or missing mode
                        // uses ScanWork_Photo.
                        if (nvcQuery["mode"] == "2")
                            worker = new ScanWork_Photo2();
                        else if (nvcQuery["mode"] == "3")
                            worker = new ScanWork_Photo3();
                        else
                            worker = new ScanWork_Photo();
                        break;
                    case "detection":
                        worker = new ScanWork_Living();
                        break;
                    case "face":
                        worker = new ScanWork_Face();
                        break;
                    case "compare":
                        worker = new ScanWork_Compare();
                        break;
                    case "cad":
                        worker = new MxDrawXWorker();
                        break;
                    case "project":
                        worker = new ScanWork_Project();
                        break;
                    case "upload_sjcl_file":
                        worker = new UploadFileWork();
                        break;
                    default:
                        m_strErrorMsg = "没有找到[" + strExchangeMode + "]对应的处理程序。";
                        return false;
                }

                // Both the parsed collection and the raw query text travel with the worker, and
                // its title prefers clmc over title when clmc is non-empty.
                worker.QueryString = nvcQuery;
                worker.OriginQueryString = strQuery;
                worker.Title = string.IsNullOrEmpty(nvcQuery["clmc"]) ? nvcQuery["title"] : nvcQuery["clmc"];
                return OpenTabWithWorker(worker);
            }
            catch (System.Exception ex)
            {
                // COM errors are reported as a missing hardware driver; all other exceptions get a
                // generic prefix.
                if (ex is COMException)
                {
                    m_strErrorMsg = "请先安装所使用的硬件设备驱动！" + ex.Message;
                }
                else
                {
                    m_strErrorMsg = "异常：" + ex.Message;
                }

                MyLog.Log("工作调度出现异常", ex);
                // A worker that throws after Wait skips its own EndWait, so the mask is lifted here.
                m_mainWin.EndWait();
                return false;
            }
        }

        private bool bCloseIfExists = true;
        /// <summary>
        /// bForceClose is copied onto an existing worker that gets replaced, so it only matters
        /// when a tab with the same CheckWorld is closed.
        /// </summary>
        public bool OpenTabWithWorker(WorkBase worker, bool bForceClose = true)
        {
            // Every return path below calls EndWait, so Wait and EndWait stay paired.
            m_mainWin.Wait();
            if (bCloseIfExists && m_dicWorkers.Count > 0)
            {
                // Looks for an open worker with the same CheckWorld; with no match FirstOrDefault
                // yields the default pair (key 0, null value), which the next test detects.
                var tmpWorkerKvp  =
                    m_dicWorkers.FirstOrDefault(
                        kvp => kvp.Value.CheckWorld == worker.CheckWorld);
                if (tmpWorkerKvp.Equals(default(KeyValuePair<int, WorkBase>)) == false)
                {
                    //同时关闭已经存在的Tab
                    if (!string.IsNullOrEmpty(tmpWorkerKvp.Value.KeyWorld) &&
                        !string.IsNullOrEmpty(worker.KeyWorld)
                        && tmpWorkerKvp.Value.KeyWorld != worker.KeyWorld)
                    {
                        // Both KeyWorld values are set and differ, so the old tab is closed and
                        // the new worker carries on below; for example, with KeyWorld A open and B
                        // requested, A's tab is replaced.
                        tmpWorkerKvp.Value.ShutDownForce = bForceClose;
                        m_mainWin.CloseTabByTabCounter(tmpWorkerKvp.Key);
                    }
                    else
                    {
                        // Same KeyWorld, or either one empty: the existing tab is brought forward
                        // and the new worker is dropped without PreWork or DoWork, yet success is
                        // reported.
                        m_mainWin.Activate();
                        m_mainWin.EnsureToFront(tmpWorkerKvp.Key);
                        m_mainWin.EndWait();

                        return true;
                    }

                }
            }

            string strMsg = string.Empty;
            // ScanWork_Living is the only worker exempt from the forbidden-user check; IsForbidden
            // fills strMsg, which becomes the error message.
            if (!(worker is ScanWork_Living) && CurrentUserInfo.instance.IsForbidden(ref strMsg))
            {
                m_strErrorMsg = strMsg;
                m_mainWin.EndWait();
                return false;
            }

            if (!worker.PreWork())
            {
                m_strErrorMsg = "工作类执行出现错误：" + worker.ErrorMsg;
                m_mainWin.EndWait();
                return false;
            }

            if (worker.DoWork())
            {
                if (worker.ShowUCInTab)
                {
                    // Post-increment hands out keys 0, 1, 2 and so on; the same value keys the
                    // tab, the dictionary entry and the worker's KeyID.
                    int iCounter = m_iCounter++;
                    m_mainWin.OpenFormInTab(new OpenWinArgs()
                    {
                        Title = worker.Title,
                        UI = worker.UIForm(),
                        Counter = iCounter
                    }
                    );
                    m_dicWorkers[iCounter] = worker;
                    worker.SetKeyID(iCounter);
                }
                // A worker without a tab (print, upload) ends the wait too.
                m_mainWin.EndWait();

                return true;
            }
            else
            {
                // On DoWork failure the error is logged and shown in a message box, whereas the
                // forbidden and PreWork failures only set ErrorMsg.
                m_strErrorMsg = worker.ErrorMsg;
                MyLog.Log(m_strErrorMsg);
                m_mainWin.EndWait();
                MessageHelper.instanse.Error("错误", "工作执行出错：" + m_strErrorMsg);

                return false;
            }
        }

        private int m_iCounter = 0;
        private Dictionary<int, WorkBase> m_dicWorkers = new Dictionary<int, WorkBase>();
        private string m_strErrorMsg = string.Empty;
        /// <summary>
        /// Removes a worker only if its own DoClear agrees; a refusal keeps the entry and returns
        /// false, and an unknown index counts as already cleared.
        /// </summary>
        public bool DoClear(int iIndex)
        {
            if (m_dicWorkers.Keys.Contains(iIndex))
            {
                bool result = m_dicWorkers[iIndex].DoClear();
                if (result)
                {
                    m_dicWorkers.Remove(iIndex);
                }

                return result;
            }
            return true;
        }
    }

    /// <summary>
    /// Per-worker state and virtual hooks; the base hooks pass PreWork and DoClear, give no UI and
    /// fail DoWork, so a subclass has to override DoWork to succeed.
    /// </summary>
    public class WorkBase1
    {
        protected WorkerType m_workType = WorkerType.空;
        public WorkerType WorkType { get { return m_workType; } }
        protected bool m_bShutDownForce = false;
        public bool ShutDownForce { get { return m_bShutDownForce; } set { m_bShutDownForce = value; } }
        protected string m_strHost = string.Empty;
        public string Host { get { return m_strHost; } set { m_strHost = value; } }
        protected string m_strUser = string.Empty;
        protected string m_strUserID = string.Empty;
        protected string m_strErrorMsg = string.Empty;
        public string ErrorMsg { get { return m_strErrorMsg; } }
        protected bool m_bShowUCInTab = true;
        public bool ShowUCInTab { get { return m_bShowUCInTab; } }
        protected NameValueCollection m_QueryColl = null;
        /// <summary>
        /// Setting the collection runs ExtractKeyWorld at once, so a subclass override can derive
        /// KeyWorld and CheckWorld from each newly assigned query.
        /// </summary>
        public NameValueCollection QueryCollection
        {
            get { return m_QueryColl; }
            set { m_QueryColl = value; ExtractKeyWorld(); }
        }
        protected string m_strOriginQueryString = string.Empty;
        public string OriginQueryString { get { return m_strOriginQueryString; } set { m_strOriginQueryString = value; } }
        protected string m_strTitle = string.Empty;
        public string Title { get { return m_strTitle; } set { m_strTitle = value; } }

        protected string m_strKeyWorld = string.Empty;
        public string KeyWorld { get { return m_strKeyWorld; } }
        protected string m_strCheckWorld = string.Empty;
        public string CheckWorld { get { return m_strCheckWorld; } }

        protected virtual void ExtractKeyWorld()
        {

        }

        public virtual System.Windows.Controls.ContentControl UIForm() { return null; }
        public virtual bool DoClear() { return true; }
        public virtual bool PreWork() { return true; }
        public virtual bool DoWork() { return false; }

        public virtual void SetKeyID(int id)
        {
            KeyID = id;
        }

        public int KeyID { get; set; }

        public virtual bool IsForbidden()
        {
            return CurrentUserInfo.instance.IsForbidden();
        }
        public Common.Models.ScanType scanType { get; set; }
    }
}
