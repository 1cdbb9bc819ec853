/*
 * Receives the control's event calls through the _DDoccameraOcxEvents interface and forwards each
 * one to the delegate stored for it, doing nothing when that slot is null. The event provider
 * creates one instance per subscription and fills a single delegate slot and the cookie it later
 * uses to unadvise.
 */
using System.Runtime.InteropServices;

namespace DOCCAMERAOCXLib
{
    /// <summary>
    /// No class interface is generated, so COM sees only the event interface; the type is hidden in
    /// type library listings.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class _DDoccameraOcxEvents_SinkHelper : _DDoccameraOcxEvents
    {
        public _DDoccameraOcxEvents_ShowLiveActionTipMessageEventHandler m_ShowLiveActionTipMessageDelegate;
        public _DDoccameraOcxEvents_InitFaceMatchEventEventHandler m_InitFaceMatchEventDelegate;
        public _DDoccameraOcxEvents_InitLivingBodyEventEventHandler m_InitLivingBodyEventDelegate;
        public int m_dwCookie;

        public void ShowLiveActionTipMessage(int a)
        {
            // Copying the slot to a local means the slot being cleared between the null check and
            // the call cannot cause a NullReferenceException.
            var handler = m_ShowLiveActionTipMessageDelegate;
            if (handler != null)
            {
                handler(a);
                return;
            }
        }

        public void InitFaceMatchEvent(short a)
        {
            var handler = m_InitFaceMatchEventDelegate;
            if (handler != null)
            {
                handler(a);
                return;
            }
        }

        public void InitLivingBodyEvent(short a)
        {
            var handler = m_InitLivingBodyEventDelegate;
            if (handler != null)
            {
                handler(a);
                return;
            }
        }

        /// <summary>
        /// Internal, so only this assembly creates sinks; every slot starts null, so events
        /// arriving before a delegate is set are ignored.
        /// </summary>
        internal _DDoccameraOcxEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_ShowLiveActionTipMessageDelegate = null;
            m_InitFaceMatchEventDelegate = null;
            m_InitLivingBodyEventDelegate = null;
        }
    }
}
