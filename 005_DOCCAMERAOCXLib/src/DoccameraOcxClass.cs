/*
 * Exposes a native ActiveX control to managed code as a COM class that can be created directly.
 * Every property, method and event accessor is extern, so the runtime routes each call to the
 * native control and no logic or state lives on the managed side. A caller creates an instance and
 * then calls members. Each member's DispId chooses the native member that runs, string arguments
 * cross as BSTRs, and ref arguments let the control write values back. Any required order, such as
 * a start/page/end series or an init/uninit pair, can only be kept by the control, because this
 * class has no fields to track it. Events are wired through the add_/remove_ accessors at the end,
 * which hook handlers to the source interface named on the class.
 */
namespace DOCCAMERAOCXLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// ComImport with this Guid makes `new DoccameraOcxClass()` activate the registered COM class
    /// instead of allocating an ordinary managed object, so construction throws a COMException when
    /// no such class is registered on the machine. ClassInterfaceType.None exposes no generated
    /// class interface, so members are reached through the three interfaces listed. The source
    /// string names a single event interface and ends with the double null that closes the list.
    /// FCanCreate and FControl mark the class as creatable and as a control.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("DOCCAMERAOCXLib._DDoccameraOcxEvents\0\0"), TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl), Guid("AD1E319A-17C9-4C4E-9A58-CB19037118DD")]
    public class DoccameraOcxClass : _DDoccameraOcx, DoccameraOcx, _DDoccameraOcxEvents_Event
    {
        /// <summary>
        /// DispId -501 is the standard OLE stock BackColor property, so containers that set stock
        /// colours reach this member. The uint holds a COM colour value. Both accessors call
        /// straight into the control, so a read returns the control's current value, not a cached
        /// copy.
        /// </summary>
        [DispId(-501)]
        public virtual extern uint BackColor { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// Like every method below, this body comes from the runtime: extern with
        /// MethodImplOptions.InternalCall forwards the call to the native control. PreserveSig
        /// makes the declared return value the native result as it stands, not an HRESULT to be
        /// translated. DispId 1 selects the native member.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)]
        public virtual extern bool bStopPlay();
        /// <summary>
        /// DispIds do not follow declaration order (bSaveTIF uses 23 and bSaveTIFEx uses 7 further
        /// down). Declarations can be moved freely, but a DispId must never be renumbered, because
        /// it alone decides which native member runs.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)]
        public virtual extern bool bStartPlay();
        /// <summary>
        /// Takes no arguments and reports its outcome only through the bool. What a pause does
        /// while nothing is playing is decided by the control.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)]
        public virtual extern bool bPausePlay();
        /// <summary>
        /// Path and name are separate arguments. Each is marshalled as a BSTR that the runtime
        /// allocates for the call and frees afterwards, and a null string crosses as a null BSTR.
        /// Joining or checking the two parts happens natively.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)]
        public virtual extern bool bSaveBMP([MarshalAs(UnmanagedType.BStr)] string filePath, [MarshalAs(UnmanagedType.BStr)] string fileName);
        /// <summary>
        /// Same two-BSTR shape as bSaveBMP. Only the DispId (5) tells the control which save member
        /// was called.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)]
        public virtual extern bool bSaveJPG([MarshalAs(UnmanagedType.BStr)] string filePath, [MarshalAs(UnmanagedType.BStr)] string fileName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(6)]
        public virtual extern bool bSavePNG([MarshalAs(UnmanagedType.BStr)] string filePath, [MarshalAs(UnmanagedType.BStr)] string fileName);
        /// <summary>
        /// DispId 23 sits between 6 and 8 in this listing, while 7 belongs to bSaveTIFEx. Keep each
        /// attribute with its own method when reordering.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(23)]
        public virtual extern bool bSaveTIF([MarshalAs(UnmanagedType.BStr)] string filePath, [MarshalAs(UnmanagedType.BStr)] string fileName);
        /// <summary>
        /// Returns void, so apart from an exception the caller gets no sign of whether the control
        /// did anything.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(8)]
        public virtual extern void displayVideoPara();
        /// <summary>
        /// Two ints passed by value. Nothing on the managed side clamps or checks them, so any
        /// range rule lives in the control. vGetDPI (DispId 11) reads the pair back.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(9)]
        public virtual extern void vSetDPI(int DPI_X, int DPI_Y);
        /// <summary>
        /// Four floats passed by value in R, G, B, WB order. vGetTIFPara returns them through ref
        /// in the same positions.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(10)]
        public virtual extern void vSetTIFPara(float fRPara, float fGPara, float fBPara, float fWBPara);
        /// <summary>
        /// ref lets the control overwrite the caller's variables, which C# requires to be assigned
        /// first. Example: int x = 0, y = 0; ocx.vGetDPI(ref x, ref y); afterwards x and y hold
        /// whatever the control wrote, or still 0 if it wrote nothing.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(11)]
        public virtual extern void vGetDPI(ref int DPI_X, ref int DPI_Y);
        /// <summary>
        /// Same ref pattern as vGetDPI with four floats, in the same argument order as vSetTIFPara,
        /// so values set and values read can be compared position by position.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(12)]
        public virtual extern void vGetTIFPara(ref float fRPara, ref float fGPara, ref float fBPara, ref float fWBPara);
        /// <summary>
        /// Rotation is a 16-bit short, so an int needs an explicit cast and anything outside
        /// -32768..32767 cannot be passed. iGetRotate returns the same type.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(13)]
        public virtual extern void vSetRotate(short Rotate);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(14)]
        public virtual extern short iGetRotate();
        /// <summary>
        /// Four BSTRs in two path/name pairs, the gray pair first and the tif pair second. All four
        /// are strings, so a swapped pair compiles without complaint.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(15)]
        public virtual extern bool bSaveGrayAndTIF([MarshalAs(UnmanagedType.BStr)] string grayPath, [MarshalAs(UnmanagedType.BStr)] string grayName, [MarshalAs(UnmanagedType.BStr)] string tifPath, [MarshalAs(UnmanagedType.BStr)] string tifName);
        /// <summary>
        /// Two BSTRs, the path then the name. The result is only the bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(16)]
        public virtual extern bool bSaveTifToOCR([MarshalAs(UnmanagedType.BStr)] string tifPath, [MarshalAs(UnmanagedType.BStr)] string tifName);
        /// <summary>
        /// The mode is a short. The values the control accepts are defined natively, and this
        /// method only reports acceptance through its bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(17)]
        public virtual extern bool bSetMode(short iMode);
        /// <summary>
        /// Corner coordinates are shorts, limited to -32768..32767. The lGetImageArea getters
        /// further down return ints, so a value read there must be cast back to short before it is
        /// passed here.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(18)]
        public virtual extern bool bSetImageArea(short iX1, short iY1, short iX2, short iY2);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(19)]
        public virtual extern bool bSetIamgeXYZoom(float fImageXYZoom);
        /// <summary>
        /// Quality is a short by value. sGetImageQuality (DispId 21) returns the same type.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(20)]
        public virtual extern void vSetImageQuality(short sImageQuality);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(21)]
        public virtual extern short sGetImageQuality();
        /// <summary>
        /// The window handle is a 32-bit int. An IntPtr such as Control.Handle must be converted
        /// with ToInt32, which throws OverflowException in a 64-bit process if the handle's value
        /// does not fit in 32 bits.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(22)]
        public virtual extern bool bStartPlayEx(int hwnd);
        /// <summary>
        /// Declared here but bound to DispId 7. iMulPageFlag is a short whose meaning the control
        /// defines.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(7)]
        public virtual extern bool bSaveTIFEx([MarshalAs(UnmanagedType.BStr)] string filePath, [MarshalAs(UnmanagedType.BStr)] string fileName, short iMulPageFlag);
        /// <summary>
        /// Read side of a flag whose write side is vSetSkewFlag (DispId 25). Both cross as bool,
        /// with no conversion on the managed side.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(24)]
        public virtual extern bool bGetSkewFlag();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(25)]
        public virtual extern void vSetSkewFlag(bool flag);
        /// <summary>
        /// Getter and setter pair with vSetDelHBFlag (DispId 27). Same bool-in, bool-out shape as
        /// the skew flag.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(26)]
        public virtual extern bool bGetDelHBFlag();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(27)]
        public virtual extern void vSetDelHBFlag(bool bFlag);
        /// <summary>
        /// Same as bStartPlay with an added short rotation. bStartPlay2Ex adds the int window
        /// handle in front, under the same ToInt32 rule as bStartPlayEx.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(28)]
        public virtual extern bool bStartPlay2(short sRotate);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(29)]
        public virtual extern bool bStartPlay2Ex(int hwnd, short sRotate);
        /// <summary>
        /// Takes nothing and returns nothing, so it can only act on state already inside the
        /// control.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(30)]
        public virtual extern void vSetCapturePin();
        /// <summary>
        /// Two BSTRs. bSaveGrayEx (DispId 0x42) is the variant that adds a bit-depth short.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(31)]
        public virtual extern bool bSaveGray([MarshalAs(UnmanagedType.BStr)] string grayPath, [MarshalAs(UnmanagedType.BStr)] string grayName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(32)]
        public virtual extern bool bSaveTifJPG([MarshalAs(UnmanagedType.BStr)] string filePath, [MarshalAs(UnmanagedType.BStr)] string fileName);
        /// <summary>
        /// One full path name plus a short rotation, unlike the save members, which split path and
        /// name.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(33)]
        public virtual extern bool bRotateJpgImage([MarshalAs(UnmanagedType.BStr)] string pathName, short Rotate);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(34)]
        public virtual extern bool bDeleteFile([MarshalAs(UnmanagedType.BStr)] string pathName);
        /// <summary>
        /// The destination comes first and the source second, the reverse of File.Copy(source,
        /// dest). bMoveFile and bReNameFile use the same order, and because both arguments are
        /// strings, a swapped call compiles silently.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(35)]
        public virtual extern bool bCopyFile([MarshalAs(UnmanagedType.BStr)] string toPath, [MarshalAs(UnmanagedType.BStr)] string fromPath);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(36)]
        public virtual extern bool bMoveFile([MarshalAs(UnmanagedType.BStr)] string toPath, [MarshalAs(UnmanagedType.BStr)] string fromPath);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(37)]
        public virtual extern bool bReNameFile([MarshalAs(UnmanagedType.BStr)] string toPath, [MarshalAs(UnmanagedType.BStr)] string fromPath);
        /// <summary>
        /// usPort is a signed short, so a port above 32767 has no positive form. For example, 50000
        /// becomes -15536 under an unchecked cast, and the control sees 50000 only if it reads the
        /// bits as unsigned. bUpLoadImageEx4 and sUpLoadImageEx5 take the port as an int instead.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(38)]
        public virtual extern bool bUpLoadImage([MarshalAs(UnmanagedType.BStr)] string fileName, [MarshalAs(UnmanagedType.BStr)] string serverName, short usPort, [MarshalAs(UnmanagedType.BStr)] string objectName);
        /// <summary>
        /// One BSTR path and a bool result. Any side effect is native.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(39)]
        public virtual extern bool bDispPath([MarshalAs(UnmanagedType.BStr)] string path);
        /// <summary>
        /// The returned BSTR is copied into a managed string and freed by the marshaller. A null
        /// BSTR arrives as null, so callers should test for null as well as for empty. The same
        /// holds for every string-returning member here.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(40)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sGetBarCode([MarshalAs(UnmanagedType.BStr)] string imagePath);
        /// <summary>
        /// The resolution is picked by a short code. vSetResolutionEx (DispId 0x68) adds a device
        /// index in front.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(41)]
        public virtual extern void vSetResolution(short resolutionType);
        /// <summary>
        /// No arguments, so the returned string comes from state held in the control. A null or
        /// empty result follows the rule described at sGetBarCode.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x2a)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sGetBase64();
        /// <summary>
        /// Adds two bools to the bUpLoadImage argument list and keeps its short port, with the same
        /// 32767 limit.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x2b)]
        public virtual extern bool bUpLoadImageEx([MarshalAs(UnmanagedType.BStr)] string fileName, [MarshalAs(UnmanagedType.BStr)] string serverName, short usPort, [MarshalAs(UnmanagedType.BStr)] string objectName, bool bWaitUI, bool bRetUI);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x2d)]
        public virtual extern bool bStartPlayRotate(short Rotate);
        /// <summary>
        /// The short chooses the image type. sGetImageBase64Ex (DispId 0xb0) adds int width and
        /// height.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x2e)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sGetImageBase64(short imageType);
        /// <summary>
        /// First of the PDF Start / ColorPage / BWPage / End members at DispIds 0x2f, 0x30, 0x31
        /// and 50, that is 47 to 50. This class keeps no state, so nothing here stops a page call
        /// before Start or a second Start before End. That sequencing, if any, is enforced
        /// natively.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x2f)]
        public virtual extern bool bSavePDFStart([MarshalAs(UnmanagedType.BStr)] string filePath, [MarshalAs(UnmanagedType.BStr)] string fileName);
        /// <summary>
        /// Takes no image argument, so the page content can only come from the control's current
        /// state. bAddPDFColorPage (0x48) is the variant that takes a file path.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x30)]
        public virtual extern bool bSavePDFColorPage();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x31)]
        public virtual extern bool bSavePDFBWPage();
        /// <summary>
        /// DispId 50 is written in decimal while its neighbours are hex (0x31 = 49, 0x33 = 51). The
        /// attribute sees the same integer in either form.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(50)]
        public virtual extern bool bSavePDFEnd();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x33)]
        public virtual extern void vSetVideoCompressType(short compressType);
        /// <summary>
        /// Returns void. iAutoScan (DispId 0x4a) has the same three arguments but returns a short
        /// code the caller can check.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x34)]
        public virtual extern void AutoScan(short sImageType, [MarshalAs(UnmanagedType.BStr)] string filePath, [MarshalAs(UnmanagedType.BStr)] string fileName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x35)]
        public virtual extern bool bCreateDir([MarshalAs(UnmanagedType.BStr)] string dirPath);
        /// <summary>
        /// A separate native member from bDeleteFile (DispId 34), with the same one-BSTR signature.
        /// Only the DispId distinguishes the two.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x36)]
        public virtual extern bool bDeleteFileForever([MarshalAs(UnmanagedType.BStr)] string pathName);
        /// <summary>
        /// No arguments, so the result reflects state inside the control, with the same null
        /// handling as sGetBarCode.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x37)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sGetBarCodeOnline();
        /// <summary>
        /// Language and file type are short codes defined by the control. The source image and the
        /// output path are full path names.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x38)]
        public virtual extern bool bOCRImage([MarshalAs(UnmanagedType.BStr)] string ImagePathName, short iLanguageType, short iFileType, [MarshalAs(UnmanagedType.BStr)] string filePathName);
        /// <summary>
        /// Two shorts around one BSTR. Font size, colour and position are set by the separate
        /// vSetWaterPrint* members at 0x3d to 0x3f.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x39)]
        public virtual extern void vSetWaterPrint(short iWaterPrintFlag, [MarshalAs(UnmanagedType.BStr)] string sWaterPrintInfo, short iAddTimeFlag);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x3a)]
        public virtual extern void vSetExposure(short iExposure);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x3b)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sOCRImageToString([MarshalAs(UnmanagedType.BStr)] string ImagePathName, short iLanguageType);
        /// <summary>
        /// The port is a string here, not the short used by bUpLoadImage, so it is passed as text.
        /// The user name, password and paths cross as BSTRs. The short result is a status code
        /// whose values are defined natively.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(60)]
        public virtual extern short iUploadFileToFtp([MarshalAs(UnmanagedType.BStr)] string host, [MarshalAs(UnmanagedType.BStr)] string port, [MarshalAs(UnmanagedType.BStr)] string userName, [MarshalAs(UnmanagedType.BStr)] string password, [MarshalAs(UnmanagedType.BStr)] string filePath, [MarshalAs(UnmanagedType.BStr)] string ftpPath, [MarshalAs(UnmanagedType.BStr)] string fileName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x3d)]
        public virtual extern void vSetWaterPrintFontSize(short fontSize);
        /// <summary>
        /// The colour is a plain int passed as is, with no conversion from System.Drawing.Color.
        /// The caller must pack the channels in whatever order the control expects.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x3e)]
        public virtual extern void vSetWaterPrintFontColor(int rgb);
        /// <summary>
        /// Coordinates are shorts, with the same ±32767 limit as bSetImageArea.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x3f)]
        public virtual extern void vSetWaterPrintPos(short x, short y);
        /// <summary>
        /// Returns only a bool. bStartRecEx (DispId 0xc1) adds an audio flag, and bStartRecMp3
        /// (0x90) is a separate member.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x40)]
        public virtual extern bool bStartRec([MarshalAs(UnmanagedType.BStr)] string aviPath);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x41)]
        public virtual extern bool bStopRec();
        /// <summary>
        /// Declared here but bound to DispId 0x2c (44), between bUpLoadImageEx at 0x2b and
        /// bStartPlayRotate at 0x2d. It takes the same arguments as bUpLoadImageEx but returns a
        /// string instead of a bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x2c)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sUpLoadImageEx2([MarshalAs(UnmanagedType.BStr)] string fileName, [MarshalAs(UnmanagedType.BStr)] string serverName, short usPort, [MarshalAs(UnmanagedType.BStr)] string objectName, bool bWaitUI, bool bRetUI);
        /// <summary>
        /// iGrayBpp is a short. The depths the control accepts are decided natively.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x42)]
        public virtual extern bool bSaveGrayEx([MarshalAs(UnmanagedType.BStr)] string grayPath, [MarshalAs(UnmanagedType.BStr)] string grayName, short iGrayBpp);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x43)]
        public virtual extern void vSetBrightness(short iBrightness);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x44)]
        public virtual extern void vSetContrast(short iContrast);
        /// <summary>
        /// A bool setter with no matching getter in this class, so the current value cannot be read
        /// back through it.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x45)]
        public virtual extern void vSetA3To2A4Flag(bool flag);
        /// <summary>
        /// DispId 70 is decimal, between 0x45 (69) and 0x47 (71).
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(70)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sGetDevicesId();
        /// <summary>
        /// Same arguments as iUploadFileToFtp plus a trailing uiFlag bool, with the string port and
        /// the short status code.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x47)]
        public virtual extern short iUploadFileToFtpEx([MarshalAs(UnmanagedType.BStr)] string host, [MarshalAs(UnmanagedType.BStr)] string port, [MarshalAs(UnmanagedType.BStr)] string userName, [MarshalAs(UnmanagedType.BStr)] string password, [MarshalAs(UnmanagedType.BStr)] string filePath, [MarshalAs(UnmanagedType.BStr)] string ftpPath, [MarshalAs(UnmanagedType.BStr)] string fileName, bool uiFlag);
        /// <summary>
        /// A path and a float factor. Unlike bSavePDFColorPage, the image comes from the given
        /// file.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x48)]
        public virtual extern bool bAddPDFColorPage([MarshalAs(UnmanagedType.BStr)] string imagePath, float displayFactor);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x49)]
        public virtual extern bool bAddPDFBWPage([MarshalAs(UnmanagedType.BStr)] string imagePath, float displayFactor);
        /// <summary>
        /// Same arguments as AutoScan. The short return is the only place a result can come back.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x4a)]
        public virtual extern short iAutoScan(short sImageType, [MarshalAs(UnmanagedType.BStr)] string filePath, [MarshalAs(UnmanagedType.BStr)] string fileName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x4b)]
        public virtual extern bool bPrintImage(short pixelType, [MarshalAs(UnmanagedType.BStr)] string imagePath, short imageType);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x4c)]
        public virtual extern bool bPrint();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x4d)]
        public virtual extern bool bSaveTIF24Bit([MarshalAs(UnmanagedType.BStr)] string filePath, [MarshalAs(UnmanagedType.BStr)] string fileName, short iMulPageFlag);
        /// <summary>
        /// Opens the merge group that continues with bSaveMergePage, bSaveMergePageImage and
        /// bSaveMergeEnd. cols is a short, while the column and row gaps are ints.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x4e)]
        public virtual extern bool bSaveMergeStart([MarshalAs(UnmanagedType.BStr)] string filePath, [MarshalAs(UnmanagedType.BStr)] string fileName, short fileType, short cols, int colGap, int rowGap);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x4f)]
        public virtual extern bool bSaveMergePage();
        /// <summary>
        /// DispId 80 in decimal (0x50) closes the merge group. No managed state links it to
        /// bSaveMergeStart.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(80)]
        public virtual extern bool bSaveMergeEnd();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x51)]
        public virtual extern void vSetCutEdgeMode(bool mode);
        /// <summary>
        /// Arguments are ordered left, right, top, bottom, not the left, top, right, bottom order
        /// of a Win32 RECT. Passing a rectangle field by field in RECT order would swap right and
        /// top.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x52)]
        public virtual extern void vSetCutEdgeSize(int left, int right, int top, int bottom);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x53)]
        public virtual extern bool bSaveMergePageImage([MarshalAs(UnmanagedType.BStr)] string image);
        /// <summary>
        /// An int value plus an autoFlag bool. bGetFocus returns the current value and the limits.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x54)]
        public virtual extern void vSetFocus(int focusValue, bool autoFlag);
        /// <summary>
        /// Five ref ints the control can fill: current, min, max, default and step. As with
        /// vGetDPI, they must be initialised first and keep their old values if the control leaves
        /// them unwritten.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x55)]
        public virtual extern bool bGetFocus(ref int curValue, ref int minValue, ref int maxValue, ref int defaultValue, ref int step);
        /// <summary>
        /// Combines the int window handle of bStartPlayEx with a short rotation. The ToInt32
        /// overflow rule applies.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x56)]
        public virtual extern bool bStartPlayRotateEx(int hwnd, short sRotate);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x57)]
        public virtual extern bool bSaveSplitImage([MarshalAs(UnmanagedType.BStr)] string filePath, [MarshalAs(UnmanagedType.BStr)] string fileName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x58)]
        public virtual extern void vSetVideoDispMode(short mode);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x59)]
        public virtual extern bool bStartFace();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(90)]
        public virtual extern bool bStopFace();
        /// <summary>
        /// Zoom in, zoom out and reset take no arguments, so each one acts relative to the zoom
        /// state held in the control.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x5b)]
        public virtual extern void vZoomIn();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x5c)]
        public virtual extern void vZoomOut();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x5d)]
        public virtual extern void vZoomOriginal();
        /// <summary>
        /// A setter and getter pair (DispIds 0x5e and 0x5f) for one bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x5e)]
        public virtual extern void vSetImageDispFlag(bool flag);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x5f)]
        public virtual extern bool bGetImageDispFlag();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x60)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sGetSerialNum();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x61)]
        public virtual extern void vSetZoomMode(short mode);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x62)]
        public virtual extern void vSetDispErrorUiFlag(bool flag);
        /// <summary>
        /// Width and height are ints, wider than the shorts used for image-area corners.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x63)]
        public virtual extern void vSetRecSize(int width, int height);
        /// <summary>
        /// Same short-corner signature as bSetImageArea under a different DispId (100).
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(100)]
        public virtual extern bool bSetImageAreaSFZ(short iX1, short iY1, short iX2, short iY2);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x65)]
        public virtual extern void vSetRemoveGBFlag(bool bFlag);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x66)]
        public virtual extern bool bGetRemoveGBFlag();
        /// <summary>
        /// devIndex selects the device. vSetVideoCompressType (0x33) is the variant without an
        /// index.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x67)]
        public virtual extern void vSetVideoCompressTypeEx(short devIndex, short compressType);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x68)]
        public virtual extern void vSetResolutionEx(short devIndex, short resolutionType);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x69)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sGetVersion();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x6a)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sGetTempPath();
        /// <summary>
        /// Corners are ints here, unlike the shorts of bSetImageArea. The four lGetSelectArea
        /// getters return each corner as an int.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x6b)]
        public virtual extern bool bSetSelectArea(int iX1, int iY1, int iX2, int iY2);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x6c)]
        public virtual extern int lGetSelectAreaX1();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x6d)]
        public virtual extern int lGetSelectAreaY1();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(110)]
        public virtual extern int lGetSelectAreaX2();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x6f)]
        public virtual extern int lGetSelectAreaY2();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x70)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sGetBarCodeEx(int BarcodeType, [MarshalAs(UnmanagedType.BStr)] string imagePath);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x71)]
        public virtual extern bool bDirIsExist([MarshalAs(UnmanagedType.BStr)] string dir);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x72)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string Base64Encode([MarshalAs(UnmanagedType.BStr)] string strFile);
        /// <summary>
        /// A bool switch. lGetFrameLen and bGetFrame follow at 0x74 and 0x75.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x73)]
        public virtual extern void vSetGetFrameSwitch(bool flag);
        /// <summary>
        /// Returns an int length only. The frame data is read with bGetFrame or bGetFrameEx.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x74)]
        public virtual extern int lGetFrameLen();
        /// <summary>
        /// pcData is marshalled both ways as a BSTR. The caller's string goes in, and whatever BSTR
        /// the control leaves is copied into a new managed string that replaces the caller's
        /// reference. plDataLen comes back as an int.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x75)]
        public virtual extern bool bGetFrame([MarshalAs(UnmanagedType.BStr)] ref string pcData, ref int plDataLen);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x76)]
        public virtual extern void vSetCamaraMode(short iCamaraMode);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x77)]
        public virtual extern void vSetRecFileType(short type);
        /// <summary>
        /// DispId 120 is decimal (0x78).
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(120)]
        public virtual extern void vSetRecTimeFlag(short flag);
        /// <summary>
        /// One of four int getters for the image-area corners. Their results need a cast to short
        /// before being passed to bSetImageArea.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x79)]
        public virtual extern int lGetImageAreaX1();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x7a)]
        public virtual extern int lGetImageAreaY1();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x7b)]
        public virtual extern int lGetImageAreaX2();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x7c)]
        public virtual extern int lGetImageAreaY2();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x7d)]
        public virtual extern void vSetCheckSerialFlag(bool flag);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x7e)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sGetProjectName();
        /// <summary>
        /// A one-string setter with a bool result.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x7f)]
        public virtual extern bool bSetMerchantID([MarshalAs(UnmanagedType.BStr)] string id);
        /// <summary>
        /// A string in plus a short mode, with a string result that follows the null rule at
        /// sGetBarCode.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x80)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sGetCheckCode([MarshalAs(UnmanagedType.BStr)] string randVal, short mode);
        /// <summary>
        /// Declared here but bound to DispId 0x8a (138). bSetOcrGroupNumber (0x81) is likewise
        /// declared later than its number suggests.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x8a)]
        public virtual extern void vSetRecFrameRate(short iFrameRate, bool flag);
        /// <summary>
        /// index selects an OCR item. Four short corners and a short language code follow, so every
        /// coordinate is limited to ±32767.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(130)]
        public virtual extern bool bSetOcrItemRect(short index, short x1, short y1, short x2, short y2, short iLanguage);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x83)]
        public virtual extern bool bStartOcrGroup();
        /// <summary>
        /// Reads the item selected by index. The value comes from control state set by the other
        /// OCR-group members, not from an argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x84)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sGetOcrItem(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x85)]
        public virtual extern bool bLoadOcrGroup();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x86)]
        public virtual extern bool bUnLoadOcrGroup();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x87)]
        public virtual extern bool SetOCRVideoPaperSize(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x88)]
        public virtual extern bool bOCROnline(short iLanguageType, short iFileType, [MarshalAs(UnmanagedType.BStr)] string filePathName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x89)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sOCRToString(short iLanguageType);
        /// <summary>
        /// Bound to DispId 0x81 (129), although it is declared after 0x89.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x81)]
        public virtual extern bool bSetOcrGroupNumber(short number);
        /// <summary>
        /// devIndex is a short and so is the result. iGetResolutionY (DispId 140) has the same
        /// shape.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x8b)]
        public virtual extern short iGetResolutionX(short devIndex);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(140)]
        public virtual extern short iGetResolutionY(short devIndex);
        /// <summary>
        /// filePath uses LPWStr, not the BSTR every other string parameter here uses. The runtime
        /// passes a pointer to a null-terminated UTF-16 copy with no length prefix, so an embedded
        /// '\0' ends the string as the control sees it.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x8d)]
        public virtual extern bool bOCRIDPhoto(short direction, [MarshalAs(UnmanagedType.LPWStr)] string filePath, short isOpen);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x8e)]
        public virtual extern void vSetRecX264BPS(short bps);
        /// <summary>
        /// Three shorts by value. vSetRecX264BPS (0x8e) sets the bps short separately.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x8f)]
        public virtual extern void vSetRecX264Para(short preset, short turning, short profile);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x90)]
        public virtual extern bool bStartRecMp3([MarshalAs(UnmanagedType.BStr)] string mp3Path);
        /// <summary>
        /// A pause and resume pair (0x91 and 0x92) with bool results. No managed state records
        /// which one was called last.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x91)]
        public virtual extern bool bPauseRec();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x92)]
        public virtual extern bool bResumeRec();
        /// <summary>
        /// Same shape as SetVideo (0xa8) but returns void. GetCamreCtl reads the setting back
        /// through ref ints.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x93)]
        public virtual extern void vSetCamreCtl(short itype, short value, short setDefault);
        /// <summary>
        /// Width, height and DPI are ints. Input and output are separate full paths.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x94)]
        public virtual extern bool bRevisePictureResolution([MarshalAs(UnmanagedType.BStr)] string inPath, [MarshalAs(UnmanagedType.BStr)] string outPath, int iWidtch, int iHeight, int iDPI);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x95)]
        public virtual extern void vSetWritePrintFont([MarshalAs(UnmanagedType.BStr)] string lfont);
        /// <summary>
        /// DispId 150 is decimal. vRepairEdgeWBFlag (0x97) takes the same pair of shorts.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(150)]
        public virtual extern void vRepairEdgeFlag(short flag, short size);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x97)]
        public virtual extern void vRepairEdgeWBFlag(short flag, short RepairEdgeSize);
        /// <summary>
        /// Window handle, open type and resolution are all ints. bAVPreview is the variant without
        /// a handle, and bStopPreview (0x9a) takes nothing.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x98)]
        public virtual extern bool bAVPreviewHWND(int hwnd, int iCamaraOpenType, int iVideoResolution);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x99)]
        public virtual extern bool bAVPreview(int iCamaraOpenType, int iVideoResolution);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x9a)]
        public virtual extern bool bStopPreview();
        /// <summary>
        /// Same two path/name pair layout as bSaveGrayAndTIF, with the jpg pair first.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x9b)]
        public virtual extern bool bSaveJpgAndTIF([MarshalAs(UnmanagedType.BStr)] string jpgPath, [MarshalAs(UnmanagedType.BStr)] string jpgName, [MarshalAs(UnmanagedType.BStr)] string tifPath, [MarshalAs(UnmanagedType.BStr)] string tifName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x9c)]
        public virtual extern bool bImageDisp([MarshalAs(UnmanagedType.BStr)] string imgPath);
        /// <summary>
        /// Same arguments as bUpLoadImageEx, returning a string instead of a bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x9d)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sUpLoadData([MarshalAs(UnmanagedType.BStr)] string fileName, [MarshalAs(UnmanagedType.BStr)] string serverName, short usPort, [MarshalAs(UnmanagedType.BStr)] string objectName, bool bWaitUI, bool bRetUI);
        /// <summary>
        /// Adds an upLoadData BSTR before the two bools of sUpLoadImageEx2.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x9e)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sUpLoadImageEx3([MarshalAs(UnmanagedType.BStr)] string fileName, [MarshalAs(UnmanagedType.BStr)] string serverName, short usPort, [MarshalAs(UnmanagedType.BStr)] string objectName, [MarshalAs(UnmanagedType.BStr)] string upLoadData, bool bWaitUI, bool bRetUI);
        /// <summary>
        /// bRetUI is a short here, while the same-named parameter is a bool in the other upload
        /// members, so callers pass a number.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x9f)]
        public virtual extern bool bUpLoadData([MarshalAs(UnmanagedType.BStr)] string fileName, [MarshalAs(UnmanagedType.BStr)] string serverName, short usPort, [MarshalAs(UnmanagedType.BStr)] string objectName, bool bWaitUI, short bRetUI);
        /// <summary>
        /// No arguments and no result.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(160)]
        public virtual extern void ResizeVideoWindow();
        /// <summary>
        /// The second parameter shares its name with the Base64Encode method at DispId 0x72. Here
        /// it is just the second string argument, passed after fileName.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xa1)]
        public virtual extern bool Base64Decode([MarshalAs(UnmanagedType.BStr)] string fileName, [MarshalAs(UnmanagedType.BStr)] string Base64Encode);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xa2)]
        public virtual extern bool OpenFile([MarshalAs(UnmanagedType.BStr)] string fileName);
        /// <summary>
        /// The port is an int, so values up to 65535 pass without the short wrap described at
        /// bUpLoadImage. The upload type is a short and its parameters are a string.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xa3)]
        public virtual extern bool bUpLoadImageEx4([MarshalAs(UnmanagedType.BStr)] string fileName, [MarshalAs(UnmanagedType.BStr)] string serverName, int usPort, [MarshalAs(UnmanagedType.BStr)] string objectName, short upLoadType, [MarshalAs(UnmanagedType.BStr)] string upLoadPara, bool bWaitUI, bool bRetUI);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xa4)]
        public virtual extern bool bTWSelectDevice();
        /// <summary>
        /// hideUI, colorType and fileType are ints passed by value. The int result is the control's
        /// status code.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xa5)]
        public virtual extern int iTWGetImage(int hideUI, int colorType, int fileType, [MarshalAs(UnmanagedType.BStr)] string imagePath, [MarshalAs(UnmanagedType.BStr)] string imageName);
        /// <summary>
        /// IsGray is a bool and compress is an int code. Input and output are full paths.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xa6)]
        public virtual extern bool bMultiTIF([MarshalAs(UnmanagedType.BStr)] string inPath, bool IsGray, int compress, [MarshalAs(UnmanagedType.BStr)] string outPath);
        /// <summary>
        /// Fills five ref ints (value, Min, Max, Default, step) for the setting chosen by itype.
        /// SetVideo takes a short value, so a value above 32767 read here cannot be written back
        /// unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xa7)]
        public virtual extern bool GetVideo(short itype, ref int value, ref int Min, ref int Max, ref int Default, ref int step);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xa8)]
        public virtual extern bool SetVideo(short itype, short value, short setDefault);
        /// <summary>
        /// Same ref layout as GetVideo. Its write side, vSetCamreCtl, also takes shorts, so the
        /// same 32767 limit applies.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xa9)]
        public virtual extern bool GetCamreCtl(short itype, ref int value, ref int Min, ref int Max, ref int Default, ref int step);
        /// <summary>
        /// Adds a trailing short fileinfo to the bOCRImage argument list.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(170)]
        public virtual extern bool bImageHandle([MarshalAs(UnmanagedType.BStr)] string ImagePathName, short iLanguageType, short iFileType, [MarshalAs(UnmanagedType.BStr)] string filePathName, short fileinfo);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xab)]
        public virtual extern bool bMakePdf([MarshalAs(UnmanagedType.BStr)] string ImagePathName, [MarshalAs(UnmanagedType.BStr)] string filePathName, short fileinfo);
        /// <summary>
        /// type is a short code that selects the output format natively.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xac)]
        public virtual extern bool ImageFormatConversion([MarshalAs(UnmanagedType.BStr)] string inPath, [MarshalAs(UnmanagedType.BStr)] string outPath, short type);
        /// <summary>
        /// The widest upload member: an int port, a short upload type, parameter and cookie
        /// strings, and two bools. The result follows the null rule at sGetBarCode.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xad)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sUpLoadImageEx5([MarshalAs(UnmanagedType.BStr)] string fileName, [MarshalAs(UnmanagedType.BStr)] string serverName, int usPort, [MarshalAs(UnmanagedType.BStr)] string objectName, short upLoadType, [MarshalAs(UnmanagedType.BStr)] string upLoadPara, [MarshalAs(UnmanagedType.BStr)] string cookie, bool bWaitUI, bool bRetUI);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xae)]
        public virtual extern void vSetUpLoadImageCode(int codeType);
        /// <summary>
        /// Void despite taking a path, so outcome is visible only through exceptions or files on
        /// disk.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xaf)]
        public virtual extern void OnBMPTOTIF([MarshalAs(UnmanagedType.BStr)] string path);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xb0)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sGetImageBase64Ex(short imageType, int imageWidth, int imageHeight);
        /// <summary>
        /// Same left, right, top, bottom order as vSetCutEdgeSize, not the order of a Win32 RECT.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xb1)]
        public virtual extern void vSetFaceRect(int left, int right, int top, int bottom);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xb2)]
        public virtual extern void vSetIDCardMergeMode(int iIDCardMergeMode);
        /// <summary>
        /// Uses a string port like the FTP upload members and returns a short status code.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xb3)]
        public virtual extern short iDownloadFileFromFtp([MarshalAs(UnmanagedType.BStr)] string host, [MarshalAs(UnmanagedType.BStr)] string port, [MarshalAs(UnmanagedType.BStr)] string userName, [MarshalAs(UnmanagedType.BStr)] string password, [MarshalAs(UnmanagedType.BStr)] string ftpPath, [MarshalAs(UnmanagedType.BStr)] string savePath, [MarshalAs(UnmanagedType.BStr)] string fileName, bool uiFlag);
        /// <summary>
        /// Server URL, CA file name and upload file name are BSTRs. The short result is a native
        /// code.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(180)]
        public virtual extern short iUpLoadImageByHttps([MarshalAs(UnmanagedType.BStr)] string serverUrl, [MarshalAs(UnmanagedType.BStr)] string CAFileName, [MarshalAs(UnmanagedType.BStr)] string fileName, bool bWaitUI, bool bRetUI);
        /// <summary>
        /// Paired by name with iUnInitFaceMatch (DispId 0xd9) and with the InitFaceMatchEvent
        /// accessors below. The int result is the control's own code.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xb5)]
        public virtual extern int iInitFaceMatch(int mode);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xb6)]
        public virtual extern int iReadIDC();
        /// <summary>
        /// No arguments, so the match uses state held in the control. lFaceMatch (0xb8) takes an
        /// image path.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xb7)]
        public virtual extern int lFingerMatch();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xb8)]
        public virtual extern int lFaceMatch([MarshalAs(UnmanagedType.BStr)] string imagePath);
        /// <summary>
        /// Five BSTRs and a bool result. Everything the call does is native.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xb9)]
        public virtual extern bool bOpenPhotographsExe([MarshalAs(UnmanagedType.BStr)] string serverName, [MarshalAs(UnmanagedType.BStr)] string serverPort, [MarshalAs(UnmanagedType.BStr)] string reqUrl, [MarshalAs(UnmanagedType.BStr)] string cookie, [MarshalAs(UnmanagedType.BStr)] string baseFileName);
        /// <summary>
        /// DispId -552 is the standard OLE stock AboutBox method, which containers invoke to show
        /// the control's about dialog.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(-552)]
        public virtual extern void AboutBox();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xba)]
        public virtual extern int iDownloadFileFromHttp([MarshalAs(UnmanagedType.BStr)] string url, [MarshalAs(UnmanagedType.BStr)] string path);
        /// <summary>
        /// Two image paths and an int result whose scale is defined natively.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xbb)]
        public virtual extern int lImageMatch([MarshalAs(UnmanagedType.BStr)] string image1, [MarshalAs(UnmanagedType.BStr)] string image2);
        /// <summary>
        /// DispId 0xbc (188) is declared before InitOcrEngine at 190.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xbc)]
        public virtual extern bool UnLoadOcrEngine();
        /// <summary>
        /// isSet acts as a switch. Width and height are floats, not the ints used by vSetRecSize.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xbd)]
        public virtual extern void vSetSavePictureSize(bool isSet, float width, float height);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(190)]
        public virtual extern bool InitOcrEngine();
        /// <summary>
        /// pcData is an OLE_HANDLE carried as a 32-bit int by value, so only that number crosses,
        /// not a buffer. plDataLen is the only value the control can write back.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xbf)]
        public virtual extern bool bGetFrameEx([ComAliasName("stdole.OLE_HANDLE")] int pcData, ref int plDataLen);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xc0)]
        public virtual extern void vSetRecSizeMode(int mode);
        /// <summary>
        /// path is a BSTR and haveAudio is a bool. bStopRec ends recording.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xc1)]
        public virtual extern bool bStartRecEx([MarshalAs(UnmanagedType.BStr)] string path, bool haveAudio);
        /// <summary>
        /// nPort is an int and the photo path a BSTR. The getters that follow (GetName through
        /// GetBirthDate) take no arguments, so what they return comes from state inside the
        /// control, not from anything passed to them.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xc2)]
        public virtual extern int ReadCard(int nPort, [MarshalAs(UnmanagedType.BStr)] string szPhotoPath);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xc3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetName();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xc4)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetSex();
        /// <summary>
        /// Returns a short. GetSex at 0xc4 returns a string.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xc5)]
        public virtual extern short GetSexN();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xc6)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetFolk();
        /// <summary>
        /// Returns a short. GetFolk at 0xc6 returns a string.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xc7)]
        public virtual extern short GetFolkN();
        /// <summary>
        /// DispId 200 is written in decimal.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(200)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetCode();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xc9)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetBirthYear();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xca)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetBirthMonth();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xcb)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetBirthDay();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xcc)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetAddress();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xcd)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetAgency();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xce)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetValid();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xcf)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetValidBegin();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xd0)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetValidEnd();
        /// <summary>
        /// Returns an int code. GetNewAddress (DispId 210) reads by an int index.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xd1)]
        public virtual extern int ReadNewAppMsg();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(210)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetNewAddress(int iIndex);
        /// <summary>
        /// Returns the data as a BSTR string, not a byte array. GetJPGPhotobuf (0xd4) has the same
        /// shape.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xd3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetPhotobuf();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xd4)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetJPGPhotobuf();
        /// <summary>
        /// iPrintType is an int and the result an int code.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xd5)]
        public virtual extern int PrintCard(int iPrintType);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xd6)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetFPData();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xd7)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetSAMID();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xd8)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetBirthDate();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xd9)]
        public virtual extern int iUnInitFaceMatch(int mode);
        /// <summary>
        /// An int port setter. lGetIDCardPort (0xdb) reads the value back.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xda)]
        public virtual extern void vSetIDCardPort(int nPort);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xdb)]
        public virtual extern int lGetIDCardPort();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(220)]
        public virtual extern bool bStartPlay3(short sRotate);
        /// <summary>
        /// Adds an int suffixType to the iTWGetImage arguments.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xdd)]
        public virtual extern int iTWGetImageEx(int hideUI, int colorType, int fileType, [MarshalAs(UnmanagedType.BStr)] string imagePath, [MarshalAs(UnmanagedType.BStr)] string imageName, int suffixType);
        /// <summary>
        /// Path and format in, one string out. Any list inside that string is encoded by the
        /// control.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xde)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sGetAllFormatFiles([MarshalAs(UnmanagedType.BStr)] string path, [MarshalAs(UnmanagedType.BStr)] string format);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xdf)]
        public virtual extern short iGetPaperStatue();
        /// <summary>
        /// The port is an int here, unlike the string port of iUploadFileToFtp. bAutoCreate is the
        /// last argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xe0)]
        public virtual extern int UploadToFtpServerCtrl([MarshalAs(UnmanagedType.BStr)] string szLocalPath, [MarshalAs(UnmanagedType.BStr)] string szServerPath, [MarshalAs(UnmanagedType.BStr)] string szUserName, [MarshalAs(UnmanagedType.BStr)] string szUserPwd, int nPort, [MarshalAs(UnmanagedType.BStr)] string szVirPath, bool bAutoCreate);
        /// <summary>
        /// Paired with bUnInitLivingBody (0xe2) and the InitLivingBodyEvent accessors.
        /// bLivingBodyDetect takes two float thresholds.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xe1)]
        public virtual extern bool bInitLivingBody();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xe2)]
        public virtual extern bool bUnInitLivingBody();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xe3)]
        public virtual extern bool bLivingBodyDetect(float visThreshold, float nirThreshold);
        /// <summary>
        /// index is a short. bStopPlay4 (0xe5) takes nothing.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xe4)]
        public virtual extern bool bStartPlay4(short index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xe5)]
        public virtual extern bool bStopPlay4();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(230)]
        public virtual extern bool bStartPlay5(short sRotate);
        /// <summary>
        /// lInitLiveAction, lStartLiveAction and bSetLiveActionItem sit alongside the
        /// ShowLiveActionTipMessage event below. The int results are native codes.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xe7)]
        public virtual extern int lInitLiveAction();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xe8)]
        public virtual extern int lStartLiveAction();
        /// <summary>
        /// type is an int here, while sCustomOCRTemplate (0xea) takes its type as a short.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xe9)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sOCRRecognizeIDCard([MarshalAs(UnmanagedType.BStr)] string imagePath, [MarshalAs(UnmanagedType.BStr)] string headerFilePath, int type);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xea)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string sCustomOCRTemplate([MarshalAs(UnmanagedType.BStr)] string imagePath, [MarshalAs(UnmanagedType.BStr)] string headerFilePath, short type);
        /// <summary>
        /// Unlike the other vSet members, this one returns a bool, so its result can be checked.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xeb)]
        public virtual extern bool vSetWaterPrintPhoto(short iflag, [MarshalAs(UnmanagedType.BStr)] string filePath, int iposX, int iposY);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xec)]
        public virtual extern bool bSetLiveActionItem(short index, short flag);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xed)]
        public virtual extern bool bStartPlay6(short sRotate);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xee)]
        public virtual extern bool bIsFindFace();
        /// <summary>
        /// mode is an int. lDecryptPhoto (DispId 240) takes the same arguments.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xef)]
        public virtual extern int lEncryptPhoto([MarshalAs(UnmanagedType.BStr)] string inFilePath, [MarshalAs(UnmanagedType.BStr)] string outFilePath, int mode);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(240)]
        public virtual extern int lDecryptPhoto([MarshalAs(UnmanagedType.BStr)] string inFilePath, [MarshalAs(UnmanagedType.BStr)] string outFilePath, int mode);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xf1)]
        public virtual extern bool bFileIsExist([MarshalAs(UnmanagedType.BStr)] string filePath);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xf2)]
        public virtual extern short getVideoCaptureFilter(short index);
        /// <summary>
        /// Returns a short code despite its b prefix, so test it as a number, not as a bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xf3)]
        public virtual extern short bSplitPicture([MarshalAs(UnmanagedType.BStr)] string filePath, [MarshalAs(UnmanagedType.BStr)] string outPath, short mode);
        /// <summary>
        /// filepaths is a single BSTR. How it separates several paths is decided natively.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xf4)]
        public virtual extern short iMergePictures([MarshalAs(UnmanagedType.BStr)] string filepaths, [MarshalAs(UnmanagedType.BStr)] string filePath, short type, [MarshalAs(UnmanagedType.BStr)] string outFilePath);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xf5)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetEnglishName();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xf6)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetPassportCode();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xf7)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetPassportSignFrequency();
        /// <summary>
        /// add_/remove_ are the accessors behind the events of _DDoccameraOcxEvents_Event, and C#
        /// += and -= on that interface call them. The runtime connects the handler to the event
        /// interface named in ComSourceInterfaces, so events raised by the control invoke the
        /// delegate.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void add_ShowLiveActionTipMessage(_DDoccameraOcxEvents_ShowLiveActionTipMessageEventHandler handler);
        /// <summary>
        /// Unhooks the handler. The same delegate instance, or an equal one, must be passed for the
        /// removal to take effect.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void remove_ShowLiveActionTipMessage(_DDoccameraOcxEvents_ShowLiveActionTipMessageEventHandler handler);
        /// <summary>
        /// Accessor pair for the event named alongside iInitFaceMatch. It uses the same hooking as
        /// ShowLiveActionTipMessage.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void add_InitFaceMatchEvent(_DDoccameraOcxEvents_InitFaceMatchEventEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void remove_InitFaceMatchEvent(_DDoccameraOcxEvents_InitFaceMatchEventEventHandler handler);
        /// <summary>
        /// Accessor pair for the event named alongside bInitLivingBody, with the same add/remove
        /// rules as the other events.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void add_InitLivingBodyEvent(_DDoccameraOcxEvents_InitLivingBodyEventEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void remove_InitLivingBodyEvent(_DDoccameraOcxEvents_InitLivingBodyEventEventHandler handler);
    }
}
