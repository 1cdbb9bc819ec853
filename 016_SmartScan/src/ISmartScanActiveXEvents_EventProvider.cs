namespace SmartScan
{
    ///<summary>
    /// ISmartScanActiveX Event counterpart
    ///</summary>
    internal sealed class ISmartScanActiveXEvents_EventProvider : ISmartScanActiveXEvents_Event, global::System.IDisposable
    {
        /// <summary>
        /// All event kinds share this one connection point and one helper list. Each added handler
        /// gets its own sink helper and its own Advise cookie, so the source sees one connection
        /// per handler rather than one per event kind.
        /// </summary>
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer  m_ConnectionPointContainer;

        /// <summary>
        /// This is null until the first add, and set back to null when the last helper of any event
        /// kind is removed. While it is null no connection is live, and every remove method returns
        /// without doing anything.
        /// </summary>
        private global::System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// A null value means the connection point was never looked up or has already been
        /// released. The add methods use this null test, not the list, to decide whether Init must
        /// run.
        /// </summary>
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPoint  m_ConnectionPoint;

        /// <summary>
        /// ISmartScanActiveX Event provider constructor.
        /// </summary>
        public ISmartScanActiveXEvents_EventProvider(object eventSource)
        {
            // The cast throws InvalidCastException when the source does not expose connection
            // points. A source of the wrong kind therefore fails at construction rather than on
            // the first add.
            m_ConnectionPointContainer = (global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)eventSource;
        }

        /// <summary>
        /// Initialize event interface connection point using IConnectionPointContainer. 
        /// </summary>
        void Init()
        {
            // Look up the connection point of the event interface.
            global::System.Runtime.InteropServices.ComTypes.IConnectionPoint  connectionPoint  = null;
            // These 16 bytes are the interface ID of the outgoing event interface, in the byte
            // order the Guid(byte[]) constructor expects. They must match what the source
            // advertises, or FindConnectionPoint will not find this connection point.
            global::System.Guid guid = new global::System.Guid(new byte[]{0x78, 0xF8, 0xD6, 0xB8, 0x8E, 0xBF, 0x13, 0x48, 0x8D,
                                                                                     0xBE, 0xEF, 0xA8, 0xA5, 0xBB, 0xD0, 0x90});
            // The GUID is passed by ref only because the interface signature requires it.
            m_ConnectionPointContainer.FindConnectionPoint(ref guid, out connectionPoint);

            // connectionPoint cannot be null if FindConnectionPoint succeeds.
            if (connectionPoint != null)
            {
               m_ConnectionPoint = (global::System.Runtime.InteropServices.ComTypes.IConnectionPoint )connectionPoint;
            }

            // Init list of event sink helpers.
            m_aEventSinkHelpers = new global::System.Collections.ArrayList();
        }

        /// <summary>
        /// Add OnActivate event handler to receive this event.
        /// </summary>
        public void add_OnActivate(ISmartScanActiveXEvents_OnActivateEventHandler handler)
        {
            // Locking this instance serialises every add and remove over the shared fields.
            // Without it, two threads could both see a null connection point and both run Init.
            lock(this)
            {
                // Ensure that connection point has been initialized.
                if (m_ConnectionPoint == null)
                {
                    // Init runs on the first add and again after the last remove has released the
                    // connection point. Init also replaces the helper list, which is null in both
                    // of those cases.
                    Init();
                }

                // Create a new sink helper object, connect it to the connection point,
                // setup internal delegate, and add sink helper to list.
                ISmartScanActiveXEvents_SinkHelper sinkHelper = new ISmartScanActiveXEvents_SinkHelper();
                int dwCookie = 0;
                // If Advise throws, the helper never reaches the list and nothing needs undoing.
                // Adding the same handler twice makes two helpers and two connections.
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                // The cookie is the only handle Unadvise accepts, so it is kept on the helper that
                // owns that connection.
                sinkHelper.m_dwCookie = dwCookie;
                
                // Set up sink helper.
                sinkHelper.m_OnActivateDelegate = handler;
                
                // Add sink helper to list
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Remove OnActivate event handler from listening to this event.
        /// </summary>
        public void remove_OnActivate(ISmartScanActiveXEvents_OnActivateEventHandler handler)
        {
            // Removing a handler that was never added, or removing one after all handlers are
            // gone, leaves every field unchanged.
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    // The count is read once before the loop. This works only because the loop
                    // exits right after its single RemoveAt.
                    int helperCount = m_aEventSinkHelpers.Count;
                    int helperIndex = 0;
                    
                    // Seach for helper with with matching handler.
                    for (; helperIndex < helperCount; ++helperIndex)
                    {
                        // The list mixes helpers from all add methods, and each helper has only
                        // one delegate field set. Testing only the OnActivate field, with its null
                        // check, skips helpers that belong to other event kinds.
                        ISmartScanActiveXEvents_SinkHelper sinkHelper = (ISmartScanActiveXEvents_SinkHelper)m_aEventSinkHelpers[helperIndex];
                        
                        // Delegate.Equals compares target and method, so a new delegate built from
                        // the same method and instance removes an earlier subscription. When one
                        // handler was added several times, each call removes only the first
                        // matching helper.
                        if ((sinkHelper.m_OnActivateDelegate != null &&  sinkHelper.m_OnActivateDelegate.Equals(handler)))
                        {
                            // Remove helper from array.
                            m_aEventSinkHelpers.RemoveAt(helperIndex);

                            // Disconnect sink from connectionPoint.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            
                            // helperCount counts the helpers of every event kind, not only
                            // OnActivate ones, so this branch runs only when the removed helper
                            // was the last one in the whole list. For example, with one OnActivate
                            // and one OnClick handler added, removing the OnActivate handler
                            // leaves helperCount at 2 and the connection point stays held.
                            if (helperCount == 1)
                            {
                                // There are no more OnActivate sink left, so release m_ConnectionPoint.
                                // This will ensure that when all are removed, the client is completely removed from the source.
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);

                                // Set both to null to release reference from client.
                                m_ConnectionPoint = null;
                                // Clearing both fields returns the provider to its starting state,
                                // so a later add goes through Init and Advise again.
                                m_aEventSinkHelpers = null;
                            }
                            
                            // Leaving at once stops the stale helperCount and index from being
                            // used after RemoveAt has shortened the list. It also limits each call
                            // to a single removal.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Add OnClick event handler to receive this event.
        /// </summary>
        public void add_OnClick(ISmartScanActiveXEvents_OnClickEventHandler handler)
        {
            // This follows the same steps as add_OnActivate, but stores the handler in the OnClick
            // field of a new helper.
            lock(this)
            {
                // Ensure that connection point has been initialized.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Create a new sink helper object, connect it to the connection point,
                // setup internal delegate, and add sink helper to list.
                ISmartScanActiveXEvents_SinkHelper sinkHelper = new ISmartScanActiveXEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                
                // Set up sink helper.
                sinkHelper.m_OnClickDelegate = handler;
                
                // Add sink helper to list
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Remove OnClick event handler from listening to this event.
        /// </summary>
        public void remove_OnClick(ISmartScanActiveXEvents_OnClickEventHandler handler)
        {
            // This is the same search as remove_OnActivate, matching only on the OnClick field.
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;
                    int helperIndex = 0;
                    
                    // Seach for helper with with matching handler.
                    for (; helperIndex < helperCount; ++helperIndex)
                    {
                        ISmartScanActiveXEvents_SinkHelper sinkHelper = (ISmartScanActiveXEvents_SinkHelper)m_aEventSinkHelpers[helperIndex];
                        
                        if ((sinkHelper.m_OnClickDelegate != null &&  sinkHelper.m_OnClickDelegate.Equals(handler)))
                        {
                            // Remove helper from array.
                            m_aEventSinkHelpers.RemoveAt(helperIndex);

                            // Disconnect sink from connectionPoint.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            
                            // This counts helpers of every event kind, so it releases only when
                            // the whole list becomes empty.
                            if (helperCount == 1)
                            {
                                // There are no more OnClick sink left, so release m_ConnectionPoint.
                                // This will ensure that when all are removed, the client is completely removed from the source.
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);

                                // Set both to null to release reference from client.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Add OnCreate event handler to receive this event.
        /// </summary>
        public void add_OnCreate(ISmartScanActiveXEvents_OnCreateEventHandler handler)
        {
            // This follows the same steps as add_OnActivate, but stores the handler in the
            // OnCreate field of a new helper.
            lock(this)
            {
                // Ensure that connection point has been initialized.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Create a new sink helper object, connect it to the connection point,
                // setup internal delegate, and add sink helper to list.
                ISmartScanActiveXEvents_SinkHelper sinkHelper = new ISmartScanActiveXEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                
                // Set up sink helper.
                sinkHelper.m_OnCreateDelegate = handler;
                
                // Add sink helper to list
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Remove OnCreate event handler from listening to this event.
        /// </summary>
        public void remove_OnCreate(ISmartScanActiveXEvents_OnCreateEventHandler handler)
        {
            // This is the same search as remove_OnActivate, matching only on the OnCreate field.
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;
                    int helperIndex = 0;
                    
                    // Seach for helper with with matching handler.
                    for (; helperIndex < helperCount; ++helperIndex)
                    {
                        ISmartScanActiveXEvents_SinkHelper sinkHelper = (ISmartScanActiveXEvents_SinkHelper)m_aEventSinkHelpers[helperIndex];
                        
                        if ((sinkHelper.m_OnCreateDelegate != null &&  sinkHelper.m_OnCreateDelegate.Equals(handler)))
                        {
                            // Remove helper from array.
                            m_aEventSinkHelpers.RemoveAt(helperIndex);

                            // Disconnect sink from connectionPoint.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            
                            // This counts helpers of every event kind, so it releases only when
                            // the whole list becomes empty.
                            if (helperCount == 1)
                            {
                                // There are no more OnCreate sink left, so release m_ConnectionPoint.
                                // This will ensure that when all are removed, the client is completely removed from the source.
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);

                                // Set both to null to release reference from client.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Add OnDblClick event handler to receive this event.
        /// </summary>
        public void add_OnDblClick(ISmartScanActiveXEvents_OnDblClickEventHandler handler)
        {
            // This follows the same steps as add_OnActivate, but stores the handler in the
            // OnDblClick field of a new helper.
            lock(this)
            {
                // Ensure that connection point has been initialized.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Create a new sink helper object, connect it to the connection point,
                // setup internal delegate, and add sink helper to list.
                ISmartScanActiveXEvents_SinkHelper sinkHelper = new ISmartScanActiveXEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                
                // Set up sink helper.
                sinkHelper.m_OnDblClickDelegate = handler;
                
                // Add sink helper to list
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Remove OnDblClick event handler from listening to this event.
        /// </summary>
        public void remove_OnDblClick(ISmartScanActiveXEvents_OnDblClickEventHandler handler)
        {
            // This is the same search as remove_OnActivate, matching only on the OnDblClick field.
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;
                    int helperIndex = 0;
                    
                    // Seach for helper with with matching handler.
                    for (; helperIndex < helperCount; ++helperIndex)
                    {
                        ISmartScanActiveXEvents_SinkHelper sinkHelper = (ISmartScanActiveXEvents_SinkHelper)m_aEventSinkHelpers[helperIndex];
                        
                        if ((sinkHelper.m_OnDblClickDelegate != null &&  sinkHelper.m_OnDblClickDelegate.Equals(handler)))
                        {
                            // Remove helper from array.
                            m_aEventSinkHelpers.RemoveAt(helperIndex);

                            // Disconnect sink from connectionPoint.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            
                            // This counts helpers of every event kind, so it releases only when
                            // the whole list becomes empty.
                            if (helperCount == 1)
                            {
                                // There are no more OnDblClick sink left, so release m_ConnectionPoint.
                                // This will ensure that when all are removed, the client is completely removed from the source.
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);

                                // Set both to null to release reference from client.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Add OnDestroy event handler to receive this event.
        /// </summary>
        public void add_OnDestroy(ISmartScanActiveXEvents_OnDestroyEventHandler handler)
        {
            // This follows the same steps as add_OnActivate, but stores the handler in the
            // OnDestroy field of a new helper.
            lock(this)
            {
                // Ensure that connection point has been initialized.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Create a new sink helper object, connect it to the connection point,
                // setup internal delegate, and add sink helper to list.
                ISmartScanActiveXEvents_SinkHelper sinkHelper = new ISmartScanActiveXEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                
                // Set up sink helper.
                sinkHelper.m_OnDestroyDelegate = handler;
                
                // Add sink helper to list
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Remove OnDestroy event handler from listening to this event.
        /// </summary>
        public void remove_OnDestroy(ISmartScanActiveXEvents_OnDestroyEventHandler handler)
        {
            // This is the same search as remove_OnActivate, matching only on the OnDestroy field.
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;
                    int helperIndex = 0;
                    
                    // Seach for helper with with matching handler.
                    for (; helperIndex < helperCount; ++helperIndex)
                    {
                        ISmartScanActiveXEvents_SinkHelper sinkHelper = (ISmartScanActiveXEvents_SinkHelper)m_aEventSinkHelpers[helperIndex];
                        
                        if ((sinkHelper.m_OnDestroyDelegate != null &&  sinkHelper.m_OnDestroyDelegate.Equals(handler)))
                        {
                            // Remove helper from array.
                            m_aEventSinkHelpers.RemoveAt(helperIndex);

                            // Disconnect sink from connectionPoint.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            
                            // This counts helpers of every event kind, so it releases only when
                            // the whole list becomes empty.
                            if (helperCount == 1)
                            {
                                // There are no more OnDestroy sink left, so release m_ConnectionPoint.
                                // This will ensure that when all are removed, the client is completely removed from the source.
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);

                                // Set both to null to release reference from client.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Add OnDeactivate event handler to receive this event.
        /// </summary>
        public void add_OnDeactivate(ISmartScanActiveXEvents_OnDeactivateEventHandler handler)
        {
            // This follows the same steps as add_OnActivate, but stores the handler in the
            // OnDeactivate field of a new helper.
            lock(this)
            {
                // Ensure that connection point has been initialized.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Create a new sink helper object, connect it to the connection point,
                // setup internal delegate, and add sink helper to list.
                ISmartScanActiveXEvents_SinkHelper sinkHelper = new ISmartScanActiveXEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                
                // Set up sink helper.
                sinkHelper.m_OnDeactivateDelegate = handler;
                
                // Add sink helper to list
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Remove OnDeactivate event handler from listening to this event.
        /// </summary>
        public void remove_OnDeactivate(ISmartScanActiveXEvents_OnDeactivateEventHandler handler)
        {
            // This is the same search as remove_OnActivate, matching only on the OnDeactivate
            // field.
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;
                    int helperIndex = 0;
                    
                    // Seach for helper with with matching handler.
                    for (; helperIndex < helperCount; ++helperIndex)
                    {
                        ISmartScanActiveXEvents_SinkHelper sinkHelper = (ISmartScanActiveXEvents_SinkHelper)m_aEventSinkHelpers[helperIndex];
                        
                        if ((sinkHelper.m_OnDeactivateDelegate != null &&  sinkHelper.m_OnDeactivateDelegate.Equals(handler)))
                        {
                            // Remove helper from array.
                            m_aEventSinkHelpers.RemoveAt(helperIndex);

                            // Disconnect sink from connectionPoint.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            
                            // This counts helpers of every event kind, so it releases only when
                            // the whole list becomes empty.
                            if (helperCount == 1)
                            {
                                // There are no more OnDeactivate sink left, so release m_ConnectionPoint.
                                // This will ensure that when all are removed, the client is completely removed from the source.
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);

                                // Set both to null to release reference from client.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Add OnKeyPress event handler to receive this event.
        /// </summary>
        public void add_OnKeyPress(ISmartScanActiveXEvents_OnKeyPressEventHandler handler)
        {
            // This follows the same steps as add_OnActivate, but stores the handler in the
            // OnKeyPress field of a new helper.
            lock(this)
            {
                // Ensure that connection point has been initialized.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Create a new sink helper object, connect it to the connection point,
                // setup internal delegate, and add sink helper to list.
                ISmartScanActiveXEvents_SinkHelper sinkHelper = new ISmartScanActiveXEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                
                // Set up sink helper.
                sinkHelper.m_OnKeyPressDelegate = handler;
                
                // Add sink helper to list
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Remove OnKeyPress event handler from listening to this event.
        /// </summary>
        public void remove_OnKeyPress(ISmartScanActiveXEvents_OnKeyPressEventHandler handler)
        {
            // This is the same search as remove_OnActivate, matching only on the OnKeyPress field.
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;
                    int helperIndex = 0;
                    
                    // Seach for helper with with matching handler.
                    for (; helperIndex < helperCount; ++helperIndex)
                    {
                        ISmartScanActiveXEvents_SinkHelper sinkHelper = (ISmartScanActiveXEvents_SinkHelper)m_aEventSinkHelpers[helperIndex];
                        
                        if ((sinkHelper.m_OnKeyPressDelegate != null &&  sinkHelper.m_OnKeyPressDelegate.Equals(handler)))
                        {
                            // Remove helper from array.
                            m_aEventSinkHelpers.RemoveAt(helperIndex);

                            // Disconnect sink from connectionPoint.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            
                            // This counts helpers of every event kind, so it releases only when
                            // the whole list becomes empty.
                            if (helperCount == 1)
                            {
                                // There are no more OnKeyPress sink left, so release m_ConnectionPoint.
                                // This will ensure that when all are removed, the client is completely removed from the source.
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);

                                // Set both to null to release reference from client.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Add OnPaint event handler to receive this event.
        /// </summary>
        public void add_OnPaint(ISmartScanActiveXEvents_OnPaintEventHandler handler)
        {
            // This follows the same steps as add_OnActivate, but stores the handler in the OnPaint
            // field of a new helper.
            lock(this)
            {
                // Ensure that connection point has been initialized.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Create a new sink helper object, connect it to the connection point,
                // setup internal delegate, and add sink helper to list.
                ISmartScanActiveXEvents_SinkHelper sinkHelper = new ISmartScanActiveXEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                
                // Set up sink helper.
                sinkHelper.m_OnPaintDelegate = handler;
                
                // Add sink helper to list
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Remove OnPaint event handler from listening to this event.
        /// </summary>
        public void remove_OnPaint(ISmartScanActiveXEvents_OnPaintEventHandler handler)
        {
            // This is the same search as remove_OnActivate, matching only on the OnPaint field.
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;
                    int helperIndex = 0;
                    
                    // Seach for helper with with matching handler.
                    for (; helperIndex < helperCount; ++helperIndex)
                    {
                        ISmartScanActiveXEvents_SinkHelper sinkHelper = (ISmartScanActiveXEvents_SinkHelper)m_aEventSinkHelpers[helperIndex];
                        
                        if ((sinkHelper.m_OnPaintDelegate != null &&  sinkHelper.m_OnPaintDelegate.Equals(handler)))
                        {
                            // Remove helper from array.
                            m_aEventSinkHelpers.RemoveAt(helperIndex);

                            // Disconnect sink from connectionPoint.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            
                            // This counts helpers of every event kind, so it releases only when
                            // the whole list becomes empty.
                            if (helperCount == 1)
                            {
                                // There are no more OnPaint sink left, so release m_ConnectionPoint.
                                // This will ensure that when all are removed, the client is completely removed from the source.
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);

                                // Set both to null to release reference from client.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Add OnPageCountChange event handler to receive this event.
        /// </summary>
        public void add_OnPageCountChange(ISmartScanActiveXEvents_OnPageCountChangeEventHandler handler)
        {
            // This follows the same steps as add_OnActivate, but stores the handler in the
            // OnPageCountChange field of a new helper.
            lock(this)
            {
                // Ensure that connection point has been initialized.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Create a new sink helper object, connect it to the connection point,
                // setup internal delegate, and add sink helper to list.
                ISmartScanActiveXEvents_SinkHelper sinkHelper = new ISmartScanActiveXEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                
                // Set up sink helper.
                sinkHelper.m_OnPageCountChangeDelegate = handler;
                
                // Add sink helper to list
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Remove OnPageCountChange event handler from listening to this event.
        /// </summary>
        public void remove_OnPageCountChange(ISmartScanActiveXEvents_OnPageCountChangeEventHandler handler)
        {
            // This is the same search as remove_OnActivate, matching only on the OnPageCountChange
            // field.
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;
                    int helperIndex = 0;
                    
                    // Seach for helper with with matching handler.
                    for (; helperIndex < helperCount; ++helperIndex)
                    {
                        ISmartScanActiveXEvents_SinkHelper sinkHelper = (ISmartScanActiveXEvents_SinkHelper)m_aEventSinkHelpers[helperIndex];
                        
                        if ((sinkHelper.m_OnPageCountChangeDelegate != null &&  sinkHelper.m_OnPageCountChangeDelegate.Equals(handler)))
                        {
                            // Remove helper from array.
                            m_aEventSinkHelpers.RemoveAt(helperIndex);

                            // Disconnect sink from connectionPoint.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            
                            // This counts helpers of every event kind, so it releases only when
                            // the whole list becomes empty.
                            if (helperCount == 1)
                            {
                                // There are no more OnPageCountChange sink left, so release m_ConnectionPoint.
                                // This will ensure that when all are removed, the client is completely removed from the source.
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);

                                // Set both to null to release reference from client.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Add OnSelectPage event handler to receive this event.
        /// </summary>
        public void add_OnSelectPage(ISmartScanActiveXEvents_OnSelectPageEventHandler handler)
        {
            // This follows the same steps as add_OnActivate, but stores the handler in the
            // OnSelectPage field of a new helper.
            lock(this)
            {
                // Ensure that connection point has been initialized.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Create a new sink helper object, connect it to the connection point,
                // setup internal delegate, and add sink helper to list.
                ISmartScanActiveXEvents_SinkHelper sinkHelper = new ISmartScanActiveXEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                
                // Set up sink helper.
                sinkHelper.m_OnSelectPageDelegate = handler;
                
                // Add sink helper to list
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Remove OnSelectPage event handler from listening to this event.
        /// </summary>
        public void remove_OnSelectPage(ISmartScanActiveXEvents_OnSelectPageEventHandler handler)
        {
            // This is the same search as remove_OnActivate, matching only on the OnSelectPage
            // field.
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;
                    int helperIndex = 0;
                    
                    // Seach for helper with with matching handler.
                    for (; helperIndex < helperCount; ++helperIndex)
                    {
                        ISmartScanActiveXEvents_SinkHelper sinkHelper = (ISmartScanActiveXEvents_SinkHelper)m_aEventSinkHelpers[helperIndex];
                        
                        if ((sinkHelper.m_OnSelectPageDelegate != null &&  sinkHelper.m_OnSelectPageDelegate.Equals(handler)))
                        {
                            // Remove helper from array.
                            m_aEventSinkHelpers.RemoveAt(helperIndex);

                            // Disconnect sink from connectionPoint.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            
                            // This counts helpers of every event kind, so it releases only when
                            // the whole list becomes empty.
                            if (helperCount == 1)
                            {
                                // There are no more OnSelectPage sink left, so release m_ConnectionPoint.
                                // This will ensure that when all are removed, the client is completely removed from the source.
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);

                                // Set both to null to release reference from client.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Add OnProcSelPagesStatusChange event handler to receive this event.
        /// </summary>
        public void add_OnProcSelPagesStatusChange(ISmartScanActiveXEvents_OnProcSelPagesStatusChangeEventHandler handler)
        {
            // This follows the same steps as add_OnActivate, but stores the handler in the
            // OnProcSelPagesStatusChange field of a new helper.
            lock(this)
            {
                // Ensure that connection point has been initialized.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Create a new sink helper object, connect it to the connection point,
                // setup internal delegate, and add sink helper to list.
                ISmartScanActiveXEvents_SinkHelper sinkHelper = new ISmartScanActiveXEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                
                // Set up sink helper.
                sinkHelper.m_OnProcSelPagesStatusChangeDelegate = handler;
                
                // Add sink helper to list
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Remove OnProcSelPagesStatusChange event handler from listening to this event.
        /// </summary>
        public void remove_OnProcSelPagesStatusChange(ISmartScanActiveXEvents_OnProcSelPagesStatusChangeEventHandler handler)
        {
            // This is the same search as remove_OnActivate, matching only on the
            // OnProcSelPagesStatusChange field.
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;
                    int helperIndex = 0;
                    
                    // Seach for helper with with matching handler.
                    for (; helperIndex < helperCount; ++helperIndex)
                    {
                        ISmartScanActiveXEvents_SinkHelper sinkHelper = (ISmartScanActiveXEvents_SinkHelper)m_aEventSinkHelpers[helperIndex];
                        
                        if ((sinkHelper.m_OnProcSelPagesStatusChangeDelegate != null &&  sinkHelper.m_OnProcSelPagesStatusChangeDelegate.Equals(handler)))
                        {
                            // Remove helper from array.
                            m_aEventSinkHelpers.RemoveAt(helperIndex);

                            // Disconnect sink from connectionPoint.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            
                            // This counts helpers of every event kind, so it releases only when
                            // the whole list becomes empty.
                            if (helperCount == 1)
                            {
                                // There are no more OnProcSelPagesStatusChange sink left, so release m_ConnectionPoint.
                                // This will ensure that when all are removed, the client is completely removed from the source.
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);

                                // Set both to null to release reference from client.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Add ScanDone event handler to receive this event.
        /// </summary>
        public void add_ScanDone(ISmartScanActiveXEvents_ScanDoneEventHandler handler)
        {
            // This follows the same steps as add_OnActivate, but stores the handler in the
            // ScanDone field of a new helper.
            lock(this)
            {
                // Ensure that connection point has been initialized.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Create a new sink helper object, connect it to the connection point,
                // setup internal delegate, and add sink helper to list.
                ISmartScanActiveXEvents_SinkHelper sinkHelper = new ISmartScanActiveXEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                
                // Set up sink helper.
                sinkHelper.m_ScanDoneDelegate = handler;
                
                // Add sink helper to list
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Remove ScanDone event handler from listening to this event.
        /// </summary>
        public void remove_ScanDone(ISmartScanActiveXEvents_ScanDoneEventHandler handler)
        {
            // This is the same search as remove_OnActivate, matching only on the ScanDone field.
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;
                    int helperIndex = 0;
                    
                    // Seach for helper with with matching handler.
                    for (; helperIndex < helperCount; ++helperIndex)
                    {
                        ISmartScanActiveXEvents_SinkHelper sinkHelper = (ISmartScanActiveXEvents_SinkHelper)m_aEventSinkHelpers[helperIndex];
                        
                        if ((sinkHelper.m_ScanDoneDelegate != null &&  sinkHelper.m_ScanDoneDelegate.Equals(handler)))
                        {
                            // Remove helper from array.
                            m_aEventSinkHelpers.RemoveAt(helperIndex);

                            // Disconnect sink from connectionPoint.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            
                            // This counts helpers of every event kind, so it releases only when
                            // the whole list becomes empty.
                            if (helperCount == 1)
                            {
                                // There are no more ScanDone sink left, so release m_ConnectionPoint.
                                // This will ensure that when all are removed, the client is completely removed from the source.
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);

                                // Set both to null to release reference from client.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Add OnRegister event handler to receive this event.
        /// </summary>
        public void add_OnRegister(ISmartScanActiveXEvents_OnRegisterEventHandler handler)
        {
            // This follows the same steps as add_OnActivate, but stores the handler in the
            // OnRegister field of a new helper.
            lock(this)
            {
                // Ensure that connection point has been initialized.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Create a new sink helper object, connect it to the connection point,
                // setup internal delegate, and add sink helper to list.
                ISmartScanActiveXEvents_SinkHelper sinkHelper = new ISmartScanActiveXEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                
                // Set up sink helper.
                sinkHelper.m_OnRegisterDelegate = handler;
                
                // Add sink helper to list
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Remove OnRegister event handler from listening to this event.
        /// </summary>
        public void remove_OnRegister(ISmartScanActiveXEvents_OnRegisterEventHandler handler)
        {
            // This is the same search as remove_OnActivate, matching only on the OnRegister field.
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;
                    int helperIndex = 0;
                    
                    // Seach for helper with with matching handler.
                    for (; helperIndex < helperCount; ++helperIndex)
                    {
                        ISmartScanActiveXEvents_SinkHelper sinkHelper = (ISmartScanActiveXEvents_SinkHelper)m_aEventSinkHelpers[helperIndex];
                        
                        if ((sinkHelper.m_OnRegisterDelegate != null &&  sinkHelper.m_OnRegisterDelegate.Equals(handler)))
                        {
                            // Remove helper from array.
                            m_aEventSinkHelpers.RemoveAt(helperIndex);

                            // Disconnect sink from connectionPoint.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            
                            // This counts helpers of every event kind, so it releases only when
                            // the whole list becomes empty.
                            if (helperCount == 1)
                            {
                                // There are no more OnRegister sink left, so release m_ConnectionPoint.
                                // This will ensure that when all are removed, the client is completely removed from the source.
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);

                                // Set both to null to release reference from client.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Add OnSubmit event handler to receive this event.
        /// </summary>
        public void add_OnSubmit(ISmartScanActiveXEvents_OnSubmitEventHandler handler)
        {
            // This follows the same steps as add_OnActivate, but stores the handler in the
            // OnSubmit field of a new helper.
            lock(this)
            {
                // Ensure that connection point has been initialized.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Create a new sink helper object, connect it to the connection point,
                // setup internal delegate, and add sink helper to list.
                ISmartScanActiveXEvents_SinkHelper sinkHelper = new ISmartScanActiveXEvents_SinkHelper();
                int dwCookie = 0;
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                
                // Set up sink helper.
                sinkHelper.m_OnSubmitDelegate = handler;
                
                // Add sink helper to list
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Remove OnSubmit event handler from listening to this event.
        /// </summary>
        public void remove_OnSubmit(ISmartScanActiveXEvents_OnSubmitEventHandler handler)
        {
            // This is the same search as remove_OnActivate, matching only on the OnSubmit field.
            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;
                    int helperIndex = 0;
                    
                    // Seach for helper with with matching handler.
                    for (; helperIndex < helperCount; ++helperIndex)
                    {
                        ISmartScanActiveXEvents_SinkHelper sinkHelper = (ISmartScanActiveXEvents_SinkHelper)m_aEventSinkHelpers[helperIndex];
                        
                        if ((sinkHelper.m_OnSubmitDelegate != null &&  sinkHelper.m_OnSubmitDelegate.Equals(handler)))
                        {
                            // Remove helper from array.
                            m_aEventSinkHelpers.RemoveAt(helperIndex);

                            // Disconnect sink from connectionPoint.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            
                            // This counts helpers of every event kind, so it releases only when
                            // the whole list becomes empty.
                            if (helperCount == 1)
                            {
                                // There are no more OnSubmit sink left, so release m_ConnectionPoint.
                                // This will ensure that when all are removed, the client is completely removed from the source.
                                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);

                                // Set both to null to release reference from client.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Object finalized for garbage collection.
        /// </summary>
        ~ISmartScanActiveXEvents_EventProvider()
        {
            // This runs only when Dispose was never called, because Dispose suppresses
            // finalization. It disconnects whatever helpers are still in the list.
            try
            {
                ReleaseSinks();
            }
            catch (global::System.Exception)
            {
            }
        }

        /// <summary>
        /// Disconnect all sink helpers and release the connection point.
        /// </summary>
        private void ReleaseSinks()
        {
            // A null list means nothing is connected, so there is nothing to unadvise or release.
            if (m_aEventSinkHelpers != null)
            {
                // Unlike the remove methods, this loop takes nothing out of the list, so the count
                // stays valid for the whole pass.
                int helperCount = m_aEventSinkHelpers.Count;

                // Buffer disconnect from client connection point.
                for (int helper = 0; helper < helperCount; ++helper)
                {
                    ISmartScanActiveXEvents_SinkHelper sinkHelper = (ISmartScanActiveXEvents_SinkHelper)m_aEventSinkHelpers[helper];
                
                    // Every cookie in the list came from this same connection point, so each one
                    // is handed back to it.
                    if (m_ConnectionPoint != null)
                    {
                        // Disconnect sink from connectionPoint.
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    }
                }
              
                // Release ConnectionPoint object.
                global::System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
            }
        }
        
        /// <summary>
        ///  Release resources.
        /// </summary>
        public void Dispose() 
        {
            // This class doesn't need finalization.
            ReleaseSinks();
            // Finalization is suppressed only after ReleaseSinks returns, so if the release
            // throws, the finalizer still runs it later. On success this keeps the finalizer from
            // unadvising the same cookies a second time.
            global::System.GC.SuppressFinalize(this);
        }
    }
}
