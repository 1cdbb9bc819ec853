/*
 * Presents the scanning control's COM coclass to managed code as a class whose members have no
 * managed bodies. Every property, method and event accessor is extern with MethodCodeType.Runtime,
 * so the interop layer forwards each call to the underlying COM object. Constructing an instance
 * activates the coclass named by the class Guid. A caller then sets properties such as the scan
 * and export settings, calls methods that return bool or int results from the native side, and
 * attaches the delegates from SmartScan.cs to receive events. The DispIds here must agree with
 * those in ISmartScanActiveX and ISmartScanActiveXEvents, because late-bound calls and event
 * delivery are matched by number, not by name.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
namespace SmartScan
{
    /// <summary>
    /// ClassInterfaceType.None means no class interface is generated, so clients reach the object
    /// only through the listed interfaces. The ComSourceInterfaces string is a list of outgoing
    /// interface names, each ended by a null character, with an extra null closing the list. Here
    /// it names only ISmartScanActiveXEvents, whose calls surface as the events below. The type
    /// library flags mark the coclass as creatable and as a control.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), Guid("0C206031-7B06-4251-91AE-FA9820ECBF97"), ComSourceInterfaces("SmartScan.ISmartScanActiveXEvents\0\0"), TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl), ComImport]
    public class SmartScanActiveXClass : ISmartScanActiveX, SmartScanActiveX, ISmartScanActiveXEvents_Event
    {
        /// <summary>
        /// Both accessors are supplied by the runtime. Reading or writing becomes a property get or
        /// put with DispId 201 on the COM object, and the bool crosses as a COM boolean rather than
        /// as a one-byte managed value.
        /// </summary>
        [DispId(201)]
        public virtual extern bool Visible { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(202)]
        public virtual extern bool AutoScroll { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(203)]
        public virtual extern bool AutoSize { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        /// <summary>
        /// The enum crosses the boundary as its int value, so afbNone is sent as 0 and afbRaised as
        /// 3; the numbering in TxActiveFormBorderStyle must match what the control expects.
        /// </summary>
        [DispId(204)]
        public virtual extern TxActiveFormBorderStyle AxBorderStyle { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        /// <summary>
        /// Negative DispIds are the standard stock-property numbers of OLE controls: -518 here for
        /// the caption, -501 on Color for the back colour, -514 on Enabled and -512 on Font.
        /// Containers can therefore recognise these properties without reading the type library.
        /// </summary>
        [DispId(-518)]
        public virtual extern string Caption { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(-501)]
        public virtual extern uint Color { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(205)]
        public virtual extern bool KeyPreview { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(206)]
        public virtual extern int PixelsPerInch { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(207)]
        public virtual extern TxPrintScale PrintScale { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(208)]
        public virtual extern bool Scaled { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        /// <summary>
        /// Active has only a getter, so assigning it will not compile. The same holds for
        /// AlignDisabled, VisibleDockClientCount, PageCount and SelCount; Font is read as a
        /// property but written only through let_Font and set_Font.
        /// </summary>
        [DispId(209)]
        public virtual extern bool Active { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }
        [DispId(210)]
        public virtual extern bool DropTarget { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(211)]
        public virtual extern string HelpFile { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(212)]
        public virtual extern bool ScreenSnap { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(213)]
        public virtual extern int SnapBuffer { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(214)]
        public virtual extern bool DoubleBuffered { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(215)]
        public virtual extern bool AlignDisabled { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }
        [DispId(216)]
        public virtual extern int VisibleDockClientCount { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }
        [DispId(-514)]
        public virtual extern bool Enabled { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        /// <summary>
        /// Read-only, like SelCount below. The int count that OnPageCountChange handlers receive is
        /// a separate value that the control passes with the event.
        /// </summary>
        [DispId(219)]
        public virtual extern int PageCount { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }
        [DispId(220)]
        public virtual extern int SelCount { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }
        /// <summary>
        /// DispIds are not in declaration order here (238, 241, 245 and 249, then 223). On this
        /// class that is harmless because each member carries its own number, but a new member must
        /// take a number no other member uses.
        /// </summary>
        [DispId(238)]
        public virtual extern int ViewType { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        /// <summary>
        /// Unlike SelCount, SelectedPage can be written. The int goes straight to the control, with
        /// no managed range check.
        /// </summary>
        [DispId(241)]
        public virtual extern int SelectedPage { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(245)]
        public virtual extern double Zoom { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(249)]
        public virtual extern bool ShowToolBar { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(223)]
        public virtual extern int ColorDepth { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(225)]
        public virtual extern int Resolution { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        /// <summary>
        /// The Ftp_ and export settings are plain strings, ints and bools, marshalled as BSTR,
        /// 32-bit integer and COM boolean. Nothing on the managed side checks a host, port, file
        /// name or directory before it is passed to the control.
        /// </summary>
        [DispId(246)]
        public virtual extern string Ftp_host { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(250)]
        public virtual extern string Ftp_password { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(251)]
        public virtual extern int Ftp_port { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(252)]
        public virtual extern string Ftp_username { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(253)]
        public virtual extern bool Ftp_ispassivemode { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(226)]
        public virtual extern string EXPORTDIRECTORY { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(254)]
        public virtual extern string EXPORTFILENAME { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(255)]
        public virtual extern string WEBSERVERURL { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        /// <summary>
        /// Scan_Dpi and Scan_Type are plain ints with no enum, so no managed check limits their
        /// range.
        /// </summary>
        [DispId(256)]
        public virtual extern int Scan_Dpi { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(257)]
        public virtual extern int Scan_Type { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(258)]
        public virtual extern bool Scan_Duplex { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(259)]
        public virtual extern bool Scan_DeleteBlankPage { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        [DispId(260)]
        public virtual extern int MaxFileSize { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
        /// <summary>
        /// Returns an int, not a bool; AddPage, SaveImage and GetPageBits also return int. For
        /// every method here, a failing HRESULT from the control becomes a COMException before any
        /// return value is seen. A false or unexpected int result and an exception are therefore
        /// two separate failure paths for callers to handle.
        /// </summary>
        [DispId(221)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern int AddFile();
        /// <summary>
        /// The file name is marshalled as a BSTR. The runtime allocates a COM string copy for the
        /// call and frees it afterwards, so the control must not keep that pointer past the call.
        /// </summary>
        [DispId(222)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern int AddPage([MarshalAs(UnmanagedType.BStr), In] string FileName);
        /// <summary>
        /// ClearPages, AppendScan, InsertScan and ReplaceScan take no arguments. Any position or
        /// settings they use must therefore come from state already on the control, not from the
        /// call itself.
        /// </summary>
        [DispId(227)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool ClearPages();
        [DispId(228)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool AppendScan();
        [DispId(229)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool InsertScan();
        [DispId(230)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool ReplaceScan();
        /// <summary>
        /// Font has three members sharing DispId -512: this getter, let_Font for a by-value put,
        /// and set_Font for a by-reference put. SpecialName marks the last two as property
        /// accessors. The let/set pair mirrors the COM distinction between property put and
        /// put-by-reference used for object-valued properties.
        /// </summary>
        [DispId(-512)]
        [ComAliasName("stdole.IFontDisp")]
        public virtual extern stdole.IFontDisp Font
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }
        /// <summary>
        /// C# has no syntax for a let accessor, so callers invoke this as a method. The IFontDisp
        /// object is passed as a COM interface pointer.
        /// </summary>
        [DispId(-512)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        public virtual extern void let_Font([MarshalAs(UnmanagedType.Interface), In, ComAliasName("stdole.IFontDisp")] stdole.IFontDisp Value);
        /// <summary>
        /// Takes the font by ref to match the by-reference put, so a caller must pass a variable.
        /// Because the parameter is marked In only, any change the control makes to the reference
        /// is not copied back.
        /// </summary>
        [DispId(-512)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        public virtual extern void set_Font([MarshalAs(UnmanagedType.Interface), In, ComAliasName("stdole.IFontDisp")] ref stdole.IFontDisp Value);
        /// <summary>
        /// The string comes back as a BSTR that the runtime converts to a managed string and then
        /// frees, so the caller holds only the managed copy. GetReturnURL and GetPageImageName
        /// return their strings the same way.
        /// </summary>
        [DispId(217)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetScannerID();
        [DispId(218)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool SetScannerLicense([MarshalAs(UnmanagedType.BStr), In] string ScannerLicense);
        [DispId(231)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool ShowScanDialog();
        [DispId(232)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool ShowProcDialog();
        [DispId(242)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool FitWidth();
        [DispId(243)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool FitHeight();
        [DispId(244)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool FitPage();
        [DispId(261)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetReturnURL();
        /// <summary>
        /// Both strings go in as BSTRs and jpgquality as a plain int; the managed side applies no
        /// range check to the quality.
        /// </summary>
        [DispId(262)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern int SaveImage([MarshalAs(UnmanagedType.BStr), In] string strSRC, [MarshalAs(UnmanagedType.BStr), In] string strFilename, [In] int jpgquality);
        [DispId(233)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool DeleteSelPages();
        /// <summary>
        /// GetPageSelected and SetPageSelected take the page Index as an int with no managed bounds
        /// check, so an out-of-range index reaches the control unchanged.
        /// </summary>
        [DispId(234)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool GetPageSelected([In] int Index);
        [DispId(235)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool SetPageSelected([In] int Index, [In] bool Selected);
        [DispId(236)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool ClearSelection();
        /// <summary>
        /// All six arguments are passed by value. FileType, CompressionType, JpegQuality and Bits
        /// are plain ints whose accepted values are set only by the native control.
        /// </summary>
        [DispId(237)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool SavePageAs([In] int Index, [MarshalAs(UnmanagedType.BStr), In] string FileName, [In] int FileType, [In] int CompressionType, [In] int JpegQuality, [In] int Bits);
        [DispId(240)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool GetProcSelPagesStatus([In] int ProcID);
        [DispId(239)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool ProcSelPages([In] int ProcID, [In] int Value);
        [DispId(247)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern int GetPageBits([In] int Index);
        [DispId(248)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetPageImageName([In] int Index);
        /// <summary>
        /// Declared last although its DispId, 224, falls between ColorDepth (223) and Resolution
        /// (225). On this class the number, not the position, identifies the member.
        /// </summary>
        [DispId(224)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool SaveFileAs([In] int Index, [MarshalAs(UnmanagedType.BStr), In] string FileName, [In] int CompressionType);
        /// <summary>
        /// Each add_/remove_ pair is an event accessor whose body the runtime supplies. Adding a
        /// handler subscribes a delegate of the matching type from SmartScan.cs to one method of
        /// ISmartScanActiveXEvents. To unsubscribe, pass the delegate that was added.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void add_OnActivate(ISmartScanActiveXEvents_OnActivateEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void remove_OnActivate(ISmartScanActiveXEvents_OnActivateEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void add_OnClick(ISmartScanActiveXEvents_OnClickEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void remove_OnClick(ISmartScanActiveXEvents_OnClickEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void add_OnCreate(ISmartScanActiveXEvents_OnCreateEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void remove_OnCreate(ISmartScanActiveXEvents_OnCreateEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void add_OnDblClick(ISmartScanActiveXEvents_OnDblClickEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void remove_OnDblClick(ISmartScanActiveXEvents_OnDblClickEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void add_OnDestroy(ISmartScanActiveXEvents_OnDestroyEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void remove_OnDestroy(ISmartScanActiveXEvents_OnDestroyEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void add_OnDeactivate(ISmartScanActiveXEvents_OnDeactivateEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void remove_OnDeactivate(ISmartScanActiveXEvents_OnDeactivateEventHandler handler);
        /// <summary>
        /// OnKeyPress handlers receive the key by ref, so a value a handler writes goes back out
        /// through the event's in/out parameter.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void add_OnKeyPress(ISmartScanActiveXEvents_OnKeyPressEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void remove_OnKeyPress(ISmartScanActiveXEvents_OnKeyPressEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void add_OnPaint(ISmartScanActiveXEvents_OnPaintEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void remove_OnPaint(ISmartScanActiveXEvents_OnPaintEventHandler handler);
        /// <summary>
        /// OnPageCountChange and OnSelectPage carry arguments: count, and Index with Selected. The
        /// events shown with empty delegate signatures pass nothing, so their handlers must read
        /// properties such as PageCount or SelCount to learn the control's state.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void add_OnPageCountChange(ISmartScanActiveXEvents_OnPageCountChangeEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void remove_OnPageCountChange(ISmartScanActiveXEvents_OnPageCountChangeEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void add_OnSelectPage(ISmartScanActiveXEvents_OnSelectPageEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void remove_OnSelectPage(ISmartScanActiveXEvents_OnSelectPageEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void add_OnProcSelPagesStatusChange(ISmartScanActiveXEvents_OnProcSelPagesStatusChangeEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void remove_OnProcSelPagesStatusChange(ISmartScanActiveXEvents_OnProcSelPagesStatusChangeEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void add_ScanDone(ISmartScanActiveXEvents_ScanDoneEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void remove_ScanDone(ISmartScanActiveXEvents_ScanDoneEventHandler handler);
        /// <summary>
        /// These accessor pairs do not follow the DispId order of ISmartScanActiveXEvents, where
        /// OnRegister is 209 and OnSubmit 213. Events are tied to DispIds, not to the order of
        /// these pairs.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void add_OnRegister(ISmartScanActiveXEvents_OnRegisterEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void remove_OnRegister(ISmartScanActiveXEvents_OnRegisterEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void add_OnSubmit(ISmartScanActiveXEvents_OnSubmitEventHandler handler);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void remove_OnSubmit(ISmartScanActiveXEvents_OnSubmitEventHandler handler);
    }
}
