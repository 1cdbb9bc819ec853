namespace AxDOCCAMERAOCXLib
{
    /// <summary>
    /// Carries the InitLivingBodyEvent result to subscribers exactly as the control reported it.
    /// </summary>
    public class _DDoccameraOcxEvents_InitLivingBodyEventEvent
    {
        /// <summary>Stores the parameter that was passed to _DDoccameraOcxEvents.InitLivingBodyEvent </summary>
        public short iResult;

        public _DDoccameraOcxEvents_InitLivingBodyEventEvent(short iResult)
        {
            this.iResult = iResult;
        }
    }
}
