/*
 * Declares one delegate type for each event of the control's event interface. Each parameter list
 * copies the matching event method, so a managed handler can be attached to each notification
 * through the add_ and remove_ accessors of SmartScanActiveXClass. ComVisible(false) keeps these
 * delegates out of any type library exported from the assembly.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
namespace SmartScan
{
    [ComVisible(false)]
    public delegate void ISmartScanActiveXEvents_OnActivateEventHandler();
    [ComVisible(false)]
    public delegate void ISmartScanActiveXEvents_OnClickEventHandler();
    [ComVisible(false)]
    public delegate void ISmartScanActiveXEvents_OnCreateEventHandler();
    [ComVisible(false)]
    public delegate void ISmartScanActiveXEvents_OnDblClickEventHandler();
    [ComVisible(false)]
    public delegate void ISmartScanActiveXEvents_OnDeactivateEventHandler();
    [ComVisible(false)]
    public delegate void ISmartScanActiveXEvents_OnDestroyEventHandler();
    [ComVisible(false)]
    public delegate void ISmartScanActiveXEvents_OnKeyPressEventHandler([In, Out] ref short Key);
    [ComVisible(false)]
    public delegate void ISmartScanActiveXEvents_OnPageCountChangeEventHandler([In] int count);
    [ComVisible(false)]
    public delegate void ISmartScanActiveXEvents_OnPaintEventHandler();
    [ComVisible(false)]
    public delegate void ISmartScanActiveXEvents_OnProcSelPagesStatusChangeEventHandler();
    [ComVisible(false)]
    public delegate void ISmartScanActiveXEvents_OnRegisterEventHandler();
    [ComVisible(false)]
    public delegate void ISmartScanActiveXEvents_OnSelectPageEventHandler([In] int Index, [In] bool Selected);
    [ComVisible(false)]
    public delegate void ISmartScanActiveXEvents_OnSubmitEventHandler();
    [ComVisible(false)]
    public delegate void ISmartScanActiveXEvents_ScanDoneEventHandler();
}
