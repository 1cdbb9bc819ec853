/*
 * Bridges .NET event subscription to a COM connection point. Each add_ method finds the connection
 * point on the container given to the constructor the first time it is needed, creates a sink
 * helper holding the one delegate, advises it and keeps it in a list with its cookie. Each remove_
 * method finds the first helper whose delegate for that event equals the given one and unadvises
 * it by cookie. When that was the last helper, it releases the connection point and clears both
 * fields, so the next add starts over through Init. Every add and remove locks the provider
 * instance, so the list and the connection point change together.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace DOCCAMERAOCXLib
{
    internal sealed partial class _DDoccameraOcxEvents_EventProvider
        : _DDoccameraOcxEvents_Event, IDisposable
    {
        /// <summary>
        /// Set only by the constructor; Init needs it before any connection point can be found.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one sink helper per subscribed delegate across all three events; it is null before
        /// the first add and again after the last remove.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means not yet connected or already released; the add_ methods test it to decide
        /// whether to run Init.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Must run before Advise and is called from the add_ methods while they hold the lock.
        /// Replacing the list loses nothing, because the list is null whenever the connection point
        /// is null.
        /// </summary>
        private void Init()
        {
            IConnectionPoint pCP = null;
            // Interface identifier of the event source, built from its 16 raw bytes; it selects
            // which connection point the container returns.
            Guid gdh = new Guid(new byte[16] { 93, 252, 226, 58, 199, 158, 97, 66, 180, 159, 182, 139, 234, 51, 152, 198 });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref gdh, out pCP);
            this.m_ConnectionPoint = pCP;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        public void add_ShowLiveActionTipMessage(_DDoccameraOcxEvents_ShowLiveActionTipMessageEventHandler value)
        {
            // Locking the provider keeps Init, Advise and the list insertion together, so two
            // concurrent adds cannot both run Init or interleave with a remove.
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _DDoccameraOcxEvents_SinkHelper sinkHelper = new _DDoccameraOcxEvents_SinkHelper();
                int pdwCookie = 0;
                // Each delegate gets its own sink and its own advise; the returned cookie is the
                // only handle Unadvise accepts later.
                this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                // Only this event's slot is filled, so the remove_ methods for the other two
                // events pass over this helper.
                sinkHelper.m_ShowLiveActionTipMessageDelegate = value;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        public void remove_ShowLiveActionTipMessage(_DDoccameraOcxEvents_ShowLiveActionTipMessageEventHandler value)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    // Count is read before any removal, so it still includes the helper about to
                    // be removed.
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        while (true)
                        {
                            var sinkHelper = (_DDoccameraOcxEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                            // Only the first match is removed, so a delegate added twice needs two
                            // removes. A delegate that was never added leaves everything
                            // unchanged.
                            if (sinkHelper.m_ShowLiveActionTipMessageDelegate != null && sinkHelper.m_ShowLiveActionTipMessageDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // Example: with two helpers, count is 2 and the connection stays.
                                // With one helper, the list is now empty, so the connection point
                                // is released and nulled, letting the next add call Init again.
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            ++index;
                            if (index >= count) break;
                        }
                    }
                }
            }
        }

        public void add_InitFaceMatchEvent(_DDoccameraOcxEvents_InitFaceMatchEventEventHandler value)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _DDoccameraOcxEvents_SinkHelper sinkHelper = new _DDoccameraOcxEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                // Same pattern as add_ShowLiveActionTipMessage, with the delegate stored in its
                // own slot so the other removes skip this helper.
                sinkHelper.m_InitFaceMatchEventDelegate = value;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        public void remove_InitFaceMatchEvent(_DDoccameraOcxEvents_InitFaceMatchEventEventHandler value)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        while (true)
                        {
                            var sinkHelper = (_DDoccameraOcxEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                            if (sinkHelper.m_InitFaceMatchEventDelegate != null && sinkHelper.m_InitFaceMatchEventDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            ++index;
                            if (index >= count) break;
                        }
                    }
                }
            }
        }

        public void add_InitLivingBodyEvent(_DDoccameraOcxEvents_InitLivingBodyEventEventHandler value)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _DDoccameraOcxEvents_SinkHelper sinkHelper = new _DDoccameraOcxEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(sinkHelper, out pdwCookie);
                sinkHelper.m_dwCookie = pdwCookie;
                // Same pattern again; the cookie is stored before the helper joins the list, so
                // any helper a remove finds can be unadvised.
                sinkHelper.m_InitLivingBodyEventDelegate = value;
                this.m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        public void remove_InitLivingBodyEvent(_DDoccameraOcxEvents_InitLivingBodyEventEventHandler value)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    int index = 0;
                    if (0 < count)
                    {
                        while (true)
                        {
                            var sinkHelper = (_DDoccameraOcxEvents_SinkHelper)this.m_aEventSinkHelpers[index];
                            if (sinkHelper.m_InitLivingBodyEventDelegate != null && sinkHelper.m_InitLivingBodyEventDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                            ++index;
                            if (index >= count) break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The cast throws InvalidCastException when the container does not implement
        /// IConnectionPointContainer; nothing is connected until the first add.
        /// </summary>
        public _DDoccameraOcxEvents_EventProvider(object container)
        {
            this.m_ConnectionPointContainer = (IConnectionPointContainer)container;
        }

        public void Dispose()
        {
            // Invokes Finalize by reflection. The call dispatches virtually, so any finalizer this
            // class defines runs now, and SuppressFinalize then stops the garbage collector from
            // running it again.
            typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }
}
