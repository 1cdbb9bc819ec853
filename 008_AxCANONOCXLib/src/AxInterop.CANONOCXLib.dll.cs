/*
 * Wraps an ActiveX control as a Windows Forms control. AxCanonOcx hosts the control through
 * AxHost, and its properties and methods forward each call to the COM interface held in the ocx
 * field, throwing InvalidActiveXStateException while that field is null. AxHost calls
 * AttachInterfaces to fill ocx, then CreateSink to register an AxCanonOcxEventMulticaster as the
 * control's event sink, and later DetachSink to unregister it through the stored cookie. The
 * multicaster turns each COM event into a call back on its parent, which raises DblClick or
 * UpdateCrop to subscribers; UpdateCrop carries its four integers in a
 * _DCanonOcxEvents_UpdateCropEvent. The wrapper keeps only the interface pointer, the sink and its
 * cookie, and every setting or result it exposes lives in the hosted control.
 */
namespace AxCANONOCXLib
{
/// <summary>
/// UpdateCrop is named as the default event, so the Windows Forms designer picks it when a handler
/// is added by double-clicking the control. DesignTimeVisible lets the control appear in the
/// designer. The Clsid attribute names the same COM class string that the constructor passes to
/// AxHost.
/// </summary>
[System.ComponentModel.DefaultEventAttribute("UpdateCrop")]
[System.ComponentModel.DesignTimeVisibleAttribute(true)]
[System.Windows.Forms.AxHost.ClsidAttribute("{7f7cc7e9-279f-44e2-aa86-4feb85400d8f}")]
public class AxCanonOcx : System.Windows.Forms.AxHost
{
    
    /// <summary>
    /// Set only in AttachInterfaces. It stays null until AxHost has created and attached the
    /// control, or for good if the cast there failed, and each wrapper member checks it before
    /// calling through.
    /// </summary>
    private CANONOCXLib._DCanonOcx ocx;
    
    /// <summary>
    /// Created in CreateSink and handed to the connection point. This field keeps a reference to
    /// the sink object for as long as the wrapper holds it.
    /// </summary>
    private AxCanonOcxEventMulticaster eventMulticaster;
    
    /// <summary>
    /// Returned when the sink is connected and used by DetachSink to disconnect it. It remains null
    /// if CreateSink failed before the assignment.
    /// </summary>
    private System.Windows.Forms.AxHost.ConnectionPointCookie cookie;

    /// <summary>
    /// The string given to AxHost identifies the COM class to instantiate. No interface is cast
    /// yet, so ocx is still null when the constructor returns, and any property or method called
    /// this early throws.
    /// </summary>
    public AxCanonOcx() : 
            base("7f7cc7e9-279f-44e2-aa86-4feb85400d8f")
    {
        // Registers AboutBox with AxHost so that its about-box action routes to the wrapper method
        // below. That method itself throws if ocx is not yet attached.
        SetAboutBoxDelegate(new AboutBoxDelegate(AboutBox));
    }

    /// <summary>
    /// DispId 1 matches the dispatch ID of the COM property. Hidden serialization stops the
    /// designer from writing this value into form code, so any value must be set at run time after
    /// the control is attached. The short passes through in both directions with no conversion.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(1)]
    [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
    public virtual short LangID
    {
        get
        {
            // Reached when the control has not been attached yet, or when AttachInterfaces
            // swallowed a failure. PropertyGet and PropertySet tell the exception which kind of
            // access was attempted.
            if (ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("LangID", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
            }
            return ocx.LangID;
        }
        set
        {
            if (ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("LangID", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
            }
            ocx.LangID = value;
        }
    }
    
    /// <summary>
    /// DispId 2; the int is forwarded as is. The wrapper does no range checking, so any validation
    /// is left to the control.
    /// </summary>
    [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
    [System.Runtime.InteropServices.DispIdAttribute(2)]
    public virtual int CtrlID
    {
        get
        {
            if (ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CtrlID", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
            }
            return ocx.CtrlID;
        }
        set
        {
            if (ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CtrlID", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
            }
            ocx.CtrlID = value;
        }
    }
    
    /// <summary>
    /// DispId 3. The bool is handed to the COM interface unchanged, in the same guard-then-forward
    /// pattern as the other properties.
    /// </summary>
    [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
    [System.Runtime.InteropServices.DispIdAttribute(3)]
    public virtual bool ShowCross
    {
        get
        {
            if (ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowCross", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
            }
            return ocx.ShowCross;
        }
        set
        {
            if (ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowCross", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
            }
            ocx.ShowCross = value;
        }
    }
    
    /// <summary>
    /// EnableCrop (DispId 4), EnableResizeCrop (5), EnableMoveCrop (6) and ShowCropMask (7) each
    /// forward one bool. No property updates another, so combinations are left entirely to the
    /// control.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(4)]
    [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
    public virtual bool EnableCrop
    {
        get
        {
            if (ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableCrop", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
            }
            return ocx.EnableCrop;
        }
        set
        {
            if (ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableCrop", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
            }
            ocx.EnableCrop = value;
        }
    }
    
    [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
    [System.Runtime.InteropServices.DispIdAttribute(5)]
    public virtual bool EnableResizeCrop
    {
        get
        {
            if (ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableResizeCrop", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
            }
            return ocx.EnableResizeCrop;
        }
        set
        {
            if (ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableResizeCrop", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
            }
            ocx.EnableResizeCrop = value;
        }
    }
    
    [System.Runtime.InteropServices.DispIdAttribute(6)]
    [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
    public virtual bool EnableMoveCrop
    {
        get
        {
            if (ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableMoveCrop", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
            }
            return ocx.EnableMoveCrop;
        }
        set
        {
            if (ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableMoveCrop", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
            }
            ocx.EnableMoveCrop = value;
        }
    }
    
    [System.Runtime.InteropServices.DispIdAttribute(7)]
    [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
    public virtual bool ShowCropMask
    {
        get
        {
            if (ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowCropMask", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
            }
            return ocx.ShowCropMask;
        }
        set
        {
            if (ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowCropMask", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
            }
            ocx.ShowCropMask = value;
        }
    }
    
    /// <summary>
    /// ComAliasName records that the COM side types this value as an unsigned integer alias rather
    /// than a .NET Color. That is why both accessors convert, unlike the other properties, which
    /// pass values straight through.
    /// </summary>
    [System.Runtime.InteropServices.DispIdAttribute(8)]
    [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
    [System.Runtime.InteropServices.ComAliasNameAttribute("System.UInt32")]
    public virtual System.Drawing.Color CropRectColor
    {
        get
        {
            if (ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CropRectColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
            }
            // AxHost.GetColorFromOleColor reads the OLE color layout 0x00BBGGRR. For example,
            // 0x0000FF00 has 0xFF in the green byte and comes back as pure green.
            return GetColorFromOleColor(this.ocx.CropRectColor);
        }
        set
        {
            if (ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CropRectColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
            }
            // The reverse conversion packs the Color into the OLE layout before the COM setter
            // runs. Color.FromArgb(255, 0, 0) becomes 0x000000FF, and the alpha channel is not
            // carried.
            this.ocx.CropRectColor = GetOleColorFromColor(value);
        }
    }
    
    /// <summary>
    /// Raised through RaiseOnDblClick when the multicaster receives the control's DblClick.
    /// Handlers get the wrapper itself as sender and a fresh, empty EventArgs.
    /// </summary>
    public event System.EventHandler DblClick;
    
    /// <summary>
    /// Raised through RaiseOnUpdateCrop with the four integers the control reported, wrapped in a
    /// _DCanonOcxEvents_UpdateCropEvent.
    /// </summary>
    public event _DCanonOcxEvents_UpdateCropEventHandler UpdateCrop;
    
    /// <summary>
    ///SelectVideoOutput</summary>
    public virtual void SelectVideoOutput(bool showVideo, short viewFinderOut)
    {
        // Like every wrapper method here, it checks ocx first, so a call made before
        // AttachInterfaces has run fails with InvalidActiveXStateException rather than a
        // NullReferenceException.
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SelectVideoOutput", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // Both arguments are forwarded in order with no translation. The meaning of the
        // viewFinderOut values is defined only by the control.
        ocx.SelectVideoOutput(showVideo, viewFinderOut);
    }

    /// <summary>
    ///License</summary>
    public virtual void License(string lpStrLic, int iPos)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("License", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // The string and the position are passed unchanged. No result comes back, so the caller
        // learns of a problem only through an exception from the COM call.
        ocx.License(lpStrLic, iPos);
    }

    /// <summary>
    ///GetZoomValue</summary>
    public virtual short GetZoomValue(short iReturnType)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetZoomValue", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // The short comes straight from the control. The retVal local only holds it for the
        // return, and iReturnType is not interpreted here.
        short retVal = ocx.GetZoomValue(iReturnType);
        return retVal;
    }

    /// <summary>
    ///GetCropValue</summary>
    public virtual int GetCropValue(short iReturnType)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetCropValue", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        int retVal = ocx.GetCropValue(iReturnType);
        return retVal;
    }

    /// <summary>
    ///CaptureToBase64</summary>
    public virtual string CaptureToBase64()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CaptureToBase64", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // The string is returned exactly as the control produced it. The wrapper neither decodes
        // it nor checks that it is well formed.
        string retVal = ocx.CaptureToBase64();
        return retVal;
    }

    /// <summary>
    ///SetCropImageSize</summary>
    public virtual void SetCropImageSize(bool bLockRatio, int nWidth, int nHeight)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetCropImageSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // The ratio flag and both dimensions go to the control as given. Unlike SetCropRect, the
        // dimensions here are ints rather than shorts.
        ocx.SetCropImageSize(bLockRatio, nWidth, nHeight);
    }

    /// <summary>
    ///PauseVideo</summary>
    public virtual void PauseVideo(bool bPause)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PauseVideo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        ocx.PauseVideo(bPause);
    }

    /// <summary>
    ///ShowADString</summary>
    public virtual void ShowADString(bool bShowAD, int iPosX, int iPosY, string lpADString, short iFontSize)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowADString", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        ocx.ShowADString(bShowAD, iPosX, iPosY, lpADString, iFontSize);
    }

    /// <summary>
    ///GetImageWidth</summary>
    public virtual int GetImageWidth()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetImageWidth", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // Width and height are read through two separate COM calls, GetImageWidth and
        // GetImageHeight, each with its own null guard.
        int retVal = ocx.GetImageWidth();
        return retVal;
    }

    /// <summary>
    ///GetImageHeight</summary>
    public virtual int GetImageHeight()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetImageHeight", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        int retVal = ocx.GetImageHeight();
        return retVal;
    }

    /// <summary>
    ///RecordSetting</summary>
    public virtual void RecordSetting(bool bRecVideo, bool bRecSound)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RecordSetting", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        ocx.RecordSetting(bRecVideo, bRecSound);
    }

    /// <summary>
    ///Mirror</summary>
    public virtual void Mirror(short iMirrorType)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Mirror", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        ocx.Mirror(iMirrorType);
    }

    /// <summary>
    ///AboutBox</summary>
    public virtual void AboutBox()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AboutBox", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        ocx.AboutBox();
    }

    /// <summary>
    ///GetValidIsoSpeed</summary>
    public virtual string GetValidIsoSpeed(ref int pCntIndex)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetValidIsoSpeed", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // pCntIndex is passed by reference, so whatever the control writes into it is visible to
        // the caller after return, alongside the returned string. C# requires the caller's
        // variable to be assigned before the call. The other GetValid methods use the same shape.
        string retVal = ocx.GetValidIsoSpeed(ref pCntIndex);
        return retVal;
    }

    /// <summary>
    ///GetValidPhotoEffect</summary>
    public virtual string GetValidPhotoEffect(ref int pCntIndex)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetValidPhotoEffect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        string retVal = ocx.GetValidPhotoEffect(ref pCntIndex);
        return retVal;
    }

    /// <summary>
    ///GetValidTv</summary>
    public virtual string GetValidTv(ref int pCntIndex)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetValidTv", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        string retVal = ocx.GetValidTv(ref pCntIndex);
        return retVal;
    }

    /// <summary>
    ///GetValidAv</summary>
    public virtual string GetValidAv(ref int pCntIndex)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetValidAv", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        string retVal = ocx.GetValidAv(ref pCntIndex);
        return retVal;
    }

    /// <summary>
    ///GetValidImageSize</summary>
    public virtual string GetValidImageSize(ref int pCntIndex)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetValidImageSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        string retVal = ocx.GetValidImageSize(ref pCntIndex);
        return retVal;
    }

    /// <summary>
    ///GetValidImageQuality</summary>
    public virtual string GetValidImageQuality(ref int pCntIndex)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetValidImageQuality", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        string retVal = ocx.GetValidImageQuality(ref pCntIndex);
        return retVal;
    }

    /// <summary>
    ///GetValidAwb</summary>
    public virtual string GetValidAwb(ref int pCntIndex)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetValidAwb", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        string retVal = ocx.GetValidAwb(ref pCntIndex);
        return retVal;
    }

    /// <summary>
    ///GetValidAFDistance</summary>
    public virtual string GetValidAFDistance(ref int pCntIndex)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetValidAFDistance", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        string retVal = ocx.GetValidAFDistance(ref pCntIndex);
        return retVal;
    }

    /// <summary>
    ///SetShootingMode</summary>
    public virtual bool SetShootingMode(short index)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetShootingMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // The bool result is the control's own answer, returned unchanged. The wrapper raises no
        // exception for false, so callers must test the result. The other Set methods that take a
        // short index behave the same way.
        bool retVal = ocx.SetShootingMode(index);
        return retVal;
    }

    /// <summary>
    ///SetExpoComp</summary>
    public virtual bool SetExpoComp(short index)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetExpoComp", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        bool retVal = ocx.SetExpoComp(index);
        return retVal;
    }

    /// <summary>
    ///SetFlash</summary>
    public virtual bool SetFlash(short index)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetFlash", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        bool retVal = ocx.SetFlash(index);
        return retVal;
    }

    /// <summary>
    ///SetISOSpeed</summary>
    public virtual bool SetISOSpeed(short index)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetISOSpeed", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        bool retVal = ocx.SetISOSpeed(index);
        return retVal;
    }

    /// <summary>
    ///SetPhotoEffect</summary>
    public virtual bool SetPhotoEffect(short index)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetPhotoEffect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        bool retVal = ocx.SetPhotoEffect(index);
        return retVal;
    }

    /// <summary>
    ///SetTv</summary>
    public virtual bool SetTv(short index)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetTv", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        bool retVal = ocx.SetTv(index);
        return retVal;
    }

    /// <summary>
    ///SetAv</summary>
    public virtual bool SetAv(short index)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetAv", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        bool retVal = ocx.SetAv(index);
        return retVal;
    }

    /// <summary>
    ///SetImageSize</summary>
    public virtual bool SetImageSize(short index)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetImageSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        bool retVal = ocx.SetImageSize(index);
        return retVal;
    }

    /// <summary>
    ///SetImageQuality</summary>
    public virtual bool SetImageQuality(short index)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetImageQuality", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        bool retVal = ocx.SetImageQuality(index);
        return retVal;
    }

    /// <summary>
    ///SetAwb</summary>
    public virtual bool SetAwb(short index)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetAwb", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        bool retVal = ocx.SetAwb(index);
        return retVal;
    }

    /// <summary>
    ///SetAFDistance</summary>
    public virtual bool SetAFDistance(short index)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetAFDistance", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        bool retVal = ocx.SetAFDistance(index);
        return retVal;
    }

    /// <summary>
    ///SaveParam</summary>
    public virtual void SaveParam()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SaveParam", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // SaveParam takes no arguments and returns nothing, so a caller has no return value to
        // check.
        ocx.SaveParam();
    }

    /// <summary>
    ///ShowPropertyPage</summary>
    public virtual void ShowPropertyPage()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowPropertyPage", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        ocx.ShowPropertyPage();
    }

    /// <summary>
    ///IsConnected</summary>
    public virtual bool IsConnected()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("IsConnected", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // Returns the control's bool as reported. Calling it still requires ocx to be attached, so
        // it throws before attachment instead of returning false.
        bool retVal = ocx.IsConnected();
        return retVal;
    }

    /// <summary>
    ///Record</summary>
    public virtual bool Record(string lpFileName)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Record", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // The file name goes to the control unchanged. StopRecord is a separate call, and the
        // wrapper keeps no record of whether a recording is in progress.
        bool retVal = ocx.Record(lpFileName);
        return retVal;
    }

    /// <summary>
    ///StopRecord</summary>
    public virtual void StopRecord()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("StopRecord", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        ocx.StopRecord();
    }

    /// <summary>
    ///ShowPhoto</summary>
    public virtual bool ShowPhoto(string lpPhoto, short iDelay)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowPhoto", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // The path and the delay value are forwarded as is, and the control's bool is returned.
        bool retVal = ocx.ShowPhoto(lpPhoto, iDelay);
        return retVal;
    }

    /// <summary>
    ///SetVideoRotate</summary>
    public virtual void SetVideoRotate(short iRotate)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetVideoRotate", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        ocx.SetVideoRotate(iRotate);
    }

    /// <summary>
    ///SetSaveFormate</summary>
    public virtual void SetSaveFormate(short iFormate)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetSaveFormate", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        ocx.SetSaveFormate(iFormate);
    }

    /// <summary>
    ///SetCropRect</summary>
    public virtual void SetCropRect(short x, short y, short width, short height)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetCropRect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // SetCropRect takes shorts while GetCropRect reports ints, so values above 32767 cannot be
        // written back directly. A width of 40000 read from GetCropRect becomes -25536 if cast
        // with (short).
        ocx.SetCropRect(x, y, width, height);
    }

    /// <summary>
    ///GetCropRect</summary>
    public virtual void GetCropRect(ref int x, ref int y, ref int width, ref int height)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetCropRect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // All four ref ints are handed through, so the caller's variables hold whatever the
        // control wrote once the call returns.
        ocx.GetCropRect(ref x, ref y, ref width, ref height);
    }

    /// <summary>
    ///SaveCropRect</summary>
    public virtual void SaveCropRect()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SaveCropRect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // SaveCropRect and LoadCropRect take no arguments. Any storage involved is handled inside
        // the control.
        ocx.SaveCropRect();
    }

    /// <summary>
    ///LoadCropRect</summary>
    public virtual void LoadCropRect()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("LoadCropRect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        ocx.LoadCropRect();
    }

    /// <summary>
    ///SetCropMask</summary>
    public virtual bool SetCropMask(string lpzImgFile)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetCropMask", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // The image file path is forwarded unchanged, and the control's bool result is returned.
        bool retVal = ocx.SetCropMask(lpzImgFile);
        return retVal;
    }

    /// <summary>
    ///SetLicense</summary>
    public virtual void SetLicense(int lica, int licaLen, int licb, int licbLen)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetLicense", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // The four ints are forwarded in the same order they were received, with no checking.
        ocx.SetLicense(lica, licaLen, licb, licbLen);
    }

    /// <summary>
    ///ConnectToCamera</summary>
    public virtual bool ConnectToCamera()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ConnectToCamera", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // The connect result is returned as a bool. DisconnectCamera returns nothing, so only
        // connecting reports success.
        bool retVal = ocx.ConnectToCamera();
        return retVal;
    }

    /// <summary>
    ///DisconnectCamera</summary>
    public virtual void DisconnectCamera()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DisconnectCamera", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        ocx.DisconnectCamera();
    }

    /// <summary>
    ///VideoOff</summary>
    public virtual bool VideoOff()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("VideoOff", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        bool retVal = ocx.VideoOff();
        return retVal;
    }

    /// <summary>
    ///VideoOn</summary>
    public virtual bool VideoOn()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("VideoOn", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        bool retVal = ocx.VideoOn();
        return retVal;
    }

    /// <summary>
    ///VideoOnCallback</summary>
    public virtual bool VideoOnCallback(int pcontent, int pvideocallback)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("VideoOnCallback", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // Both ints are passed to the control as plain integers. The wrapper does not treat them
        // as pointers or delegates.
        bool retVal = ocx.VideoOnCallback(pcontent, pvideocallback);
        return retVal;
    }

    /// <summary>
    ///GetZoomRange</summary>
    public virtual void GetZoomRange(ref short minZoom, ref short maxZoom, ref short zoomStep, ref short currZoom)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetZoomRange", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // The four shorts are filled in by the control through ref. GetZoomPos and SetZoomPos read
        // and set the current position separately.
        ocx.GetZoomRange(ref minZoom, ref maxZoom, ref zoomStep, ref currZoom);
    }

    /// <summary>
    ///GetZoomPos</summary>
    public virtual short GetZoomPos()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetZoomPos", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        short retVal = ocx.GetZoomPos();
        return retVal;
    }

    /// <summary>
    ///SetZoomPos</summary>
    public virtual bool SetZoomPos(short zoomPos)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetZoomPos", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        bool retVal = ocx.SetZoomPos(zoomPos);
        return retVal;
    }

    /// <summary>
    ///FocusLock</summary>
    public virtual bool FocusLock()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("FocusLock", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        bool retVal = ocx.FocusLock();
        return retVal;
    }

    /// <summary>
    ///FocusUnlock</summary>
    public virtual bool FocusUnlock()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("FocusUnlock", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        bool retVal = ocx.FocusUnlock();
        return retVal;
    }

    /// <summary>
    ///AeAfAwb</summary>
    public virtual bool AeAfAwb()
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AeAfAwb", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        bool retVal = ocx.AeAfAwb();
        return retVal;
    }

    /// <summary>
    ///Capture</summary>
    public virtual bool Capture(string filename)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Capture", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        // The file name goes to the control unchanged, and its bool result is returned;
        // CaptureToBase64 returns the result as a string instead.
        bool retVal = ocx.Capture(filename);
        return retVal;
    }

    /// <summary>
    ///GetValidShootingMode</summary>
    public virtual string GetValidShootingMode(ref int pCntIndex)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetValidShootingMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        string retVal = ocx.GetValidShootingMode(ref pCntIndex);
        return retVal;
    }

    /// <summary>
    ///GetValidExpoComp</summary>
    public virtual string GetValidExpoComp(ref int pCntIndex)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetValidExpoComp", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        string retVal = ocx.GetValidExpoComp(ref pCntIndex);
        return retVal;
    }

    /// <summary>
    ///GetValidFlash</summary>
    public virtual string GetValidFlash(ref int pCntIndex)
    {
        if (ocx == null)
        {
            throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetValidFlash", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
        }
        string retVal = ocx.GetValidFlash(ref pCntIndex);
        return retVal;
    }

    /// <summary>
    /// AxHost calls this when the control is ready for event wiring. It relies on ocx already
    /// having been set by AttachInterfaces.
    /// </summary>
    protected override void CreateSink()
    {
        // Any exception here is swallowed. If it happens, no sink is connected and DblClick and
        // UpdateCrop never fire, with no error reported.
        try
        {
            // Create the event multicaster
            this.eventMulticaster = new AxCanonOcxEventMulticaster(this);
            // The cookie advises the control's connection point for _DCanonOcxEvents. The
            // multicaster must implement that same interface for the COM side to accept it.
            this.cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(CANONOCXLib._DCanonOcxEvents));
        }
        catch (System.Exception)
        {
        }
    }

    /// <summary>
    /// AxHost calls this when the control is being torn down, and disconnecting through the cookie
    /// stops further event calls into the multicaster.
    /// </summary>
    protected override void DetachSink()
    {
        try
        {
            // If CreateSink failed, cookie is null. The resulting exception is caught here along
            // with any COM error from Disconnect.
            this.cookie.Disconnect();
        }
        catch (System.Exception)
        {
        }
    }

    /// <summary>
    /// GetOcx returns the underlying COM object, and the cast asks it for the _DCanonOcx interface.
    /// </summary>
    protected override void AttachInterfaces()
    {
        try
        {
            // If the cast throws, the exception is swallowed and ocx stays null. Every wrapper
            // property and method then throws InvalidActiveXStateException.
            this.ocx = ((CANONOCXLib._DCanonOcx)(this.GetOcx()));
        }
        catch (System.Exception)
        {
        }
    }

    /// <summary>
    /// Internal so the multicaster can call it. With no subscribers, DblClick is null and the call
    /// does nothing.
    /// </summary>
    internal void RaiseOnDblClick(object sender, System.EventArgs e)
    {
        if (DblClick != null)
        {
            DblClick(sender, e);
        }
    }
    
    /// <summary>
    /// Forwards the sender and event object built by the multicaster to every UpdateCrop handler.
    /// With no subscribers the call does nothing.
    /// </summary>
    internal void RaiseOnUpdateCrop(object sender, _DCanonOcxEvents_UpdateCropEvent e)
    {
        if (UpdateCrop != null)
        {
            UpdateCrop(sender, e);
        }
    }
}

/// <summary>
/// Holds the four integers from the control's UpdateCrop event as public, writable fields. It does
/// not derive from EventArgs, so handlers must use the matching delegate type declared at the end
/// of this namespace.
/// </summary>
public class _DCanonOcxEvents_UpdateCropEvent
{
    
    public int x;
    
    public int y;
    
    public int width;
    
    public int height;
    
    /// <summary>
    /// Copies the values in order. For example, the control reporting (10, 20, 320, 240) gives
    /// handlers x = 10, y = 20, width = 320 and height = 240.
    /// </summary>
    public _DCanonOcxEvents_UpdateCropEvent(int x, int y, int width, int height)
    {
        this.x = x;
        this.y = y;
        this.width = width;
        this.height = height;
    }
}

/// <summary>
/// ClassInterfaceType.None keeps COM from seeing a generated class interface, so only the
/// implemented _DCanonOcxEvents interface is exposed to the control's connection point.
/// </summary>
[System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
public class AxCanonOcxEventMulticaster : CANONOCXLib._DCanonOcxEvents
{
    
    /// <summary>
    /// The wrapper that owns this sink. Every event is routed back to it, and it is also the sender
    /// that handlers receive.
    /// </summary>
    private AxCanonOcx parent;
    
    public AxCanonOcxEventMulticaster(AxCanonOcx parent)
    {
        this.parent = parent;
    }
    
    /// <summary>
    /// Called by the control through COM. A new EventArgs is created for each call, and the
    /// wrapper, not the COM object, is passed as sender.
    /// </summary>
    public virtual void DblClick()
    {
        System.EventArgs e = new System.EventArgs();
        this.parent.RaiseOnDblClick(parent, e);
    }
    
    /// <summary>
    /// Packs the four integers into an event object before handing it to the wrapper, so handlers
    /// see one object instead of four parameters.
    /// </summary>
    public virtual void UpdateCrop(int x, int y, int width, int height)
    {
        _DCanonOcxEvents_UpdateCropEvent e = new _DCanonOcxEvents_UpdateCropEvent(x, y, width, height);
        this.parent.RaiseOnUpdateCrop(parent, e);
    }
}

/// <summary>
/// Handler signature for UpdateCrop. The second parameter is the plain field holder above rather
/// than an EventArgs type.
/// </summary>
public delegate void _DCanonOcxEvents_UpdateCropEventHandler(object sender, _DCanonOcxEvents_UpdateCropEvent e);
}
