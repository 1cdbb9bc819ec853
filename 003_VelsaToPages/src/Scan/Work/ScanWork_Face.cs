/*
 * Runs a face capture session with a UCJYScan_Face control. PreWork builds the control with the
 * userid query value and Host, UIForm returns it, and DoClear disposes it before base cleanup.
 * Every branch of DoClear and GetScanType ends at UCJYScan_Face, so the chosen ScanType does not
 * change the outcome here.
 */
using VelsaTo.Common;
using VelsaTo.Common.Models;
using VelsaTo.Pages.Scan.Comm;
using VelsaTo.Pages.Scan.CSMQ;
using VelsaTo.Pages.Scan.DocCamera;
using VelsaTo.Pages.Scan.Eloam;
using System;
using System.Windows.Controls;

namespace VelsaTo.Pages.Scan.Work
{
    /// <summary>
    /// 扫描工作 活体检测
    /// </summary>
    public class ScanWork_Face : LivingWorkBase
    {
        /// <summary>
        /// Holds null until PreWork and then the UCJYScan_Face it creates, which is why DoClear can
        /// cast it to that class.
        /// </summary>
        protected UserControl ScanView = null;

        /// <summary>
        /// 预处理工作
        /// </summary>
        public override bool PreWork()
        {
            // Refuses a second session while one runs and leaves the reason in m_strErrorMsg.
            if (this.isRunning)
            {
                m_strErrorMsg = "已经在执行人脸上传了，一次只能开展一个扫描工作";
                return false;
            }
            this.ScanView = new UCJYScan_Face() { UserID = m_QueryColl["userid"], Host = this.Host }; //扫描前端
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
            // All four branches cast to UCJYScan_Face, so disposal works for any ScanType as long
            // as PreWork ran. Before PreWork, ScanView is null and the call throws.
            switch (this.ScanType)
            {
                case ScanType.DocCamera:
                    ((UCJYScan_Face)ScanView).Dispose();
                    break;
                case ScanType.Eloam:
                    ((UCJYScan_Face)ScanView).Dispose();
                    break;
                case ScanType.Comm:
                    ((UCJYScan_Face)ScanView).Dispose();
                    break;
                default:
                    ((UCJYScan_Face)ScanView).Dispose();
                    break;
            }
            
            base.DoClear();
            return true;
        }
        /// <summary>
        /// Resolves the control class by name. Type.GetType with a name that is not
        /// assembly-qualified searches only the calling assembly and the core library. The true
        /// argument makes it throw TypeLoadException instead of returning null when the type is not
        /// found.
        /// </summary>
        public Type GetScanType() {
            switch (this.ScanType)
            {
                case ScanType.DocCamera:
                    return Type.GetType("VelsaTo.Pages.Scan.DocCamera.UCJYScan_Face", true);
                case ScanType.Eloam:
                    return Type.GetType("VelsaTo.Pages.Scan.DocCamera.UCJYScan_Face", true);
                case ScanType.Comm:
                    return Type.GetType("VelsaTo.Pages.Scan.DocCamera.UCJYScan_Face", true);
                default:
                    return Type.GetType("VelsaTo.Pages.Scan.DocCamera.UCJYScan_Face", true);
            }
        }
    }
}
