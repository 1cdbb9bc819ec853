/*
 * Declares an existing COM dispatch interface, identified by its GUID, with three late-bound
 * callbacks.
 */
namespace DOCCAMERAOCXLib
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Because this is a dispatch-only interface, each call is bound by its DispId, not by member
    /// order.
    /// </summary>
    [ComImport, Guid("3AE2FC5D-9EC7-4261-B49F-B68BEA3398C6"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DDoccameraOcxEvents
    {
        [DispId(1)]
        void ShowLiveActionTipMessage(int tipsCode);
        [DispId(2)]
        void InitFaceMatchEvent(short iResult);
        [DispId(3)]
        void InitLivingBodyEvent(short iResult);
    }
}
