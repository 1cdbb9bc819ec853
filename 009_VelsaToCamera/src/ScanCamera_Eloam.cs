/*
 * Uses the same control-based camera as ScanCamera_CSMQ but keeps its settings under the
 * CameraConfig_Eloam type, and Restart without an argument loads them again through LoadConfig.
 * RGB packs a colour with red in the low byte, e.g. RGB(255, 0, 0) = 0xFF.
 */
using AxEloamViewLib;
using VelsaTo.Common.Helpers;
using VelsaTo.Camera.Config;

namespace VelsaTo.Camera
{
    /// <summary>
    /// 良田摄像头：与银天大拍同为 EloamView 控件，配置另存 CameraConfig_Eloam.json
    /// </summary>
    public class ScanCamera_Eloam : ScanCamera_CSMQ
    {
        public ScanCamera_Eloam()
        {
            // Runs after the base constructor, so config ends up as the Eloam settings.
            config = LoadConfig();
        }

        private static CameraConfig_CSMQ LoadConfig() => MySetting.Get<CameraConfig_CSMQ>(new CameraConfig_Eloam(), "Camera");

        /// <summary>
        /// 摄像头控件
        /// </summary>
        public AxEloamView eloamView => axEloamView;

        /// <summary>
        /// 控件使用的颜色值 0x00BBGGRR
        /// </summary>
        public int RGB(int r, int g, int b) => r | (g << 8) | (b << 16);

        /// <summary>
        /// 设备列表（eloamComLib.EloamDevice[]）
        /// </summary>
        public object GetVideoDevices() => axEloamView.GetDevices();

        public override bool Restart(object config = null) => base.Restart(config ?? LoadConfig());
    }
}
