/*
 * Runs a comparison scan session around one UCJYScan_Compare control. PreWork creates the control
 * and gives it ID_NUM, Host, SQRBH, CONNECTIONID, SQRXM and DJBH from the query, plus KeyID as
 * WinKey. UIForm returns that control, and DoClear disposes it before base cleanup.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Pages.Scan.Comm;
using VelsaTo.Pages.Scan.DocCamera;
using SouthCameraScan;
using System.Windows.Controls;

namespace VelsaTo.Pages.Scan.Work
{
    /// <summary>
    /// 扫描工作 比对
    /// </summary>
    public class ScanWork_Compare : CompareWorkBase
    {
        protected UCJYScan_Compare ScanView = null;
        /// <summary>
        /// Keeps KeyID and the control's WinKey equal. It dereferences ScanView, so calling it
        /// before PreWork throws NullReferenceException.
        /// </summary>
        public override void SetKeyID(int id)
        {
            this.KeyID = id;//调用公共方法
            this.ScanView.WinKey = id;
        }
        /// <summary>
        /// 预处理工作
        /// </summary>
        public override bool PreWork()
        {
            // Refuses a second session while one runs, stores the reason in m_strErrorMsg and
            // builds no new control.
            if (this.isRunning)
            {
                m_strErrorMsg = "已经在执行人脸上传了，一次只能开展一个扫描工作";
                return false;
            }
            this.ScanView = new UCJYScan_Compare();
            this.ScanView.SetArgs(m_QueryColl["ID_NUM"], this.Host, m_QueryColl["SQRBH"], m_QueryColl["CONNECTIONID"]);
            this.ScanView.SQRXM = m_QueryColl["SQRXM"];
            this.ScanView.DJBH = m_QueryColl["DJBH"];
            this.ScanView.WinKey = this.KeyID;
            return true;
        }
        /// <summary>
        /// 获取扫描控件
        /// </summary>
        /// <returns></returns>
        public override ContentControl UIForm()
        {
            return ScanView;
        }

        /// <summary>
        /// 清理工作
        /// </summary>
        /// <returns></returns>
        public override bool DoClear()
        {
            ((UCJYScan_Compare)ScanView).Dispose();
            // Base cleanup follows disposal, and this method reports true whatever happens.
            base.DoClear();
            return true;
        }
    }
}
