/*
 * A scan work node for portrait capture. PreWork refuses to start while a scan is running.
 * Otherwise it reads DJBH and opid from m_QueryColl, builds a YwWork_Photo3 that carries the key,
 * host and user taken from the base class, and creates the scan control. DoClear asks the user
 * before closing when the page's CheckUpload reports pending images, then records history, invokes
 * the page's Dispose delegate and clears the base.
 */
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using System.Windows.Controls;

namespace VelsaTo.Pages.Scan.Work
{
    public class ScanWork_Photo3 : PhotoWorkBase
    {
        public delegate bool Event();

        protected UserControl ScanView = null;
        public YwWork_Photo3 YW = null;
        public Event CheckUpload { get; set; }
        public Event Dispose { get; set; }
        private string m_strDJBH;
        private string strOperation_id;

        public string Type = "";

        public override bool PreWork()
        {
            if (isRunning)
            {
                m_strErrorMsg = "已经在执行扫描了，一次只能开展一个扫描工作";
                return false;
            }

            m_strDJBH = m_QueryColl["DJBH"];
            strOperation_id = m_QueryColl["opid"];

            YW = new YwWork_Photo3(m_QueryColl);
            YW.m_strDJBH = m_strDJBH;

            YW.KeyID = base.KeyID;
            YW.m_strHost = base.Host;
            YW.m_strUser = base.m_strUser;
            YW.m_strUserID = base.m_strUserID;

            ScanView = GetScanControl();

            return true;
        }

        private UserControl GetScanControl()
        {
            // Both branches build the same CommScan_Photo3, so ScanType does not currently change
            // which control is returned.
            switch (ScanType)
            {
                case ScanType.USB37 :
                    // USB摄像
                    return new Comm.CommScan_Photo3() { KeyID = KeyID, Node = this, DJBH = m_strDJBH };

                default:
                    return new Comm.CommScan_Photo3() { KeyID = KeyID, Node = this, DJBH = m_strDJBH };
            }
        }

        public override ContentControl UIForm()
        {
            // This builds a new control on every call, so the form returned here is a separate
            // instance from the ScanView created in PreWork.
            return GetScanControl();
        }

        public override bool DoClear()
        {
            // 有未上传的图片时先问是否关闭（页面登记的 CheckUpload，同 ScanWork_Photo）
            if (!m_bShutDownForce && CheckUpload != null && CheckUpload() && System.Windows.Forms.MessageBox.Show("当前业务存在未上传的图片，是否关闭？", "扫描", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.No)
                return false;
            // History is recorded only after the user agrees to close, or when the shutdown is
            // forced.
            MyIO.SaveBusinessHistory("人像采集", m_strDJBH);
            // Dispose here is a delegate property assigned by the page, not IDisposable. It is
            // invoked only when set, and its bool result is ignored.
            if (Dispose != null) Dispose();
            base.DoClear();

            return true;
        }
    }
}
