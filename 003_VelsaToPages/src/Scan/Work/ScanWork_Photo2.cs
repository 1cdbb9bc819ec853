/*
 * Runs a second portrait photo session variant built on the Photo2 classes. PreWork refuses to
 * start while isRunning is set, reads DJBH and opid, builds a YwWork_Photo2 with DJBH, KeyID, Host
 * and user fields, and stores a device control in ScanView. UIForm supplies a control from
 * GetScanControl. DoClear may ask about unuploaded images, then saves the business history, fires
 * the Dispose callback and runs base cleanup.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Pages.Scan.Comm;
using VelsaTo.Pages.Scan.CSMQ;
using VelsaTo.Pages.Scan.DocCamera;
using VelsaTo.Pages.Scan.Eloam;
using SouthCameraScan;
using System;
using System.Windows.Controls;

namespace VelsaTo.Pages.Scan.Work
{
    /// <summary>
    /// 扫描工作 人像采集
    /// </summary>
    public class ScanWork_Photo2 : PhotoWorkBase
    {
        public string Type = "";
        /// <summary>
        /// Set by the hosting page. A true result means images are still waiting to upload, and
        /// DoClear then asks before closing.
        /// </summary>
        public ScanWork_Photo2.Event CheckUpload { get; set; }
        /// <summary>
        /// Optional callback that DoClear fires after the history is saved and before base cleanup.
        /// </summary>
        public ScanWork_Photo2.Event Dispose { get; set; }
        protected UserControl ScanView = null;
        public YwWork_Photo2 YW = null;
        /// <summary>
        /// Filled by PreWork from the DJBH and opid query values; the DJBH also keys the saved
        /// history entry.
        /// </summary>
        string m_strDJBH;
        string strOperation_id;//操作编码

        /// <summary>
        /// 预处理工作
        /// </summary>
        public override bool PreWork()
        {
            if (this.isRunning)
            {
                // Only one session at a time; the reason is left in m_strErrorMsg.
                m_strErrorMsg = "已经在执行扫描了，一次只能开展一个扫描工作";
                return false;
            }
            m_strDJBH = m_QueryColl["DJBH"];
            strOperation_id = m_QueryColl["opid"];
            this.YW = new YwWork_Photo2(this.m_QueryColl)
            {
                m_strDJBH = this.m_strDJBH,
                KeyID = this.KeyID,
                m_strHost = this.Host,
                m_strUser = this.m_strUser,
                m_strUserID = this.m_strUserID
            };
            this.ScanView = this.GetScanControl();
            return true;
        }

        UserControl GetScanControl()
        {
            // Only DocCamera and Eloam get their own Photo2 controls; Comm and every other
            // ScanType use CommScan_Photo2.
            switch (this.ScanType)
            {
                case ScanType.DocCamera:
                    return new UCJYScan_Photo2() { KeyID = KeyID, Node = this, DJBH = m_strDJBH };
                case ScanType.Eloam:
                    return new EloamScan_Photo2() { KeyID = KeyID, Node = this, DJBH = m_strDJBH };
                case ScanType.Comm:
                    return new CommScan_Photo2() { KeyID = KeyID, Node = this, DJBH = m_strDJBH };
                default:
                    return new CommScan_Photo2() { KeyID = KeyID, Node = this, DJBH = m_strDJBH };
            }
        }

        /// <summary>
        /// 获取扫描控件
        /// </summary>
        /// <returns></returns>
        public override ContentControl UIForm()
        {
            // Builds a control through GetScanControl on each call, using the current ScanType,
            // KeyID and DJBH.
            return GetScanControl();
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
            MyIO.SaveBusinessHistory("人像采集", m_strDJBH);
            // Reached only when closing goes ahead, either forced, with nothing left to upload, or
            // confirmed by the user.
            this.Dispose?.Invoke();
            base.DoClear();
            return true;
        }

        public delegate bool Event();
    }
}
