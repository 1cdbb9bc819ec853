using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
namespace SmartScan
{
    /// <summary>
    /// The null characters in the event interface name are the separator and double terminator that
    /// the COM source-interface list format expects; removing them stops the runtime from finding
    /// the event interface.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), Guid("0C206031-7B06-4251-91AE-FA9820ECBF97"), ComSourceInterfaces("SmartScan.ISmartScanActiveXEvents\0\0"), TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl), ComImport]
    public class SmartScanActiveXClass : ISmartScanActiveX, SmartScanActiveX, ISmartScanActiveXEvents_Event
    {
        /// <summary>
        /// Every DispId here must match the same member in ISmartScanActiveX, because late-bound
        /// callers dispatch by this number and not by the member name.
        /// </summary>
        [DispId(221)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern int AddFile();
        [DispId(222)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern int AddPage([MarshalAs(UnmanagedType.BStr), In] string FileName);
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
        /// Dispatch ID -512 is the standard OLE font property, so the getter, the let and the set
        /// all share it and a container can find the font without knowing this control.
        /// </summary>
        [DispId(-512)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        [return: ComAliasName("stdole.IFontDisp")]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern stdole.IFontDisp get_Font();
        /// <summary>
        /// The let form assigns the font by value and the set form below passes a reference; both
        /// are kept so that either kind of caller can bind to the property.
        /// </summary>
        [DispId(-512)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        public virtual extern void let_Font([MarshalAs(UnmanagedType.Interface), In, ComAliasName("stdole.IFontDisp")] stdole.IFontDisp Value);
        [DispId(-512)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        public virtual extern void set_Font([MarshalAs(UnmanagedType.Interface), In, ComAliasName("stdole.IFontDisp")] ref stdole.IFontDisp Value);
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
        /// jpgquality is sent to the control unchanged, and nothing in this wrapper checks its
        /// range.
        /// </summary>
        [DispId(262)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern int SaveImage([MarshalAs(UnmanagedType.BStr), In] string strSRC, [MarshalAs(UnmanagedType.BStr), In] string strFilename, [In] int jpgquality);
        [DispId(233)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool DeleteSelPages();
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
        /// Index, FileType, CompressionType, JpegQuality and Bits go across as plain integers, so
        /// any value outside the control's own set reaches it unchanged.
        /// </summary>
        [DispId(237)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool SavePageAs([In] int Index, [MarshalAs(UnmanagedType.BStr), In] string FileName, [In] int FileType, [In] int CompressionType, [In] int JpegQuality, [In] int Bits);
        /// <summary>
        /// The DispIds in this class are not in order, for example 240 comes before 239, so when
        /// adding a member take its number from the type library and not from its position.
        /// </summary>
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
        [DispId(224)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool SaveFileAs([In] int Index, [MarshalAs(UnmanagedType.BStr), In] string FileName, [In] int CompressionType);
    }
}
