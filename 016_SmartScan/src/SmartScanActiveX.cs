/*
 * Gives managed code the SmartScan ActiveX control. The SmartScanActiveX interface joins the
 * control's own interface ISmartScanActiveX with ISmartScanActiveXEvents_Event, so one reference
 * both calls the control and subscribes to its events, and the CoClass attribute makes `new` on
 * the interface create SmartScanActiveXClass. The events interface lists one add_ method and one
 * remove_ method for each event, and each pair takes the delegate type named after that event.
 */
namespace SmartScan
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interface: what <c>new SmartScanActiveX()</c> creates.
    /// </summary>
    [ComImport]
    [Guid("C7E1BA61-2BC0-49F4-AE03-C4E54A177CE3")]
    [CoClass(typeof(SmartScanActiveXClass))]
    public interface SmartScanActiveX : ISmartScanActiveX, ISmartScanActiveXEvents_Event
    {
    }

    /// <summary>
    /// Managed event view of ISmartScanActiveXEvents; the runtime hands its calls to
    /// ISmartScanActiveXEvents_EventProvider.
    /// </summary>
    [ComVisible(false)]
    [ComEventInterface(typeof(ISmartScanActiveXEvents), typeof(ISmartScanActiveXEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface ISmartScanActiveXEvents_Event
    {
        /// <summary>
        /// Each add_ method attaches a handler for one event, and the remove_ method right after it
        /// detaches one of the same delegate type. Keep the pairs matched, because every event has
        /// its own handler type.
        /// </summary>
        void add_OnActivate(ISmartScanActiveXEvents_OnActivateEventHandler handler);
        void remove_OnActivate(ISmartScanActiveXEvents_OnActivateEventHandler handler);
        void add_OnClick(ISmartScanActiveXEvents_OnClickEventHandler handler);
        void remove_OnClick(ISmartScanActiveXEvents_OnClickEventHandler handler);
        void add_OnCreate(ISmartScanActiveXEvents_OnCreateEventHandler handler);
        void remove_OnCreate(ISmartScanActiveXEvents_OnCreateEventHandler handler);
        void add_OnDblClick(ISmartScanActiveXEvents_OnDblClickEventHandler handler);
        void remove_OnDblClick(ISmartScanActiveXEvents_OnDblClickEventHandler handler);
        void add_OnDestroy(ISmartScanActiveXEvents_OnDestroyEventHandler handler);
        void remove_OnDestroy(ISmartScanActiveXEvents_OnDestroyEventHandler handler);
        void add_OnDeactivate(ISmartScanActiveXEvents_OnDeactivateEventHandler handler);
        void remove_OnDeactivate(ISmartScanActiveXEvents_OnDeactivateEventHandler handler);
        void add_OnKeyPress(ISmartScanActiveXEvents_OnKeyPressEventHandler handler);
        void remove_OnKeyPress(ISmartScanActiveXEvents_OnKeyPressEventHandler handler);
        void add_OnPaint(ISmartScanActiveXEvents_OnPaintEventHandler handler);
        void remove_OnPaint(ISmartScanActiveXEvents_OnPaintEventHandler handler);
        /// <summary>
        /// OnPageCountChange, OnSelectPage and OnProcSelPagesStatusChange each have their own
        /// delegate type, so a handler written for one of them can't be passed to another's add_
        /// method.
        /// </summary>
        void add_OnPageCountChange(ISmartScanActiveXEvents_OnPageCountChangeEventHandler handler);
        void remove_OnPageCountChange(ISmartScanActiveXEvents_OnPageCountChangeEventHandler handler);
        void add_OnSelectPage(ISmartScanActiveXEvents_OnSelectPageEventHandler handler);
        void remove_OnSelectPage(ISmartScanActiveXEvents_OnSelectPageEventHandler handler);
        void add_OnProcSelPagesStatusChange(ISmartScanActiveXEvents_OnProcSelPagesStatusChangeEventHandler handler);
        void remove_OnProcSelPagesStatusChange(ISmartScanActiveXEvents_OnProcSelPagesStatusChangeEventHandler handler);
        /// <summary>
        /// Unlike the other events, this one's name has no On prefix, so code that builds accessor
        /// names as "add_On" plus an event name won't reach it.
        /// </summary>
        void add_ScanDone(ISmartScanActiveXEvents_ScanDoneEventHandler handler);
        void remove_ScanDone(ISmartScanActiveXEvents_ScanDoneEventHandler handler);
        void add_OnRegister(ISmartScanActiveXEvents_OnRegisterEventHandler handler);
        void remove_OnRegister(ISmartScanActiveXEvents_OnRegisterEventHandler handler);
        void add_OnSubmit(ISmartScanActiveXEvents_OnSubmitEventHandler handler);
        void remove_OnSubmit(ISmartScanActiveXEvents_OnSubmitEventHandler handler);
    }
}
