/*
 * Argument classes and handler delegates carry the values of the COM control's key-press,
 * page-count and page-select events to Windows Forms handlers; the multicaster builds one per
 * event and hands it to the parent's raise method.
 */
namespace AxSmartScan {
    public class ISmartScanActiveXEvents_OnKeyPressEvent
    {
        /// <summary>
        /// Handlers may overwrite this; the multicaster then copies it back into the control's ref
        /// key argument.
        /// </summary>
        public short key;
        public ISmartScanActiveXEvents_OnKeyPressEvent(short key)
        {
            this.key = key;
        }
    }

    public class ISmartScanActiveXEvents_OnPageCountChangeEvent
    {
        public int count;
        public ISmartScanActiveXEvents_OnPageCountChangeEvent(int count)
        {
            this.count = count;
        }
    }

    public class ISmartScanActiveXEvents_OnSelectPageEvent
    {
        public int index;
        public bool selected;
        public ISmartScanActiveXEvents_OnSelectPageEvent(int index, bool selected)
        {
            this.index = index;
            this.selected = selected;
        }
    }

    public delegate void ISmartScanActiveXEvents_OnKeyPressEventHandler(object sender, ISmartScanActiveXEvents_OnKeyPressEvent e);

    public delegate void ISmartScanActiveXEvents_OnPageCountChangeEventHandler(object sender, ISmartScanActiveXEvents_OnPageCountChangeEvent e);

    public delegate void ISmartScanActiveXEvents_OnSelectPageEventHandler(object sender, ISmartScanActiveXEvents_OnSelectPageEvent e);
}
