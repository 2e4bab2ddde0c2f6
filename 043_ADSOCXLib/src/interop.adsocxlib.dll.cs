/*
 * Connects .NET event handlers to a COM object's outgoing event interface through the COM
 * connection point protocol. The constructor keeps the object as an IConnectionPointContainer. The
 * first add_ call runs Init, which looks up the connection point for one fixed interface ID and
 * creates a list of sink helpers shared by all events. Each add_ method creates its own
 * _DAdsOcxEvents_SinkHelper, advises it on that connection point, stores the returned cookie and
 * the handler on it, and appends it to the list. Each remove_ method finds the first helper
 * holding an equal delegate, unadvises its cookie and drops it; when that empties the list, the
 * connection point is released and the next add_ starts over with Init. Every add_ and remove_
 * body runs under the monitor of the provider instance.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Threading;

namespace ADSOCXLib
{
    internal sealed partial class _DAdsOcxEvents_EventProvider : _DAdsOcxEvents_Event, IDisposable
    {
        /// <summary>
        /// Set by the constructor and not reassigned in these methods. Init asks it for the
        /// connection point each time the provider goes from having no subscriptions to having one,
        /// including after a removal has released the previous connection point.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;

        /// <summary>
        /// Holds one entry per live subscription across all events. Each entry is a
        /// _DAdsOcxEvents_SinkHelper carrying its cookie and the single delegate field that its
        /// add_ method assigned. The field is null before the first add_ and again after the final
        /// removal, and every remove_ tests it for null before scanning, so a removal with nothing
        /// subscribed does nothing.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// A null value means "not initialised", and every add_ checks it to decide whether to call
        /// Init. A remove_ sets it back to null after Marshal.ReleaseComObject when it takes out
        /// the last list entry of any event kind.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Runs only from an add_ method, under the instance lock, while m_ConnectionPoint is null.
        /// It asks the container for the connection point whose interface ID is built from the
        /// sixteen bytes below, then starts an empty sink list. If FindConnectionPoint throws,
        /// neither field is assigned, so the failed add_ leaves the provider unchanged and the next
        /// add_ tries Init again.
        /// </summary>
        private void Init()
        {
            IConnectionPoint ppCP = null;
            // The Guid(byte[]) constructor accepts exactly sixteen bytes and throws on any other
            // length. How these bytes map onto the Guid's fields is defined by that constructor,
            // so the bytes must stay in this order.
            Guid riid = new Guid(new byte[]
            {
                162,
                142,
                221,
                64,
                75,
                40,
                208,
                17,
                167,
                176,
                0,
                32,
                175,
                249,
                41,
                244
            });
            // ppCP is an out parameter. Through COM interop, a failing HRESULT from the container
            // is turned into an exception here, which skips the two assignments that follow.
            m_ConnectionPointContainer.FindConnectionPoint(ref riid, out ppCP);
            m_ConnectionPoint = (IConnectionPoint)ppCP;
            // Init makes a new list each time it runs. Because it runs only while
            // m_ConnectionPoint is null, the list at that point has either never existed or was
            // nulled by the same remove_ that released the old connection point.
            m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Subscribes one handler to AdsWriteConf. Each call makes its own helper, Advise call and
        /// cookie, even when the same handler is already subscribed, so adding a handler twice
        /// leaves two list entries and two separate connections on the connection point.
        /// </summary>
        public void add_AdsWriteConf(_DAdsOcxEvents_AdsWriteConfEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            // lockTaken lets the finally block call Monitor.Exit only when Monitor.Enter actually
            // acquired the lock. An exception thrown during Enter therefore never leads to
            // releasing a monitor this thread does not hold.
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                // This is lazy setup. The connection point is looked up on the first subscription
                // and looked up again after the last subscription has been removed and released.
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                // Advise registers the helper as a sink and returns the cookie that Unadvise needs
                // later. If Advise throws, the helper is never added to the list and the finally
                // block still releases the lock. A connection point that Init created just before
                // stays in place with an empty list, so the next add_ skips Init.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                // The cookie is kept on the helper because remove_ is given only the handler and
                // must recover the cookie from the matching entry.
                sinkHelper.m_dwCookie = cookie;
                // Only the AdsWriteConf field is assigned on this helper. That is how
                // remove_AdsWriteConf tells this entry apart from entries added for other events,
                // which share the same list.
                sinkHelper.m_AdsWriteConfDelegate = handler;
                // The helper is appended last. As a result, every entry these add_ methods put in
                // the list belongs to an Advise call that returned normally.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Unsubscribes one AdsWriteConf handler. It scans the shared list from index 0 for the
        /// first helper whose AdsWriteConf field equals the handler, then removes that entry and
        /// unadvises its cookie. A handler that was never added, or a call made while the list is
        /// null, changes nothing and throws nothing.
        /// </summary>
        public void remove_AdsWriteConf(_DAdsOcxEvents_AdsWriteConfEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                // The list is null before any add_ and after the final removal. This guard turns
                // calls made in either state into no-ops instead of letting them dereference a
                // null list.
                if (m_aEventSinkHelpers != null)
                {
                    // count is the size of the whole list, including helpers added for other
                    // events. It is read before anything is removed, and both the loop bound and
                    // the release test below use this value.
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        // Every Add in these methods appends a _DAdsOcxEvents_SinkHelper, and the
                        // ArrayList stores entries as object, so this cast brings each entry back
                        // to the helper type.
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        // Helpers added for other events are skipped here when their AdsWriteConf
                        // field is null.
                        if (sinkHelper.m_AdsWriteConfDelegate != null)
                        {
                            // Delegate.Equals compares the target and the method, and for
                            // multicast delegates it compares the whole invocation list. A new
                            // delegate created from the same instance and method therefore still
                            // matches the one that was added.
                            matches = sinkHelper.m_AdsWriteConfDelegate.Equals(handler);
                            if (matches)
                            {
                                // The entry comes out of the list before its connection is cut.
                                // The break below follows immediately, so the loop never reads the
                                // shifted indexes or runs past the end of the shortened list.
                                m_aEventSinkHelpers.RemoveAt(i);
                                // The cookie saved by the add_ call identifies which sink to
                                // disconnect. Because RemoveAt already ran, an exception from
                                // Unadvise leaves the entry out of the list and skips the release
                                // test.
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // This compares the count taken before RemoveAt, so it is true
                                // when the removed helper was the only entry of any kind. Example:
                                // entries for AdsWriteConf and AdsReadStateInd give count 2, so
                                // removing the first keeps the connection point. A later removal
                                // of the second sees count 1 and releases it.
                                if (count <= 1)
                                {
                                    // Releases the runtime callable wrapper's reference to the
                                    // connection point. The field is nulled right after, so no
                                    // later call reaches the released object and the next add_
                                    // runs Init to get a fresh one.
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    // Nulling the list together with the connection point keeps
                                    // the two fields in step, with both null meaning no
                                    // subscriptions. The break that follows also matters here:
                                    // another loop pass would index into the list field that was
                                    // just set to null.
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes a handler to AdsWriteControlConf using the same sequence as the other add_
        /// methods: lock, Init when the connection point is null, Advise a new helper, store the
        /// cookie and handler, then append. Only m_AdsWriteControlConfDelegate is set on this
        /// helper, so remove_AdsWriteControlConf is the only method here that can match and remove
        /// it.
        /// </summary>
        public void add_AdsWriteControlConf(_DAdsOcxEvents_AdsWriteControlConfEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                // If an earlier Init threw, m_ConnectionPoint is still null, so this test makes
                // the current call retry the container lookup.
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                // m_ConnectionPoint is read under the same lock that every remove_ holds while
                // releasing and nulling it. Advise therefore never runs on a connection point that
                // a removal on another thread has just released.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsWriteControlConfDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes at most one AdsWriteControlConf subscription per call. If the same handler was
        /// added twice, the entry at the lower index is removed first, and the second stays advised
        /// until another call passes an equal handler.
        /// </summary>
        public void remove_AdsWriteControlConf(_DAdsOcxEvents_AdsWriteControlConfEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    // Example: three entries give count 3. A match at index 1 is removed, leaving
                    // two entries, but count stays 3 for the rest of this call, so the test 3 <= 1
                    // is false and the connection point remains for the two entries left.
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsWriteControlConfDelegate != null)
                        {
                            matches = sinkHelper.m_AdsWriteControlConfDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsWriteControlInd subscription. Every add_ and remove_ method locks on this
        /// same instance, so this subscription never interleaves its reads and writes of the two
        /// shared fields with a removal for some other event.
        /// </summary>
        public void add_AdsWriteControlInd(_DAdsOcxEvents_AdsWriteControlIndEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                // cookie starts at 0 and Advise overwrites it. A helper is never stored with that
                // starting value, because an exception from Advise skips both the assignment and
                // the Add.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsWriteControlIndDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Looks for an AdsWriteControlInd handler equal to the argument. A null argument never
        /// matches, because Equals is called on the stored non-null delegate and returns false for
        /// null, so such a call walks the list and returns.
        /// </summary>
        public void remove_AdsWriteControlInd(_DAdsOcxEvents_AdsWriteControlIndEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsWriteControlIndDelegate != null)
                        {
                            matches = sinkHelper.m_AdsWriteControlIndDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                // Unadvise disconnects only the sink whose cookie this helper
                                // holds. Entries for other subscriptions keep their own cookies
                                // and stay connected.
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsReadStateInd subscription. A null handler is not rejected: a helper is still
        /// advised and listed, but its field stays null. Every remove_ skips helpers whose field is
        /// null, so no remove_ method here ever matches that entry, and it stays in the list.
        /// </summary>
        public void add_AdsReadStateInd(_DAdsOcxEvents_AdsReadStateIndEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                // Only m_ConnectionPoint is tested. The list needs no separate test, because Init
                // assigns both fields and every remove_ nulls both of them together.
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsReadStateIndDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Unsubscribes an AdsReadStateInd handler. On a match the steps run in this order: list
        /// removal, Unadvise, then the optional release. The release frees the connection point
        /// object that Unadvise has just used, so it has to come last.
        /// </summary>
        public void remove_AdsReadStateInd(_DAdsOcxEvents_AdsReadStateIndEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsReadStateIndDelegate != null)
                        {
                            matches = sinkHelper.m_AdsReadStateIndDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                // This Unadvise goes to the connection point that the add_ call
                                // advised on, as long as no release happened in between. A release
                                // only happens after the list is empty, and then the entry is gone
                                // with it.
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Subscribes to AdsReadStateConf. All add_ methods advise on the one connection point
        /// found by Init, so the only thing that separates events in this provider is which
        /// delegate field is set on each helper.
        /// </summary>
        public void add_AdsReadStateConf(_DAdsOcxEvents_AdsReadStateConfEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsReadStateConfDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes the first AdsReadStateConf entry whose delegate equals the argument. Example:
        /// with entries [h1, h2] for this event, removing h2 gives count 2. Index 0 fails the
        /// Equals check, index 1 matches, h2's cookie is unadvised, and h1 keeps the connection
        /// point alive.
        /// </summary>
        public void remove_AdsReadStateConf(_DAdsOcxEvents_AdsReadStateConfEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsReadStateConfDelegate != null)
                        {
                            matches = sinkHelper.m_AdsReadStateConfDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsReadDeviceInfoInd handler. Example on a fresh provider: m_ConnectionPoint is
        /// null, so Init finds the connection point and creates an empty list. Advise then returns
        /// a cookie, the helper stores the cookie and the handler, and the list count becomes 1.
        /// </summary>
        public void add_AdsReadDeviceInfoInd(_DAdsOcxEvents_AdsReadDeviceInfoIndEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                // The cookie is stored on the helper before the helper becomes visible in the
                // list, while the lock is still held.
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsReadDeviceInfoIndDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Undoes add_AdsReadDeviceInfoInd for one handler. Continuing the fresh-provider example:
        /// count is 1 and the only entry matches, so it is removed and unadvised. Because 1 &lt;=
        /// 1, the connection point is released and both fields become null, which puts the provider
        /// back in its just-constructed state.
        /// </summary>
        public void remove_AdsReadDeviceInfoInd(_DAdsOcxEvents_AdsReadDeviceInfoIndEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsReadDeviceInfoIndDelegate != null)
                        {
                            matches = sinkHelper.m_AdsReadDeviceInfoIndDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Registers an AdsReadDeviceInfoConf handler on the shared connection point. Monitor.Enter
        /// is reentrant for the thread that already owns the monitor, so a nested call on the same
        /// thread does not block on this lock.
        /// </summary>
        public void add_AdsReadDeviceInfoConf(_DAdsOcxEvents_AdsReadDeviceInfoConfEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsReadDeviceInfoConfDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Scans for the AdsReadDeviceInfoConf handler. The loop bound is the count read before the
        /// scan. The only change to the list inside the loop is always followed by break, so that
        /// bound stays valid for every index the loop reads.
        /// </summary>
        public void remove_AdsReadDeviceInfoConf(_DAdsOcxEvents_AdsReadDeviceInfoConfEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsReadDeviceInfoConfDelegate != null)
                        {
                            matches = sinkHelper.m_AdsReadDeviceInfoConfDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsAddDevNotificationInd subscription. A new helper is created on every call and
        /// never reused, so its cookie field always belongs to exactly one Advise call.
        /// </summary>
        public void add_AdsAddDevNotificationInd(_DAdsOcxEvents_AdsAddDevNotificationIndEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsAddDevNotificationIndDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsAddDevNotificationInd subscription. When nothing matches, the loop runs to
        /// the end without touching the list, the connection point or any cookie, and the call
        /// returns normally.
        /// </summary>
        public void remove_AdsAddDevNotificationInd(_DAdsOcxEvents_AdsAddDevNotificationIndEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsAddDevNotificationIndDelegate != null)
                        {
                            matches = sinkHelper.m_AdsAddDevNotificationIndDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsAddDevNotificationConf handler. sinkHelper and cookie are given values before
        /// the try so they are definitely assigned. The finally block uses neither of them and
        /// deals only with the lock.
        /// </summary>
        public void add_AdsAddDevNotificationConf(_DAdsOcxEvents_AdsAddDevNotificationConfEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsAddDevNotificationConfDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes one AdsAddDevNotificationConf handler. The release decision looks at the whole
        /// list: if any entry for any event remains, the connection point stays open even when no
        /// AdsAddDevNotificationConf handler is left.
        /// </summary>
        public void remove_AdsAddDevNotificationConf(_DAdsOcxEvents_AdsAddDevNotificationConfEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsAddDevNotificationConfDelegate != null)
                        {
                            matches = sinkHelper.m_AdsAddDevNotificationConfDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsDelDevNotificationInd handler. If this call follows a removal that released
        /// the connection point, Init runs again, and a new connection point object and a new empty
        /// list replace the released ones.
        /// </summary>
        public void add_AdsDelDevNotificationInd(_DAdsOcxEvents_AdsDelDevNotificationIndEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsDelDevNotificationIndDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes one AdsDelDevNotificationInd handler. Calling it twice for a handler added once:
        /// the first call unadvises and removes the entry. The second call finds no match, or finds
        /// the list null if that was the last entry, and returns without effect.
        /// </summary>
        public void remove_AdsDelDevNotificationInd(_DAdsOcxEvents_AdsDelDevNotificationIndEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsDelDevNotificationIndDelegate != null)
                        {
                            matches = sinkHelper.m_AdsDelDevNotificationIndDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsDelDevNotificationConf handler. Advise, storing the cookie, storing the
        /// handler and the Add all happen inside the lock, so a remove_ running on another thread
        /// never sees a listed helper that is missing its cookie.
        /// </summary>
        public void add_AdsDelDevNotificationConf(_DAdsOcxEvents_AdsDelDevNotificationConfEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsDelDevNotificationConfDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsDelDevNotificationConf handler. Delegate equality decides the match, not
        /// reference identity: two separately created delegates for the same static method compare
        /// equal, so either one removes the entry that was added with the other.
        /// </summary>
        public void remove_AdsDelDevNotificationConf(_DAdsOcxEvents_AdsDelDevNotificationConfEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsDelDevNotificationConfDelegate != null)
                        {
                            matches = sinkHelper.m_AdsDelDevNotificationConfDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsDeviceNotificationInd handler. Several handlers for this event become
        /// separate helpers with separate connections rather than being combined into one multicast
        /// delegate on a single helper.
        /// </summary>
        public void add_AdsDeviceNotificationInd(_DAdsOcxEvents_AdsDeviceNotificationIndEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsDeviceNotificationIndDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsDeviceNotificationInd handler. If a multicast delegate was added as one
        /// handler, only a delegate with an equal invocation list matches it. Passing just one of
        /// its parts finds nothing.
        /// </summary>
        public void remove_AdsDeviceNotificationInd(_DAdsOcxEvents_AdsDeviceNotificationIndEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsDeviceNotificationIndDelegate != null)
                        {
                            matches = sinkHelper.m_AdsDeviceNotificationIndDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsWriteLongInd subscription. The lock is held across the COM Advise call, so
        /// add_ and remove_ calls on this provider from other threads wait until Advise returns.
        /// </summary>
        public void add_AdsWriteLongInd(_DAdsOcxEvents_AdsWriteLongIndEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                // If Advise blocks, every other subscription change on this provider waits with
                // it, because the monitor is held until the finally block.
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsWriteLongIndDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsWriteLongInd subscription. Unadvise and, on the final entry,
        /// Marshal.ReleaseComObject both run while the lock is held, so no add_ can advise on the
        /// connection point while it is being released.
        /// </summary>
        public void remove_AdsWriteLongInd(_DAdsOcxEvents_AdsWriteLongIndEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsWriteLongIndDelegate != null)
                        {
                            matches = sinkHelper.m_AdsWriteLongIndDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsWriteIntegerInd handler. A call that returns normally adds exactly one entry
        /// to the list. A call that throws adds none, though Init may still have run.
        /// </summary>
        public void add_AdsWriteIntegerInd(_DAdsOcxEvents_AdsWriteIntegerIndEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsWriteIntegerIndDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsWriteIntegerInd handler. A successful match reduces the list by exactly
        /// one entry, and the connection point is released only when count was 1.
        /// </summary>
        public void remove_AdsWriteIntegerInd(_DAdsOcxEvents_AdsWriteIntegerIndEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsWriteIntegerIndDelegate != null)
                        {
                            matches = sinkHelper.m_AdsWriteIntegerIndDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsWriteDoubleInd handler. The field written here, m_AdsWriteDoubleIndDelegate,
        /// is the one remove_AdsWriteDoubleInd reads. Each add_/remove_ pair must use the same
        /// field name, or the remove_ can never find what the add_ stored.
        /// </summary>
        public void add_AdsWriteDoubleInd(_DAdsOcxEvents_AdsWriteDoubleIndEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsWriteDoubleIndDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Searches only m_AdsWriteDoubleIndDelegate. Because of the break after the first match, a
        /// second equal entry from a duplicate add needs its own remove call.
        /// </summary>
        public void remove_AdsWriteDoubleInd(_DAdsOcxEvents_AdsWriteDoubleIndEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsWriteDoubleIndDelegate != null)
                        {
                            matches = sinkHelper.m_AdsWriteDoubleIndDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsWriteStringInd handler. If the same method object is also subscribed to
        /// another event, it ends up on two different helpers with two different cookies. Removing
        /// it from one event leaves the other subscription advised.
        /// </summary>
        public void add_AdsWriteStringInd(_DAdsOcxEvents_AdsWriteStringIndEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsWriteStringIndDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsWriteStringInd handler. When the match is the last entry, both fields are
        /// nulled before break, and the lock is released only afterwards, so no other thread sees
        /// the connection point released while the list still exists.
        /// </summary>
        public void remove_AdsWriteStringInd(_DAdsOcxEvents_AdsWriteStringIndEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsWriteStringIndDelegate != null)
                        {
                            matches = sinkHelper.m_AdsWriteStringIndDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsReadLongInd subscription. Subscribing from many threads at once is serialized
        /// by the instance monitor, and each thread gets its own helper and cookie in list order of
        /// lock acquisition.
        /// </summary>
        public void add_AdsReadLongInd(_DAdsOcxEvents_AdsReadLongIndEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsReadLongIndDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsReadLongInd subscription. Example with entries [ReadLongInd h,
        /// WriteStringInd g, ReadLongInd h]: count is 3, index 0 matches h and is removed, and the
        /// loop stops. One h entry and g remain, and the connection point stays open.
        /// </summary>
        public void remove_AdsReadLongInd(_DAdsOcxEvents_AdsReadLongIndEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsReadLongIndDelegate != null)
                        {
                            matches = sinkHelper.m_AdsReadLongIndDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsReadIntegerInd handler. After a failed Init, nothing from this call remains:
        /// the lock is released, no helper is listed, and m_ConnectionPoint is still null for the
        /// next attempt.
        /// </summary>
        public void add_AdsReadIntegerInd(_DAdsOcxEvents_AdsReadIntegerIndEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsReadIntegerIndDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsReadIntegerInd handler. Removing from the middle of the list is fine,
        /// because the loop exits right after RemoveAt. The remaining entries shift down and keep
        /// their cookies.
        /// </summary>
        public void remove_AdsReadIntegerInd(_DAdsOcxEvents_AdsReadIntegerIndEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsReadIntegerIndDelegate != null)
                        {
                            matches = sinkHelper.m_AdsReadIntegerIndDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsReadDoubleInd handler. The list grows without limit as subscriptions are
        /// added: nothing here caps the number of helpers or deduplicates handlers.
        /// </summary>
        public void add_AdsReadDoubleInd(_DAdsOcxEvents_AdsReadDoubleIndEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsReadDoubleIndDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsReadDoubleInd handler. The scan is linear in the total number of
        /// subscriptions across all events, because helpers for other events are visited and
        /// skipped one by one.
        /// </summary>
        public void remove_AdsReadDoubleInd(_DAdsOcxEvents_AdsReadDoubleIndEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsReadDoubleIndDelegate != null)
                        {
                            matches = sinkHelper.m_AdsReadDoubleIndDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsReadStringInd subscription. When the provider already has subscriptions,
        /// m_ConnectionPoint is non-null, Init is skipped, and the new helper is advised on the
        /// connection point the existing entries use.
        /// </summary>
        public void add_AdsReadStringInd(_DAdsOcxEvents_AdsReadStringIndEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsReadStringIndDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsReadStringInd subscription. If no entry matches but other entries exist,
        /// nothing is unadvised or released, and the call leaves count and state unchanged.
        /// </summary>
        public void remove_AdsReadStringInd(_DAdsOcxEvents_AdsReadStringIndEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsReadStringIndDelegate != null)
                        {
                            matches = sinkHelper.m_AdsReadStringIndDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsReadLongConf handler. The sink object given to Advise is the helper itself,
        /// so the same object that holds the handler is what gets registered on the connection
        /// point.
        /// </summary>
        public void add_AdsReadLongConf(_DAdsOcxEvents_AdsReadLongConfEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsReadLongConfDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsReadLongConf handler. A helper removed here is not reused afterwards; a
        /// later add_AdsReadLongConf always builds and advises a new one.
        /// </summary>
        public void remove_AdsReadLongConf(_DAdsOcxEvents_AdsReadLongConfEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsReadLongConfDelegate != null)
                        {
                            matches = sinkHelper.m_AdsReadLongConfDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsReadIntegerConf subscription. The order matters: Init must run before Advise,
        /// because Advise dereferences m_ConnectionPoint, which is null until Init assigns it.
        /// </summary>
        public void add_AdsReadIntegerConf(_DAdsOcxEvents_AdsReadIntegerConfEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsReadIntegerConfDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsReadIntegerConf subscription. Because the list is shared, removing the
        /// last AdsReadIntegerConf handler while other events still have handlers leaves both
        /// m_ConnectionPoint and the list non-null.
        /// </summary>
        public void remove_AdsReadIntegerConf(_DAdsOcxEvents_AdsReadIntegerConfEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsReadIntegerConfDelegate != null)
                        {
                            matches = sinkHelper.m_AdsReadIntegerConfDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsReadDoubleConf handler. The assignment to
        /// sinkHelper.m_AdsReadDoubleConfDelegate is the only difference from the neighbouring add_
        /// methods, and it is what decides which remove_ can find this entry.
        /// </summary>
        public void add_AdsReadDoubleConf(_DAdsOcxEvents_AdsReadDoubleConfEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsReadDoubleConfDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsReadDoubleConf handler. A handler passed here that matches an entry for a
        /// different event is not found, because each remove_ reads only its own event's field on
        /// each helper.
        /// </summary>
        public void remove_AdsReadDoubleConf(_DAdsOcxEvents_AdsReadDoubleConfEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsReadDoubleConfDelegate != null)
                        {
                            matches = sinkHelper.m_AdsReadDoubleConfDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsReadStringConf handler. Each add_ both advises and appends, which keeps the
        /// number of list entries equal to the number of cookies handed out and not yet unadvised,
        /// as long as Unadvise succeeds.
        /// </summary>
        public void add_AdsReadStringConf(_DAdsOcxEvents_AdsReadStringConfEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsReadStringConfDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsReadStringConf handler. The cookie passed to Unadvise is read from the
        /// matched helper after RemoveAt, which still works because the local sinkHelper keeps the
        /// reference after the list drops it.
        /// </summary>
        public void remove_AdsReadStringConf(_DAdsOcxEvents_AdsReadStringConfEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsReadStringConfDelegate != null)
                        {
                            matches = sinkHelper.m_AdsReadStringConfDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsAmsTimeout subscription. Like the other add_ methods, it returns only after
        /// the helper is both advised and listed, or throws with nothing listed.
        /// </summary>
        public void add_AdsAmsTimeout(_DAdsOcxEvents_AdsAmsTimeoutEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsAmsTimeoutDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsAmsTimeout subscription. Worked trace with one AdsAmsTimeout entry and one
        /// AdsConnectError entry: count is 2, the timeout entry matches and is unadvised, and since
        /// 2 &lt;= 1 is false, the AdsConnectError entry keeps the connection point.
        /// </summary>
        public void remove_AdsAmsTimeout(_DAdsOcxEvents_AdsAmsTimeoutEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsAmsTimeoutDelegate != null)
                        {
                            matches = sinkHelper.m_AdsAmsTimeoutDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsAmsConnectTimeout handler. If the provider was just emptied by a removal,
        /// this call finds m_ConnectionPoint null again and runs Init before it can advise.
        /// </summary>
        public void add_AdsAmsConnectTimeout(_DAdsOcxEvents_AdsAmsConnectTimeoutEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsAmsConnectTimeoutDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsAmsConnectTimeout handler. Only the matched helper's cookie is passed to
        /// Unadvise. Other helpers' cookies are never touched by a removal.
        /// </summary>
        public void remove_AdsAmsConnectTimeout(_DAdsOcxEvents_AdsAmsConnectTimeoutEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsAmsConnectTimeoutDelegate != null)
                        {
                            matches = sinkHelper.m_AdsAmsConnectTimeoutDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsConnectError handler. The lock is taken through Monitor.Enter with a ref flag
        /// rather than a lock statement, and both follow the same try/finally shape.
        /// </summary>
        public void add_AdsConnectError(_DAdsOcxEvents_AdsConnectErrorEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsConnectErrorDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsConnectError handler. Calling this with the list null, for example on a
        /// freshly constructed provider, skips the whole body and just releases the lock.
        /// </summary>
        public void remove_AdsConnectError(_DAdsOcxEvents_AdsConnectErrorEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsConnectErrorDelegate != null)
                        {
                            matches = sinkHelper.m_AdsConnectErrorDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsReadSingleConf handler. The handler is stored on a helper created in this
        /// call, so later add_ calls for other events cannot overwrite it.
        /// </summary>
        public void add_AdsReadSingleConf(_DAdsOcxEvents_AdsReadSingleConfEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsReadSingleConfDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsReadSingleConf handler. After the match, count is not re-read. The release
        /// test uses the size from before removal, where the value 1 means the list is now empty.
        /// </summary>
        public void remove_AdsReadSingleConf(_DAdsOcxEvents_AdsReadSingleConfEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsReadSingleConfDelegate != null)
                        {
                            matches = sinkHelper.m_AdsReadSingleConfDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsReadConnectUpdate subscription. Repeated subscribe/unsubscribe cycles that
        /// empty the list each time make every subscribe run Init and every unsubscribe release the
        /// connection point again.
        /// </summary>
        public void add_AdsReadConnectUpdate(_DAdsOcxEvents_AdsReadConnectUpdateEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsReadConnectUpdateDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsReadConnectUpdate subscription. Handlers for AdsReadConnectUpdateEx and
        /// AdsReadConnectUpdateEx2 live in separate fields and are not considered by this search.
        /// </summary>
        public void remove_AdsReadConnectUpdate(_DAdsOcxEvents_AdsReadConnectUpdateEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsReadConnectUpdateDelegate != null)
                        {
                            matches = sinkHelper.m_AdsReadConnectUpdateDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsRouterShutdown handler. As with every add_, the Advise happens while the lock
        /// is held, so two add_ calls cannot both see a null connection point and run Init twice.
        /// </summary>
        public void add_AdsRouterShutdown(_DAdsOcxEvents_AdsRouterShutdownEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsRouterShutdownDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsRouterShutdown handler. The two nulling assignments come after
        /// ReleaseComObject and before break, so the provider is back in its initial state by the
        /// time the lock is released.
        /// </summary>
        public void remove_AdsRouterShutdown(_DAdsOcxEvents_AdsRouterShutdownEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsRouterShutdownDelegate != null)
                        {
                            matches = sinkHelper.m_AdsRouterShutdownDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsRouterStart handler. The lookup in Init happens only on this
        /// first-subscription path, so the interface ID bytes are used once per connection point
        /// lifetime rather than once per add_.
        /// </summary>
        public void add_AdsRouterStart(_DAdsOcxEvents_AdsRouterStartEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsRouterStartDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsRouterStart handler. If the same handler was added to AdsRouterStart three
        /// times, three calls are needed, and only the third can release the connection point, and
        /// only if no other entries remain.
        /// </summary>
        public void remove_AdsRouterStart(_DAdsOcxEvents_AdsRouterStartEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsRouterStartDelegate != null)
                        {
                            matches = sinkHelper.m_AdsRouterStartDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsRouterRemove subscription. The local cookie is copied into the helper rather
        /// than kept in a separate map, so the list entry is the only place it is stored.
        /// </summary>
        public void add_AdsRouterRemove(_DAdsOcxEvents_AdsRouterRemoveEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsRouterRemoveDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsRouterRemove subscription. Entries for other events that sit before the
        /// match in the list are read and skipped, but never changed.
        /// </summary>
        public void remove_AdsRouterRemove(_DAdsOcxEvents_AdsRouterRemoveEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsRouterRemoveDelegate != null)
                        {
                            matches = sinkHelper.m_AdsRouterRemoveDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsServerStateChanged handler. The helper is put in the list only after its
        /// field is set, so a scan that sees this entry always sees its handler too.
        /// </summary>
        public void add_AdsServerStateChanged(_DAdsOcxEvents_AdsServerStateChangedEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsServerStateChangedDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsServerStateChanged handler. Exactly one Unadvise call is made per
        /// successful match, and none when the handler is not found.
        /// </summary>
        public void remove_AdsServerStateChanged(_DAdsOcxEvents_AdsServerStateChangedEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsServerStateChangedDelegate != null)
                        {
                            matches = sinkHelper.m_AdsServerStateChangedDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsServerSymChanged handler. It shares the connection point and the list with
        /// every other event, so its cost beyond the first subscription is one Advise call and one
        /// list entry.
        /// </summary>
        public void add_AdsServerSymChanged(_DAdsOcxEvents_AdsServerSymChangedEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsServerSymChangedDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsServerSymChanged handler. With count 1 and no match, nothing changes: the
        /// release branch is reached only through a match, so a single unrelated entry keeps the
        /// connection point open.
        /// </summary>
        public void remove_AdsServerSymChanged(_DAdsOcxEvents_AdsServerSymChangedEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsServerSymChangedDelegate != null)
                        {
                            matches = sinkHelper.m_AdsServerSymChangedDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsLogNotification subscription. If Init throws here, the exception passes
        /// through to the caller after the finally block releases the lock.
        /// </summary>
        public void add_AdsLogNotification(_DAdsOcxEvents_AdsLogNotificationEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsLogNotificationDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsLogNotification subscription. Example: list [LogNotification a] and remove
        /// b: count is 1, a.Equals(b) is false, the loop ends, and nothing is released despite the
        /// count of 1.
        /// </summary>
        public void remove_AdsLogNotification(_DAdsOcxEvents_AdsLogNotificationEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsLogNotificationDelegate != null)
                        {
                            matches = sinkHelper.m_AdsLogNotificationDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsReadConnectUpdateEx handler. It has its own delegate field, separate from
        /// those for AdsReadConnectUpdate and AdsReadConnectUpdateEx2, even though the three events
        /// share the connection point.
        /// </summary>
        public void add_AdsReadConnectUpdateEx(_DAdsOcxEvents_AdsReadConnectUpdateExEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsReadConnectUpdateExDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsReadConnectUpdateEx handler. The match is found by comparing delegates,
        /// then the connection is dropped by cookie, so the handler is only the key for finding
        /// which cookie to unadvise.
        /// </summary>
        public void remove_AdsReadConnectUpdateEx(_DAdsOcxEvents_AdsReadConnectUpdateExEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsReadConnectUpdateExDelegate != null)
                        {
                            matches = sinkHelper.m_AdsReadConnectUpdateExDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsReadConnectUpdateEx2 handler. Every subscription made through this method
        /// leaves one helper in the list until a remove_AdsReadConnectUpdateEx2 call with an equal
        /// delegate takes it out.
        /// </summary>
        public void add_AdsReadConnectUpdateEx2(_DAdsOcxEvents_AdsReadConnectUpdateEx2EventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsReadConnectUpdateEx2Delegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsReadConnectUpdateEx2 handler. When this removal empties the list, the next
        /// subscription to any event, not only this one, goes back through Init.
        /// </summary>
        public void remove_AdsReadConnectUpdateEx2(_DAdsOcxEvents_AdsReadConnectUpdateEx2EventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsReadConnectUpdateEx2Delegate != null)
                        {
                            matches = sinkHelper.m_AdsReadConnectUpdateEx2Delegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Adds an AdsReadConvertConnectUpdate handler. It follows the same lock, lazy Init,
        /// Advise, store and append sequence as the other add_ methods, writing only
        /// m_AdsReadConvertConnectUpdateDelegate.
        /// </summary>
        public void add_AdsReadConvertConnectUpdate(_DAdsOcxEvents_AdsReadConvertConnectUpdateEventHandler handler)
        {
            _DAdsOcxEvents_SinkHelper sinkHelper = null;
            int cookie = 0;
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool notInitialized = m_ConnectionPoint == null;
                if (notInitialized)
                {
                    Init();
                }
                sinkHelper = new _DAdsOcxEvents_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_AdsReadConvertConnectUpdateDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Removes an AdsReadConvertConnectUpdate handler. Like the other remove_ methods, it
        /// unadvises at most one entry and releases the connection point only when that entry was
        /// the last of any kind.
        /// </summary>
        public void remove_AdsReadConvertConnectUpdate(_DAdsOcxEvents_AdsReadConvertConnectUpdateEventHandler handler)
        {
            bool lockTaken = false;
            try
            {
                Monitor.Enter(this, ref lockTaken);
                bool matches;
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _DAdsOcxEvents_SinkHelper sinkHelper = (_DAdsOcxEvents_SinkHelper)m_aEventSinkHelpers[i];
                        if (sinkHelper.m_AdsReadConvertConnectUpdateDelegate != null)
                        {
                            matches = sinkHelper.m_AdsReadConvertConnectUpdateDelegate.Equals(handler);
                            if (matches)
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Stores the container and does nothing else. No COM call is made until the first add_,
        /// which runs Init.
        /// </summary>
        public _DAdsOcxEvents_EventProvider(object container)
        {
            // This cast throws InvalidCastException if the object does not implement
            // IConnectionPointContainer, so an unsuitable container is caught at construction
            // rather than at the first subscription.
            m_ConnectionPointContainer = (IConnectionPointContainer)container;
        }

        /// <summary>
        /// Calls Release and then opts this instance out of finalization, so a caller that disposes
        /// the provider does not also leave Release to run a second time from the finalizer.
        /// </summary>
        public void Dispose()
        {
            // Release runs here directly. Suppressing finalization afterwards keeps the
            // collector from running it a second time for this instance.
            Release();
            GC.SuppressFinalize(this);
        }
    }
}
