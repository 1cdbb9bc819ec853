/*
 * Declares the managed COM interop view of an ActiveX camera control: one dispatch interface whose
 * properties and methods are forwarded through IDispatch by DispId, and one event interface with
 * two matching delegate types. No member has a managed body. The runtime supplies each call, so
 * all behaviour lives in the registered COM component that the Guid attributes identify. Results
 * come back as return values, bools or ref arguments. Any rule about the order of calls belongs to
 * the component and is not checked here.
 */
namespace CANONOCXLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    #region CANONOCXLib - 服务器对象接口

    /// <summary>
    /// Because the interface is IDispatch-only, each call is resolved by its DispId at run time
    /// rather than by its position. Member order here does not matter, but every DispId and the
    /// Guid must match the control's type library exactly; changing one binds to a different member
    /// or fails at call time. FHidden hides the interface from type-library browsers.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("957DD91F-048E-44CE-AAA3-A4C6EEBF0892")]
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface _DCanonOcx
    {
        /// <summary>
        /// These properties travel as dispatch get/put pairs under DispIds 1 to 8. LangID is a
        /// 16-bit short, so a value outside -32768..32767 cannot be assigned without an explicit
        /// cast.
        /// </summary>
        [DispId(1)] short LangID { get; set; }
        [DispId(2)] int CtrlID { get; set; }
        /// <summary>
        /// These bool properties are marshalled as VARIANT_BOOL through IDispatch, where true is -1
        /// and false is 0; C# callers only see bool.
        /// </summary>
        [DispId(3)] bool ShowCross { get; set; }
        [DispId(4)] bool EnableCrop { get; set; }
        [DispId(5)] bool EnableResizeCrop { get; set; }
        [DispId(6)] bool EnableMoveCrop { get; set; }
        [DispId(7)] bool ShowCropMask { get; set; }
        /// <summary>OLE colour (0x00BBGGRR).</summary>
        [DispId(8)] uint CropRectColor { get; set; }
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(9)]
        void SetLicense(int lica, int licaLen, int licb, int licbLen);
        /// <summary>
        /// The outcome comes back as a bool. A false result raises no exception, so callers must
        /// check it themselves.
        /// </summary>
        [DispId(10), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool ConnectToCamera();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(11)]
        void DisconnectCamera();
        [DispId(12), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool VideoOff();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(13)]
        bool VideoOn();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(14)]
        bool VideoOnCallback(int pcontent, int pvideocallback);
        /// <summary>
        /// All four shorts are ref, so C# requires the caller to initialise them before the call
        /// and reads the control's values back from them afterwards. They are 16-bit, like
        /// GetZoomPos and SetZoomPos, so a value read here needs no conversion before it is passed
        /// to SetZoomPos.
        /// </summary>
        [DispId(15), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void GetZoomRange(ref short minZoom, ref short maxZoom, ref short zoomStep, ref short currZoom);
        [DispId(0x10), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short GetZoomPos();
        [DispId(0x11), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetZoomPos(short zoomPos);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x12)]
        bool FocusLock();
        [DispId(0x13), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool FocusUnlock();
        /// <summary>
        /// DispId 20 equals 0x14, so the numbering stays continuous between FocusUnlock (0x13) and
        /// Capture (0x15) even though it is written in decimal.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(20)]
        bool AeAfAwb();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15)]
        bool Capture([MarshalAs(UnmanagedType.BStr)] string filename);
        /// <summary>
        /// Each GetValid* method returns a BSTR, which the runtime converts into a managed string.
        /// Each also takes a ref int that the component can overwrite, so the caller must declare
        /// and initialise that int and read it after the call. Their ids run consecutively from
        /// 0x16 to 0x20, with 30 being 0x1e.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x16)]
        string GetValidShootingMode(ref int pCntIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x17)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetValidExpoComp(ref int pCntIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x18)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetValidFlash(ref int pCntIndex);
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x19), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string GetValidIsoSpeed(ref int pCntIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1a)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetValidPhotoEffect(ref int pCntIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1b)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetValidTv(ref int pCntIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1c)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetValidAv(ref int pCntIndex);
        [DispId(0x1d), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetValidImageSize(ref int pCntIndex);
        [DispId(30), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetValidImageQuality(ref int pCntIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1f)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetValidAwb(ref int pCntIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x20)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetValidAFDistance(ref int pCntIndex);
        /// <summary>
        /// Each Set* method takes a 16-bit index and returns a bool. A larger int must be narrowed
        /// before the call, and a false result raises nothing.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x21)]
        bool SetShootingMode(short index);
        [DispId(0x22), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetExpoComp(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x23)]
        bool SetFlash(short index);
        [DispId(0x24), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetISOSpeed(short index);
        [DispId(0x25), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetPhotoEffect(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x26)]
        bool SetTv(short index);
        [DispId(0x27), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetAv(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(40)]
        bool SetImageSize(short index);
        [DispId(0x29), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetImageQuality(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x2a)]
        bool SetAwb(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x2b)]
        bool SetAFDistance(short index);
        [DispId(0x2c), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SaveParam();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x2d)]
        void ShowPropertyPage();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x2e)]
        bool IsConnected();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x2f)]
        bool Record([MarshalAs(UnmanagedType.BStr)] string lpFileName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x30)]
        void StopRecord();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x31)]
        bool ShowPhoto([MarshalAs(UnmanagedType.BStr)] string lpPhoto, short iDelay);
        /// <summary>
        /// DispIds do not follow source order here: SetVideoRotate is 50 (0x32), SetSaveFormate is
        /// 0x34 and SetCropRect is 0x33. Since dispatch goes by id, this order is harmless, and the
        /// ids must not be renumbered to match it.
        /// </summary>
        [DispId(50), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetVideoRotate(short iRotate);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x34)]
        void SetSaveFormate(short iFormate);
        /// <summary>
        /// SetCropRect takes 16-bit values while GetCropRect returns 32-bit ints by ref. A
        /// rectangle read back with a width of 40000 would become -25536 if cast to short before
        /// being passed here.
        /// </summary>
        [DispId(0x33), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetCropRect(short x, short y, short width, short height);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x35)]
        void GetCropRect(ref int x, ref int y, ref int width, ref int height);
        /// <summary>
        /// SaveCropRect and LoadCropRect take no arguments, so where the rectangle is kept is
        /// decided by the component alone.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x36)]
        void SaveCropRect();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x37)]
        void LoadCropRect();
        /// <summary>
        /// The path is sent as a BSTR; the bool result is the only failure signal the caller gets.
        /// </summary>
        [DispId(0x38), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetCropMask([MarshalAs(UnmanagedType.BStr)] string lpzImgFile);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x39)]
        void SelectVideoOutput(bool ShowVideo, short ViewFinderOut);
        [DispId(0x3a), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void License([MarshalAs(UnmanagedType.BStr)] string lpStrLic, int iPos);
        /// <summary>
        /// GetZoomValue and GetCropValue take a short selector whose accepted values the component
        /// defines. GetZoomValue returns a short while GetCropValue returns an int, so crop results
        /// can exceed the 16-bit range that zoom results are limited to.
        /// </summary>
        [DispId(0x3b), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short GetZoomValue(short iReturnType);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(60)]
        int GetCropValue(short iReturnType);
        /// <summary>
        /// The returned BSTR is converted into one managed string, so the whole result is held in
        /// memory at once. Unlike Capture, no file name is passed.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x3d), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string CaptureToBase64();
        /// <summary>
        /// The width and height are 32-bit here, unlike the 16-bit SetCropRect arguments.
        /// </summary>
        [DispId(0x3e), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetCropImageSize(bool bLockRatio, int nWidth, int nHeight);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x3f)]
        void PauseVideo(bool bPause);
        /// <summary>
        /// The arguments mix sizes: the positions are 32-bit ints, the font size is a 16-bit short
        /// and the text is a BSTR. Every declared argument must be supplied even when bShowAD is
        /// false.
        /// </summary>
        [DispId(0x40), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ShowADString(bool bShowAD, int iPosX, int iPosY, [MarshalAs(UnmanagedType.BStr)] string lpADString, short iFontSize);
        /// <summary>
        /// GetImageWidth and GetImageHeight return 32-bit ints, matching GetCropRect rather than
        /// the short-based setters.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x41)]
        int GetImageWidth();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x42)]
        int GetImageHeight();
        [DispId(0x43), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void RecordSetting(bool bRecVideo, bool bRecSound);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x44)]
        void Mirror(short iMirrorType);
        /// <summary>
        /// -552 is the standard DISPID_ABOUTBOX id used by ActiveX controls, so this call is routed
        /// by that reserved id rather than a control-specific one.
        /// </summary>
        [DispId(-552), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AboutBox();
    }

    #endregion

    #region CANONOCXLib - CanonOcx 事件属性接口
    /// <summary>
    /// ComVisible(false) keeps these delegate types out of any type library exported from this
    /// assembly. Their parameter lists mirror the DblClick and UpdateCrop members of the event
    /// interface below.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DCanonOcxEvents_DblClickEventHandler();

    /// <summary>
    /// The four ints come in the order x, y, width, height, the same order that GetCropRect fills.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DCanonOcxEvents_UpdateCropEventHandler(int x, int y, int width, int height);

    /// <summary>
    /// A dispatch-only event interface, not marked hidden unlike _DCanonOcx. Calls on an
    /// implementation arrive by DispId, so the ids below must stay as declared.
    /// </summary>
    [Guid("CBE97556-8DBF-4B97-8437-EFB50D06CC7B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface _DCanonOcxEvents
    {
        /// <summary>
        /// -601 is the standard DISPID_DBLCLICK stock-event id, so DblClick is matched by that
        /// reserved value.
        /// </summary>
        [DispId(-601)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void DblClick();
        /// <summary>
        /// DispId 1 does not clash with LangID's DispId 1, because each dispatch interface has its
        /// own id space.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void UpdateCrop(int x, int y, int width, int height);
    }
    #endregion
}
