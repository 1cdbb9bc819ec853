/*
 * COM interop declarations for a document camera ActiveX control: a coclass interface that new
 * instantiates through DoccameraOcxClass, and an event interface whose add and remove pairs
 * connect handlers through an event provider.
 */
namespace DOCCAMERAOCXLib
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interface: what <c>new DoccameraOcx()</c> creates.
    /// </summary>
    [ComImport]
    [Guid("E8680F4C-8EE4-435F-897C-69D2D574E38F")]
    [CoClass(typeof(DoccameraOcxClass))]
    public interface DoccameraOcx : _DDoccameraOcx, _DDoccameraOcxEvents_Event
    {
    }

    /// <summary>
    /// Managed event view of _DDoccameraOcxEvents; the runtime hands its calls to
    /// _DDoccameraOcxEvents_EventProvider.
    /// </summary>
    [ComVisible(false)]
    [ComEventInterface(typeof(_DDoccameraOcxEvents), typeof(_DDoccameraOcxEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _DDoccameraOcxEvents_Event
    {
        /// <summary>
        /// Each event has an add and remove pair; the runtime routes these calls to
        /// _DDoccameraOcxEvents_EventProvider, which attaches or detaches the handler on the
        /// control's event source.
        /// </summary>
        void add_ShowLiveActionTipMessage(_DDoccameraOcxEvents_ShowLiveActionTipMessageEventHandler handler);
        void remove_ShowLiveActionTipMessage(_DDoccameraOcxEvents_ShowLiveActionTipMessageEventHandler handler);
        void add_InitFaceMatchEvent(_DDoccameraOcxEvents_InitFaceMatchEventEventHandler handler);
        void remove_InitFaceMatchEvent(_DDoccameraOcxEvents_InitFaceMatchEventEventHandler handler);
        void add_InitLivingBodyEvent(_DDoccameraOcxEvents_InitLivingBodyEventEventHandler handler);
        void remove_InitLivingBodyEvent(_DDoccameraOcxEvents_InitLivingBodyEventEventHandler handler);
    }
}
