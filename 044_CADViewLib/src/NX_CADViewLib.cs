/*
 * Lets .NET code subscribe to the draw, box point and iterate events of CADViewLib group, insert,
 * circle and entity objects through ordinary C# events backed by COM connection points. Each
 * provider gets the source object in its constructor as a connection point container, and it only
 * looks up the connection point when the first handler is added, using its events interface id.
 * Each add creates a sink helper, advises it to the connection point, and keeps its cookie in a
 * list shared by all events of that provider. Each remove finds the first helper holding an equal
 * delegate and unadvises it; if that helper was the last one, it also releases the connection
 * point, so a later add starts over through Init. Add and remove bodies lock on the provider
 * instance, so subscriptions on one object run one at a time across all its events.
 */
namespace CADViewLib {
    #region Delegate for the Event 'OnDraw'
    /// <summary>
    /// Handlers for OnDraw take no arguments, so a subscriber learns only that the event fired and
    /// gets no data with it.
    /// </summary>
    public delegate void IGroupEvents_OnDrawEventHandler();
    #endregion
    
    #region Delegate for the Event 'OnBoxPointProc'
    /// <summary>
    /// The point arrives as X, Y and Z, in the order of IGroupEvents.OnBoxPointProc.
    /// </summary>
    public delegate void IGroupEvents_OnBoxPointProcEventHandler(double X, double Y, double Z);
    #endregion
    
    #region Delegate for the Event 'OnIterate'
    /// <summary>
    /// The entity reached by the iteration is passed on as it arrives.
    /// </summary>
    public delegate void IGroupEvents_OnIterateEventHandler(object Entity);
    #endregion
    
    #region EventProvider class for managing the Connection Point
    internal sealed partial class IGroupEvents_EventProvider : global::CADViewLib.IGroupEvents_Event, System.IDisposable {
        /// <summary>
        /// Each added handler gets its own sink and cookie rather than being merged into one
        /// multicast delegate, so every add and remove here becomes a separate Advise or Unadvise
        /// call.
        /// </summary>
        public event IGroupEvents_OnDrawEventHandler OnDraw {
            add {
                global::CADViewLib.IGroupEvents_SinkHelper sinkHelper;
                int cookie;
                bool lockTaken = false;
                try {
                    // Passing the lockTaken flag by ref lets the finally block call Exit only when
                    // Enter really took the lock, so an exception inside Enter never causes an
                    // unbalanced Exit.
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    // The connection point is looked up lazily. It is null on a new provider and
                    // again after the last handler is removed, and Init then also creates a fresh
                    // helper list.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    // A new helper per add means that subscribing the same delegate twice produces
                    // two sinks with two cookies.
                    sinkHelper = new global::CADViewLib.IGroupEvents_SinkHelper();
                    cookie = 0;
                    // Advise hands the sink to the COM source and returns a cookie. If Advise
                    // throws, the helper is never added to the list, so the list holds only sinks
                    // that were advised.
                    this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    // The cookie is stored on the helper because Unadvise needs exactly this value
                    // to disconnect this particular sink later.
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_OnDrawDelegate = value;
                    // This list is shared by OnDraw, OnBoxPointProc and OnIterate, so its count
                    // includes handlers of all three events together.
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
            // Removing a handler that was never added, or calling remove before any add, changes
            // nothing: either the list is null or no helper matches.
            remove {
                int count;
                int index;
                global::CADViewLib.IGroupEvents_SinkHelper sinkHelper;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if ((this.m_aEventSinkHelpers != null)) {
                        // Count is read once before the loop. This is safe because the loop always
                        // breaks right after a RemoveAt, so shifted indices are never visited.
                        count = this.m_aEventSinkHelpers.Count;
                        for (index = 0; (index < count); index = (index + 1)) {
                            sinkHelper = ((global::CADViewLib.IGroupEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            // Only helpers bound to OnDraw can match, because helpers added
                            // through the other events leave this field null. Delegate equality
                            // compares target and method, so a new delegate built from the same
                            // method on the same object still matches.
                            if (((sinkHelper.m_OnDrawDelegate != null)
                                        && (sinkHelper.m_OnDrawDelegate.Equals(value) == true))) {
                                // Only the first matching helper is removed, so a handler that was
                                // added twice needs two removes.
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // Count is the size before removal. For example, with one OnDraw
                                // and one OnIterate helper, removing OnDraw starts from count 2,
                                // so the loop stops here and the connection point stays open for
                                // the OnIterate sink.
                                if ((count > 1)) {
                                    break;
                                }
                                // This is reached only when the removed helper was the sole entry
                                // (count 1). The COM reference to the connection point is released
                                // and both fields are nulled, so the next add runs Init again.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
        }
        
        /// <summary>
        /// OnBoxPointProc uses the same add and remove scheme as OnDraw; the only difference is the
        /// helper field that holds the handler, which receives X, Y and Z.
        /// </summary>
        public event IGroupEvents_OnBoxPointProcEventHandler OnBoxPointProc {
            add {
                global::CADViewLib.IGroupEvents_SinkHelper sinkHelper;
                int cookie;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    sinkHelper = new global::CADViewLib.IGroupEvents_SinkHelper();
                    cookie = 0;
                    this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    // The handler goes into the helper's box point field, and the remove path
                    // below matches on this field.
                    sinkHelper.m_OnBoxPointProcDelegate = value;
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
            remove {
                int count;
                int index;
                global::CADViewLib.IGroupEvents_SinkHelper sinkHelper;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    // A null list means no connection is open. That is the state before the first
                    // add and after the last remove.
                    if ((this.m_aEventSinkHelpers != null)) {
                        count = this.m_aEventSinkHelpers.Count;
                        for (index = 0; (index < count); index = (index + 1)) {
                            sinkHelper = ((global::CADViewLib.IGroupEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_OnBoxPointProcDelegate != null)
                                        && (sinkHelper.m_OnBoxPointProcDelegate.Equals(value) == true))) {
                                // The helper leaves the list before Unadvise runs. If Unadvise
                                // throws, the entry is already gone, and the finally block still
                                // releases the lock.
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // Using the earlier example: if an OnDraw helper remains, count
                                // was 2 here and the connection point is kept.
                                if ((count > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
        }
        
        /// <summary>
        /// OnIterate handlers receive each entity as an object; bookkeeping is the same as for the
        /// other two events of this provider.
        /// </summary>
        public event IGroupEvents_OnIterateEventHandler OnIterate {
            add {
                global::CADViewLib.IGroupEvents_SinkHelper sinkHelper;
                int cookie;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    sinkHelper = new global::CADViewLib.IGroupEvents_SinkHelper();
                    cookie = 0;
                    this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    // Only this field is set on the helper, so this sink can be found again only
                    // through the OnIterate remove.
                    sinkHelper.m_OnIterateDelegate = value;
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
            remove {
                int count;
                int index;
                global::CADViewLib.IGroupEvents_SinkHelper sinkHelper;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if ((this.m_aEventSinkHelpers != null)) {
                        count = this.m_aEventSinkHelpers.Count;
                        for (index = 0; (index < count); index = (index + 1)) {
                            sinkHelper = ((global::CADViewLib.IGroupEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            // Helpers created by OnDraw or OnBoxPointProc have a null OnIterate
                            // delegate, so they are skipped by this check.
                            if (((sinkHelper.m_OnIterateDelegate != null)
                                        && (sinkHelper.m_OnIterateDelegate.Equals(value) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if ((count > 1)) {
                                    break;
                                }
                                // The shared connection point is torn down here even though it
                                // also served the other events, which is correct only because
                                // count 1 means no helper of any event remains.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
        }
        /// <summary>
        /// Looks up the connection point for the events interface whose id is given by the 16 bytes
        /// below. The Guid byte-array constructor requires exactly 16 elements.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint;
            System.Guid eventsGuid;
            eventsGuid = new System.Guid(new byte[] {
                        55,
                        71,
                        199,
                        133,
                        202,
                        252,
                        190,
                        75,
                        182,
                        184,
                        105,
                        106,
                        197,
                        39,
                        252,
                        236});
            // The query goes to the container stored by the constructor. The result becomes the
            // single connection point used by all three events of this provider.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref eventsGuid, out connectionPoint);
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(connectionPoint));
            // Each Init starts an empty helper list that pairs with the connection point just
            // found.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// The constructor only stores the parent as a connection point container and makes no
        /// connection until the first handler is added. The cast throws InvalidCastException if the
        /// parent does not implement IConnectionPointContainer.
        /// </summary>
        public IGroupEvents_EventProvider(object parent) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(parent));
        }
        
        /// <summary>
        /// The source object whose connection point is queried; it is set once in the constructor
        /// and never cleared.
        /// </summary>
        global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Sink helpers of every event of this provider, in the order they were added; null while
        /// no connection is open.
        /// </summary>
        global::System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Connection point for the group events interface; null until the first add and again
        /// after the last remove.
        /// </summary>
        global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        #region IDisposable Support
        /// <summary>
        /// Dispose hands the work to Release, then calls GC.SuppressFinalize so the runtime skips
        /// finalization for this instance.
        /// </summary>
        public void Dispose() {
            Release();
            System.GC.SuppressFinalize(this);
        }
        #endregion
        
    }
    #endregion
    
    #region EventProvider class for managing the Connection Point
    internal sealed partial class IInsertEvents_EventProvider : global::CADViewLib.IInsertEvents_Event, System.IDisposable {
        /// <summary>
        /// Uses the same subscription bookkeeping as the group provider, but for the insert events
        /// interface and the insert sink helper type.
        /// </summary>
        public event IInsertEvents_OnDrawEventHandler OnDraw {
            add {
                global::CADViewLib.IInsertEvents_SinkHelper sinkHelper;
                int cookie;
                bool lockTaken = false;
                try {
                    // Every add and remove on this provider locks the same instance, so a remove
                    // on one thread cannot release the connection point while an add on another
                    // thread is advising.
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    // Example: three adds in a row run Init only on the first, then advise three
                    // sinks, leaving three helpers in the list, each with its own cookie.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    sinkHelper = new global::CADViewLib.IInsertEvents_SinkHelper();
                    cookie = 0;
                    // The cookie comes back through the out parameter; its starting value is
                    // overwritten by Advise.
                    this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_OnDrawDelegate = value;
                    // Adding to the list is the last step, so a helper appears in the list only
                    // after Advise has succeeded and the handler is set.
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
            // Removal scans from the front, so when the same handler was added twice, the earlier
            // sink is disconnected first.
            remove {
                int count;
                int index;
                global::CADViewLib.IInsertEvents_SinkHelper sinkHelper;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if ((this.m_aEventSinkHelpers != null)) {
                        count = this.m_aEventSinkHelpers.Count;
                        for (index = 0; (index < count); index = (index + 1)) {
                            sinkHelper = ((global::CADViewLib.IInsertEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_OnDrawDelegate != null)
                                        && (sinkHelper.m_OnDrawDelegate.Equals(value) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // With count 3, removing any one match leaves two helpers and an
                                // open connection; only a removal that starts from count 1 closes
                                // it.
                                if ((count > 1)) {
                                    break;
                                }
                                // ReleaseComObject drops this wrapper's reference to the
                                // connection point. Nulling the field afterwards keeps later
                                // removes from touching the released object.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
        }
        
        /// <summary>
        /// The box point event of inserts delivers three doubles. Apart from the delegate type, its
        /// subscription steps match OnDraw.
        /// </summary>
        public event IInsertEvents_OnBoxPointProcEventHandler OnBoxPointProc {
            add {
                global::CADViewLib.IInsertEvents_SinkHelper sinkHelper;
                int cookie;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    sinkHelper = new global::CADViewLib.IInsertEvents_SinkHelper();
                    cookie = 0;
                    this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    // The handler is stored in the box point field, which the remove path below
                    // compares against.
                    sinkHelper.m_OnBoxPointProcDelegate = value;
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
            remove {
                int count;
                int index;
                global::CADViewLib.IInsertEvents_SinkHelper sinkHelper;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    // If the list is null here, no sink can exist for this provider, so the remove
                    // returns without any COM call.
                    if ((this.m_aEventSinkHelpers != null)) {
                        count = this.m_aEventSinkHelpers.Count;
                        for (index = 0; (index < count); index = (index + 1)) {
                            sinkHelper = ((global::CADViewLib.IInsertEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            // Matching uses Equals on the stored delegate, so removing with a
                            // separately constructed but equal delegate still finds the sink.
                            if (((sinkHelper.m_OnBoxPointProcDelegate != null)
                                        && (sinkHelper.m_OnBoxPointProcDelegate.Equals(value) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if ((count > 1)) {
                                    break;
                                }
                                // The last helper is gone at this point, so releasing the
                                // connection point leaves no advised sink behind in this provider.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
        }
        /// <summary>
        /// Works like the other Init methods; only the events interface id it looks up is
        /// different.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint;
            System.Guid eventsGuid;
            eventsGuid = new System.Guid(new byte[] {
                        109,
                        122,
                        8,
                        114,
                        146,
                        222,
                        118,
                        79,
                        191,
                        26,
                        145,
                        196,
                        231,
                        130,
                        147,
                        61});
            // The connection point found for this id is the one every later Advise and Unadvise of
            // this provider uses, until the last remove releases it.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref eventsGuid, out connectionPoint);
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(connectionPoint));
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Construction performs only the cast; finding the connection point waits until a handler
        /// is first added.
        /// </summary>
        public IInsertEvents_EventProvider(object parent) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(parent));
        }
        
        /// <summary>
        /// Holds the insert object as a connection point container; this field is assigned only in
        /// the constructor.
        /// </summary>
        global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Shared by OnDraw and OnBoxPointProc of this provider; its count decides when the
        /// connection closes.
        /// </summary>
        global::System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Null means disconnected. Add checks this field, while remove checks the list.
        /// </summary>
        global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        #region IDisposable Support
        /// <summary>
        /// Dispose calls Release and then tells the garbage collector not to finalize this object.
        /// </summary>
        public void Dispose() {
            Release();
            System.GC.SuppressFinalize(this);
        }
        #endregion
        
    }
    #endregion
    
    #region Delegate for the Event 'OnDraw'
    /// <summary>
    /// Circle OnDraw handlers take no arguments, like those of the other object kinds.
    /// </summary>
    public delegate void ICircleEvents_OnDrawEventHandler();
    #endregion
    
    #region Delegate for the Event 'OnBoxPointProc'
    /// <summary>
    /// The point arrives as X, Y and Z, in the order of ICircleEvents.OnBoxPointProc.
    /// </summary>
    public delegate void ICircleEvents_OnBoxPointProcEventHandler(double X, double Y, double Z);
    #endregion
    
    #region Delegate for the Event 'OnIterate'
    /// <summary>
    /// The entity reached by the iteration is passed on as it arrives.
    /// </summary>
    public delegate void ICircleEvents_OnIterateEventHandler(object Entity);
    #endregion
    
    #region EventProvider class for managing the Connection Point
    internal sealed partial class ICircleEvents_EventProvider : global::CADViewLib.ICircleEvents_Event, System.IDisposable {
        /// <summary>
        /// Circle subscriptions go through ICircleEvents_SinkHelper. Each handler added becomes one
        /// advised sink in the shared list.
        /// </summary>
        public event ICircleEvents_OnDrawEventHandler OnDraw {
            add {
                global::CADViewLib.ICircleEvents_SinkHelper sinkHelper;
                int cookie;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    // The first add on a new provider, or the first add after all handlers were
                    // removed, finds the connection point null and runs Init.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    sinkHelper = new global::CADViewLib.ICircleEvents_SinkHelper();
                    cookie = 0;
                    // Advise runs while the lock is held, so no concurrent remove on this provider
                    // can release the connection point during the call.
                    this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_OnDrawDelegate = value;
                    // The helper is recorded only after it carries both its cookie and its
                    // delegate.
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
            remove {
                int count;
                int index;
                global::CADViewLib.ICircleEvents_SinkHelper sinkHelper;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if ((this.m_aEventSinkHelpers != null)) {
                        count = this.m_aEventSinkHelpers.Count;
                        for (index = 0; (index < count); index = (index + 1)) {
                            sinkHelper = ((global::CADViewLib.ICircleEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            // A null OnDraw field marks a helper owned by another event, so it
                            // never matches here, whatever value is being removed.
                            if (((sinkHelper.m_OnDrawDelegate != null)
                                        && (sinkHelper.m_OnDrawDelegate.Equals(value) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // Breaking right away keeps the loop from reading an index that
                                // shifted after RemoveAt.
                                if ((count > 1)) {
                                    break;
                                }
                                // Count was 1, so the list is now empty; the connection is closed
                                // and the list is dropped rather than kept empty.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
        }
        
        /// <summary>
        /// OnBoxPointProc for circles keeps the X, Y, Z handler in the helper's box point field;
        /// the locking and cookie handling match OnDraw.
        /// </summary>
        public event ICircleEvents_OnBoxPointProcEventHandler OnBoxPointProc {
            add {
                global::CADViewLib.ICircleEvents_SinkHelper sinkHelper;
                int cookie;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    sinkHelper = new global::CADViewLib.ICircleEvents_SinkHelper();
                    cookie = 0;
                    this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    // After this add, the list count rises by one whatever event the earlier
                    // helpers belong to.
                    sinkHelper.m_OnBoxPointProcDelegate = value;
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
            remove {
                int count;
                int index;
                global::CADViewLib.ICircleEvents_SinkHelper sinkHelper;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if ((this.m_aEventSinkHelpers != null)) {
                        count = this.m_aEventSinkHelpers.Count;
                        for (index = 0; (index < count); index = (index + 1)) {
                            sinkHelper = ((global::CADViewLib.ICircleEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            if (((sinkHelper.m_OnBoxPointProcDelegate != null)
                                        && (sinkHelper.m_OnBoxPointProcDelegate.Equals(value) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // Example: a circle with one OnBoxPointProc and two OnIterate
                                // handlers has count 3, so removing the box point handler keeps
                                // the connection open.
                                if ((count > 1)) {
                                    break;
                                }
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
        }
        
        /// <summary>
        /// OnIterate for circles passes each entity reached as an object, and it is the third event
        /// sharing this provider's connection.
        /// </summary>
        public event ICircleEvents_OnIterateEventHandler OnIterate {
            add {
                global::CADViewLib.ICircleEvents_SinkHelper sinkHelper;
                int cookie;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    sinkHelper = new global::CADViewLib.ICircleEvents_SinkHelper();
                    cookie = 0;
                    this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    // Only the iterate field is filled, so this sink is matched only by the
                    // OnIterate remove.
                    sinkHelper.m_OnIterateDelegate = value;
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
            remove {
                int count;
                int index;
                global::CADViewLib.ICircleEvents_SinkHelper sinkHelper;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if ((this.m_aEventSinkHelpers != null)) {
                        count = this.m_aEventSinkHelpers.Count;
                        for (index = 0; (index < count); index = (index + 1)) {
                            sinkHelper = ((global::CADViewLib.ICircleEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            // An OnIterate remove ignores draw and box point helpers because their
                            // iterate field is null.
                            if (((sinkHelper.m_OnIterateDelegate != null)
                                        && (sinkHelper.m_OnIterateDelegate.Equals(value) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if ((count > 1)) {
                                    break;
                                }
                                // The release happens only when this iterate helper was the last
                                // entry of any kind.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
        }
        /// <summary>
        /// Looks up the circle events connection point by the 16-byte id below. That id is what
        /// separates this Init from those of the other providers.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint;
            System.Guid eventsGuid;
            eventsGuid = new System.Guid(new byte[] {
                        90,
                        85,
                        229,
                        71,
                        89,
                        169,
                        23,
                        77,
                        165,
                        173,
                        16,
                        60,
                        24,
                        89,
                        141,
                        155});
            // The container returns the connection point through the out parameter, and it is then
            // stored for all circle events.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref eventsGuid, out connectionPoint);
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(connectionPoint));
            // The helper list is created together with the connection point, so the two are never
            // both set with one missing after Init.
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// The parent must implement IConnectionPointContainer, or the cast throws here before any
        /// event can be used.
        /// </summary>
        public ICircleEvents_EventProvider(object parent) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(parent));
        }
        
        /// <summary>
        /// The circle object used for the connection point lookup; it stays set for the provider's
        /// lifetime.
        /// </summary>
        global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Helpers for all three circle events; it becomes null when the last one is removed.
        /// </summary>
        global::System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// The current circle events connection point, or null when no handler is connected.
        /// </summary>
        global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        #region IDisposable Support
        /// <summary>
        /// Calls Release first, then GC.SuppressFinalize, which keeps the runtime from queuing this
        /// instance for finalization.
        /// </summary>
        public void Dispose() {
            Release();
            System.GC.SuppressFinalize(this);
        }
        #endregion
        
    }
    #endregion
    
    #region Delegate for the Event 'OnDraw'
    /// <summary>
    /// Draw handlers for entities take no arguments; the entity provider offers only this event and
    /// OnBoxPointProc.
    /// </summary>
    public delegate void IEntityEvents_OnDrawEventHandler();
    #endregion
    
    #region Delegate for the Event 'OnBoxPointProc'
    /// <summary>
    /// The point arrives as X, Y and Z, like the other box-point delegates.
    /// </summary>
    public delegate void IEntityEvents_OnBoxPointProcEventHandler(double X, double Y, double Z);
    #endregion
    
    #region EventProvider class for managing the Connection Point
    internal sealed partial class IEntityEvents_EventProvider : global::CADViewLib.IEntityEvents_Event, System.IDisposable {
        /// <summary>
        /// Entity subscriptions use IEntityEvents_SinkHelper. Since there are only two events, the
        /// shared list holds draw and box point helpers only.
        /// </summary>
        public event IEntityEvents_OnDrawEventHandler OnDraw {
            add {
                global::CADViewLib.IEntityEvents_SinkHelper sinkHelper;
                int cookie;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    // Init runs only here in the add paths, and only while the connection point is
                    // null.
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    sinkHelper = new global::CADViewLib.IEntityEvents_SinkHelper();
                    cookie = 0;
                    // Each Advise creates a separate connection with its own cookie on the entity
                    // connection point.
                    this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_OnDrawDelegate = value;
                    // The helper joins the list after Advise succeeded, keeping the list in step
                    // with the advised sinks.
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
            remove {
                int count;
                int index;
                global::CADViewLib.IEntityEvents_SinkHelper sinkHelper;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if ((this.m_aEventSinkHelpers != null)) {
                        count = this.m_aEventSinkHelpers.Count;
                        for (index = 0; (index < count); index = (index + 1)) {
                            sinkHelper = ((global::CADViewLib.IEntityEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            // Equal delegates match even when they are distinct instances, since
                            // delegate equality compares target and method.
                            if (((sinkHelper.m_OnDrawDelegate != null)
                                        && (sinkHelper.m_OnDrawDelegate.Equals(value) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // Example: with one draw and one box point helper, count is 2 when
                                // the draw handler is removed, so the connection point stays for
                                // the box point sink.
                                if ((count > 1)) {
                                    break;
                                }
                                // A count of 1 means this removal emptied the list; the connection
                                // point is released and both fields reset for a later Init.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
        }
        
        /// <summary>
        /// Entity box point handlers receive X, Y and Z; subscribing and unsubscribing work as for
        /// OnDraw.
        /// </summary>
        public event IEntityEvents_OnBoxPointProcEventHandler OnBoxPointProc {
            add {
                global::CADViewLib.IEntityEvents_SinkHelper sinkHelper;
                int cookie;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if ((this.m_ConnectionPoint == null)) {
                        this.Init();
                    }
                    sinkHelper = new global::CADViewLib.IEntityEvents_SinkHelper();
                    cookie = 0;
                    this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    // Stored in the box point field, which is what the remove path below compares.
                    sinkHelper.m_OnBoxPointProcDelegate = value;
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
            remove {
                int count;
                int index;
                global::CADViewLib.IEntityEvents_SinkHelper sinkHelper;
                bool lockTaken = false;
                try {
                    System.Threading.Monitor.Enter(this, ref lockTaken);
                    if ((this.m_aEventSinkHelpers != null)) {
                        count = this.m_aEventSinkHelpers.Count;
                        for (index = 0; (index < count); index = (index + 1)) {
                            sinkHelper = ((global::CADViewLib.IEntityEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                            // Draw helpers leave this field null, so they are never taken for box
                            // point handlers.
                            if (((sinkHelper.m_OnBoxPointProcDelegate != null)
                                        && (sinkHelper.m_OnBoxPointProcDelegate.Equals(value) == true))) {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if ((count > 1)) {
                                    break;
                                }
                                // Once the last entity helper is removed, the COM reference is
                                // released and the next add will find the connection point again.
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                        }
                    }
                }
                finally {
                    if (lockTaken) {
                        System.Threading.Monitor.Exit(this);
                    }
                }
            }
        }
        /// <summary>
        /// Finds the entity events connection point using the 16-byte interface id below, and
        /// starts a new helper list.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint;
            System.Guid eventsGuid;
            eventsGuid = new System.Guid(new byte[] {
                        53,
                        71,
                        193,
                        53,
                        168,
                        115,
                        95,
                        79,
                        130,
                        250,
                        194,
                        96,
                        182,
                        165,
                        255,
                        31});
            // The lookup goes to the entity container stored at construction.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref eventsGuid, out connectionPoint);
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(connectionPoint));
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Stores the entity object as a connection point container. The cast fails at once if the
        /// object lacks that interface.
        /// </summary>
        public IEntityEvents_EventProvider(object parent) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(parent));
        }
        
        /// <summary>
        /// The entity source for connection point lookups; it is never reset after the constructor.
        /// </summary>
        global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Draw and box point helpers for this entity; null while disconnected.
        /// </summary>
        global::System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Entity events connection point; each add checks this field to decide whether to run
        /// Init.
        /// </summary>
        global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        #region IDisposable Support
        /// <summary>
        /// Disposal defers to Release, then suppresses finalization for this provider.
        /// </summary>
        public void Dispose() {
            Release();
            System.GC.SuppressFinalize(this);
        }
        #endregion
        
    }
    #endregion
}
