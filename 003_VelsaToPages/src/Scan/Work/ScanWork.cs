/*
 * Sets up and tears down one document-scanning session. PreWork refuses to start while isRunning
 * is set, reads DJBH and opid from the query collection, builds a YwWork that carries the same
 * DJBH, KeyID and user fields, then picks a device control by ScanType and stores it in ScanView.
 * UIForm hands that control to the host. DoClear asks about unuploaded images, records the
 * business history, disposes the control, fires the Dispose callback and runs the base cleanup.
 * PreWork must run before UIForm or DoClear, because ScanView stays unset until then.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Pages.Scan.Comm;
using VelsaTo.Pages.Scan.CSMQ;
using VelsaTo.Pages.Scan.DocCamera;
using VelsaTo.Pages.Scan.Eloam;
using VelsaTo.Pages.Scan.RTXScan;
using System.Windows.Controls;

namespace VelsaTo.Pages.Scan.Work
{
    /// <summary>
    /// 扫描工作
    /// </summary>
    public class ScanWork : ScanWorkBase
    {
        /// <summary>
        /// Set by the hosting page. DoClear reads a true result as images still waiting to upload
        /// and asks the user before closing; a null value skips that question.
        /// </summary>
        public ScanWork.Event CheckUpload { get; set; }
        /// <summary>
        /// Optional callback that DoClear fires after the scan control is disposed and before base
        /// cleanup. It is a property of delegate type, not a disposal method.
        /// </summary>
        public ScanWork.Event Dispose { get; set; }
        /// <summary>
        /// Created anew by each successful PreWork with this session's DJBH, KeyID and user fields,
        /// so it stays null before PreWork.
        /// </summary>
        public YwWork YW = null;

        /// <summary>
        /// 预处理工作
        /// </summary>
        /// <returns></returns>
        public override bool PreWork()
        {
            // Only one scan session may run at a time. Returning false leaves the existing session
            // and ScanView untouched and puts the reason in m_strErrorMsg.
            if (this.isRunning)
            {
                m_strErrorMsg = "已经在执行扫描了，一次只能开展一个扫描工作";
                return false;
            }
            // NameValueCollection returns null for a missing key, so these fields become null when
            // the query lacks DJBH or opid.
            m_strDJBH = m_QueryColl["DJBH"];
            strOperation_id = m_QueryColl["opid"];
            this.YW = new YwWork(this.m_QueryColl)
            {            
                DJBH = this.m_strDJBH,
                KeyID = this.KeyID,
                m_strUser = this.m_strUser,
                m_strUserID = this.m_strUserID
            };
            this.ScanView = this.GetScanControl();
            return true;
        }

        /// <summary>
        /// Each ScanType gets its own control class, wired with KeyID, this work as Node, and the
        /// DJBH. Any unlisted type falls back to CommScan, the same as ScanType.Comm.
        /// </summary>
        UserControl GetScanControl()
        {
            switch (this.ScanType)
            {
                case ScanType.DocCamera:
                    return new UCJYScan() { KeyID = KeyID, Node = this, DJBH = m_strDJBH };
                case ScanType.Eloam:
                    return new EloamScan() { KeyID = KeyID, Node = this, DJBH = m_strDJBH };
                case ScanType.Comm:
                    return new CommScan() { KeyID = KeyID, Node = this, DJBH = m_strDJBH };
                case ScanType.CSMQ_7500Ps:
                    return new CSMQScan() { KeyID = KeyID, Node = this, DJBH = m_strDJBH };
                case ScanType.RTXScan:
                    return new RTXScan.RTXScan() { KeyID = KeyID, Node = this, DJBH = m_strDJBH };
                case ScanType.ACMQ_7530Ps:
                    return new ACMQ.ACMQScan() { KeyID = KeyID, Node = this, DJBH = m_strDJBH };
                default:
                    return new CommScan() { KeyID = KeyID, Node = this, DJBH = m_strDJBH };
            }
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
            // 有未上传的图片时先问是否关闭（页面登记的 CheckUpload，同 ScanWork_Photo）
            if (!m_bShutDownForce && CheckUpload != null && CheckUpload() && System.Windows.Forms.MessageBox.Show("当前业务存在未上传的图片，是否关闭？", "扫描", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.No)
                return false;
            //保存此次扫描业务
            MyIO.SaveBusinessHistory("扫描材料", m_strDJBH);
            // Each cast must match the class that GetScanControl created. ScanType therefore has
            // to stay the same between PreWork and DoClear, or the cast throws
            // InvalidCastException. Unlisted types are cast to CommScan, just as they were built
            // as CommScan.
            switch (this.ScanType)
            {
                case ScanType.DocCamera:
                    ((UCJYScan)ScanView).Dispose();
                    break;
                case ScanType.Eloam:
                    ((EloamScan)ScanView).Dispose();
                    break;
                case ScanType.Comm:
                    ((CommScan)ScanView).Dispose();
                    break;
                case ScanType.CSMQ_7500Ps:
                    ((CSMQScan)ScanView).Dispose();
                    break;
                case ScanType.RTXScan:
                    ((RTXScan.RTXScan)ScanView).Dispose();
                    break;
                case ScanType.ACMQ_7530Ps:
                    ((ACMQ.ACMQScan)ScanView).Dispose();
                    break;
                default:
                    ((CommScan)ScanView).Dispose();
                    break;
            }
            this.Dispose?.Invoke();
            // Base cleanup runs last and only when the user did not cancel. The earlier false
            // return leaves the session and its control alive.
            base.DoClear();
            return true;
        }

        public delegate bool Event();
    }
}
