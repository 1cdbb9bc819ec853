// Stand-in for AxIKEYCONTROLLib.AxIkeyControl, the iKey1000 USB-key ActiveX control, as a plain WinForms Control.
// No key is plugged in: the serial number is empty.
using System.ComponentModel;
using System.Windows.Forms;

namespace AxIKEYCONTROLLib
{
    public class AxIkeyControl : Control, ISupportInitialize
    {
        public void BeginInit() { }

        public void EndInit() { }

        public string getSerialNumber() => string.Empty;
    }
}
