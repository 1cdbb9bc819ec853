/*
 * Reuses the EloamScan_Photo2 portrait capture page with a general-purpose camera configured under
 * CameraConfig_CommPhoto2, and overrides its power, reload, property and setting buttons.
 */
using System.Windows;
using VelsaTo.Camera;
using VelsaTo.Notify;
using VelsaTo.Pages.Scan.Eloam;

namespace VelsaTo.Pages.Scan.Comm
{
    /// <summary>
    /// 人像采集（mode=2，增删人员）的通用摄像头页面：EloamScan_Photo2 换用通用摄像头（配置 CameraConfig_CommPhoto2）
    /// </summary>
    public class CommScan_Photo2 : EloamScan_Photo2
    {
        public CommScan_Photo2() : base(new ScanCamera_Comm("CameraConfig_CommPhoto2")) { }

        protected override void btnPower_Click(object sender, RoutedEventArgs e)
        {
            camera.Power();
        }

        protected override void btnReload_Click(object sender, RoutedEventArgs e)
        {
            camera.Restart(null);
        }

        /// <summary>
        /// Left empty, so the property button does nothing for this camera.
        /// </summary>
        protected override void btnProperty_Click(object sender, RoutedEventArgs e)
        {
        }

        protected override void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            // The constructor passes a ScanCamera_Comm to the base, which this cast depends on.
            ScanCamera_Comm comm = (ScanCamera_Comm)camera;
            if (comm.GetVideoDevices().Count == 0)
            {
                MessageHelper.instanse.Info("提示", "请先连接高拍仪设备！");
                return;
            }
            FormConfig_Comm fc = new FormConfig_Comm();
            // Uses the same config key that the constructor gives the camera.
            fc.Name = "CameraConfig_CommPhoto2";
            fc.videoDevices = comm.GetVideoDevices();
            fc.ShowDialog();
        }
    }
}
