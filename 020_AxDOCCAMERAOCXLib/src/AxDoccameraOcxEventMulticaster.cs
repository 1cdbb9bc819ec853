/*
 * Receives event calls from the COM camera control through the _DDoccameraOcxEvents interface and
 * forwards each one to the AxDoccameraOcx wrapper. Each method copies its single argument into a
 * matching event-argument object and passes it to the wrapper's Raise method.
 */
namespace AxDOCCAMERAOCXLib
{
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    /// <summary>
    /// ClassInterfaceType.None means COM sees only the implemented event interface, not a generated
    /// class interface.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class AxDoccameraOcxEventMulticaster : DOCCAMERAOCXLib._DDoccameraOcxEvents
    {
        private AxDoccameraOcx parent;

        public AxDoccameraOcxEventMulticaster(AxDoccameraOcx parent)
        {
            this.parent = parent;
        }

        public virtual void ShowLiveActionTipMessage(int tipsCode)
        {
            _DDoccameraOcxEvents_ShowLiveActionTipMessageEvent e = new _DDoccameraOcxEvents_ShowLiveActionTipMessageEvent(tipsCode);
            // The wrapper, not this multicaster, is passed as sender, so handlers see the control
            // as the source.
            this.parent.RaiseOnShowLiveActionTipMessage(this.parent, e);
        }

        public virtual void InitFaceMatchEvent(short iResult)
        {
            _DDoccameraOcxEvents_InitFaceMatchEventEvent e = new _DDoccameraOcxEvents_InitFaceMatchEventEvent(iResult);
            this.parent.RaiseOnInitFaceMatchEvent(this.parent, e);
        }

        public virtual void InitLivingBodyEvent(short iResult)
        {
            _DDoccameraOcxEvents_InitLivingBodyEventEvent e = new _DDoccameraOcxEvents_InitLivingBodyEventEvent(iResult);
            this.parent.RaiseOnInitLivingBodyEvent(this.parent, e);
        }
    }
}
