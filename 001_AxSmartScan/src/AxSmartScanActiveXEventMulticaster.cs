using System;
using System.Runtime.InteropServices;
using AxHost = System.Windows.Forms.AxHost;

namespace AxSmartScan
{
    /// <summary>
    /// This class passes events from the COM control to the Windows Form environment.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class AxSmartScanActiveXEventMulticaster : SmartScan.ISmartScanActiveXEvents
    {
        private AxSmartScanActiveX parent;
        /// <summary>
        /// Every event is raised on this parent with the parent as sender, so handlers never see
        /// the multicaster. A null parent fails on the first event, not here.
        /// </summary>
        public AxSmartScanActiveXEventMulticaster(AxSmartScanActiveX parent)
        {
            this.parent = parent;
        }
        /// <summary>
        /// of type ISmartScanActiveXEvents
        /// </summary>
        public virtual void OnActivate()
        {
            // Events without arguments build a fresh EventArgs on each call rather than sharing
            // one instance.
            EventArgs e = new EventArgs();
            parent.RaiseOnOnActivate(parent, e);
        }
        /// <summary>
        /// of type ISmartScanActiveXEvents
        /// </summary>
        public virtual void OnClick()
        {
            EventArgs e = new EventArgs();
            parent.RaiseOnOnClick(parent, e);
        }
        /// <summary>
        /// of type ISmartScanActiveXEvents
        /// </summary>
        public virtual void OnCreate()
        {
            EventArgs e = new EventArgs();
            parent.RaiseOnOnCreate(parent, e);
        }
        /// <summary>
        /// of type ISmartScanActiveXEvents
        /// </summary>
        public virtual void OnDblClick()
        {
            EventArgs e = new EventArgs();
            parent.RaiseOnOnDblClick(parent, e);
        }
        /// <summary>
        /// of type ISmartScanActiveXEvents
        /// </summary>
        public virtual void OnDestroy()
        {
            EventArgs e = new EventArgs();
            parent.RaiseOnOnDestroy(parent, e);
        }
        /// <summary>
        /// of type ISmartScanActiveXEvents
        /// </summary>
        public virtual void OnDeactivate()
        {
            EventArgs e = new EventArgs();
            parent.RaiseOnOnDeactivate(parent, e);
        }
        /// <summary>
        /// of type ISmartScanActiveXEvents
        /// </summary>
        public virtual void OnKeyPress(ref short key)
        {
            // The key travels both ways: handlers may change e.key, and the ref parameter hands
            // the result back to the COM control.
            ISmartScanActiveXEvents_OnKeyPressEvent e = new ISmartScanActiveXEvents_OnKeyPressEvent(key);
            parent.RaiseOnOnKeyPress(parent, e);
            // Must run after the raise; moving it earlier or dropping it discards any key change
            // made by handlers.
            key = e.key;
        }
        /// <summary>
        /// of type ISmartScanActiveXEvents
        /// </summary>
        public virtual void OnPaint()
        {
            EventArgs e = new EventArgs();
            parent.RaiseOnOnPaint(parent, e);
        }
        /// <summary>
        /// of type ISmartScanActiveXEvents
        /// </summary>
        public virtual void OnPageCountChange(int count)
        {
            // The count is passed through unchecked, so handlers get the control's value as it is,
            // including zero.
            ISmartScanActiveXEvents_OnPageCountChangeEvent e = new ISmartScanActiveXEvents_OnPageCountChangeEvent(count);
            parent.RaiseOnOnPageCountChange(parent, e);
        }
        /// <summary>
        /// of type ISmartScanActiveXEvents
        /// </summary>
        public virtual void OnSelectPage(int index, bool selected)
        {
            // Index and selected go out unchanged, and nothing returns to the control, unlike
            // OnKeyPress.
            ISmartScanActiveXEvents_OnSelectPageEvent e = new ISmartScanActiveXEvents_OnSelectPageEvent(index, selected);
            parent.RaiseOnOnSelectPage(parent, e);
        }
        /// <summary>
        /// of type ISmartScanActiveXEvents
        /// </summary>
        public virtual void OnProcSelPagesStatusChange()
        {
            EventArgs e = new EventArgs();
            parent.RaiseOnOnProcSelPagesStatusChange(parent, e);
        }
        /// <summary>
        /// of type ISmartScanActiveXEvents
        /// </summary>
        public virtual void ScanDone()
        {
            EventArgs e = new EventArgs();
            parent.RaiseOnScanDone(parent, e);
        }
        /// <summary>
        /// of type ISmartScanActiveXEvents
        /// </summary>
        public virtual void OnRegister()
        {
            EventArgs e = new EventArgs();
            parent.RaiseOnOnRegister(parent, e);
        }
        /// <summary>
        /// of type ISmartScanActiveXEvents
        /// </summary>
        public virtual void OnSubmit()
        {
            EventArgs e = new EventArgs();
            parent.RaiseOnOnSubmit(parent, e);
        }
    }
}
