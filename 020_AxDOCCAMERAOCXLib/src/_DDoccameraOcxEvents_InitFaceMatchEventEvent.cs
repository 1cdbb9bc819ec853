namespace AxDOCCAMERAOCXLib
{
    /// <summary>
    /// Carries the InitFaceMatchEvent result to subscribers exactly as the control reported it.
    /// </summary>
    public class _DDoccameraOcxEvents_InitFaceMatchEventEvent
    {
        /// <summary>Stores the parameter that was passed to _DDoccameraOcxEvents.InitFaceMatchEvent </summary>
        public short iResult;

        public _DDoccameraOcxEvents_InitFaceMatchEventEvent(short iResult)
        {
            this.iResult = iResult;
        }
    }
}
