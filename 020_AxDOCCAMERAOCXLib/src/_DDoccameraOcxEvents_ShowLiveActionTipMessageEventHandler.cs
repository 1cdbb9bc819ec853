/*
 * Handler type for ShowLiveActionTipMessage notifications; e carries the int tipsCode argument.
 */
namespace AxDOCCAMERAOCXLib
{
    public delegate void _DDoccameraOcxEvents_ShowLiveActionTipMessageEventHandler(object sender, _DDoccameraOcxEvents_ShowLiveActionTipMessageEvent e);
}
