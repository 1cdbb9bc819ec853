namespace CANONOCXLib
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interface: what <c>new CanonOcx()</c> creates.
    /// </summary>
    [ComImport]
    [Guid("957DD91F-048E-44CE-AAA3-A4C6EEBF0892")]
    [CoClass(typeof(CanonOcxClass))]
    public interface CanonOcx : _DCanonOcx, _DCanonOcxEvents_Event
    {
    }

    /// <summary>
    /// Managed event view of _DCanonOcxEvents; the runtime hands its calls to
    /// _DCanonOcxEvents_EventProvider.
    /// </summary>
    [ComVisible(false)]
    [ComEventInterface(typeof(_DCanonOcxEvents), typeof(_DCanonOcxEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _DCanonOcxEvents_Event
    {
        void add_DblClick(_DCanonOcxEvents_DblClickEventHandler handler);
        void remove_DblClick(_DCanonOcxEvents_DblClickEventHandler handler);
        void add_UpdateCrop(_DCanonOcxEvents_UpdateCropEventHandler handler);
        void remove_UpdateCrop(_DCanonOcxEvents_UpdateCropEventHandler handler);
    }
}
