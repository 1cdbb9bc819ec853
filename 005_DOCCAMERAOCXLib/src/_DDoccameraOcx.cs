/*
 * Exposes a COM automation control to managed code as a dispatch-only interface, so each call is
 * late-bound. The runtime turns a method call into IDispatch::Invoke with that member's DispId,
 * packs the arguments into VARIANTs and unpacks the result. No member has a managed body, so an
 * instance exists only as a runtime-callable wrapper around the control, obtained for this
 * interface's Guid. Many members take no arguments, such as the page, end, stop, print and plain
 * Get members. They can only work on state the control object keeps between calls, so the order of
 * calls on one instance matters. Values given to the vSet members likewise stay inside that
 * object, not in managed code.
 */
namespace DOCCAMERAOCXLib {
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System;
    
    
    /// <summary>
    /// Binding rests on the Guid and the DispIds, not on the order of members. Because the
    /// interface is IDispatch-only, members can be reordered without effect, but changing a Guid or
    /// a DispId sends calls to a different member or makes them fail. ComImport means the runtime
    /// expects no managed implementation. FHidden only marks the interface as not for display in
    /// type browsers.
    /// </summary>
    [Guid("E8680F4C-8EE4-435F-897C-69D2D574E38F")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    [ComImport()]
    public interface _DDoccameraOcx {
        
        /// <summary>OLE colour (0x00BBGGRR) at the standard BackColor DispId.</summary>
        [DispId(-501)]
        uint BackColor { get; set; }
        
        /// <summary>
        /// Takes no arguments, so it acts on whatever playback state the control currently holds.
        /// The Boolean result arrives as a VARIANT_BOOL, where zero becomes false and any other
        /// value becomes true.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStopPlay();
        
        /// <summary>
        /// The plain start form, with no window, rotation or index argument. bStartPlayEx,
        /// bStartPlay2, bStartPlay2Ex, bStartPlayRotate and the numbered variants add those
        /// arguments.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStartPlay();
        
        /// <summary>
        /// Like bStartPlay and bStopPlay, this takes no arguments, so it works on the same internal
        /// playback state rather than anything passed in.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bPausePlay();
        
        /// <summary>
        /// Folder and file name travel as two separate BSTRs, and the control combines them.
        /// Separators, extensions and empty strings are therefore not handled in managed code. A
        /// null string goes across as a null BSTR.
        /// </summary>
        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveBMP(
            [MarshalAs(UnmanagedType.BStr)] string filePath, 
            [MarshalAs(UnmanagedType.BStr)] string fileName);
        
        /// <summary>
        /// Same folder-plus-name split as bSaveBMP. The output format is chosen by which member is
        /// called, not by an argument.
        /// </summary>
        [DispId(5)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveJPG(
            [MarshalAs(UnmanagedType.BStr)] string filePath, 
            [MarshalAs(UnmanagedType.BStr)] string fileName);
        
        /// <summary>
        /// Same two-string convention as bSaveBMP and bSaveJPG, reached through DispId 6.
        /// </summary>
        [DispId(6)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSavePNG(
            [MarshalAs(UnmanagedType.BStr)] string filePath, 
            [MarshalAs(UnmanagedType.BStr)] string fileName);
        
        /// <summary>
        /// Uses DispId 23 even though it sits among DispIds 4 to 6. The runtime dispatches by that
        /// number, so where it is declared makes no difference.
        /// </summary>
        [DispId(23)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveTIF(
            [MarshalAs(UnmanagedType.BStr)] string filePath, 
            [MarshalAs(UnmanagedType.BStr)] string fileName);
        
        /// <summary>
        /// Void and argument-free, so nothing comes back. A failure shows up only if Invoke itself
        /// returns an error HRESULT, which the runtime raises as an exception.
        /// </summary>
        [DispId(8)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void displayVideoPara();
        
        /// <summary>
        /// Both values go out as 32-bit VT_I4 arguments. vGetDPI reads the pair back through ref
        /// parameters in the same order.
        /// </summary>
        [DispId(9)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetDPI(int DPI_X, int DPI_Y);
        
        /// <summary>
        /// Four single-precision values sent as VT_R4. vGetTIFPara declares the same four in the
        /// same order.
        /// </summary>
        [DispId(10)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetTIFPara(float fRPara, float fGPara, float fBPara, float fWBPara);
        
        /// <summary>
        /// The ref parameters are by-reference VARIANT arguments, and they are this member's
        /// outputs. After the call the caller's two ints hold what the control wrote, and the
        /// method returns nothing itself.
        /// </summary>
        [DispId(11)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vGetDPI(ref int DPI_X, ref int DPI_Y);
        
        /// <summary>
        /// Parameter order matches vSetTIFPara: three colour factors, then fWBPara. C# requires the
        /// four variables to be assigned before they are passed by ref.
        /// </summary>
        [DispId(12)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vGetTIFPara(
            ref float fRPara, ref float fGPara, ref float fBPara, ref float fWBPara);
        
        /// <summary>
        /// Rotation is a 16-bit short sent as VT_I2, and iGetRotate returns the same type. Values
        /// outside -32768 to 32767 cannot be expressed on either side.
        /// </summary>
        [DispId(13)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetRotate(short Rotate);
        
        /// <summary>
        /// Reads a short with no arguments. bStartPlay2, bStartPlayRotate and bStartPlay5 instead
        /// take a rotation as an argument when they start.
        /// </summary>
        [DispId(14)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short iGetRotate();
        
        /// <summary>
        /// Two independent folder-and-name pairs go out in one call, and the only result is a
        /// single bool. A false result therefore does not say which of the two writes failed.
        /// </summary>
        [DispId(15)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveGrayAndTIF(
            [MarshalAs(UnmanagedType.BStr)] string grayPath, 
            [MarshalAs(UnmanagedType.BStr)] string grayName, 
            [MarshalAs(UnmanagedType.BStr)] string tifPath, 
            [MarshalAs(UnmanagedType.BStr)] string tifName);
        
        /// <summary>
        /// Uses the folder-plus-name pair convention of the other save members, with one bool
        /// result.
        /// </summary>
        [DispId(16)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveTifToOCR(
            [MarshalAs(UnmanagedType.BStr)] string tifPath, 
            [MarshalAs(UnmanagedType.BStr)] string tifName);
        
        /// <summary>
        /// The mode is a short code interpreted inside the control. Nothing on this side limits its
        /// range beyond the limits of a 16-bit value.
        /// </summary>
        [DispId(17)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSetMode(short iMode);
        
        /// <summary>
        /// Two corner points given as shorts, each limited to -32768 to 32767. bSetSelectArea takes
        /// four coordinates as ints, and lGetImageAreaX1 to lGetImageAreaY2 read coordinates back
        /// as ints.
        /// </summary>
        [DispId(18)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSetImageArea(short iX1, short iY1, short iX2, short iY2);
        
        /// <summary>
        /// A single factor sent as VT_R4. Dispatch uses DispId 19, so the member name only matters
        /// to managed callers.
        /// </summary>
        [DispId(19)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSetIamgeXYZoom(float fImageXYZoom);
        
        /// <summary>
        /// Quality is a short code. sGetImageQuality returns a short under a different DispId.
        /// </summary>
        [DispId(20)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetImageQuality(short sImageQuality);
        
        /// <summary>
        /// Argument-free read of a short, the counterpart by name of vSetImageQuality.
        /// </summary>
        [DispId(21)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short sGetImageQuality();
        
        /// <summary>
        /// The window handle parameter is declared int. A managed handle held as IntPtr, such as a
        /// form's Handle, must be converted to int before the call.
        /// </summary>
        [DispId(22)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStartPlayEx(int hwnd);
        
        /// <summary>
        /// DispId 7, although it is declared long after bSaveTIF at DispId 23. Its only difference
        /// from bSaveTIF's signature is the trailing short iMulPageFlag. bSaveTIF24Bit has exactly
        /// the same parameters.
        /// </summary>
        [DispId(7)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveTIFEx(
            [MarshalAs(UnmanagedType.BStr)] string filePath, 
            [MarshalAs(UnmanagedType.BStr)] string fileName, short iMulPageFlag);
        
        /// <summary>
        /// Reads a Boolean flag with no arguments. The value set through vSetSkewFlag is held by
        /// the control.
        /// </summary>
        [DispId(24)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bGetSkewFlag();
        
        /// <summary>
        /// A managed bool goes out as VARIANT_BOOL: true is sent as -1 and false as 0.
        /// </summary>
        [DispId(25)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetSkewFlag(bool flag);
        
        /// <summary>
        /// Getter half of a flag pair with vSetDelHBFlag, returned as VARIANT_BOOL.
        /// </summary>
        [DispId(26)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bGetDelHBFlag();
        
        /// <summary>
        /// Setter half of the DelHB pair. Its bool parameter is marshalled the same way as in
        /// vSetSkewFlag.
        /// </summary>
        [DispId(27)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetDelHBFlag(bool bFlag);
        
        /// <summary>
        /// Combines starting with a rotation given as a short, in the same type used by vSetRotate.
        /// </summary>
        [DispId(28)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStartPlay2(short sRotate);
        
        /// <summary>
        /// Takes both a window handle declared int and a rotation. bStartPlayEx takes the handle
        /// alone and bStartPlay2 the rotation alone.
        /// </summary>
        [DispId(29)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStartPlay2Ex(int hwnd, short sRotate);
        
        /// <summary>
        /// Void and argument-free. Any effect stays within the control's internal state.
        /// </summary>
        [DispId(30)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetCapturePin();
        
        /// <summary>
        /// Folder-plus-name save. bSaveGrayEx adds a short for bits per pixel and uses a separate
        /// DispId.
        /// </summary>
        [DispId(31)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveGray(
            [MarshalAs(UnmanagedType.BStr)] string grayPath, 
            [MarshalAs(UnmanagedType.BStr)] string grayName);
        
        /// <summary>
        /// Folder-plus-name save under DispId 32. Its signature matches bSaveJPG, but it is
        /// dispatched separately.
        /// </summary>
        [DispId(32)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveTifJPG(
            [MarshalAs(UnmanagedType.BStr)] string filePath, 
            [MarshalAs(UnmanagedType.BStr)] string fileName);
        
        /// <summary>
        /// Operates on an existing file given as one full path, not the folder/name split the save
        /// members use. The rotation uses the short type of vSetRotate.
        /// </summary>
        [DispId(33)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bRotateJpgImage(
            [MarshalAs(UnmanagedType.BStr)] string pathName, short Rotate);
        
        /// <summary>
        /// Takes one full path. bDeleteFileForever has the same signature but uses DispId 54, so
        /// the two reach different code in the control.
        /// </summary>
        [DispId(34)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bDeleteFile([MarshalAs(UnmanagedType.BStr)] string pathName);
        
        /// <summary>
        /// The first parameter is named toPath and the second fromPath, the reverse of
        /// File.Copy(source, destination). Positional arguments must follow this declared order.
        /// </summary>
        [DispId(35)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bCopyFile(
            [MarshalAs(UnmanagedType.BStr)] string toPath, 
            [MarshalAs(UnmanagedType.BStr)] string fromPath);
        
        /// <summary>
        /// Same toPath-then-fromPath order as bCopyFile.
        /// </summary>
        [DispId(36)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bMoveFile(
            [MarshalAs(UnmanagedType.BStr)] string toPath, 
            [MarshalAs(UnmanagedType.BStr)] string fromPath);
        
        /// <summary>
        /// Same toPath-then-fromPath order as bCopyFile and bMoveFile.
        /// </summary>
        [DispId(37)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bReNameFile(
            [MarshalAs(UnmanagedType.BStr)] string toPath, 
            [MarshalAs(UnmanagedType.BStr)] string fromPath);
        
        /// <summary>
        /// usPort is a signed 16-bit VT_I2 here, so only 0 to 32767 fit as positive values.
        /// bUpLoadImageEx4, sUpLoadImageEx5 and UploadToFtpServerCtrl take their port as int.
        /// </summary>
        [DispId(38)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bUpLoadImage(
            [MarshalAs(UnmanagedType.BStr)] string fileName, 
            [MarshalAs(UnmanagedType.BStr)] string serverName, short usPort, 
            [MarshalAs(UnmanagedType.BStr)] string objectName);
        
        /// <summary>
        /// A single path string with a bool result.
        /// </summary>
        [DispId(39)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bDispPath([MarshalAs(UnmanagedType.BStr)] string path);
        
        /// <summary>
        /// Takes the image path and returns a BSTR, which the runtime converts to a managed string.
        /// sGetBarCodeEx puts an int type code before the path, and sGetBarCodeOnline takes no
        /// path.
        /// </summary>
        [DispId(40)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sGetBarCode([MarshalAs(UnmanagedType.BStr)] string imagePath);
        
        /// <summary>
        /// Takes a resolution code only, with no device index. vSetResolutionEx adds a short
        /// devIndex first, and iGetResolutionX and iGetResolutionY take that index to read values
        /// back.
        /// </summary>
        [DispId(41)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetResolution(short resolutionType);
        
        /// <summary>
        /// Takes no arguments, so it encodes whatever image state the control holds.
        /// sGetImageBase64 adds a type code, sGetImageBase64Ex adds width and height, and
        /// Base64Encode takes a file path instead.
        /// </summary>
        [DispId(42)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sGetBase64();
        
        /// <summary>
        /// Extends bUpLoadImage with two trailing bools, sent as VARIANT_BOOL. The port is still a
        /// short.
        /// </summary>
        [DispId(43)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bUpLoadImageEx(
            [MarshalAs(UnmanagedType.BStr)] string fileName, 
            [MarshalAs(UnmanagedType.BStr)] string serverName, short usPort, 
            [MarshalAs(UnmanagedType.BStr)] string objectName, bool bWaitUI, 
            bool bRetUI);
        
        /// <summary>
        /// Start variant that takes only a rotation short. bStartPlayRotateEx prefixes a window
        /// handle declared int.
        /// </summary>
        [DispId(45)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStartPlayRotate(short Rotate);
        
        /// <summary>
        /// Adds a short image type to sGetBase64. The result is still a single string.
        /// </summary>
        [DispId(46)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sGetImageBase64(short imageType);
        
        /// <summary>
        /// The only member in the PDF group with a path. bSavePDFColorPage, bSavePDFBWPage and
        /// bSavePDFEnd take no arguments, so the control must keep this folder and name between
        /// those calls.
        /// </summary>
        [DispId(47)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSavePDFStart(
            [MarshalAs(UnmanagedType.BStr)] string filePath, 
            [MarshalAs(UnmanagedType.BStr)] string fileName);
        
        /// <summary>
        /// No arguments: the page goes to whatever target bSavePDFStart set up in the control.
        /// bAddPDFColorPage instead names an image file and a display factor.
        /// </summary>
        [DispId(48)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSavePDFColorPage();
        
        /// <summary>
        /// Argument-free counterpart to bSavePDFColorPage. It acts on the same state set up by
        /// bSavePDFStart.
        /// </summary>
        [DispId(49)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSavePDFBWPage();
        
        /// <summary>
        /// Argument-free close of the group opened by bSavePDFStart, with a bool result.
        /// </summary>
        [DispId(50)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSavePDFEnd();
        
        /// <summary>
        /// Takes a short compression code without a device index. vSetVideoCompressTypeEx adds
        /// devIndex in front.
        /// </summary>
        [DispId(51)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetVideoCompressType(short compressType);
        
        /// <summary>
        /// Void, so no outcome comes back. iAutoScan takes the same three arguments in the same
        /// order but returns a short.
        /// </summary>
        [DispId(52)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AutoScan(
            short sImageType, 
            [MarshalAs(UnmanagedType.BStr)] string filePath, 
            [MarshalAs(UnmanagedType.BStr)] string fileName);
        
        /// <summary>
        /// Takes one directory path. bDirIsExist takes a path of the same shape and returns a bool.
        /// </summary>
        [DispId(53)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bCreateDir([MarshalAs(UnmanagedType.BStr)] string dirPath);
        
        /// <summary>
        /// One full path with a bool result. It is kept apart from bDeleteFile only by its DispId
        /// of 54.
        /// </summary>
        [DispId(54)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bDeleteFileForever(
            [MarshalAs(UnmanagedType.BStr)] string pathName);
        
        /// <summary>
        /// Argument-free. It uses the control's current state rather than the image path that
        /// sGetBarCode and sGetBarCodeEx take.
        /// </summary>
        [DispId(55)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sGetBarCodeOnline();
        
        /// <summary>
        /// Input image path, two short codes, then an output path. bOCROnline drops the input path,
        /// and bImageHandle adds a trailing short.
        /// </summary>
        [DispId(56)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bOCRImage(
            [MarshalAs(UnmanagedType.BStr)] string ImagePathName, 
            short iLanguageType, short iFileType, 
            [MarshalAs(UnmanagedType.BStr)] string filePathName);
        
        /// <summary>
        /// Two short flags surround the text argument, in the order flag, text, flag. The font
        /// size, colour, position and font are set through separate vSetWaterPrint and
        /// vSetWritePrintFont members.
        /// </summary>
        [DispId(57)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetWaterPrint(
            short iWaterPrintFlag, 
            [MarshalAs(UnmanagedType.BStr)] string sWaterPrintInfo, 
            short iAddTimeFlag);
        
        /// <summary>
        /// Exposure is a short sent as VT_I2 with no result.
        /// </summary>
        [DispId(58)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetExposure(short iExposure);
        
        /// <summary>
        /// Takes the same input path and language code as bOCRImage, with no output file. It
        /// returns text as a BSTR.
        /// </summary>
        [DispId(59)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sOCRImageToString(
            [MarshalAs(UnmanagedType.BStr)] string ImagePathName, 
            short iLanguageType);
        
        /// <summary>
        /// Seven strings, including the port and password, each sent as a BSTR. The port here is
        /// text, unlike the numeric usPort of bUpLoadImage. The result is a short code.
        /// </summary>
        [DispId(60)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short iUploadFileToFtp(
            [MarshalAs(UnmanagedType.BStr)] string host, 
            [MarshalAs(UnmanagedType.BStr)] string port, 
            [MarshalAs(UnmanagedType.BStr)] string userName, 
            [MarshalAs(UnmanagedType.BStr)] string password, 
            [MarshalAs(UnmanagedType.BStr)] string filePath, 
            [MarshalAs(UnmanagedType.BStr)] string ftpPath, 
            [MarshalAs(UnmanagedType.BStr)] string fileName);
        
        /// <summary>
        /// Font size is a short sent as VT_I2.
        /// </summary>
        [DispId(61)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetWaterPrintFontSize(short fontSize);
        
        /// <summary>
        /// The colour travels as a single 32-bit VT_I4 value. Any packing of its components into
        /// that int is decided by the control.
        /// </summary>
        [DispId(62)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetWaterPrintFontColor(int rgb);
        
        /// <summary>
        /// Position as two shorts, in x-then-y order.
        /// </summary>
        [DispId(63)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetWaterPrintPos(short x, short y);
        
        /// <summary>
        /// Takes one output path and returns a bool. bStopRec, bPauseRec and bResumeRec take no
        /// arguments, so they act on the recording this object holds.
        /// </summary>
        [DispId(64)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStartRec([MarshalAs(UnmanagedType.BStr)] string aviPath);
        
        /// <summary>
        /// Argument-free stop for the recording state that bStartRec, bStartRecEx or bStartRecMp3
        /// set up in the control.
        /// </summary>
        [DispId(65)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStopRec();
        
        /// <summary>
        /// DispId 44, although it is declared after DispId 65. It has the same parameters as
        /// bUpLoadImageEx but returns a BSTR instead of a bool.
        /// </summary>
        [DispId(44)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sUpLoadImageEx2(
            [MarshalAs(UnmanagedType.BStr)] string fileName, 
            [MarshalAs(UnmanagedType.BStr)] string serverName, short usPort, 
            [MarshalAs(UnmanagedType.BStr)] string objectName, bool bWaitUI, 
            bool bRetUI);
        
        /// <summary>
        /// bSaveGray plus a short bits-per-pixel value.
        /// </summary>
        [DispId(66)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveGrayEx(
            [MarshalAs(UnmanagedType.BStr)] string grayPath, 
            [MarshalAs(UnmanagedType.BStr)] string grayName, short iGrayBpp);
        
        /// <summary>
        /// Brightness is a short sent as VT_I2 with no result.
        /// </summary>
        [DispId(67)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetBrightness(short iBrightness);
        
        /// <summary>
        /// Contrast is a short sent as VT_I2, the same shape as vSetBrightness.
        /// </summary>
        [DispId(68)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetContrast(short iContrast);
        
        /// <summary>
        /// Boolean setter, sent as VARIANT_BOOL.
        /// </summary>
        [DispId(69)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetA3To2A4Flag(bool flag);
        
        /// <summary>
        /// Argument-free string read.
        /// </summary>
        [DispId(70)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sGetDevicesId();
        
        /// <summary>
        /// iUploadFileToFtp plus a trailing bool uiFlag. The port is still passed as a string.
        /// </summary>
        [DispId(71)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short iUploadFileToFtpEx(
            [MarshalAs(UnmanagedType.BStr)] string host, 
            [MarshalAs(UnmanagedType.BStr)] string port, 
            [MarshalAs(UnmanagedType.BStr)] string userName, 
            [MarshalAs(UnmanagedType.BStr)] string password, 
            [MarshalAs(UnmanagedType.BStr)] string filePath, 
            [MarshalAs(UnmanagedType.BStr)] string ftpPath, 
            [MarshalAs(UnmanagedType.BStr)] string fileName, bool uiFlag);
        
        /// <summary>
        /// Names an image file and a VT_R4 display factor, unlike the argument-free
        /// bSavePDFColorPage.
        /// </summary>
        [DispId(72)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bAddPDFColorPage(
            [MarshalAs(UnmanagedType.BStr)] string imagePath, 
            float displayFactor);
        
        /// <summary>
        /// Same two-argument shape as bAddPDFColorPage.
        /// </summary>
        [DispId(73)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bAddPDFBWPage(
            [MarshalAs(UnmanagedType.BStr)] string imagePath, 
            float displayFactor);
        
        /// <summary>
        /// Same arguments as AutoScan, but it returns a short code that AutoScan does not.
        /// </summary>
        [DispId(74)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short iAutoScan(
            short sImageType, 
            [MarshalAs(UnmanagedType.BStr)] string filePath, 
            [MarshalAs(UnmanagedType.BStr)] string fileName);
        
        /// <summary>
        /// Three arguments: a short pixel type, an image path and a short image type. bPrint takes
        /// none.
        /// </summary>
        [DispId(75)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bPrintImage(
            short pixelType, 
            [MarshalAs(UnmanagedType.BStr)] string imagePath, short imageType);
        
        /// <summary>
        /// Argument-free, so what it prints comes from the control's own state.
        /// </summary>
        [DispId(76)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bPrint();
        
        /// <summary>
        /// Same parameter list as bSaveTIFEx, including the trailing iMulPageFlag short.
        /// </summary>
        [DispId(77)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveTIF24Bit(
            [MarshalAs(UnmanagedType.BStr)] string filePath, 
            [MarshalAs(UnmanagedType.BStr)] string fileName, short iMulPageFlag);
        
        /// <summary>
        /// The only merge member that takes a file name, file type, column count and gaps.
        /// bSaveMergePage takes no arguments and bSaveMergePageImage takes only an image, so these
        /// values reach the control only through this call.
        /// </summary>
        [DispId(78)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveMergeStart(
            [MarshalAs(UnmanagedType.BStr)] string filePath, 
            [MarshalAs(UnmanagedType.BStr)] string fileName, short fileType, 
            short cols, int colGap, int rowGap);
        
        /// <summary>
        /// Argument-free page step in the group opened by bSaveMergeStart.
        /// </summary>
        [DispId(79)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveMergePage();
        
        /// <summary>
        /// Argument-free close of the merge group.
        /// </summary>
        [DispId(80)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveMergeEnd();
        
        /// <summary>
        /// Boolean mode sent as VARIANT_BOOL.
        /// </summary>
        [DispId(81)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetCutEdgeMode(bool mode);
        
        /// <summary>
        /// The argument order is left, right, top, bottom, not the left, top, right, bottom order
        /// of a Win32 RECT. vSetFaceRect uses the same order.
        /// </summary>
        [DispId(82)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetCutEdgeSize(int left, int right, int top, int bottom);
        
        /// <summary>
        /// Adds a page from a named image string instead of the control's current state used by
        /// bSaveMergePage.
        /// </summary>
        [DispId(83)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveMergePageImage(
            [MarshalAs(UnmanagedType.BStr)] string image);
        
        /// <summary>
        /// An int value plus a bool flag.
        /// </summary>
        [DispId(84)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetFocus(int focusValue, bool autoFlag);
        
        /// <summary>
        /// Returns five ints through by-reference arguments: current, min, max, default and step.
        /// The bool result is separate from them. GetVideo and GetCamreCtl use the same five-value
        /// shape after a short selector.
        /// </summary>
        [DispId(85)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bGetFocus(
            ref int curValue, ref int minValue, ref int maxValue, ref int defaultValue, 
            ref int step);
        
        /// <summary>
        /// bStartPlayRotate plus a leading window handle declared int.
        /// </summary>
        [DispId(86)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStartPlayRotateEx(int hwnd, short sRotate);
        
        /// <summary>
        /// Folder-plus-name pair with a bool result.
        /// </summary>
        [DispId(87)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveSplitImage(
            [MarshalAs(UnmanagedType.BStr)] string filePath, 
            [MarshalAs(UnmanagedType.BStr)] string fileName);
        
        /// <summary>
        /// Display mode given as a short.
        /// </summary>
        [DispId(88)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetVideoDispMode(short mode);
        
        /// <summary>
        /// Argument-free. bStopFace takes no arguments either, so both act on state inside the
        /// control.
        /// </summary>
        [DispId(89)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStartFace();
        
        /// <summary>
        /// Argument-free counterpart by name of bStartFace.
        /// </summary>
        [DispId(90)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStopFace();
        
        /// <summary>
        /// Void and argument-free. The zoom step is decided inside the control.
        /// </summary>
        [DispId(91)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vZoomIn();
        
        /// <summary>
        /// Void and argument-free, the same shape as vZoomIn.
        /// </summary>
        [DispId(92)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vZoomOut();
        
        /// <summary>
        /// Void and argument-free. vSetZoomMode sets a short mode separately.
        /// </summary>
        [DispId(93)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vZoomOriginal();
        
        /// <summary>
        /// Boolean setter. bGetImageDispFlag reads a flag back.
        /// </summary>
        [DispId(94)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetImageDispFlag(bool flag);
        
        /// <summary>
        /// Argument-free Boolean read.
        /// </summary>
        [DispId(95)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bGetImageDispFlag();
        
        /// <summary>
        /// Argument-free string read.
        /// </summary>
        [DispId(96)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sGetSerialNum();
        
        /// <summary>
        /// Zoom mode given as a short code.
        /// </summary>
        [DispId(97)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetZoomMode(short mode);
        
        /// <summary>
        /// Boolean setter sent as VARIANT_BOOL.
        /// </summary>
        [DispId(98)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetDispErrorUiFlag(bool flag);
        
        /// <summary>
        /// Width and height as ints. vSetRecSizeMode takes a separate int mode.
        /// </summary>
        [DispId(99)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetRecSize(int width, int height);
        
        /// <summary>
        /// Same four-short shape and limits as bSetImageArea, under its own DispId.
        /// </summary>
        [DispId(100)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSetImageAreaSFZ(short iX1, short iY1, short iX2, short iY2);
        
        /// <summary>
        /// Boolean setter. bGetRemoveGBFlag reads a flag back.
        /// </summary>
        [DispId(101)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetRemoveGBFlag(bool bFlag);
        
        /// <summary>
        /// Argument-free Boolean read.
        /// </summary>
        [DispId(102)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bGetRemoveGBFlag();
        
        /// <summary>
        /// vSetVideoCompressType with a short devIndex placed first.
        /// </summary>
        [DispId(103)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetVideoCompressTypeEx(short devIndex, short compressType);
        
        /// <summary>
        /// vSetResolution with a short devIndex placed first.
        /// </summary>
        [DispId(104)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetResolutionEx(short devIndex, short resolutionType);
        
        /// <summary>
        /// Argument-free string read.
        /// </summary>
        [DispId(105)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sGetVersion();
        
        /// <summary>
        /// Argument-free string read.
        /// </summary>
        [DispId(106)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sGetTempPath();
        
        /// <summary>
        /// Four int coordinates. lGetSelectAreaX1 to lGetSelectAreaY2 read values back one at a
        /// time, each as an int.
        /// </summary>
        [DispId(107)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSetSelectArea(int iX1, int iY1, int iX2, int iY2);
        
        /// <summary>
        /// One of four separate argument-free reads. Rebuilding a rectangle takes four Invoke
        /// calls.
        /// </summary>
        [DispId(108)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lGetSelectAreaX1();
        
        /// <summary>
        /// Second of the four selection reads.
        /// </summary>
        [DispId(109)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lGetSelectAreaY1();
        
        /// <summary>
        /// Third of the four selection reads.
        /// </summary>
        [DispId(110)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lGetSelectAreaX2();
        
        /// <summary>
        /// Fourth of the four selection reads.
        /// </summary>
        [DispId(111)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lGetSelectAreaY2();
        
        /// <summary>
        /// The int type code comes before the path, the opposite position to the single path of
        /// sGetBarCode.
        /// </summary>
        [DispId(112)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sGetBarCodeEx(
            int BarcodeType, [MarshalAs(UnmanagedType.BStr)] string imagePath);
        
        /// <summary>
        /// Takes a directory path and returns a bool.
        /// </summary>
        [DispId(113)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bDirIsExist([MarshalAs(UnmanagedType.BStr)] string dir);
        
        /// <summary>
        /// Takes a file path as input and returns the encoded text as a BSTR.
        /// </summary>
        [DispId(114)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string Base64Encode(
            [MarshalAs(UnmanagedType.BStr)] string strFile);
        
        /// <summary>
        /// Boolean switch. lGetFrameLen and bGetFrame take it no further than their own arguments
        /// show.
        /// </summary>
        [DispId(115)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetGetFrameSwitch(bool flag);
        
        /// <summary>
        /// Argument-free int read. It returns a length without fetching data.
        /// </summary>
        [DispId(116)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lGetFrameLen();
        
        /// <summary>
        /// pcData is a by-reference BSTR, so whatever the control writes arrives as a managed
        /// UTF-16 string. plDataLen carries an int back alongside it. bGetFrameEx instead passes an
        /// OLE_HANDLE-typed int by value.
        /// </summary>
        [DispId(117)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bGetFrame(
            [MarshalAs(UnmanagedType.BStr)] ref string pcData, ref int plDataLen);
        
        /// <summary>
        /// Camera mode given as a short.
        /// </summary>
        [DispId(118)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetCamaraMode(short iCamaraMode);
        
        /// <summary>
        /// Record file type given as a short.
        /// </summary>
        [DispId(119)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetRecFileType(short type);
        
        /// <summary>
        /// This flag is a short, not a bool like most flag setters here, so it travels as VT_I2.
        /// </summary>
        [DispId(120)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetRecTimeFlag(short flag);
        
        /// <summary>
        /// One of four separate int reads of the image area set by bSetImageArea or
        /// bSetImageAreaSFZ.
        /// </summary>
        [DispId(121)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lGetImageAreaX1();
        
        /// <summary>
        /// Second of the four image-area reads.
        /// </summary>
        [DispId(122)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lGetImageAreaY1();
        
        /// <summary>
        /// Third of the four image-area reads.
        /// </summary>
        [DispId(123)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lGetImageAreaX2();
        
        /// <summary>
        /// Fourth of the four image-area reads.
        /// </summary>
        [DispId(124)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lGetImageAreaY2();
        
        /// <summary>
        /// Boolean setter sent as VARIANT_BOOL.
        /// </summary>
        [DispId(125)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetCheckSerialFlag(bool flag);
        
        /// <summary>
        /// Argument-free string read.
        /// </summary>
        [DispId(126)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sGetProjectName();
        
        /// <summary>
        /// One string argument with a bool result.
        /// </summary>
        [DispId(127)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSetMerchantID(
            [MarshalAs(UnmanagedType.BStr)] string id);
        
        /// <summary>
        /// A string input plus a short mode, returning a BSTR.
        /// </summary>
        [DispId(128)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sGetCheckCode(
            [MarshalAs(UnmanagedType.BStr)] string randVal, short mode);
        
        /// <summary>
        /// DispId 138 sits between 128 and 130 in declaration order. A short rate plus a bool flag.
        /// </summary>
        [DispId(138)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetRecFrameRate(short iFrameRate, bool flag);
        
        /// <summary>
        /// A short slot index, four short coordinates, then a short language code. sGetOcrItem
        /// reads results back by the same index.
        /// </summary>
        [DispId(130)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSetOcrItemRect(short index, 
            short x1, short y1, short x2, short y2, short iLanguage);
        
        /// <summary>
        /// Argument-free. It works on items set through bSetOcrItemRect and bSetOcrGroupNumber.
        /// </summary>
        [DispId(131)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStartOcrGroup();
        
        /// <summary>
        /// Reads back one item by its short index as a BSTR.
        /// </summary>
        [DispId(132)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sGetOcrItem(short index);
        
        /// <summary>
        /// Argument-free. bUnLoadOcrGroup is its argument-free counterpart.
        /// </summary>
        [DispId(133)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bLoadOcrGroup();
        
        /// <summary>
        /// Argument-free counterpart to bLoadOcrGroup.
        /// </summary>
        [DispId(134)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bUnLoadOcrGroup();
        
        /// <summary>
        /// Paper size chosen by a short index.
        /// </summary>
        [DispId(135)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetOCRVideoPaperSize(short index);
        
        /// <summary>
        /// bOCRImage without the input image path, so the source is the control's current state.
        /// </summary>
        [DispId(136)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bOCROnline(
            short iLanguageType, short iFileType, 
            [MarshalAs(UnmanagedType.BStr)] string filePathName);
        
        /// <summary>
        /// sOCRImageToString without the path, so the source is the control's current state.
        /// </summary>
        [DispId(137)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sOCRToString(short iLanguageType);
        
        /// <summary>
        /// DispId 129, declared after 137. A short count or number with a bool result.
        /// </summary>
        [DispId(129)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSetOcrGroupNumber(short number);
        
        /// <summary>
        /// Takes a short device index and returns a short. iGetResolutionY has the same shape.
        /// </summary>
        [DispId(139)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short iGetResolutionX(short devIndex);
        
        /// <summary>
        /// Same shape as iGetResolutionX.
        /// </summary>
        [DispId(140)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short iGetResolutionY(short devIndex);
        
        /// <summary>
        /// filePath is declared LPWStr, while other string parameters in this interface use BStr.
        /// </summary>
        [DispId(141)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bOCRIDPhoto(short direction, 
            [MarshalAs(UnmanagedType.LPWStr)] string filePath, short isOpen);
        
        /// <summary>
        /// Bit rate given as a short, so it is limited to 32767.
        /// </summary>
        [DispId(142)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetRecX264BPS(short bps);
        
        /// <summary>
        /// Three short codes in the order preset, turning, profile.
        /// </summary>
        [DispId(143)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetRecX264Para(short preset, short turning, short profile);
        
        /// <summary>
        /// Takes one path and returns a bool. It shares the argument-free pause, resume and stop
        /// members.
        /// </summary>
        [DispId(144)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStartRecMp3([MarshalAs(UnmanagedType.BStr)] string mp3Path);
        
        /// <summary>
        /// Argument-free. It works on the recording state held by the control.
        /// </summary>
        [DispId(145)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bPauseRec();
        
        /// <summary>
        /// Argument-free counterpart to bPauseRec.
        /// </summary>
        [DispId(146)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bResumeRec();
        
        /// <summary>
        /// Same three-short shape as SetVideo, which returns a bool where this returns nothing.
        /// </summary>
        [DispId(147)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetCamreCtl(short itype, short value, short setDefault);
        
        /// <summary>
        /// Input and output paths, then width, height and DPI as ints.
        /// </summary>
        [DispId(148)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bRevisePictureResolution(
            [MarshalAs(UnmanagedType.BStr)] string inPath, 
            [MarshalAs(UnmanagedType.BStr)] string outPath,
            int iWidtch, int iHeight, int iDPI);
        
        /// <summary>
        /// One font string argument.
        /// </summary>
        [DispId(149)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetWritePrintFont([MarshalAs(UnmanagedType.BStr)] string lfont);
        
        /// <summary>
        /// Two shorts: a flag and a size.
        /// </summary>
        [DispId(150)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vRepairEdgeFlag(short flag, short size);
        
        /// <summary>
        /// Same two-short shape as vRepairEdgeFlag.
        /// </summary>
        [DispId(151)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vRepairEdgeWBFlag(short flag, short RepairEdgeSize);
        
        /// <summary>
        /// A window handle declared int, followed by two int codes.
        /// </summary>
        [DispId(152)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bAVPreviewHWND(int hwnd, int iCamaraOpenType, int iVideoResolution);
        
        /// <summary>
        /// bAVPreviewHWND without the window argument.
        /// </summary>
        [DispId(153)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bAVPreview(int iCamaraOpenType, int iVideoResolution);
        
        /// <summary>
        /// Argument-free. It acts on the state set up by bAVPreview or bAVPreviewHWND.
        /// </summary>
        [DispId(154)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStopPreview();
        
        /// <summary>
        /// Two independent folder-and-name pairs with one bool result, the same shape as
        /// bSaveGrayAndTIF.
        /// </summary>
        [DispId(155)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveJpgAndTIF(
            [MarshalAs(UnmanagedType.BStr)] string jpgPath, 
            [MarshalAs(UnmanagedType.BStr)] string jpgName, 
            [MarshalAs(UnmanagedType.BStr)] string tifPath, 
            [MarshalAs(UnmanagedType.BStr)] string tifName);
        
        /// <summary>
        /// One image path with a bool result.
        /// </summary>
        [DispId(156)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bImageDisp([MarshalAs(UnmanagedType.BStr)] string imgPath);
        
        /// <summary>
        /// Same parameters as bUpLoadImageEx, returning a BSTR.
        /// </summary>
        [DispId(157)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sUpLoadData(
            [MarshalAs(UnmanagedType.BStr)] string fileName, 
            [MarshalAs(UnmanagedType.BStr)] string serverName, short usPort, 
            [MarshalAs(UnmanagedType.BStr)] string objectName, bool bWaitUI, 
            bool bRetUI);
        
        /// <summary>
        /// Adds an upLoadData string before the two bools. The port is still a short.
        /// </summary>
        [DispId(158)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sUpLoadImageEx3(
            [MarshalAs(UnmanagedType.BStr)] string fileName, 
            [MarshalAs(UnmanagedType.BStr)] string serverName, short usPort, 
            [MarshalAs(UnmanagedType.BStr)] string objectName, 
            [MarshalAs(UnmanagedType.BStr)] string upLoadData, bool bWaitUI, 
            bool bRetUI);
        
        /// <summary>
        /// The last parameter bRetUI is a short here, not a bool as in sUpLoadData, so it travels
        /// as VT_I2.
        /// </summary>
        [DispId(159)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bUpLoadData(
            [MarshalAs(UnmanagedType.BStr)] string fileName, 
            [MarshalAs(UnmanagedType.BStr)] string serverName, 
            short usPort, 
            [MarshalAs(UnmanagedType.BStr)] string objectName, bool bWaitUI, 
            short bRetUI);
        
        /// <summary>
        /// Void and argument-free.
        /// </summary>
        [DispId(160)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ResizeVideoWindow();
        
        /// <summary>
        /// The file name comes first and the encoded text second. The second parameter shares its
        /// name with the Base64Encode method but is just a string argument.
        /// </summary>
        [DispId(161)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool Base64Decode(
            [MarshalAs(UnmanagedType.BStr)] string fileName, 
            [MarshalAs(UnmanagedType.BStr)] string Base64Encode);
        
        /// <summary>
        /// One file name with a bool result.
        /// </summary>
        [DispId(162)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool OpenFile([MarshalAs(UnmanagedType.BStr)] string fileName);
        
        /// <summary>
        /// The port is an int here. A short upLoadType and an upLoadPara string come before the two
        /// bools.
        /// </summary>
        [DispId(163)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bUpLoadImageEx4(
            [MarshalAs(UnmanagedType.BStr)] string fileName, 
            [MarshalAs(UnmanagedType.BStr)] string serverName, 
            int usPort, 
            [MarshalAs(UnmanagedType.BStr)] string objectName, short upLoadType, 
            [MarshalAs(UnmanagedType.BStr)] string upLoadPara, bool bWaitUI, 
            bool bRetUI);
        
        /// <summary>
        /// Argument-free with a bool result.
        /// </summary>
        [DispId(164)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bTWSelectDevice();
        
        /// <summary>
        /// Three int codes, then folder and name strings. It returns an int. iTWGetImageEx adds a
        /// trailing int suffixType.
        /// </summary>
        [DispId(165)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int iTWGetImage(int hideUI, int colorType, int fileType, 
            [MarshalAs(UnmanagedType.BStr)] string imagePath, 
            [MarshalAs(UnmanagedType.BStr)] string imageName);
        
        /// <summary>
        /// Input path, a bool, an int compression code, then the output path.
        /// </summary>
        [DispId(166)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bMultiTIF(
            [MarshalAs(UnmanagedType.BStr)] string inPath, bool IsGray, 
            int compress, 
            [MarshalAs(UnmanagedType.BStr)] string outPath);
        
        /// <summary>
        /// A short selector, then five ints returned by reference, in the same order as bGetFocus.
        /// </summary>
        [DispId(167)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetVideo(short itype, 
            ref int value, ref int Min, ref int Max, ref int Default, ref int step);
        
        /// <summary>
        /// Three shorts: selector, value and a setDefault code.
        /// </summary>
        [DispId(168)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetVideo(short itype, short value, short setDefault);
        
        /// <summary>
        /// Same parameter shape as GetVideo under its own DispId.
        /// </summary>
        [DispId(169)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool GetCamreCtl(short itype, 
            ref int value, ref int Min, ref int Max, ref int Default, ref int step);
        
        /// <summary>
        /// bOCRImage plus a trailing short fileinfo.
        /// </summary>
        [DispId(170)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bImageHandle(
            [MarshalAs(UnmanagedType.BStr)] string ImagePathName, 
            short iLanguageType, short iFileType, 
            [MarshalAs(UnmanagedType.BStr)] string filePathName, short fileinfo);
        
        /// <summary>
        /// Input and output paths, then a short fileinfo.
        /// </summary>
        [DispId(171)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bMakePdf(
            [MarshalAs(UnmanagedType.BStr)] string ImagePathName, 
            [MarshalAs(UnmanagedType.BStr)] string filePathName, short fileinfo);
        
        /// <summary>
        /// Input path, output path, then a short type code.
        /// </summary>
        [DispId(172)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool ImageFormatConversion(
            [MarshalAs(UnmanagedType.BStr)] string inPath, 
            [MarshalAs(UnmanagedType.BStr)] string outPath, short type);
        
        /// <summary>
        /// bUpLoadImageEx4 plus a cookie string before the bools, returning a BSTR instead of a
        /// bool.
        /// </summary>
        [DispId(173)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sUpLoadImageEx5(
            [MarshalAs(UnmanagedType.BStr)] string fileName, 
            [MarshalAs(UnmanagedType.BStr)] string serverName, int usPort, 
            [MarshalAs(UnmanagedType.BStr)] string objectName, 
            short upLoadType, [MarshalAs(UnmanagedType.BStr)] string upLoadPara, 
            [MarshalAs(UnmanagedType.BStr)] string cookie, bool bWaitUI, 
            bool bRetUI);
        
        /// <summary>
        /// One int code sent as VT_I4.
        /// </summary>
        [DispId(174)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetUpLoadImageCode(int codeType);
        
        /// <summary>
        /// One path argument with no result.
        /// </summary>
        [DispId(175)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void OnBMPTOTIF([MarshalAs(UnmanagedType.BStr)] string path);
        
        /// <summary>
        /// sGetImageBase64 plus int width and height.
        /// </summary>
        [DispId(176)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sGetImageBase64Ex(
            short imageType, int imageWidth, int imageHeight);
        
        /// <summary>
        /// The order is left, right, top, bottom, the same as vSetCutEdgeSize.
        /// </summary>
        [DispId(177)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetFaceRect(int left, int right, int top, int bottom);
        
        /// <summary>
        /// One int mode.
        /// </summary>
        [DispId(178)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetIDCardMergeMode(int iIDCardMergeMode);
        
        /// <summary>
        /// The remote ftpPath comes before the local savePath. The upload member iUploadFileToFtpEx
        /// puts the local filePath before ftpPath.
        /// </summary>
        [DispId(179)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short iDownloadFileFromFtp(
            [MarshalAs(UnmanagedType.BStr)] string host, 
            [MarshalAs(UnmanagedType.BStr)] string port, 
            [MarshalAs(UnmanagedType.BStr)] string userName, 
            [MarshalAs(UnmanagedType.BStr)] string password, 
            [MarshalAs(UnmanagedType.BStr)] string ftpPath, 
            [MarshalAs(UnmanagedType.BStr)] string savePath, 
            [MarshalAs(UnmanagedType.BStr)] string fileName, bool uiFlag);
        
        /// <summary>
        /// Three strings, then two bools, returning a short.
        /// </summary>
        [DispId(180)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short iUpLoadImageByHttps(
            [MarshalAs(UnmanagedType.BStr)] string serverUrl, 
            [MarshalAs(UnmanagedType.BStr)] string CAFileName, 
            [MarshalAs(UnmanagedType.BStr)] string fileName, 
            bool bWaitUI, bool bRetUI);
        
        /// <summary>
        /// Takes an int mode and returns an int. iUnInitFaceMatch has the same signature.
        /// </summary>
        [DispId(181)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int iInitFaceMatch(int mode);
        
        /// <summary>
        /// Argument-free int result.
        /// </summary>
        [DispId(182)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int iReadIDC();
        
        /// <summary>
        /// Argument-free int result.
        /// </summary>
        [DispId(183)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lFingerMatch();
        
        /// <summary>
        /// One image path with an int result.
        /// </summary>
        [DispId(184)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lFaceMatch([MarshalAs(UnmanagedType.BStr)] string imagePath);
        
        /// <summary>
        /// Five strings, including the port as text, with a bool result.
        /// </summary>
        [DispId(185)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bOpenPhotographsExe(
            [MarshalAs(UnmanagedType.BStr)] string serverName, 
            [MarshalAs(UnmanagedType.BStr)] string serverPort, 
            [MarshalAs(UnmanagedType.BStr)] string reqUrl, 
            [MarshalAs(UnmanagedType.BStr)] string cookie, 
            [MarshalAs(UnmanagedType.BStr)] string baseFileName);
        
        /// <summary>
        /// Uses the standard DISPID_ABOUTBOX value of -552, so hosts that call the stock About
        /// entry reach this member.
        /// </summary>
        [DispId(-552)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AboutBox();
        
        /// <summary>
        /// A URL and a local path, returning an int.
        /// </summary>
        [DispId(186)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int iDownloadFileFromHttp(
            [MarshalAs(UnmanagedType.BStr)] string url, 
            [MarshalAs(UnmanagedType.BStr)] string path);
        
        /// <summary>
        /// Two image paths with an int result.
        /// </summary>
        [DispId(187)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lImageMatch(
            [MarshalAs(UnmanagedType.BStr)] string image1, 
            [MarshalAs(UnmanagedType.BStr)] string image2);
        
        /// <summary>
        /// Argument-free. InitOcrEngine is its argument-free counterpart.
        /// </summary>
        [DispId(188)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool UnLoadOcrEngine();
        
        /// <summary>
        /// A bool followed by width and height as VT_R4 floats.
        /// </summary>
        [DispId(189)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetSavePictureSize(bool isSet, float width, float height);
        
        /// <summary>
        /// Argument-free counterpart to UnLoadOcrEngine.
        /// </summary>
        [DispId(190)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool InitOcrEngine();
        
        /// <summary>
        /// pcData is an OLE_HANDLE-typed int passed by value, so only plDataLen comes back through
        /// a reference.
        /// </summary>
        [DispId(191)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bGetFrameEx(
            [ComAliasName("stdole.OLE_HANDLE")] int pcData, ref int plDataLen);
        
        /// <summary>
        /// One int mode.
        /// </summary>
        [DispId(192)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetRecSizeMode(int mode);
        
        /// <summary>
        /// bStartRec plus a bool haveAudio.
        /// </summary>
        [DispId(193)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStartRecEx(
            [MarshalAs(UnmanagedType.BStr)] string path, bool haveAudio);
        
        /// <summary>
        /// The only member in the card run that takes arguments. GetName through
        /// GetPassportSignFrequency take none, so each returns what the control holds, not anything
        /// passed to it.
        /// </summary>
        [DispId(194)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int ReadCard(int nPort, 
            [MarshalAs(UnmanagedType.BStr)] string szPhotoPath);
        
        /// <summary>
        /// Argument-free string read.
        /// </summary>
        [DispId(195)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetName();
        
        /// <summary>
        /// String form. GetSexN returns a short for the same field.
        /// </summary>
        [DispId(196)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetSex();
        
        /// <summary>
        /// Short form of the GetSex field.
        /// </summary>
        [DispId(197)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short GetSexN();
        
        /// <summary>
        /// String form. GetFolkN returns a short.
        /// </summary>
        [DispId(198)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetFolk();
        
        /// <summary>
        /// Short form of the GetFolk field.
        /// </summary>
        [DispId(199)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short GetFolkN();
        
        /// <summary>
        /// Argument-free string read.
        /// </summary>
        [DispId(200)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetCode();
        
        /// <summary>
        /// The birth fields come as three separate strings here. GetBirthDate returns one string.
        /// </summary>
        [DispId(201)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetBirthYear();
        
        /// <summary>
        /// Second of the three birth-field strings.
        /// </summary>
        [DispId(202)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetBirthMonth();
        
        /// <summary>
        /// Third of the three birth-field strings.
        /// </summary>
        [DispId(203)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetBirthDay();
        
        /// <summary>
        /// Argument-free string read.
        /// </summary>
        [DispId(204)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetAddress();
        
        /// <summary>
        /// Argument-free string read.
        /// </summary>
        [DispId(205)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetAgency();
        
        /// <summary>
        /// One string. GetValidBegin and GetValidEnd return two separate parts.
        /// </summary>
        [DispId(206)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetValid();
        
        /// <summary>
        /// First of the two validity parts.
        /// </summary>
        [DispId(207)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetValidBegin();
        
        /// <summary>
        /// Second of the two validity parts.
        /// </summary>
        [DispId(208)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetValidEnd();
        
        /// <summary>
        /// Argument-free int result.
        /// </summary>
        [DispId(209)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int ReadNewAppMsg();
        
        /// <summary>
        /// Reads one entry selected by an int index.
        /// </summary>
        [DispId(210)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetNewAddress(int iIndex);
        
        /// <summary>
        /// Returned as a BSTR, so any binary data arrives inside a managed string.
        /// </summary>
        [DispId(211)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetPhotobuf();
        
        /// <summary>
        /// Same BSTR return shape as GetPhotobuf.
        /// </summary>
        [DispId(212)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetJPGPhotobuf();
        
        /// <summary>
        /// One int code with an int result.
        /// </summary>
        [DispId(213)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int PrintCard(int iPrintType);
        
        /// <summary>
        /// Argument-free string read.
        /// </summary>
        [DispId(214)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetFPData();
        
        /// <summary>
        /// Argument-free string read.
        /// </summary>
        [DispId(215)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetSAMID();
        
        /// <summary>
        /// One string. GetBirthYear, GetBirthMonth and GetBirthDay return the separate parts.
        /// </summary>
        [DispId(216)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetBirthDate();
        
        /// <summary>
        /// Same signature as iInitFaceMatch.
        /// </summary>
        [DispId(217)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int iUnInitFaceMatch(int mode);
        
        /// <summary>
        /// Sets the port used by the control. ReadCard also takes a port directly.
        /// </summary>
        [DispId(218)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void vSetIDCardPort(int nPort);
        
        /// <summary>
        /// Argument-free int read.
        /// </summary>
        [DispId(219)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lGetIDCardPort();
        
        /// <summary>
        /// Start variant taking a rotation short.
        /// </summary>
        [DispId(220)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStartPlay3(short sRotate);
        
        /// <summary>
        /// iTWGetImage plus a trailing int suffixType.
        /// </summary>
        [DispId(221)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int iTWGetImageEx(int hideUI, int colorType, 
            int fileType, 
            [MarshalAs(UnmanagedType.BStr)] string imagePath, 
            [MarshalAs(UnmanagedType.BStr)] string imageName, int suffixType);
        
        /// <summary>
        /// Returns a single string for a folder and format, so any list comes back joined in one
        /// BSTR.
        /// </summary>
        [DispId(222)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sGetAllFormatFiles(
            [MarshalAs(UnmanagedType.BStr)] string path, 
            [MarshalAs(UnmanagedType.BStr)] string format);
        
        /// <summary>
        /// Argument-free short result.
        /// </summary>
        [DispId(223)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short iGetPaperStatue();
        
        /// <summary>
        /// The port is an int here, after the name and password. bAutoCreate is a trailing bool.
        /// </summary>
        [DispId(224)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int UploadToFtpServerCtrl(
            [MarshalAs(UnmanagedType.BStr)] string szLocalPath, 
            [MarshalAs(UnmanagedType.BStr)] string szServerPath, 
            [MarshalAs(UnmanagedType.BStr)] string szUserName, 
            [MarshalAs(UnmanagedType.BStr)] string szUserPwd, int nPort, 
            [MarshalAs(UnmanagedType.BStr)] string szVirPath, 
            bool bAutoCreate);
        
        /// <summary>
        /// Argument-free. bUnInitLivingBody is its argument-free counterpart.
        /// </summary>
        [DispId(225)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bInitLivingBody();
        
        /// <summary>
        /// Argument-free counterpart to bInitLivingBody.
        /// </summary>
        [DispId(226)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bUnInitLivingBody();
        
        /// <summary>
        /// Two VT_R4 thresholds with a bool result.
        /// </summary>
        [DispId(227)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bLivingBodyDetect(float visThreshold, float nirThreshold);
        
        /// <summary>
        /// Takes a short index rather than a rotation. bStopPlay4 takes no arguments.
        /// </summary>
        [DispId(228)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStartPlay4(short index);
        
        /// <summary>
        /// Argument-free counterpart to bStartPlay4.
        /// </summary>
        [DispId(229)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStopPlay4();
        
        /// <summary>
        /// Start variant taking a rotation short.
        /// </summary>
        [DispId(230)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStartPlay5(short sRotate);
        
        /// <summary>
        /// Argument-free int result. lStartLiveAction has the same shape.
        /// </summary>
        [DispId(231)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lInitLiveAction();
        
        /// <summary>
        /// Argument-free int result.
        /// </summary>
        [DispId(232)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lStartLiveAction();
        
        /// <summary>
        /// Two paths and an int type. sCustomOCRTemplate has the same shape but uses a short type.
        /// </summary>
        [DispId(233)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sOCRRecognizeIDCard(
            [MarshalAs(UnmanagedType.BStr)] string imagePath, 
            [MarshalAs(UnmanagedType.BStr)] string headerFilePath, int type);
        
        /// <summary>
        /// Two paths and a short type, returning a BSTR.
        /// </summary>
        [DispId(234)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string sCustomOCRTemplate(
            [MarshalAs(UnmanagedType.BStr)] string imagePath, 
            [MarshalAs(UnmanagedType.BStr)] string headerFilePath, short type);
        
        /// <summary>
        /// Returns a bool, unlike the void watermark setters, so its outcome can be checked.
        /// </summary>
        [DispId(235)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool vSetWaterPrintPhoto(
            short iflag, [MarshalAs(UnmanagedType.BStr)] string filePath, 
            int iposX, int iposY);
        
        /// <summary>
        /// Two shorts: an index and a flag.
        /// </summary>
        [DispId(236)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSetLiveActionItem(short index, short flag);
        
        /// <summary>
        /// Start variant taking a rotation short.
        /// </summary>
        [DispId(237)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bStartPlay6(short sRotate);
        
        /// <summary>
        /// Argument-free Boolean read.
        /// </summary>
        [DispId(238)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bIsFindFace();
        
        /// <summary>
        /// Input and output paths with an int mode. lDecryptPhoto has the same signature.
        /// </summary>
        [DispId(239)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lEncryptPhoto(
            [MarshalAs(UnmanagedType.BStr)] string inFilePath, 
            [MarshalAs(UnmanagedType.BStr)] string outFilePath, int mode);
        
        /// <summary>
        /// Same signature as lEncryptPhoto.
        /// </summary>
        [DispId(240)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lDecryptPhoto(
            [MarshalAs(UnmanagedType.BStr)] string inFilePath, 
            [MarshalAs(UnmanagedType.BStr)] string outFilePath, int mode);
        
        /// <summary>
        /// Takes a file path and returns a bool, like bDirIsExist.
        /// </summary>
        [DispId(241)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bFileIsExist([MarshalAs(UnmanagedType.BStr)] string filePath);
        
        /// <summary>
        /// Takes a short index and returns a short.
        /// </summary>
        [DispId(242)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short getVideoCaptureFilter(short index);
        
        /// <summary>
        /// Returns a short code, not a bool. The arguments are input path, output path and a short
        /// mode.
        /// </summary>
        [DispId(243)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short bSplitPicture(
            [MarshalAs(UnmanagedType.BStr)] string filePath, 
            [MarshalAs(UnmanagedType.BStr)] string outPath, short mode);
        
        /// <summary>
        /// filepaths is a single string, so several paths must be packed into it in whatever form
        /// the control reads.
        /// </summary>
        [DispId(244)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short iMergePictures(
            [MarshalAs(UnmanagedType.BStr)] string filepaths, 
            [MarshalAs(UnmanagedType.BStr)] string filePath, short type, 
            [MarshalAs(UnmanagedType.BStr)] string outFilePath);
        
        /// <summary>
        /// Argument-free string read.
        /// </summary>
        [DispId(245)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetEnglishName();
        
        /// <summary>
        /// Argument-free string read.
        /// </summary>
        [DispId(246)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetPassportCode();
        
        /// <summary>
        /// Argument-free string read.
        /// </summary>
        [DispId(247)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetPassportSignFrequency();
    }
}
