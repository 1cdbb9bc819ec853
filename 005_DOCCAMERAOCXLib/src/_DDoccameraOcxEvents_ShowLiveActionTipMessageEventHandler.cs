/*
 * Delegate matching the tip-message callback, which passes an integer tip code.
 */
namespace DOCCAMERAOCXLib
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void _DDoccameraOcxEvents_ShowLiveActionTipMessageEventHandler(int tipsCode);
}
