// Stand-in for AxASAppComLib.AxASAppCom, the AnySign signing ActiveX control: a plain control with no AnySign client behind it.
using System.ComponentModel;
using System.Windows.Forms;

namespace AxASAppComLib
{
    /// <summary>
    /// No AnySign client is installed here: every call fails with NotInstalled (strings come back empty), so nothing is signed
    /// and no business package is made.
    /// </summary>
    public class AxASAppCom : Control, ISupportInitialize
    {
        /// <summary>The error every call reports: the AnySign client is missing.</summary>
        private const long NotInstalled = -1;

        public void BeginInit() { }
        public void EndInit() { }
        public long AS_InitSign(int certType) { return NotInstalled; }
        public long AS_SetBusinessParam(int type, string value) { return NotInstalled; }
        public string AS_Base64Encode(string text, string charset) { return ""; }
        public string AS_ReadFile(string base64Path) { return ""; }
        public long AS_SetPdfGenerateData(int type, string data, string option) { return NotInstalled; }
        public long AS_SetSignerInfo(string name, string idType, string idNumber) { return NotInstalled; }
        public long AS_SetPosXY(int left, int bottom, int right, int top, int page) { return NotInstalled; }
        public long AS_SetSignEvidenceData(string evidenceJson) { return NotInstalled; }
        public string AS_GetBusinessString() { return ""; }
        public long AS_GetLastError() { return NotInstalled; }
    }
}
