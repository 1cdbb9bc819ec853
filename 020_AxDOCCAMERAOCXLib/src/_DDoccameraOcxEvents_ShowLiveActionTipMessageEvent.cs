namespace AxDOCCAMERAOCXLib
{
    /// <summary>
    /// Carries the tip code from a ShowLiveActionTipMessage notification to subscribers, unchanged.
    /// </summary>
    public class _DDoccameraOcxEvents_ShowLiveActionTipMessageEvent
    {
        /// <summary>Stores the parameter that was passed to _DDoccameraOcxEvents.ShowLiveActionTipMessage </summary>
        public int tipsCode;

        public _DDoccameraOcxEvents_ShowLiveActionTipMessageEvent(int tipsCode)
        {
            this.tipsCode = tipsCode;
        }
    }
}
