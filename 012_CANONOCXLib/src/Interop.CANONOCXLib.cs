/*
 * Exposes a COM ActiveX control to .NET through one class that stands in for the COM object and a
 * second class that receives the control's event callbacks. Creating the control class with new
 * makes the runtime create the COM object named by its Guid attribute. Every property and method
 * is extern with a runtime-supplied body, so each call goes to the control through its dispatch
 * ID. Events run the other way: the control calls DblClick or UpdateCrop on the sink, which
 * forwards to whichever delegate sits in its public fields. The only managed state is those
 * delegate fields and the integer beside them.
 */
namespace CANONOCXLib
{

    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The sink implements the event interface so the control can call into it. FHidden keeps it
    /// out of type browsers, and ClassInterface None stops the runtime from adding a class
    /// interface, so COM sees only the event interface.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _DCanonOcxEvents_SinkHelper : _DCanonOcxEvents
    {
        /// <summary>
        /// Delegate run on each double-click callback; while it is null the callback does nothing.
        /// </summary>
        public _DCanonOcxEvents_DblClickEventHandler m_DblClickDelegate;
        /// <summary>
        /// Delegate run on each UpdateCrop callback; it receives the four integers unchanged.
        /// </summary>
        public _DCanonOcxEvents_UpdateCropEventHandler m_UpdateCropDelegate;
        /// <summary>
        /// Public integer that the constructor sets to 0; the sink itself never reads or changes it
        /// afterwards, so its meaning comes from whichever caller assigns it.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Called by the control; runs the double-click delegate when one is attached.
        /// </summary>
        public void DblClick()
        {
            // A callback that arrives before any handler is attached, or after the field is
            // cleared, returns quietly instead of throwing a NullReferenceException back across
            // the COM boundary.
            if (m_DblClickDelegate != null)
            {
                m_DblClickDelegate.Invoke();
            }
        }

        /// <summary>
        /// Called by the control with four integers, which are passed to the crop delegate in the
        /// same order; a call with (10, 20, 300, 200) reaches the handler as a=10, b=20, c=300,
        /// d=200.
        /// </summary>
        public void UpdateCrop(int a, int b, int c, int d)
        {
            // Same null guard as DblClick: with no handler the callback is a no-op.
            if (m_UpdateCropDelegate != null)
            {
                m_UpdateCropDelegate.Invoke(a, b, c, d);
            }
        }

        /// <summary>
        /// Internal, so only code in this assembly can build a sink.
        /// </summary>
        internal _DCanonOcxEvents_SinkHelper()
        {
            // Starts with the integer at zero and no handlers, so every callback is ignored until
            // a delegate is assigned.
            m_dwCookie = 0;
            m_DblClickDelegate = null;
            m_UpdateCropDelegate = null;
        }
    }


    /// <summary>
    /// ComImport with the Guid makes new on this class create the COM object of that class ID
    /// instead of a managed object. FControl and FCanCreate mark it in the type library as a
    /// control that can be created. ComSourceInterfaces names the event interface in a
    /// null-separated list that ends with the double null. ClassInterface None keeps members
    /// reachable only through the three implemented interfaces.
    /// </summary>
    [ComImport]
    [Guid("7F7CC7E9-279F-44E2-AA86-4FEB85400D8F")]
    [TypeLibType(TypeLibTypeFlags.FControl | TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("CANONOCXLib._DCanonOcxEvents\0\0")]
    public class CanonOcxClass : _DCanonOcx, CanonOcx, _DCanonOcxEvents_Event
    {
        /// <summary>
        /// Each property is extern with runtime-supplied accessors, so every read or write calls
        /// the control through its dispatch ID and nothing is cached in managed code. The accessors
        /// lack PreserveSig, so a failing HRESULT from the control surfaces as a managed exception.
        /// </summary>
        [DispId(1)]
        public virtual extern short LangID { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(2)]
        public virtual extern int CtrlID { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(3)]
        public virtual extern bool ShowCross { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(4)]
        public virtual extern bool EnableCrop { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(5)]
        public virtual extern bool EnableResizeCrop { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(6)]
        public virtual extern bool EnableMoveCrop { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(7)]
        public virtual extern bool ShowCropMask { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// The colour is carried as an unsigned 32-bit value; the control decides how the bits are
        /// read.
        /// </summary>
        [DispId(8)]
        public virtual extern uint CropRectColor { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// Each method from here on carries PreserveSig, so its result is passed back as the
        /// control returns it instead of being checked as an HRESULT. Callers must test the bool
        /// results themselves, and void methods give no sign of failure.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(9)]
        public virtual extern void SetLicense(int lica, int licaLen, int licb, int licbLen);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(10)]
        public virtual extern bool ConnectToCamera();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(11)]
        public virtual extern void DisconnectCamera();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(12)]
        public virtual extern bool VideoOff();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(13)]
        public virtual extern bool VideoOn();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(14)]
        public virtual extern bool VideoOnCallback(int pcontent, int pvideocallback);
        /// <summary>
        /// All four shorts are passed by reference, so C# requires them to be assigned before the
        /// call, and the control can write its values into them.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(15)]
        public virtual extern void GetZoomRange(ref short minZoom, ref short maxZoom, ref short zoomStep, ref short currZoom);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(16)]
        public virtual extern short GetZoomPos();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(17)]
        public virtual extern bool SetZoomPos(short zoomPos);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(18)]
        public virtual extern bool FocusLock();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(19)]
        public virtual extern bool FocusUnlock();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(20)]
        public virtual extern bool AeAfAwb();
        /// <summary>
        /// The file name crosses as a BSTR that the marshaler allocates for the call and frees
        /// afterwards.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(21)]
        public virtual extern bool Capture([MarshalAs(UnmanagedType.BStr)] string filename);
        /// <summary>
        /// Each GetValid method returns a BSTR that the marshaler copies into a managed string and
        /// then frees. The int is passed by reference, so after the call it holds whatever value
        /// the control left in it.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(22)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetValidShootingMode(ref int pCntIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(23)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetValidExpoComp(ref int pCntIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(24)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetValidFlash(ref int pCntIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(25)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetValidIsoSpeed(ref int pCntIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(26)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetValidPhotoEffect(ref int pCntIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(27)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetValidTv(ref int pCntIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(28)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetValidAv(ref int pCntIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(29)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetValidImageSize(ref int pCntIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(30)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetValidImageQuality(ref int pCntIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(31)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetValidAwb(ref int pCntIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(32)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetValidAFDistance(ref int pCntIndex);
        /// <summary>
        /// Each Set method takes a 16-bit index, so values must lie between -32768 and 32767. An
        /// int must be cast, and an unchecked cast of 40000 wraps to -25536.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(33)]
        public virtual extern bool SetShootingMode(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(34)]
        public virtual extern bool SetExpoComp(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(35)]
        public virtual extern bool SetFlash(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(36)]
        public virtual extern bool SetISOSpeed(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(37)]
        public virtual extern bool SetPhotoEffect(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(38)]
        public virtual extern bool SetTv(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(39)]
        public virtual extern bool SetAv(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(40)]
        public virtual extern bool SetImageSize(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(41)]
        public virtual extern bool SetImageQuality(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(42)]
        public virtual extern bool SetAwb(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(43)]
        public virtual extern bool SetAFDistance(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(44)]
        public virtual extern void SaveParam();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(45)]
        public virtual extern void ShowPropertyPage();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(46)]
        public virtual extern bool IsConnected();
        /// <summary>
        /// Like Capture, this passes the path as a BSTR, and the bool result is the only report of
        /// success.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(47)]
        public virtual extern bool Record([MarshalAs(UnmanagedType.BStr)] string lpFileName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(48)]
        public virtual extern void StopRecord();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(49)]
        public virtual extern bool ShowPhoto([MarshalAs(UnmanagedType.BStr)] string lpPhoto, short iDelay);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(50)]
        public virtual extern void SetVideoRotate(short iRotate);
        /// <summary>
        /// Dispatch IDs, not declaration order, identify members: this method uses 52 and the next
        /// uses 51, and swapping the two numbers would send each call to the other member.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(52)]
        public virtual extern void SetSaveFormate(short iFormate);
        /// <summary>
        /// Takes 16-bit values, while GetCropRect returns 32-bit ints, so a width of 40000 that is
        /// read back cannot be passed in again unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(51)]
        public virtual extern void SetCropRect(short x, short y, short width, short height);
        /// <summary>
        /// The four ints are passed by reference and must be assigned before the call; the control
        /// can overwrite them with the rectangle.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(53)]
        public virtual extern void GetCropRect(ref int x, ref int y, ref int width, ref int height);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(54)]
        public virtual extern void SaveCropRect();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(55)]
        public virtual extern void LoadCropRect();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(56)]
        public virtual extern bool SetCropMask([MarshalAs(UnmanagedType.BStr)] string lpzImgFile);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(57)]
        public virtual extern void SelectVideoOutput(bool ShowVideo, short ViewFinderOut);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(58)]
        public virtual extern void License([MarshalAs(UnmanagedType.BStr)] string lpStrLic, int iPos);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(59)]
        public virtual extern short GetZoomValue(short iReturnType);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(60)]
        public virtual extern int GetCropValue(short iReturnType);
        /// <summary>
        /// The returned BSTR is copied into a managed string and freed by the marshaler; no file
        /// path is involved.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(61)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string CaptureToBase64();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(62)]
        public virtual extern void SetCropImageSize(bool bLockRatio, int nWidth, int nHeight);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(63)]
        public virtual extern void PauseVideo(bool bPause);
        /// <summary>
        /// The text crosses as a BSTR along with 32-bit positions, and the font size is limited to
        /// the 16-bit range.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(64)]
        public virtual extern void ShowADString(bool bShowAD, int iPosX, int iPosY, [MarshalAs(UnmanagedType.BStr)] string lpADString, short iFontSize);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(65)]
        public virtual extern int GetImageWidth();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(66)]
        public virtual extern int GetImageHeight();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(67)]
        public virtual extern void RecordSetting(bool bRecVideo, bool bRecSound);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(68)]
        public virtual extern void Mirror(short iMirrorType);
        /// <summary>
        /// -552 is the standard dispatch ID for an ActiveX about box, so hosts that look for that
        /// ID find this method.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(-552)]
        public virtual extern void AboutBox();
        /// <summary>
        /// Add and remove accessors for the event-subscription interface, with bodies supplied by
        /// the runtime; subscribing or unsubscribing through that interface's DblClick event ends
        /// up here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void add_DblClick(_DCanonOcxEvents_DblClickEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void remove_DblClick(_DCanonOcxEvents_DblClickEventHandler handler);
        /// <summary>
        /// UpdateCrop subscriptions take the four-integer handler type, and the matching remove
        /// method below detaches it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void add_UpdateCrop(_DCanonOcxEvents_UpdateCropEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void remove_UpdateCrop(_DCanonOcxEvents_UpdateCropEventHandler handler);
    }
}
