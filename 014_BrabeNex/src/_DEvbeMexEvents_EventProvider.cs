/*
 * Bridges a COM connection-point container to .NET events. The constructor stores the container,
 * Init looks up one connection point by interface ID and creates the sink list, and Dispose runs
 * finalization.
 */
namespace BrabeNex {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Collections;

    sealed partial class _DEvbeMexEvents_EventProvider : BrabeNex._DEvbeMexEvents_Event, IDisposable
    {
        private IConnectionPointContainer m_ConnectionPointContainer;
        private ArrayList m_aEventSinkHelpers;
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// The constructor does not call this, so the connection point and sink list stay null
        /// until it runs.
        /// </summary>
        private void Init()
        {
            IConnectionPoint pCP = null;
            Guid tmp = new Guid(0xa0218f06, 0xbdb4, 0x4dd2, 0xa6, 0x69, 0xfe, 0x95, 0xc0, 0x2d, 0xc0, 0x9a);
            m_ConnectionPointContainer.FindConnectionPoint(ref tmp, out pCP);
            m_ConnectionPoint = (IConnectionPoint)pCP;
            m_aEventSinkHelpers = new ArrayList();
        }

        public _DEvbeMexEvents_EventProvider(object container)
        {
            m_ConnectionPointContainer = (IConnectionPointContainer)container;
        }

        public void Dispose()
        {
            // Finalize is invoked through reflection, and SuppressFinalize then keeps the
            // collector from running it again.
            typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }
}
