/*
 * Receives calls on the ISmartScanActiveXEvents interface and passes each one on to a delegate
 * stored in a public field of the same event. Each event method reads only its own field and calls
 * it only when it is not null, so an event with no handler is dropped without error. The fields
 * are public, so whoever holds the helper chooses which events reach code. Arguments go through
 * unchanged.
 */
namespace SmartScan
{

    /// <summary>
    /// FHidden marks the type as hidden in a type library, and ClassInterfaceType.None means no
    /// class interface is generated, so COM sees the class only through the interfaces it
    /// implements.
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(((global::System.Runtime.InteropServices.TypeLibTypeFlags)(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)))]
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class ISmartScanActiveXEvents_SinkHelper : ISmartScanActiveXEvents
    {
        /// <summary>
        /// Starts at zero in the constructor and is never read or changed by the code in this
        /// class.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// Each delegate field matches one event method below; a null field means that event is
        /// ignored.
        /// </summary>
        public ISmartScanActiveXEvents_OnActivateEventHandler m_OnActivateDelegate;
        
        public ISmartScanActiveXEvents_OnClickEventHandler m_OnClickDelegate;
        
        public ISmartScanActiveXEvents_OnCreateEventHandler m_OnCreateDelegate;
        
        public ISmartScanActiveXEvents_OnDblClickEventHandler m_OnDblClickDelegate;
        
        public ISmartScanActiveXEvents_OnDestroyEventHandler m_OnDestroyDelegate;
        
        public ISmartScanActiveXEvents_OnDeactivateEventHandler m_OnDeactivateDelegate;
        
        public ISmartScanActiveXEvents_OnKeyPressEventHandler m_OnKeyPressDelegate;
        
        public ISmartScanActiveXEvents_OnPaintEventHandler m_OnPaintDelegate;
        
        public ISmartScanActiveXEvents_OnPageCountChangeEventHandler m_OnPageCountChangeDelegate;
        
        public ISmartScanActiveXEvents_OnSelectPageEventHandler m_OnSelectPageDelegate;
        
        public ISmartScanActiveXEvents_OnProcSelPagesStatusChangeEventHandler m_OnProcSelPagesStatusChangeDelegate;
        
        public ISmartScanActiveXEvents_ScanDoneEventHandler m_ScanDoneDelegate;
        
        public ISmartScanActiveXEvents_OnRegisterEventHandler m_OnRegisterDelegate;
        
        public ISmartScanActiveXEvents_OnSubmitEventHandler m_OnSubmitDelegate;
        
        public void OnActivate()
        {
			if ((this.m_OnActivateDelegate != null))
			{
				this.m_OnActivateDelegate();
			}
		}
        
        public void OnClick()
        {
			if ((this.m_OnClickDelegate != null))
			{
				this.m_OnClickDelegate();
			}
		}
        
        public void OnCreate()
        {
			if ((this.m_OnCreateDelegate != null))
			{
				this.m_OnCreateDelegate();
			}
		}
        
        public void OnDblClick()
        {
			if ((this.m_OnDblClickDelegate != null))
			{
				this.m_OnDblClickDelegate();
			}
		}
        
        public void OnDestroy()
        {
			if ((this.m_OnDestroyDelegate != null))
			{
				this.m_OnDestroyDelegate();
			}
		}

        public void OnDeactivate()
        {
			if ((this.m_OnDeactivateDelegate != null))
			{
				this.m_OnDeactivateDelegate();
			}
		}
        
        /// <summary>
        /// Because the argument is passed by ref, a handler can change the value, and that change
        /// flows back to whoever raised the event.
        /// </summary>
        public void OnKeyPress(ref short a)
        {
			if ((this.m_OnKeyPressDelegate != null))
			{
				this.m_OnKeyPressDelegate(ref a);
			}
		}
        
        public void OnPaint()
        {
			if ((this.m_OnPaintDelegate != null))
			{
				this.m_OnPaintDelegate();
			}
		}

        /// <summary>
        /// The int is handed to the handler as received, with no range check here.
        /// </summary>
        public void OnPageCountChange(int a)
        {
			if ((this.m_OnPageCountChangeDelegate != null))
			{
				this.m_OnPageCountChangeDelegate(a);
			}
		}
        
        /// <summary>
        /// Both arguments go to the handler in the same order they arrived.
        /// </summary>
        public void OnSelectPage(int a, bool b)
        {
			if ((this.m_OnSelectPageDelegate != null))
			{
				this.m_OnSelectPageDelegate(a, b);
			}
		}
        
        public void OnProcSelPagesStatusChange()
        {
			if ((this.m_OnProcSelPagesStatusChangeDelegate != null))
			{
				this.m_OnProcSelPagesStatusChangeDelegate();
			}
		}
        
        public void ScanDone()
        {
			if ((this.m_ScanDoneDelegate != null))
			{
				this.m_ScanDoneDelegate();
			}
		}
        
        public void OnRegister()
        {
			if ((this.m_OnRegisterDelegate != null))
			{
				this.m_OnRegisterDelegate();
			}
		}
        
        public void OnSubmit()
        {
			if ((this.m_OnSubmitDelegate != null))
			{
				this.m_OnSubmitDelegate();
			}
		}
        
        /// <summary>
        /// Being internal, only code in this assembly can create the helper. Every field is set to
        /// zero or null, the same values they would hold by default, so a new helper handles no
        /// events until delegates are assigned.
        /// </summary>
        internal ISmartScanActiveXEvents_SinkHelper()
        {
			this.m_dwCookie = 0;
			this.m_OnActivateDelegate = null;
			this.m_OnClickDelegate = null;
			this.m_OnCreateDelegate = null;
			this.m_OnDblClickDelegate = null;
			this.m_OnDestroyDelegate = null;
			this.m_OnDeactivateDelegate = null;
			this.m_OnKeyPressDelegate = null;
			this.m_OnPaintDelegate = null;
			this.m_OnPageCountChangeDelegate = null;
			this.m_OnSelectPageDelegate = null;
			this.m_OnProcSelPagesStatusChangeDelegate = null;
			this.m_ScanDoneDelegate = null;
			this.m_OnRegisterDelegate = null;
			this.m_OnSubmitDelegate = null;
		}
    }
}
