/*
 * Turns three COM event sources into .NET add/remove event accessors, one provider class per event
 * interface. Each provider wraps an object cast to IConnectionPointContainer and looks up the
 * matching connection point only when the first handler is added. Every handler gets its own sink
 * helper, registered with Advise, and the sink keeps the returned cookie. Removing a handler finds
 * the sink holding that delegate, calls Unadvise with its cookie, and releases the connection
 * point once no sink of any event is left, so the next add starts over. All add and remove calls
 * on one provider lock on the provider instance and run one at a time.
 */
#pragma warning disable 1591

namespace CADViewLib
{
    using System.Runtime.InteropServices;


    internal sealed partial class IDXFImageEvents_EventProvider : IDXFImageEvents_Event, System.IDisposable
    {

        /// <summary>
        /// COM object the provider was built from, seen as a connection point container; it is
        /// assigned once in the constructor and read only by Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer
            m_ConnectionPointContainer;
        /// <summary>
        /// Holds one sink helper per successful subscription, for all events of this provider
        /// together. It is null before the first add and again after the last remove, and it is set
        /// and cleared together with m_ConnectionPoint.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null until the first add runs Init, and set back to null when the last sink is removed;
        /// that null is the signal that makes the next add call Init again.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Resolves the connection point and creates an empty sink list; it is called only from add
        /// accessors, with the provider's lock held and m_ConnectionPoint null. If
        /// FindConnectionPoint throws, neither field is assigned, so a later add simply retries.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCPOut = null;
            // Interface identifier of the outgoing event interface, built from its 16 raw bytes;
            // the container uses it to pick which connection point to return.
            System.Guid g = new System.Guid(new byte[] { 0x18, 0x75, 0x7f, 0x39, 0x00,
      0x32, 0x1b, 0x46, 0x88, 0x50, 0x0e, 0xe8, 0x5e, 0x2b, 0xdc, 0xbf});

            m_ConnectionPointContainer.FindConnectionPoint(ref g, out pCPOut);
            m_ConnectionPoint =
              (System.Runtime.InteropServices.ComTypes.IConnectionPoint)pCPOut;
            // The list is created only after the lookup returned, so a failed lookup leaves no
            // half-set state.
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Subscribes a handler by registering a new sink with the connection point. Adding the
        /// same delegate twice registers two independent sinks, and each one needs its own remove.
        /// </summary>
        public void add_OnLayoutChange(IDXFImageEvents_OnLayoutChangeEventHandler
          value)
        {
            bool lockTaken = false;
            try
            {
                // Locks on the provider itself, so every add and remove for every event of this
                // provider is serialized; the ref flag records whether the lock was actually
                // taken.
                System.Threading.Monitor.Enter(this, ref lockTaken);
                // A null connection point means no handler is registered, and the list is then
                // null too, so Init must run before the Advise and Add calls below.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                // Each handler gets its own sink object, the object the COM source calls back;
                // only this event's delegate field is set on it here.
                IDXFImageEvents_SinkHelper oSink = new
                  IDXFImageEvents_SinkHelper();
                int nCookie = 0;
                // Advise hands the sink to the COM object and returns the cookie for this
                // connection; if it throws, the sink is never stored and the list is unchanged.
                m_ConnectionPoint.Advise(oSink, out nCookie);
                // The cookie stays with the sink because Unadvise in the matching remove needs it
                // to disconnect exactly this sink.
                oSink.m_dwCookie = nCookie;
                oSink.m_OnLayoutChangeDelegate = value;
                // The sink is stored only after Advise succeeded, so each entry in the list has a
                // cookie to unadvise.
                m_aEventSinkHelpers.Add(oSink);
            }
            finally
            {
                // Exit runs only when Enter really took the lock; calling Exit without owning the
                // monitor throws SynchronizationLockException.
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Unsubscribes by finding the first sink whose layout-change delegate equals value,
        /// disconnecting it, and tearing down the connection point if it was the only sink left.
        /// Removing a handler that was never added, or calling this before any add, changes
        /// nothing.
        /// </summary>
        public void remove_OnLayoutChange(IDXFImageEvents_OnLayoutChangeEventHandler
          value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                // Null here means no subscription of any event is active, so there is nothing to
                // remove.
                if (m_aEventSinkHelpers != null)
                {
                    // The count is read before any removal and is used below to tell whether the
                    // sink being removed is the last one.
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int nIndex = 0; nIndex < nCount; nIndex++)
                    {
                        IDXFImageEvents_SinkHelper oSink = (IDXFImageEvents_SinkHelper)
                          m_aEventSinkHelpers[nIndex];
                        // Delegate Equals compares target and method, so a new delegate built from
                        // the same method on the same instance still matches. The null check skips
                        // sinks that carry no delegate for this event, such as those created by
                        // the other add accessors, which share this list.
                        if ((oSink.m_OnLayoutChangeDelegate != null) && oSink.
                          m_OnLayoutChangeDelegate.Equals(value))
                        {
                            // The sink leaves the list before Unadvise; the cookie is read from
                            // the local oSink, so this order does not change which connection is
                            // dropped.
                            m_aEventSinkHelpers.RemoveAt(nIndex);
                            m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                            // nCount was read before RemoveAt, so 1 means the list is now empty,
                            // counting sinks of every event. Example: with an OnConnect and a
                            // layout-change sink registered, removing the layout handler sees
                            // nCount 2 and keeps the connection point; a later OnConnect removal
                            // sees 1 and releases it.
                            if (nCount == 1)
                            {
                                // Drops the runtime callable wrapper's reference to the connection
                                // point, so the provider holds no COM reference to it while no
                                // handler is registered.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject
                                  (m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Clearing both fields returns the provider to its freshly built
                                // state, which makes the next add call Init again.
                                m_aEventSinkHelpers = null;
                            }
                            // Stops after the first match: RemoveAt shifted later items down and
                            // nCount is now stale, so going on would skip an entry and could index
                            // past the end. Only one sink is removed per call, even if the same
                            // delegate was added several times.
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same steps as the layout-change add, but the sink carries the OnConnect delegate; sinks
        /// for all events share one connection point and one list.
        /// </summary>
        public void add_OnConnect(IDXFImageEvents_OnConnectEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IDXFImageEvents_SinkHelper oSink = new IDXFImageEvents_SinkHelper();
                int nCookie = 0;
                m_ConnectionPoint.Advise(oSink, out nCookie);
                oSink.m_dwCookie = nCookie;
                oSink.m_OnConnectDelegate = value;
                m_aEventSinkHelpers.Add(oSink);
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Matches only on the OnConnect delegate field, so a handler equal to one registered for
        /// another event is left alone.
        /// </summary>
        public void remove_OnConnect(IDXFImageEvents_OnConnectEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int nIndex = 0; nIndex < nCount; nIndex++)
                    {
                        IDXFImageEvents_SinkHelper oSink = (IDXFImageEvents_SinkHelper)
                          m_aEventSinkHelpers[nIndex];
                        if ((oSink.m_OnConnectDelegate != null) && oSink.
                          m_OnConnectDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(nIndex);
                            m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                            // The last-sink test counts sinks of every event, so removing the only
                            // OnConnect handler keeps the connection point while handlers of other
                            // events remain.
                            if (nCount == 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject
                                  (m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Registers an OnDisconnect handler through its own sink and cookie; this handler alone is
        /// enough to open the connection point.
        /// </summary>
        public void add_OnDisconnect(IDXFImageEvents_OnDisconnectEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IDXFImageEvents_SinkHelper oSink = new IDXFImageEvents_SinkHelper();
                int nCookie = 0;
                m_ConnectionPoint.Advise(oSink, out nCookie);
                oSink.m_dwCookie = nCookie;
                oSink.m_OnDisconnectDelegate = value;
                m_aEventSinkHelpers.Add(oSink);
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes the first sink holding an equal OnDisconnect delegate; the connection point is
        /// released only when that sink was the last of any event.
        /// </summary>
        public void remove_OnDisconnect
          (IDXFImageEvents_OnDisconnectEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int nIndex = 0; nIndex < nCount; nIndex++)
                    {
                        IDXFImageEvents_SinkHelper oSink = (IDXFImageEvents_SinkHelper)
                          m_aEventSinkHelpers[nIndex];
                        if ((oSink.m_OnDisconnectDelegate != null) && oSink.
                          m_OnDisconnectDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(nIndex);
                            m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                            if (nCount == 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject
                                  (m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Registers a Changed handler; like the other adds, it runs Init first if no handler is
        /// currently registered.
        /// </summary>
        public void add_Changed(IDXFImageEvents_ChangedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IDXFImageEvents_SinkHelper oSink = new IDXFImageEvents_SinkHelper();
                int nCookie = 0;
                m_ConnectionPoint.Advise(oSink, out nCookie);
                oSink.m_dwCookie = nCookie;
                oSink.m_ChangedDelegate = value;
                m_aEventSinkHelpers.Add(oSink);
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Searches only the Changed delegate field of each sink; a handler that is not found
        /// leaves both the list and the connection point untouched.
        /// </summary>
        public void remove_Changed(IDXFImageEvents_ChangedEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int nIndex = 0; nIndex < nCount; nIndex++)
                    {
                        IDXFImageEvents_SinkHelper oSink = (IDXFImageEvents_SinkHelper)
                          m_aEventSinkHelpers[nIndex];
                        if ((oSink.m_ChangedDelegate != null) && oSink.m_ChangedDelegate.
                          Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(nIndex);
                            m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                            if (nCount == 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject
                                  (m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Registers a Progress handler with its own Advise cookie, so it can later be removed
        /// without affecting other handlers.
        /// </summary>
        public void add_Progress(IDXFImageEvents_ProgressEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                IDXFImageEvents_SinkHelper oSink = new IDXFImageEvents_SinkHelper();
                int nCookie = 0;
                m_ConnectionPoint.Advise(oSink, out nCookie);
                oSink.m_dwCookie = nCookie;
                oSink.m_ProgressDelegate = value;
                m_aEventSinkHelpers.Add(oSink);
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes one Progress subscription; when duplicates of the same delegate exist, each
        /// needs a separate call.
        /// </summary>
        public void remove_Progress(IDXFImageEvents_ProgressEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int nIndex = 0; nIndex < nCount; nIndex++)
                    {
                        IDXFImageEvents_SinkHelper oSink = (IDXFImageEvents_SinkHelper)
                          m_aEventSinkHelpers[nIndex];
                        if ((oSink.m_ProgressDelegate != null) && oSink.m_ProgressDelegate.
                          Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(nIndex);
                            m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                            if (nCount == 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject
                                  (m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Only casts obj; an object that does not implement IConnectionPointContainer makes the
        /// cast throw InvalidCastException here. The connection point itself is not looked up until
        /// the first add.
        /// </summary>
        public IDXFImageEvents_EventProvider(object obj)
        {
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.
              IConnectionPointContainer)obj;
        }

        /// <summary>
        /// Runs, through reflection, the non-public instance Finalize method found for the runtime
        /// type, then suppresses finalization so the garbage collector does not run it a second
        /// time.
        /// </summary>
        public void Dispose()
        {
            // GetMethod with NonPublic and Instance also returns protected methods inherited from
            // base classes; Invoke with null passes no arguments.
            this.GetType().GetMethod("Finalize", System.Reflection.BindingFlags.NonPublic |
              System.Reflection.BindingFlags.Instance).Invoke(this, null);
            // Called after the manual run so the garbage collector no longer finalizes this
            // object.
            System.GC.SuppressFinalize(this);
        }

    }
}

namespace CADViewLib
{
    using System.Runtime.InteropServices;


    internal sealed partial class ICADLineEvents_EventProvider : ICADLineEvents_Event, System.IDisposable
    {

        /// <summary>
        /// Container wrapped by this line-event provider; set once in the constructor and read only
        /// by Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer
            m_ConnectionPointContainer;
        /// <summary>
        /// Sinks for OnDraw, OnBoxPointProc and OnIterate handlers share this one list; it is null
        /// whenever m_ConnectionPoint is null.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null until the first add, and reset to null after the last remove, which makes the next
        /// add run Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Same lazy lookup as in the DXF image provider, here for the line event interface; called
        /// only under the lock from an add accessor.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCPOut = null;
            // Identifier of the line event interface, given as 16 raw bytes and passed to
            // FindConnectionPoint.
            System.Guid g = new System.Guid(new byte[] { 0x65, 0xbb, 0xca, 0xb9, 0xc4,
      0xe7, 0xa5, 0x47, 0x93, 0x98, 0xfa, 0x6e, 0xf4, 0xd7, 0xc0, 0xcb});

            m_ConnectionPointContainer.FindConnectionPoint(ref g, out pCPOut);
            m_ConnectionPoint =
              (System.Runtime.InteropServices.ComTypes.IConnectionPoint)pCPOut;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Registers an OnDraw handler through a new sink, storing the cookie that Advise returns.
        /// </summary>
        public void add_OnDraw(ICADLineEvents_OnDrawEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                // The lock on this serializes all of this provider's add and remove calls, across
                // all three events.
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                ICADLineEvents_SinkHelper oSink = new ICADLineEvents_SinkHelper();
                int nCookie = 0;
                // If Advise throws, the sink is not added, so the list keeps only sinks with valid
                // cookies.
                m_ConnectionPoint.Advise(oSink, out nCookie);
                oSink.m_dwCookie = nCookie;
                oSink.m_OnDrawDelegate = value;
                m_aEventSinkHelpers.Add(oSink);
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes the first sink whose OnDraw delegate equals value and unadvises it by its
        /// cookie; an unknown handler changes nothing.
        /// </summary>
        public void remove_OnDraw(ICADLineEvents_OnDrawEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int nIndex = 0; nIndex < nCount; nIndex++)
                    {
                        ICADLineEvents_SinkHelper oSink = (ICADLineEvents_SinkHelper)
                          m_aEventSinkHelpers[nIndex];
                        // The null check skips sinks made for OnBoxPointProc or OnIterate, whose
                        // OnDraw field this class leaves unset.
                        if ((oSink.m_OnDrawDelegate != null) && oSink.m_OnDrawDelegate.
                          Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(nIndex);
                            m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                            // nCount was read before RemoveAt and counts sinks of all three
                            // events, so 1 means this was the last one.
                            if (nCount == 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject
                                  (m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            // Ends the loop after one removal, since the indices have shifted and
                            // nCount no longer matches the list.
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Registers an OnBoxPointProc handler; the shared connection point is created on demand if
        /// no handler is present.
        /// </summary>
        public void add_OnBoxPointProc(ICADLineEvents_OnBoxPointProcEventHandler
          value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                ICADLineEvents_SinkHelper oSink = new ICADLineEvents_SinkHelper();
                int nCookie = 0;
                m_ConnectionPoint.Advise(oSink, out nCookie);
                oSink.m_dwCookie = nCookie;
                oSink.m_OnBoxPointProcDelegate = value;
                m_aEventSinkHelpers.Add(oSink);
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Matches on the OnBoxPointProc delegate only and releases the connection point when the
        /// removed sink was the last of any event.
        /// </summary>
        public void remove_OnBoxPointProc(ICADLineEvents_OnBoxPointProcEventHandler
          value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int nIndex = 0; nIndex < nCount; nIndex++)
                    {
                        ICADLineEvents_SinkHelper oSink = (ICADLineEvents_SinkHelper)
                          m_aEventSinkHelpers[nIndex];
                        if ((oSink.m_OnBoxPointProcDelegate != null) && oSink.
                          m_OnBoxPointProcDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(nIndex);
                            m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                            if (nCount == 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject
                                  (m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Registers an OnIterate handler through its own sink and cookie.
        /// </summary>
        public void add_OnIterate(ICADLineEvents_OnIterateEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                ICADLineEvents_SinkHelper oSink = new ICADLineEvents_SinkHelper();
                int nCookie = 0;
                m_ConnectionPoint.Advise(oSink, out nCookie);
                oSink.m_dwCookie = nCookie;
                oSink.m_OnIterateDelegate = value;
                m_aEventSinkHelpers.Add(oSink);
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes one OnIterate subscription; duplicates of the same delegate each need a separate
        /// call.
        /// </summary>
        public void remove_OnIterate(ICADLineEvents_OnIterateEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int nIndex = 0; nIndex < nCount; nIndex++)
                    {
                        ICADLineEvents_SinkHelper oSink = (ICADLineEvents_SinkHelper)
                          m_aEventSinkHelpers[nIndex];
                        if ((oSink.m_OnIterateDelegate != null) && oSink.
                          m_OnIterateDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(nIndex);
                            m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                            if (nCount == 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject
                                  (m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Casts the source object to a connection point container; the event interface itself is
        /// looked up only on the first add.
        /// </summary>
        public ICADLineEvents_EventProvider(object obj)
        {
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.
              IConnectionPointContainer)obj;
        }

        /// <summary>
        /// Same reflection-based teardown as the other providers: invoke Finalize, then suppress
        /// finalization.
        /// </summary>
        public void Dispose()
        {
            this.GetType().GetMethod("Finalize", System.Reflection.BindingFlags.NonPublic |
              System.Reflection.BindingFlags.Instance).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }

    }
}

namespace CADViewLib
{
    using System.Runtime.InteropServices;


    internal sealed partial class ILayoutEvents_EventProvider : ILayoutEvents_Event, System.IDisposable
    {

        /// <summary>
        /// Container wrapped by this layout-event provider; assigned once in the constructor.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer
            m_ConnectionPointContainer;
        /// <summary>
        /// Shared sink list for OnIterate, OnDraw and OnBoxPointProc handlers; it is created in
        /// Init and cleared after the last remove.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null while no handler is registered; that null is what sends the next add through Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Resolves the layout event connection point and creates an empty sink list, under the
        /// lock held by the calling add.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCPOut = null;
            // Identifier of the layout event interface, given as 16 raw bytes.
            System.Guid g = new System.Guid(new byte[] { 0xf9, 0x4f, 0x98, 0x36, 0xb3,
      0xe2, 0xd0, 0x4b, 0xbe, 0x30, 0xaa, 0x00, 0xdf, 0xa2, 0x22, 0x52});

            m_ConnectionPointContainer.FindConnectionPoint(ref g, out pCPOut);
            m_ConnectionPoint =
              (System.Runtime.InteropServices.ComTypes.IConnectionPoint)pCPOut;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Registers an OnIterate handler; each call creates a separate sink, even for a delegate
        /// already registered.
        /// </summary>
        public void add_OnIterate(ILayoutEvents_OnIterateEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                // The ref flag stays false if Enter throws, so the finally block does not try to
                // exit a lock it never held.
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                ILayoutEvents_SinkHelper oSink = new ILayoutEvents_SinkHelper();
                int nCookie = 0;
                // The cookie from Advise is the only handle remove has for disconnecting this
                // sink.
                m_ConnectionPoint.Advise(oSink, out nCookie);
                oSink.m_dwCookie = nCookie;
                oSink.m_OnIterateDelegate = value;
                m_aEventSinkHelpers.Add(oSink);
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes the first sink whose OnIterate delegate equals value; a call before any add
        /// finds a null list and returns.
        /// </summary>
        public void remove_OnIterate(ILayoutEvents_OnIterateEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int nIndex = 0; nIndex < nCount; nIndex++)
                    {
                        ILayoutEvents_SinkHelper oSink = (ILayoutEvents_SinkHelper)
                          m_aEventSinkHelpers[nIndex];
                        if ((oSink.m_OnIterateDelegate != null) && oSink.
                          m_OnIterateDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(nIndex);
                            m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                            // A count of 1 before removal means no sink of any event remains, so
                            // the connection point is released and both fields are cleared.
                            if (nCount == 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject
                                  (m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Registers an OnDraw handler for layout events, with its own sink and cookie.
        /// </summary>
        public void add_OnDraw(ILayoutEvents_OnDrawEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                ILayoutEvents_SinkHelper oSink = new ILayoutEvents_SinkHelper();
                int nCookie = 0;
                m_ConnectionPoint.Advise(oSink, out nCookie);
                oSink.m_dwCookie = nCookie;
                oSink.m_OnDrawDelegate = value;
                m_aEventSinkHelpers.Add(oSink);
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Matches only the OnDraw field, so layout sinks made for other events are skipped by the
        /// null check.
        /// </summary>
        public void remove_OnDraw(ILayoutEvents_OnDrawEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int nIndex = 0; nIndex < nCount; nIndex++)
                    {
                        ILayoutEvents_SinkHelper oSink = (ILayoutEvents_SinkHelper)
                          m_aEventSinkHelpers[nIndex];
                        if ((oSink.m_OnDrawDelegate != null) && oSink.m_OnDrawDelegate.
                          Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(nIndex);
                            m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                            if (nCount == 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject
                                  (m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Registers an OnBoxPointProc handler; Init runs first if the connection point was
        /// released or never created.
        /// </summary>
        public void add_OnBoxPointProc(ILayoutEvents_OnBoxPointProcEventHandler
          value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                ILayoutEvents_SinkHelper oSink = new ILayoutEvents_SinkHelper();
                int nCookie = 0;
                m_ConnectionPoint.Advise(oSink, out nCookie);
                oSink.m_dwCookie = nCookie;
                oSink.m_OnBoxPointProcDelegate = value;
                m_aEventSinkHelpers.Add(oSink);
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes one OnBoxPointProc subscription and, if it was the last sink of any event,
        /// releases the connection point.
        /// </summary>
        public void remove_OnBoxPointProc(ILayoutEvents_OnBoxPointProcEventHandler
          value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_aEventSinkHelpers != null)
                {
                    int nCount = m_aEventSinkHelpers.Count;
                    for (int nIndex = 0; nIndex < nCount; nIndex++)
                    {
                        ILayoutEvents_SinkHelper oSink = (ILayoutEvents_SinkHelper)
                          m_aEventSinkHelpers[nIndex];
                        if ((oSink.m_OnBoxPointProcDelegate != null) && oSink.
                          m_OnBoxPointProcDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(nIndex);
                            m_ConnectionPoint.Unadvise(oSink.m_dwCookie);
                            if (nCount == 1)
                            {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject
                                  (m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            // Only the first equal sink is removed; RemoveAt shifted later items,
                            // so the loop must not continue.
                            break;
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Keeps only the cast container; nothing is looked up or advised until a handler is added.
        /// </summary>
        public ILayoutEvents_EventProvider(object obj)
        {
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.
              IConnectionPointContainer)obj;
        }

        /// <summary>
        /// Invokes Finalize through reflection, then suppresses finalization so it does not run
        /// again.
        /// </summary>
        public void Dispose()
        {
            this.GetType().GetMethod("Finalize", System.Reflection.BindingFlags.NonPublic |
              System.Reflection.BindingFlags.Instance).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }

    }
}
