#pragma warning disable 1591

namespace AxSmartScan
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;


    /// <summary>
    /// DesignTimeVisible marks the control as visible to the forms designer. The Clsid attribute
    /// carries the same COM class id that the constructor passes to AxHost, written once with
    /// braces and once without.
    /// </summary>
    [DesignTimeVisibleAttribute(true)]
    [AxHost.ClsidAttribute("{0c206031-7b06-4251-91ae-fa9820ecbf97}")]
    public class AxSmartScanActiveX : AxHost
    {
        /// <summary>
        /// Typed COM interface of the hosted control, assigned only in AttachInterfaces. It stays
        /// null until that method runs, or for good if its cast threw. Each forwarding member below
        /// tests this null before touching the control.
        /// </summary>
        private SmartScan.ISmartScanActiveX ocx;
        /// <summary>
        /// Event sink object created in CreateSink with a reference back to this host. This field
        /// keeps it referenced by the host after CreateSink returns.
        /// </summary>
        private AxSmartScanActiveXEventMulticaster eventMulticaster;
        /// <summary>
        /// Connection-point cookie returned when the sink is registered in CreateSink. DetachSink
        /// calls Disconnect on it. It remains null if CreateSink threw before the assignment.
        /// </summary>
        private AxHost.ConnectionPointCookie cookie;
        
        /// <summary>
        /// Hands the class id string to AxHost, which uses it to create the COM object. Nothing
        /// else is set up here, so ocx is still null and every forwarding member throws until
        /// AttachInterfaces has stored the interface.
        /// </summary>
        public AxSmartScanActiveX() : 
                base("0c206031-7b06-4251-91ae-fa9820ecbf97")
        {
        }
        
        /// <summary>
        /// Reads and writes the hosted control's own Visible value under a separate name, so it
        /// does not replace the inherited Control.Visible. Browsable(false) hides it from the
        /// property grid. The Hidden setting keeps the designer from serializing it.
        /// </summary>
        [DispId(201)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual bool CtlVisible
        {
            get
            {
                // With no attached COM object there is nothing to forward to. The getter raises
                // InvalidActiveXStateException tagged as a property get, naming the property,
                // instead of a null reference error. The same guard appears in each forwarding
                // accessor except Font and Enabled.
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("CtlVisible", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Visible;
            }
            set
            {
                if ((this.ocx == null))
                {
                    // The setter uses the PropertySet kind, so the exception tells a caller
                    // whether a read or a write was attempted before the control existed.
                    throw new AxHost.InvalidActiveXStateException("CtlVisible", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Visible = value;
            }
        }
        
        /// <summary>
        /// AutoScroll goes straight to the COM control's value. The designer does not serialize it,
        /// but it stays visible in the property grid because there is no Browsable(false).
        /// </summary>
        [DispId(202)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool AutoScroll
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("AutoScroll", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AutoScroll;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("AutoScroll", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AutoScroll = value;
            }
        }
        
        /// <summary>
        /// Maps to the COM control's AutoSize. The Ctl prefix keeps it apart from the AutoSize
        /// member inherited from Control, which this wrapper never touches.
        /// </summary>
        [DispId(203)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool CtlAutoSize
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("CtlAutoSize", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AutoSize;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("CtlAutoSize", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AutoSize = value;
            }
        }
        
        /// <summary>
        /// The border style is the enum type declared by the COM interface. Values pass through
        /// unchanged, with no translation to Windows Forms border styles.
        /// </summary>
        [DispId(204)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual SmartScan.TxActiveFormBorderStyle AxBorderStyle
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("AxBorderStyle", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AxBorderStyle;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("AxBorderStyle", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AxBorderStyle = value;
            }
        }
        
        /// <summary>
        /// Negative DispIds are reserved by OLE Automation for standard properties, and this one
        /// carries the caption string. The wrapper passes the string in both directions without
        /// checking it.
        /// </summary>
        [DispId(-518)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string Caption
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Caption", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Caption;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Caption", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Caption = value;
            }
        }
        
        /// <summary>
        /// The COM side keeps colour as a 32-bit OLE colour, which is why the ComAliasName names
        /// System.UInt32. Both accessors convert through AxHost helpers. For example, Color.Red
        /// becomes the OLE value 0x000000FF, with red in the low byte, and reading it back yields
        /// red again.
        /// </summary>
        [DispId(-501)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.ComAliasName("System.UInt32")]
        public virtual System.Drawing.Color Color
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Color", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Converts the OLE colour returned by the control into a System.Drawing.Color on
                // every read. No converted value is cached.
                return GetColorFromOleColor(this.ocx.Color);
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Color", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Converts the managed colour to its OLE form before assigning it. Callers
                // therefore never deal with the raw unsigned value.
                this.ocx.Color = GetOleColorFromColor(value);
            }
        }
        
        /// <summary>
        /// Font overrides Control.Font rather than adding a new member. Unlike the guarded
        /// properties, it never throws when the COM control is absent.
        /// </summary>
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(-512)]
        [System.Runtime.InteropServices.ComAliasName("stdole.IFontDisp")]
        public override System.Drawing.Font Font
        {
            get
            {
                // Asks the COM control only when ocx exists and AxHost's PropsValid reports its
                // properties usable. Otherwise it returns the font stored on the base Control, for
                // example before the control has been attached.
                if (((this.ocx != null) 
                            && this.PropsValid()))
                {
                    return GetFontFromIFont(this.ocx.Font);
                }
                return base.Font;
            }
            set
            {
                // Converts to an IFontDisp before anything is stored. If the conversion throws,
                // neither base.Font nor the COM font has changed.
                stdole.IFontDisp oleFont = ((stdole.IFontDisp)(GetIFontFromFont(value)));
                // base.Font is updated even without a COM control. That value is what the getter
                // returns until ocx exists and PropsValid is true.
                base.Font = value;
                if ((this.ocx != null))
                {
                    // Pushes the converted font object to the COM control only when it is
                    // attached. Otherwise the new font lives only on the base Control.
                    this.ocx.let_Font(oleFont);
                }
            }
        }
        
        /// <summary>
        /// KeyPreview is a plain boolean pass-through to the COM control, guarded like the other
        /// properties.
        /// </summary>
        [DispId(205)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool KeyPreview
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("KeyPreview", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.KeyPreview;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("KeyPreview", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.KeyPreview = value;
            }
        }
        
        /// <summary>
        /// The pixels-per-inch integer is forwarded unchanged in both directions. Any validation is
        /// left to the COM control.
        /// </summary>
        [DispId(206)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int PixelsPerInch
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PixelsPerInch", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PixelsPerInch;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PixelsPerInch", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.PixelsPerInch = value;
            }
        }
        
        /// <summary>
        /// The print scale uses the COM interface's own enum type and is passed through without
        /// conversion.
        /// </summary>
        [DispId(207)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual SmartScan.TxPrintScale PrintScale
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PrintScale", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PrintScale;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PrintScale", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.PrintScale = value;
            }
        }
        
        /// <summary>
        /// Scaled is a boolean forwarded directly to and from the control.
        /// </summary>
        [DispId(208)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool Scaled
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Scaled", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Scaled;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Scaled", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Scaled = value;
            }
        }
        
        /// <summary>
        /// Active has a getter only, so callers cannot set it through this wrapper. It is also
        /// hidden from the property grid.
        /// </summary>
        [DispId(209)]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool Active
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Active", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Active;
            }
        }
        
        /// <summary>
        /// DropTarget reads and writes the COM control's flag. It is hidden from the property grid
        /// and not serialized by the designer.
        /// </summary>
        [DispId(210)]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool DropTarget
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DropTarget", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DropTarget;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DropTarget", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DropTarget = value;
            }
        }
        
        /// <summary>
        /// The help file path string goes to and from the COM control as given, with no path checks
        /// here.
        /// </summary>
        [DispId(211)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual string HelpFile
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("HelpFile", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.HelpFile;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("HelpFile", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.HelpFile = value;
            }
        }
        
        /// <summary>
        /// ScreenSnap is a boolean forwarded unchanged and hidden from the designer's grid.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        [DispId(212)]
        public virtual bool ScreenSnap
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ScreenSnap", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ScreenSnap;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ScreenSnap", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ScreenSnap = value;
            }
        }
        
        /// <summary>
        /// SnapBuffer is an integer passed through without range checks. Its meaning and limits are
        /// decided by the COM control.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        [DispId(213)]
        public virtual int SnapBuffer
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("SnapBuffer", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SnapBuffer;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("SnapBuffer", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SnapBuffer = value;
            }
        }
        
        /// <summary>
        /// Declares a public DoubleBuffered that hides the protected member inherited from Control.
        /// It never calls base, so it reads and writes only the COM control's value, and the host's
        /// inherited double-buffering state is unaffected.
        /// </summary>
        [DispId(214)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual bool DoubleBuffered
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DoubleBuffered", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DoubleBuffered;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DoubleBuffered", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DoubleBuffered = value;
            }
        }
        
        /// <summary>
        /// AlignDisabled is read-only here; the getter forwards to the COM control and there is no
        /// setter.
        /// </summary>
        [DispId(215)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual bool AlignDisabled
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("AlignDisabled", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AlignDisabled;
            }
        }
        
        /// <summary>
        /// VisibleDockClientCount is a read-only count taken from the COM control each time it is
        /// read.
        /// </summary>
        [DispId(216)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual int VisibleDockClientCount
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("VisibleDockClientCount", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.VisibleDockClientCount;
            }
        }
        
        /// <summary>
        /// Enabled overrides Control.Enabled. Like Font, it works before the COM control exists by
        /// falling back to the base value.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(-514)]
        public override bool Enabled
        {
            get
            {
                // Uses the COM control's value only when ocx exists and its properties are valid.
                // Otherwise it reports the inherited Control state.
                if (((this.ocx != null) 
                            && this.PropsValid()))
                {
                    return this.ocx.Enabled;
                }
                return base.Enabled;
            }
            set
            {
                // base.Enabled is set first, so the Windows Forms enabled state always changes,
                // even with no COM control attached.
                base.Enabled = value;
                if ((this.ocx != null))
                {
                    // The COM control is updated only if attached, so before attachment only the
                    // base flag records the new value.
                    this.ocx.Enabled = value;
                }
            }
        }
        
        /// <summary>
        /// PageCount is read-only through this wrapper, and each read asks the COM control afresh.
        /// It is the natural upper bound for the index arguments taken by the page methods below,
        /// though none of them check it.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(219)]
        public virtual int PageCount
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PageCount", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PageCount;
            }
        }
        
        /// <summary>
        /// SelCount is read-only, with its value supplied by the COM control at each read.
        /// </summary>
        [DispId(220)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int SelCount
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("SelCount", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SelCount;
            }
        }
        
        /// <summary>
        /// ViewType is an integer forwarded unchanged. The wrapper defines no named values for it.
        /// </summary>
        [DispId(238)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int ViewType
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ViewType", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ViewType;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ViewType", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ViewType = value;
            }
        }
        
        /// <summary>
        /// The selected page index is passed through in both directions with no bounds check
        /// against PageCount.
        /// </summary>
        [DispId(241)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int SelectedPage
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("SelectedPage", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SelectedPage;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("SelectedPage", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SelectedPage = value;
            }
        }
        
        /// <summary>
        /// Zoom is a double forwarded unchanged. Zero, negative or very large factors reach the COM
        /// control as given.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(245)]
        public virtual double Zoom
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Zoom", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Zoom;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Zoom", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Zoom = value;
            }
        }
        
        /// <summary>
        /// ShowToolBar is a boolean pass-through to the COM control.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(249)]
        public virtual bool ShowToolBar
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ShowToolBar", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ShowToolBar;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ShowToolBar", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ShowToolBar = value;
            }
        }
        
        /// <summary>
        /// ColorDepth is an integer passed to and from the control without validation here.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(223)]
        public virtual int ColorDepth
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ColorDepth", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ColorDepth;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ColorDepth", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ColorDepth = value;
            }
        }
        
        /// <summary>
        /// Resolution is an integer forwarded unchanged; units and allowed values are set by the
        /// COM control.
        /// </summary>
        [DispId(225)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int Resolution
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Resolution", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Resolution;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Resolution", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Resolution = value;
            }
        }
        
        /// <summary>
        /// The host name string is stored on the COM control exactly as the caller supplies it.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(246)]
        public virtual string Ftp_host
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Ftp_host", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Ftp_host;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Ftp_host", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Ftp_host = value;
            }
        }
        
        /// <summary>
        /// The password string is forwarded to the COM control on write and returned from it on
        /// read, with no processing in this wrapper.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(250)]
        public virtual string Ftp_password
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Ftp_password", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Ftp_password;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Ftp_password", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Ftp_password = value;
            }
        }
        
        /// <summary>
        /// The port is an int passed through without range checks, so values outside 0 to 65535
        /// reach the COM control as given.
        /// </summary>
        [DispId(251)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int Ftp_port
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Ftp_port", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Ftp_port;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Ftp_port", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Ftp_port = value;
            }
        }
        
        /// <summary>
        /// The user name string is passed through unchanged in both directions.
        /// </summary>
        [DispId(252)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string Ftp_username
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Ftp_username", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Ftp_username;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Ftp_username", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Ftp_username = value;
            }
        }
        
        /// <summary>
        /// Passive mode is a boolean flag forwarded directly to the COM control.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(253)]
        public virtual bool Ftp_ispassivemode
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Ftp_ispassivemode", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Ftp_ispassivemode;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Ftp_ispassivemode", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Ftp_ispassivemode = value;
            }
        }
        
        /// <summary>
        /// The export directory string is forwarded unchanged. The wrapper does not check that it
        /// exists or is well formed.
        /// </summary>
        [DispId(226)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string EXPORTDIRECTORY
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("EXPORTDIRECTORY", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.EXPORTDIRECTORY;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("EXPORTDIRECTORY", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.EXPORTDIRECTORY = value;
            }
        }
        
        /// <summary>
        /// The export file name string is forwarded unchanged in both directions.
        /// </summary>
        [DispId(254)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string EXPORTFILENAME
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("EXPORTFILENAME", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.EXPORTFILENAME;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("EXPORTFILENAME", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.EXPORTFILENAME = value;
            }
        }
        
        /// <summary>
        /// The URL string is passed through without parsing or checking.
        /// </summary>
        [DispId(255)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string WEBSERVERURL
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("WEBSERVERURL", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.WEBSERVERURL;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("WEBSERVERURL", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.WEBSERVERURL = value;
            }
        }
        
        /// <summary>
        /// Scan_Dpi is an integer forwarded to the COM control without range checks.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(256)]
        public virtual int Scan_Dpi
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Scan_Dpi", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Scan_Dpi;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Scan_Dpi", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Scan_Dpi = value;
            }
        }
        
        /// <summary>
        /// Scan_Type is an integer passed through unchanged. No named values are defined in this
        /// wrapper.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(257)]
        public virtual int Scan_Type
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Scan_Type", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Scan_Type;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Scan_Type", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Scan_Type = value;
            }
        }
        
        /// <summary>
        /// Scan_Duplex is a boolean forwarded to and from the control.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(258)]
        public virtual bool Scan_Duplex
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Scan_Duplex", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Scan_Duplex;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Scan_Duplex", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Scan_Duplex = value;
            }
        }
        
        /// <summary>
        /// Scan_DeleteBlankPage is a boolean flag passed through to the COM control.
        /// </summary>
        [DispId(259)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool Scan_DeleteBlankPage
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Scan_DeleteBlankPage", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Scan_DeleteBlankPage;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Scan_DeleteBlankPage", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Scan_DeleteBlankPage = value;
            }
        }
        
        /// <summary>
        /// MaxFileSize is an integer forwarded unchanged. Its unit and limits are not visible here.
        /// </summary>
        [DispId(260)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int MaxFileSize
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("MaxFileSize", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.MaxFileSize;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("MaxFileSize", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.MaxFileSize = value;
            }
        }
        
        /// <summary>
        /// Backing delegate fields for the events below. A null field means no subscriber. The add
        /// and remove accessors grow and shrink the chains, and the matching RaiseOn method tests
        /// for null before invoking.
        /// </summary>
        private System.EventHandler onActivate;
        
        private System.EventHandler onClick;
        
        private System.EventHandler onCreate;
        
        private System.EventHandler onDblClick;
        
        private System.EventHandler onDestroy;
        
        private System.EventHandler onDeactivate;
        
        /// <summary>
        /// Unlike most fields here, this one holds a handler type whose argument is the key press
        /// event object rather than plain EventArgs.
        /// </summary>
        private ISmartScanActiveXEvents_OnKeyPressEventHandler onKeyPress;
        
        private System.EventHandler onPaint;
        
        /// <summary>
        /// Holds handlers whose argument is the page count change event object rather than
        /// EventArgs.
        /// </summary>
        private ISmartScanActiveXEvents_OnPageCountChangeEventHandler onPageCountChange;
        
        /// <summary>
        /// Holds handlers whose argument is the select page event object rather than EventArgs.
        /// </summary>
        private ISmartScanActiveXEvents_OnSelectPageEventHandler onSelectPage;
        
        private System.EventHandler onProcSelPagesStatusChange;
        
        private System.EventHandler scanDone;
        
        private System.EventHandler onRegister;
        
        private System.EventHandler onSubmit;
        
        /// <summary>
        /// Explicit accessors marked MethodImplOptions.Synchronized lock this instance during each
        /// add and remove. Two threads subscribing at once therefore cannot lose a delegate in the
        /// read, combine and write sequence. Every event below uses the same pattern.
        /// </summary>
        public event System.EventHandler OnActivate
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                // Combining with a null field yields just value, so the first subscription needs
                // no special case. Adding the same handler twice puts it in the chain twice, and
                // it is then invoked twice.
                this.onActivate = ((System.EventHandler)(System.Delegate.Combine(this.onActivate, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                // Remove drops the last matching occurrence. Removing the only handler sets the
                // field back to null, and removing a handler that was never added leaves the field
                // unchanged.
                this.onActivate = ((System.EventHandler)(System.Delegate.Remove(this.onActivate, value)));
            }
        }
        
        /// <summary>
        /// Click notifications use plain EventHandler and are stored in onClick.
        /// </summary>
        public event System.EventHandler OnClick
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.onClick = ((System.EventHandler)(System.Delegate.Combine(this.onClick, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.onClick = ((System.EventHandler)(System.Delegate.Remove(this.onClick, value)));
            }
        }
        
        /// <summary>
        /// Create notifications use plain EventHandler with the same synchronized accessors.
        /// </summary>
        public event System.EventHandler OnCreate
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.onCreate = ((System.EventHandler)(System.Delegate.Combine(this.onCreate, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.onCreate = ((System.EventHandler)(System.Delegate.Remove(this.onCreate, value)));
            }
        }
        
        /// <summary>
        /// Double-click handlers are kept in onDblClick and run by RaiseOnOnDblClick.
        /// </summary>
        public event System.EventHandler OnDblClick
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.onDblClick = ((System.EventHandler)(System.Delegate.Combine(this.onDblClick, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.onDblClick = ((System.EventHandler)(System.Delegate.Remove(this.onDblClick, value)));
            }
        }
        
        /// <summary>
        /// Destroy notifications are plain EventHandler, stored in onDestroy.
        /// </summary>
        public event System.EventHandler OnDestroy
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.onDestroy = ((System.EventHandler)(System.Delegate.Combine(this.onDestroy, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.onDestroy = ((System.EventHandler)(System.Delegate.Remove(this.onDestroy, value)));
            }
        }
        
        /// <summary>
        /// Deactivate handlers are kept in onDeactivate and invoked by RaiseOnOnDeactivate.
        /// </summary>
        public event System.EventHandler OnDeactivate
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.onDeactivate = ((System.EventHandler)(System.Delegate.Combine(this.onDeactivate, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.onDeactivate = ((System.EventHandler)(System.Delegate.Remove(this.onDeactivate, value)));
            }
        }
        
        /// <summary>
        /// Subscribers receive an ISmartScanActiveXEvents_OnKeyPressEvent argument, so the delegate
        /// type differs from the EventHandler events around it.
        /// </summary>
        public event ISmartScanActiveXEvents_OnKeyPressEventHandler OnKeyPress
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.onKeyPress = ((ISmartScanActiveXEvents_OnKeyPressEventHandler)(System.Delegate.Combine(this.onKeyPress, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.onKeyPress = ((ISmartScanActiveXEvents_OnKeyPressEventHandler)(System.Delegate.Remove(this.onKeyPress, value)));
            }
        }
        
        /// <summary>
        /// Paint notifications are declared here as a new event named OnPaint. They are unrelated
        /// to the protected OnPaint method of Control.
        /// </summary>
        public event System.EventHandler OnPaint
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.onPaint = ((System.EventHandler)(System.Delegate.Combine(this.onPaint, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.onPaint = ((System.EventHandler)(System.Delegate.Remove(this.onPaint, value)));
            }
        }
        
        /// <summary>
        /// Handlers get an ISmartScanActiveXEvents_OnPageCountChangeEvent argument describing the
        /// change.
        /// </summary>
        public event ISmartScanActiveXEvents_OnPageCountChangeEventHandler OnPageCountChange
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.onPageCountChange = ((ISmartScanActiveXEvents_OnPageCountChangeEventHandler)(System.Delegate.Combine(this.onPageCountChange, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.onPageCountChange = ((ISmartScanActiveXEvents_OnPageCountChangeEventHandler)(System.Delegate.Remove(this.onPageCountChange, value)));
            }
        }
        
        /// <summary>
        /// Handlers get an ISmartScanActiveXEvents_OnSelectPageEvent argument.
        /// </summary>
        public event ISmartScanActiveXEvents_OnSelectPageEventHandler OnSelectPage
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.onSelectPage = ((ISmartScanActiveXEvents_OnSelectPageEventHandler)(System.Delegate.Combine(this.onSelectPage, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.onSelectPage = ((ISmartScanActiveXEvents_OnSelectPageEventHandler)(System.Delegate.Remove(this.onSelectPage, value)));
            }
        }
        
        /// <summary>
        /// Plain EventHandler event whose handlers live in onProcSelPagesStatusChange.
        /// </summary>
        public event System.EventHandler OnProcSelPagesStatusChange
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.onProcSelPagesStatusChange = ((System.EventHandler)(System.Delegate.Combine(this.onProcSelPagesStatusChange, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.onProcSelPagesStatusChange = ((System.EventHandler)(System.Delegate.Remove(this.onProcSelPagesStatusChange, value)));
            }
        }
        
        /// <summary>
        /// The only event without the On prefix. Its field is scanDone and it is raised by
        /// RaiseOnScanDone.
        /// </summary>
        public event System.EventHandler ScanDone
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.scanDone = ((System.EventHandler)(System.Delegate.Combine(this.scanDone, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.scanDone = ((System.EventHandler)(System.Delegate.Remove(this.scanDone, value)));
            }
        }
        
        /// <summary>
        /// Register notifications are plain EventHandler, stored in onRegister.
        /// </summary>
        public event System.EventHandler OnRegister
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.onRegister = ((System.EventHandler)(System.Delegate.Combine(this.onRegister, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.onRegister = ((System.EventHandler)(System.Delegate.Remove(this.onRegister, value)));
            }
        }
        
        /// <summary>
        /// Submit notifications are plain EventHandler, stored in onSubmit and invoked by
        /// RaiseOnOnSubmit.
        /// </summary>
        public event System.EventHandler OnSubmit
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.onSubmit = ((System.EventHandler)(System.Delegate.Combine(this.onSubmit, value)));
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.onSubmit = ((System.EventHandler)(System.Delegate.Remove(this.onSubmit, value)));
            }
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.GetReturnURL
        ///</summary>
        public virtual string GetReturnURL()
        {
            // When no COM interface is attached this throws InvalidActiveXStateException with the
            // MethodInvoke kind. Otherwise the string comes back from the control unchanged, the
            // same shape every method wrapper below follows.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetReturnURL", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string retVal = this.ocx.GetReturnURL();
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.SaveImage
        ///</summary>
        public virtual int SaveImage(string strSRC, string strFilename, int jpgquality)
        {
            // All three arguments go through unchanged; jpgquality is not range-checked here. The
            // integer result is returned exactly as the COM control reports it.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SaveImage", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.SaveImage(strSRC, strFilename, jpgquality);
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.GetPageBits
        ///</summary>
        public virtual int GetPageBits(int index)
        {
            // The page index is not checked against PageCount before forwarding. An index of -1 or
            // one equal to PageCount reaches the control as is.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetPageBits", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.GetPageBits(index);
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.GetPageImageName
        ///</summary>
        public virtual string GetPageImageName(int index)
        {
            // Forwards the index unchecked and returns the control's string for that page.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetPageImageName", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string retVal = this.ocx.GetPageImageName(index);
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.GetScannerID
        ///</summary>
        public virtual string GetScannerID()
        {
            // Takes no arguments and returns whatever identifier string the COM control produces.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetScannerID", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string retVal = this.ocx.GetScannerID();
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.SetScannerLicense
        ///</summary>
        public virtual bool SetScannerLicense(string scannerLicense)
        {
            // Passes the licence string through untouched. The boolean result is the control's own
            // answer.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetScannerLicense", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetScannerLicense(scannerLicense);
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.AddPage
        ///</summary>
        public virtual int AddPage(string fileName)
        {
            // The file name is forwarded without any existence check, and the integer result is
            // returned unchanged.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("AddPage", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.AddPage(fileName);
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.AddFile
        ///</summary>
        public virtual int AddFile()
        {
            // Takes no arguments and returns the control's integer result.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("AddFile", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.AddFile();
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.SaveFileAs
        ///</summary>
        public virtual bool SaveFileAs(int index, string fileName, int compressionType)
        {
            // Index, file name and compression type all pass through; none is validated in this
            // wrapper.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SaveFileAs", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SaveFileAs(index, fileName, compressionType);
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.ClearPages
        ///</summary>
        public virtual bool ClearPages()
        {
            // Takes no arguments and returns the control's boolean result.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ClearPages", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.ClearPages();
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.AppendScan
        ///</summary>
        public virtual bool AppendScan()
        {
            // A parameterless call whose boolean result comes directly from the COM control.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("AppendScan", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.AppendScan();
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.InsertScan
        ///</summary>
        public virtual bool InsertScan()
        {
            // Parameterless like AppendScan, forwarding to the control's InsertScan.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("InsertScan", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.InsertScan();
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.ReplaceScan
        ///</summary>
        public virtual bool ReplaceScan()
        {
            // Parameterless, with the boolean result passed back unchanged.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ReplaceScan", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.ReplaceScan();
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.ShowScanDialog
        ///</summary>
        public virtual bool ShowScanDialog()
        {
            // The call returns only after the COM control's method returns, and its boolean result
            // is passed back.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ShowScanDialog", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.ShowScanDialog();
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.ShowProcDialog
        ///</summary>
        public virtual bool ShowProcDialog()
        {
            // Forwards to ShowProcDialog on the control and returns its boolean result.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ShowProcDialog", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.ShowProcDialog();
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.DeleteSelPages
        ///</summary>
        public virtual bool DeleteSelPages()
        {
            // Takes no arguments. Which pages are affected is decided inside the COM control.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("DeleteSelPages", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.DeleteSelPages();
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.GetPageSelected
        ///</summary>
        public virtual bool GetPageSelected(int index)
        {
            // The index passes through without bounds checking. The result is the control's
            // boolean for that page.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetPageSelected", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.GetPageSelected(index);
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.SetPageSelected
        ///</summary>
        public virtual bool SetPageSelected(int index, bool selected)
        {
            // Forwards the index and flag unchanged and returns the control's boolean result.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetPageSelected", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetPageSelected(index, selected);
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.ClearSelection
        ///</summary>
        public virtual bool ClearSelection()
        {
            // Takes no arguments and returns the COM control's boolean result.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ClearSelection", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.ClearSelection();
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.SavePageAs
        ///</summary>
        public virtual bool SavePageAs(int index, string fileName, int fileType, int compressionType, 
                int jpegQuality, int bits)
        {
            // All six arguments, including file type, compression type, JPEG quality and bit
            // depth, are forwarded in the same order without checks. Their valid combinations are
            // enforced, if at all, by the COM control.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SavePageAs", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SavePageAs(index, fileName, fileType, compressionType, jpegQuality, 
                    bits);
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.ProcSelPages
        ///</summary>
        public virtual bool ProcSelPages(int procID, int value)
        {
            // The operation id and its value are forwarded as plain integers. No named constants
            // for them exist in this wrapper.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ProcSelPages", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.ProcSelPages(procID, value);
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.GetProcSelPagesStatus
        ///</summary>
        public virtual bool GetProcSelPagesStatus(int procID)
        {
            // Asks the control for the status of the given operation id and returns its boolean.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetProcSelPagesStatus", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.GetProcSelPagesStatus(procID);
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.FitWidth
        ///</summary>
        public virtual bool FitWidth()
        {
            // A parameterless view call forwarded to the COM control.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("FitWidth", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.FitWidth();
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.FitHeight
        ///</summary>
        public virtual bool FitHeight()
        {
            // Parameterless, forwarding to FitHeight on the control.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("FitHeight", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.FitHeight();
            return retVal;
        }
        
        /// <summary>
        ///Instance wrapper for SmartScan.ISmartScanActiveX.FitPage
        ///</summary>
        public virtual bool FitPage()
        {
            // Parameterless, forwarding to FitPage on the control.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("FitPage", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.FitPage();
            return retVal;
        }
        
        /// <summary>
        ///Create the event multicaster
        ///</summary>
        ///<remarks>
        ///Automatically called when the control is initialized.
        ///</remarks>
        protected override void CreateSink()
        {
            // The sink receives this host as its constructor argument. It is then registered with
            // the COM control's connection point for the ISmartScanActiveXEvents interface. That
            // registration uses ocx as the event source, so it depends on AttachInterfaces having
            // already stored the interface.
            try
            {
                this.eventMulticaster = new AxSmartScanActiveXEventMulticaster(this);
                // If ocx is null or the connection cannot be made, the exception is caught and
                // discarded. Hosting continues without an event connection, and cookie stays null.
                this.cookie = new AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(SmartScan.ISmartScanActiveXEvents));
            }
            catch (System.Exception )
            {
            }
        }
        
        /// <summary>
        ///Detach the event multicaster
        ///</summary>
        ///<remarks>
        ///Automatically called when the control is detached.
        ///</remarks>
        protected override void DetachSink()
        {
            // Disconnect releases the connection made in CreateSink.
            try
            {
                // Any exception here is swallowed, including the one that occurs when cookie is
                // null after a failed CreateSink, so detaching does not throw from this method.
                this.cookie.Disconnect();
            }
            catch (System.Exception )
            {
            }
        }
        
        ///<summary>
        ///Called when the control is instantiated.  We grab the COM interfaces for later use here.
        ///</summary>
        protected override void AttachInterfaces()
        {
            // GetOcx returns the underlying COM object, and the cast to the typed interface is the
            // step that can fail. On any exception ocx stays null, so later member access reports
            // InvalidActiveXStateException rather than failing here.
            try
            {
                this.ocx = ((SmartScan.ISmartScanActiveX)(this.GetOcx()));
            }
            catch (System.Exception )
            {
            }
        }
        
        /// <summary>
        /// Internal, so only code in this assembly can raise the event. Sender and arguments pass
        /// through unchanged, and nothing happens when no handler is attached.
        /// </summary>
        internal void RaiseOnOnActivate(object sender, System.EventArgs e)
        {
            if ((this.onActivate != null))
            {
                this.onActivate(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes the click handlers, if any, with the given sender and arguments.
        /// </summary>
        internal void RaiseOnOnClick(object sender, System.EventArgs e)
        {
            if ((this.onClick != null))
            {
                this.onClick(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes onCreate only when at least one handler is subscribed.
        /// </summary>
        internal void RaiseOnOnCreate(object sender, System.EventArgs e)
        {
            if ((this.onCreate != null))
            {
                this.onCreate(sender, e);
            }
        }
        
        /// <summary>
        /// Runs the double-click chain. With no subscribers the null test makes this a no-op.
        /// </summary>
        internal void RaiseOnOnDblClick(object sender, System.EventArgs e)
        {
            if ((this.onDblClick != null))
            {
                this.onDblClick(sender, e);
            }
        }
        
        /// <summary>
        /// Forwards sender and EventArgs to the destroy handlers when present.
        /// </summary>
        internal void RaiseOnOnDestroy(object sender, System.EventArgs e)
        {
            if ((this.onDestroy != null))
            {
                this.onDestroy(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes the deactivate chain if it is not null.
        /// </summary>
        internal void RaiseOnOnDeactivate(object sender, System.EventArgs e)
        {
            if ((this.onDeactivate != null))
            {
                this.onDeactivate(sender, e);
            }
        }
        
        /// <summary>
        /// Passes the key press event object through unchanged, so handlers see exactly what the
        /// caller supplied.
        /// </summary>
        internal void RaiseOnOnKeyPress(object sender, ISmartScanActiveXEvents_OnKeyPressEvent e)
        {
            if ((this.onKeyPress != null))
            {
                this.onKeyPress(sender, e);
            }
        }
        
        /// <summary>
        /// Runs the paint handlers stored in onPaint. This is separate from the Control painting
        /// pipeline.
        /// </summary>
        internal void RaiseOnOnPaint(object sender, System.EventArgs e)
        {
            if ((this.onPaint != null))
            {
                this.onPaint(sender, e);
            }
        }
        
        /// <summary>
        /// Forwards the page count change event object to the subscribed handlers.
        /// </summary>
        internal void RaiseOnOnPageCountChange(object sender, ISmartScanActiveXEvents_OnPageCountChangeEvent e)
        {
            if ((this.onPageCountChange != null))
            {
                this.onPageCountChange(sender, e);
            }
        }
        
        /// <summary>
        /// Forwards the select page event object to the subscribed handlers.
        /// </summary>
        internal void RaiseOnOnSelectPage(object sender, ISmartScanActiveXEvents_OnSelectPageEvent e)
        {
            if ((this.onSelectPage != null))
            {
                this.onSelectPage(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes the handlers stored in onProcSelPagesStatusChange when any exist.
        /// </summary>
        internal void RaiseOnOnProcSelPagesStatusChange(object sender, System.EventArgs e)
        {
            if ((this.onProcSelPagesStatusChange != null))
            {
                this.onProcSelPagesStatusChange(sender, e);
            }
        }
        
        /// <summary>
        /// Named RaiseOnScanDone, without the doubled On, to match the ScanDone event. It invokes
        /// the scanDone chain if it is not null.
        /// </summary>
        internal void RaiseOnScanDone(object sender, System.EventArgs e)
        {
            if ((this.scanDone != null))
            {
                this.scanDone(sender, e);
            }
        }
        
        /// <summary>
        /// Runs the register handlers; without subscribers it does nothing.
        /// </summary>
        internal void RaiseOnOnRegister(object sender, System.EventArgs e)
        {
            if ((this.onRegister != null))
            {
                this.onRegister(sender, e);
            }
        }
        
        /// <summary>
        /// Runs the submit handlers, passing sender and arguments through as received.
        /// </summary>
        internal void RaiseOnOnSubmit(object sender, System.EventArgs e)
        {
            if ((this.onSubmit != null))
            {
                this.onSubmit(sender, e);
            }
        }
    }
}
