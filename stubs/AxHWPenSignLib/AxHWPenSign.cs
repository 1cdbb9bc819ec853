// Stand-in for AxHWPenSignLib.AxHWPenSign, the Hanwang pen pad ActiveX control: a plain control with no pad behind it.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace AxHWPenSignLib
{
    /// <summary>
    /// No pen pad is attached here: HWInitialize reports failure, nothing is ever signed or confirmed, and there is no signature image.
    /// </summary>
    public class AxHWPenSign : Control
    {
        /// <summary>Opening the pad fails (-1): no device.</summary>
        public int HWInitialize() { return -1; }
        public int HWFinalize() { return 0; }
        public int HWSetBkColor(int color) { BackColor = Color.FromArgb(color); return 0; }
        public int HWSetCtlFrame(int width, int color) { return 0; }
        public int HWSetFilePath(string path) { return 0; }
        public int HWSetExtWndHandleCSharp(IntPtr handles) { return 0; }
        public int HWClearPenSign() { return 0; }
        /// <summary>Never confirmed (-1): no strokes come from a pad.</summary>
        public int HWIsConfirm() { return -1; }
        /// <summary>No signature: null.</summary>
        public string HWGetBase64Stream(int format) { return null; }
    }
}
