// Stand-in for Pegasus TwainPro 4 (PegasusImaging.WinForms.TwainPro4): no TWAIN scanner is to be had, so the source manager lists none and a session cannot open.
using System;

namespace PegasusImaging.WinForms.TwainPro4
{
    public enum tagenumCapability { CAP_PIXELTYPE, CAP_BITDEPTH, ICAP_PIXELTYPE, ICAP_BITORDER, ICAP_XRESOLUTION, ICAP_YRESOLUTION, ICAP_SUPPORTEDSIZES, ICAP_BRIGHTNESS, ICAP_CONTRAST }
    public enum tagenumCapType { CAP_TYPE_ONEVALUE, CAP_TYPE_ENUMERATION, CAP_TYPE_RANGE, CAP_TYPE_ARRAY, TYPEVALUE = CAP_TYPE_ONEVALUE, TWCAP_ONEVALUE = CAP_TYPE_ONEVALUE }

    public delegate void PostScanEventdotNet(int classPtr, int objID, bool Cancel);

    /// <summary>Licence unlock: the stand-in holds no valid key, so every code is refused.</summary>
    public static class UnlockPICTwainPro
    {
        public static void PS_Unlock(int pw1, int pw2, int pw3, int pw4) { throw new UnauthorizedAccessException("TwainPro: unlock code refused"); }
    }

    public class PICTwainPro
    {
        const string NoSource = "没有TWAIN数据源";

        public event PostScanEventdotNet PostScandotNet;

        public int hParentWnd { get; set; }
        public bool ShowUI { get; set; }
        public bool SaveMultiPage { get; set; }
        public string ErrorString { get; private set; } = string.Empty;

        public void OpenDSM() { }
        public int DataSourceCount { get { return 0; } }
        /// <summary>Name of a source; empty for an index with no source.</summary>
        public string DataSourceList_Get(int index) { return string.Empty; }
        public int CurrentDataSource { get { return -1; } }
        public void SetDataSource(int index) { Fail(); }
        public void OpenSession() { Fail(); }
        public void StartSession() { Fail(); }
        public void CloseSession() { }
        public void SaveFile(string fileName) { Fail(); }

        /// <summary>
        /// The capability chosen here is kept but never read: CapSupported is always false and
        /// every Cap value zero for any capability. TwainPro instead asks the open source about the
        /// selected capability.
        /// </summary>
        public tagenumCapability Capability { get; set; }
        public bool CapSupported { get { return false; } }
        public tagenumCapType CapType { get { return tagenumCapType.CAP_TYPE_ONEVALUE; } }
        public int CapValue { get { return 0; } }
        public int CapMin { get { return 0; } }
        public int CapMax { get { return 0; } }
        public int CapNumItems { get { return 0; } }
        public int CapItem_Get(int index) { throw new ArgumentOutOfRangeException("index"); }
        public string CapDesc_Get(int index) { throw new ArgumentOutOfRangeException("index"); }
        public tagenumCapType CapTypeOut { get; set; }
        public int CapValueOut { get; set; }
        public void SetCapOut() { Fail(); }

        void Fail()
        {
            ErrorString = NoSource;
            throw new InvalidOperationException(NoSource);
        }
    }
}
