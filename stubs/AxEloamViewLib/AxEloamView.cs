// Stand-in for AxEloamViewLib.AxEloamView, the eloam camera view ActiveX control: a plain Control with the called members. No device is here: the device list is empty, init, open, scan and the property page fail; closing has nothing left open.
using System.Drawing;
using System.Windows.Forms;
using eloamComLib;

namespace AxEloamViewLib
{
    public class AxEloamView : Control
    {
        public AxEloamView() { BackColor = Color.Black; }

        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>The attached cameras: none here.</summary>
        public EloamDevice[] GetDevices() => new EloamDevice[0];
        public bool InitDev() => false;
        public bool DeInitDev() => true;
        public bool OpenVideo(int index) => false;
        public bool CloseVideo(int index) => true;
        public int GetResolutionNumber(int index) => 0;
        public string GetResolution(int index, int resolution) => null;
        public void SetResolution(int index, int resolution) { }
        public void VideoRotate(int index, int rotate) { }
        public void Deskew(int index, bool on) { }
        public bool Scan(int index, string fileName, int type) => false;
        public bool ShowProperty(int index) => false;
        public void SetState(int state) { }
        public void SetState(int index, bool select) { }
        /// <summary>Background colour as 0x00BBGGRR.</summary>
        public void SetBkColor(int color) => BackColor = ColorTranslator.FromWin32(color);
    }
}
