/*
 * Declares the control's two COM interfaces. ISmartScanActiveX is a dual interface carrying every
 * property and method. ISmartScanActiveXEvents is a dispatch-only outgoing interface whose methods
 * the control calls to raise events. SmartScanActiveXClass implements the first and names the
 * second as its event source, and the delegates in SmartScan.cs mirror the second's signatures.
 * Both interfaces are ComImport, so their Guids identify existing COM interfaces and nothing here
 * implements them.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SmartScan
{
	/// <summary>
	/// TypeLibType marks the interface dual and dispatchable, and a ComImport interface with no
	/// InterfaceType attribute is treated as dual. Early-bound calls therefore go through vtable
	/// slots taken in declaration order after the IDispatch methods. Reordering, inserting or
	/// removing a member here shifts every later slot and sends managed calls to the wrong native
	/// method, even though the DispIds stay correct for late-bound callers.
	/// </summary>
	[Guid("C7E1BA61-2BC0-49F4-AE03-C4E54A177CE3"), ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface ISmartScanActiveX
	{
		// The properties 001's wrapper calls, in its order (Color is an OLE colour, 0x00BBGGRR).
		[DispId(201)] bool Visible { get; set; }
		[DispId(202)] bool AutoScroll { get; set; }
		[DispId(203)] bool AutoSize { get; set; }
		[DispId(204)] TxActiveFormBorderStyle AxBorderStyle { get; set; }
		[DispId(-518)] string Caption { get; set; }
		[DispId(-501)] uint Color { get; set; }
		[DispId(205)] bool KeyPreview { get; set; }
		[DispId(206)] int PixelsPerInch { get; set; }
		[DispId(207)] TxPrintScale PrintScale { get; set; }
		[DispId(208)] bool Scaled { get; set; }
		[DispId(209)] bool Active { get; }
		[DispId(210)] bool DropTarget { get; set; }
		[DispId(211)] string HelpFile { get; set; }
		[DispId(212)] bool ScreenSnap { get; set; }
		[DispId(213)] int SnapBuffer { get; set; }
		[DispId(214)] bool DoubleBuffered { get; set; }
		[DispId(215)] bool AlignDisabled { get; }
		[DispId(216)] int VisibleDockClientCount { get; }
		[DispId(-514)] bool Enabled { get; set; }
		/// <summary>
		/// PageCount and SelCount have only getters, so each takes a single vtable slot. Adding a
		/// setter to either would add a slot and shift every member after it.
		/// </summary>
		[DispId(219)] int PageCount { get; }
		[DispId(220)] int SelCount { get; }
		[DispId(238)] int ViewType { get; set; }
		[DispId(241)] int SelectedPage { get; set; }
		[DispId(245)] double Zoom { get; set; }
		[DispId(249)] bool ShowToolBar { get; set; }
		[DispId(223)] int ColorDepth { get; set; }
		[DispId(225)] int Resolution { get; set; }
		[DispId(246)] string Ftp_host { get; set; }
		[DispId(250)] string Ftp_password { get; set; }
		[DispId(251)] int Ftp_port { get; set; }
		[DispId(252)] string Ftp_username { get; set; }
		[DispId(253)] bool Ftp_ispassivemode { get; set; }
		[DispId(226)] string EXPORTDIRECTORY { get; set; }
		[DispId(254)] string EXPORTFILENAME { get; set; }
		[DispId(255)] string WEBSERVERURL { get; set; }
		[DispId(256)] int Scan_Dpi { get; set; }
		[DispId(257)] int Scan_Type { get; set; }
		[DispId(258)] bool Scan_Duplex { get; set; }
		[DispId(259)] bool Scan_DeleteBlankPage { get; set; }
		[DispId(260)] int MaxFileSize { get; set; }
		[DispId(221)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		int AddFile();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(222)]
		int AddPage([In, MarshalAs(UnmanagedType.BStr)] string FileName);
		[DispId(227)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool ClearPages();
		[DispId(228)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool AppendScan();
		[DispId(229)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool InsertScan();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(230)]
		bool ReplaceScan();
		/// <summary>
		/// The Font getter, let_Font and set_Font each take their own vtable slot in the order
		/// declared. Moving any of them shifts the slots of the members between the old and new
		/// positions.
		/// </summary>
		[DispId(-512)]
		[ComAliasName("stdole.IFontDisp")]
		stdole.IFontDisp Font
		{
			[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-512)]
		[SpecialName]
		void let_Font([ComAliasName("stdole.IFontDisp"), MarshalAs(UnmanagedType.Interface), In] stdole.IFontDisp Value);
		[DispId(-512)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[SpecialName]
		void set_Font([ComAliasName("stdole.IFontDisp"), MarshalAs(UnmanagedType.Interface), In] ref stdole.IFontDisp Value);
		[DispId(217)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetScannerID();
		[DispId(218)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool SetScannerLicense([MarshalAs(UnmanagedType.BStr), In] string ScannerLicense);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(231)]
		bool ShowScanDialog();
		[DispId(232)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool ShowProcDialog();
		[DispId(242)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool FitWidth();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(243)]
		bool FitHeight();
		[DispId(244), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool FitPage();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(261)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetReturnURL();
		/// <summary>
		/// The source and file name cross as BSTRs that the runtime frees after the call;
		/// jpgquality is passed as a plain int.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(262)]
		int SaveImage([MarshalAs(UnmanagedType.BStr), In] string strSRC, [In, MarshalAs(UnmanagedType.BStr)] string strFilename, [In] int jpgquality);
		[DispId(233)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool DeleteSelPages();
		[DispId(234)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool GetPageSelected([In] int Index);
		[DispId(235)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool SetPageSelected([In] int Index, [In] bool Selected);
		[DispId(236)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool ClearSelection();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(237)]
		bool SavePageAs([In] int Index, [MarshalAs(UnmanagedType.BStr), In] string FileName, [In] int FileType, [In] int CompressionType, [In] int JpegQuality, [In] int Bits);
		[DispId(240), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool GetProcSelPagesStatus([In] int ProcID);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(239)]
		bool ProcSelPages([In] int ProcID, [In] int Value);
		[DispId(247), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		int GetPageBits([In] int Index);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(248)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetPageImageName([In] int Index);
		/// <summary>
		/// Declared last, so it holds the final vtable slot although its DispId, 224, is among the
		/// lowest. A new method must be appended after it to leave existing slots where they are.
		/// </summary>
		[DispId(224)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		bool SaveFileAs([In] int Index, [MarshalAs(UnmanagedType.BStr), In] string FileName, [In] int CompressionType);
	}

	/// <summary>
	/// InterfaceIsIDispatch makes this a pure dispinterface. The control raises each event through
	/// IDispatch.Invoke with the DispId, so declaration order does not matter here. Each DispId
	/// must stay unchanged and distinct for an event to reach the right handler.
	/// </summary>
	[Guid("B8D6F878-BF8E-4813-8DBE-EFA8A5BBD090"), ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface ISmartScanActiveXEvents
	{
		[DispId(201)]
		[PreserveSig, MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnActivate();
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(202), PreserveSig]
		void OnClick();
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(203), PreserveSig]
		void OnCreate();
		[DispId(204)]
		[PreserveSig, MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnDblClick();
		[PreserveSig, MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(205)]
		void OnDestroy();
		[DispId(206)]
		[PreserveSig, MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnDeactivate();
		/// <summary>
		/// Key is In and Out, so the value the sink leaves in it goes back to the control through
		/// the by-reference argument.
		/// </summary>
		[DispId(207)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
		void OnKeyPress([In, Out] ref short Key);
		[DispId(208)]
		[PreserveSig, MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnPaint();
		/// <summary>
		/// Event DispIds jump from 208 to 211 here: 209 goes to OnRegister and 213 to OnSubmit
		/// below, while 210 is assigned to no event. A new event must avoid every number already
		/// taken.
		/// </summary>
		[DispId(211)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnPageCountChange([In] int count);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(212)]
		void OnSelectPage([In] int Index, [In] bool Selected);
		[DispId(214)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnProcSelPagesStatusChange();
		[DispId(215)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void ScanDone();
		[DispId(209)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		void OnRegister();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(213)]
		void OnSubmit();
	}
}
