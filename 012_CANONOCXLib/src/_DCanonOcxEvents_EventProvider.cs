/*
 * Connects .NET event handlers to a COM connection point. The first add call runs Init, which
 * looks up the connection point on the container given to the constructor. Each add then advises a
 * new sink helper and keeps it together with its cookie and handler. Each remove finds the helper
 * holding an equal delegate and unadvises its cookie; when it was the only helper, the connection
 * point is released and the list cleared, so the next add runs Init again. Every add and remove
 * locks on the instance.
 */
namespace CANONOCXLib
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.InteropServices;
    internal sealed partial class _DCanonOcxEvents_EventProvider : _DCanonOcxEvents_Event, IDisposable
    {
        /// <summary>
        /// Set in the constructor and queried by Init for the event connection point.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one sink helper per subscription; null before the first add and after the last
        /// helper is removed.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// A null value tells the add methods that Init must run first.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
            // Identifies the event interface whose connection point is requested, built from 16
            // raw bytes.
            System.Guid guid = new System.Guid(new System.Byte[] { 
                86, 
                117, 
                233, 
                203, 
                191, 
                141, 
                151, 
                75, 
                132, 
                55, 
                239, 
                181, 
                13, 
                6, 
                204, 
                123
            });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref guid, out pCP);
            this.m_ConnectionPoint = pCP;
            this.m_aEventSinkHelpers = new ArrayList();
        }
        public void add_DblClick(_DCanonOcxEvents_DblClickEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                // Each call gets its own helper and cookie, so adding the same handler twice makes
                // two subscriptions, and each remove drops only one of them.
                _DCanonOcxEvents_SinkHelper helper = new _DCanonOcxEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                // Stored so that remove can unadvise exactly this helper.
                helper.m_dwCookie = pdwCookie;
                helper.m_DblClickDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        public void remove_DblClick(_DCanonOcxEvents_DblClickEventHandler handler)
        {
            lock (this)
            {
                int i;
                if (this.m_aEventSinkHelpers == null)
                {
                    return ;
                }
                // Taken before RemoveAt, so a count of 1 means the list is empty after the
                // removal.
                int count = this.m_aEventSinkHelpers.Count;
                for (i = 0; i < count; i++)
                {
                    _DCanonOcxEvents_SinkHelper helper = (_DCanonOcxEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    // Helpers created for other events leave this field null, so only DblClick
                    // subscriptions can match; delegate equality compares target and method, so a
                    // separately created delegate for the same method also matches.
                    if (((helper.m_DblClickDelegate != null) && helper.m_DblClickDelegate.Equals(handler)))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        // Example: a single DblClick helper gives count 1, so after its removal
                        // the connection point is released and both fields become null.
                        if (count == 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        return ;
                    }
                }
            }
        }
        public void add_UpdateCrop(_DCanonOcxEvents_UpdateCropEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _DCanonOcxEvents_SinkHelper helper = new _DCanonOcxEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_UpdateCropDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }
        public void remove_UpdateCrop(_DCanonOcxEvents_UpdateCropEventHandler handler)
        {
            lock (this)
            {
                int i;
                if (this.m_aEventSinkHelpers == null)
                {
                    return ;
                }
                int count = this.m_aEventSinkHelpers.Count;
                for (i = 0; i < count; i++)
                {
                    _DCanonOcxEvents_SinkHelper helper = (_DCanonOcxEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    // Only helpers created by add_UpdateCrop have this delegate set, so other
                    // subscriptions are skipped.
                    if (((helper.m_UpdateCropDelegate != null) && helper.m_UpdateCropDelegate.Equals(handler)))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        return ;
                    }
                }
            }
        }
        public _DCanonOcxEvents_EventProvider(Object container)
        {
            // The explicit cast fails with InvalidCastException if the container does not support
            // connection points.
            this.m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) container;
        }
        public void Dispose()
        {
            // Runs the Finalize method declared on object through reflection, then stops the
            // runtime from finalizing this instance later.
            typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }
}
