/*
 * Bridges a COM connection point to .NET delegate subscriptions for two events, ChangedProfildata
 * and ErrorProfilDisplay. Adding a handler connects to the event source on first use, advises a
 * fresh sink helper and records its cookie and delegate. Removing a handler unadvises the first
 * matching helper. When the last helper goes, it releases the shared connection point and clears
 * the list, so the next add reconnects. Every add and remove runs under a lock on this instance.
 */
#pragma warning disable 1591

namespace projProfilPicDxf
{
    internal sealed partial class __ctrlProfilPicDxf_EventProvider : __ctrlProfilPicDxf_Event, System.IDisposable
    {
        /// <summary>
        /// Set only by the constructor's cast, which throws if the object passed in does not
        /// implement IConnectionPointContainer.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// One list holds the helpers of both events; it is null before the first add and after the
        /// last removal.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// A null value here means not connected, and the add methods use it as the signal to call
        /// Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Runs under the caller's lock and only when no connection point is held; it also replaces
        /// the helper list with an empty one.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP;

            // Identifies the outgoing event interface that FindConnectionPoint looks up on the
            // container.
            System.Guid guid = new System.Guid(new byte[] {0x5C, 0x44, 0x6E, 0x58, 0x2C, 0x61, 0x50, 0x40, 0x81, 0x6E, 0x49, 0x2D, 0x96, 0xF7, 0xE0, 0x52});

            m_ConnectionPointContainer.FindConnectionPoint(ref guid, out pCP);

            m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) pCP;

            // create the list of sinkHelpers
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Each call makes its own helper and Advise, so adding the same handler twice yields two
        /// sinks that need two removals.
        /// </summary>
        public void add_ChangedProfildata(__ctrlProfilPicDxf_ChangedProfildataEventHandler handler)
        {
            __ctrlProfilPicDxf_SinkHelper helper;
            int cookie;
            bool fLockTaken = false;
            try
            {
                // The ref flag lets the finally block exit the monitor only if it was actually
                // entered.
                System.Threading.Monitor.Enter(this, ref fLockTaken);
                // if this is the first subscriber, then connect to the event source
                if (m_ConnectionPoint == null)
                    Init();

                helper = new __ctrlProfilPicDxf_SinkHelper();

                cookie = 0;
                // Advise happens before the helper is stored, so if it throws, the list is left
                // unchanged.
                m_ConnectionPoint.Advise(helper, out cookie);
                // The cookie is kept because Unadvise needs it when the handler is removed.
                helper.m_dwCookie = cookie;

                helper.m_ChangedProfildataDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (fLockTaken)
                    System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Scans linearly and removes only the first helper whose delegate equals the handler; an
        /// unknown handler, or no subscriptions at all, leaves everything as it was.
        /// </summary>
        public void remove_ChangedProfildata(__ctrlProfilPicDxf_ChangedProfildataEventHandler handler)
        {
            int i, count;
            __ctrlProfilPicDxf_SinkHelper helper;
            bool fLockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref fLockTaken);
                if (m_aEventSinkHelpers == null)
                    return;

                count = m_aEventSinkHelpers.Count;
                for (i = 0; i < count; i++)
                {
                    helper = (__ctrlProfilPicDxf_SinkHelper)m_aEventSinkHelpers[i];
                    // Helpers created for the error event have this delegate null, so they are
                    // skipped here.
                    if (helper.m_ChangedProfildataDelegate != null && ((helper.m_ChangedProfildataDelegate.Equals(handler)) == true))
                    {
                        // The break right after RemoveAt stops the loop before the shifted indexes
                        // could be misread.
                        m_aEventSinkHelpers.RemoveAt(i);
                        m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        // The count was taken before removal, so a count of 1 means the list is
                        // now empty and the connection is torn down.
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;

                    }
                }
            }
            finally
            {
                if (fLockTaken)
                    System.Threading.Monitor.Exit(this);
            }
        }
        /// <summary>
        /// Follows the same pattern as add_ChangedProfildata and shares its helper list and
        /// connection point.
        /// </summary>
        public void add_ErrorProfilDisplay(__ctrlProfilPicDxf_ErrorProfilDisplayEventHandler handler)
        {
            __ctrlProfilPicDxf_SinkHelper helper;
            int cookie;
            bool fLockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref fLockTaken);
                // if this is the first subscriber, then connect to the event source
                if (m_ConnectionPoint == null)
                    Init();

                helper = new __ctrlProfilPicDxf_SinkHelper();

                cookie = 0;
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;

                helper.m_ErrorProfilDisplayDelegate = handler;
                m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (fLockTaken)
                    System.Threading.Monitor.Exit(this);
            }
        }
        public void remove_ErrorProfilDisplay(__ctrlProfilPicDxf_ErrorProfilDisplayEventHandler handler)
        {
            int i, count;
            __ctrlProfilPicDxf_SinkHelper helper;
            bool fLockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref fLockTaken);
                if (m_aEventSinkHelpers == null)
                    return;

                count = m_aEventSinkHelpers.Count;
                for (i = 0; i < count; i++)
                {
                    helper = (__ctrlProfilPicDxf_SinkHelper)m_aEventSinkHelpers[i];
                    if (helper.m_ErrorProfilDisplayDelegate != null && ((helper.m_ErrorProfilDisplayDelegate.Equals(handler)) == true))
                    {
                        m_aEventSinkHelpers.RemoveAt(i);
                        m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        // The last helper of either event releases the shared connection point,
                        // even if it belongs to this event.
                        if (count <= 1)
                        {
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                        }
                        break;

                    }
                }
            }
            finally
            {
                if (fLockTaken)
                    System.Threading.Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Only stores the container; the event source is not contacted until the first handler is
        /// added.
        /// </summary>
        public __ctrlProfilPicDxf_EventProvider(object pointContainer)
        {
             m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)pointContainer;
        }
        /// <summary>
        /// Calls Release, then suppresses finalization of this instance.
        /// </summary>
        public void Dispose()
        {
            Release();
            System.GC.SuppressFinalize(this);
        }
    }
}
#pragma warning restore 1591
