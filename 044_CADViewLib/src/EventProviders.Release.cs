/*
 * Tears down the COM event connections held by each event provider type here. Each provider's
 * finalizer calls its own Release. Under a lock on the provider, Release unadvises every sink
 * helper in m_aEventSinkHelpers by its cookie, releases the runtime callable wrapper of
 * m_ConnectionPoint, and clears both fields. A null connection point marks the provider as already
 * torn down, so later calls do nothing. Every copy has the same body and differs only in the sink
 * helper type the loop names.
 */
namespace CADViewLib
{
    // The finalizers of the event providers: each unadvises the sinks still connected and drops the
    // connection point, as the last remove does. Dispose runs the same Release.
    internal sealed partial class IDXFImageEvents_EventProvider
    {
        /// <summary>
        /// Runs on the finalizer thread at a time the garbage collector chooses, so sinks still
        /// advised when the provider becomes unreachable stay connected until then.
        /// </summary>
        ~IDXFImageEvents_EventProvider()
        {
            Release();
        }

        private void Release()
        {
            lock (this)
            {
                try
                {
                    // A null connection point means Release already ran to the end, so a second
                    // call returns without touching anything, whichever of the finalizer or
                    // another caller came first.
                    if (m_ConnectionPoint != null)
                    {
                        foreach (IDXFImageEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }
    }

    internal sealed partial class ICADLineEvents_EventProvider
    {
        ~ICADLineEvents_EventProvider()
        {
            Release();
        }

        private void Release()
        {
            // Holds the provider's own monitor for the whole teardown, so two calls to Release on
            // one instance run one after the other and the second finds the connection point
            // already null.
            lock (this)
            {
                try
                {
                    if (m_ConnectionPoint != null)
                    {
                        foreach (ICADLineEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            // The cookie is the value the connection point returned when this sink
                            // was advised, and Unadvise uses it to pick which connection to break.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }
    }

    internal sealed partial class ILayoutEvents_EventProvider
    {
        ~ILayoutEvents_EventProvider()
        {
            Release();
        }

        private void Release()
        {
            lock (this)
            {
                try
                {
                    if (m_ConnectionPoint != null)
                    {
                        // With an empty list the loop body never runs, and the connection point is
                        // still released and both fields cleared.
                        foreach (ILayoutEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                        // This comes after the loop because each Unadvise is a call through this
                        // wrapper; once the wrapper's count drops to zero, further calls on it
                        // throw.
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }
    }

    internal sealed partial class IBlockEvents_EventProvider
    {
        ~IBlockEvents_EventProvider()
        {
            Release();
        }

        private void Release()
        {
            lock (this)
            {
                // Any exception inside is caught and discarded, so Release never lets an error
                // escape, which in a finalizer would otherwise end the process.
                try
                {
                    if (m_ConnectionPoint != null)
                    {
                        foreach (IBlockEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        // Clearing the list drops this provider's references to the sink helpers
                        // and their delegates, so they are no longer kept alive through it.
                        m_aEventSinkHelpers = null;
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }
    }

    internal sealed partial class IToolBoxEvents_EventProvider
    {
        ~IToolBoxEvents_EventProvider()
        {
            Release();
        }

        private void Release()
        {
            lock (this)
            {
                // Example: with three sinks, if the second Unadvise throws, the third is never
                // unadvised, ReleaseComObject is skipped and both fields keep their values, so a
                // later Release starts again from the first sink.
                try
                {
                    if (m_ConnectionPoint != null)
                    {
                        foreach (IToolBoxEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }
    }

    internal sealed partial class IConverterEvents_EventProvider
    {
        ~IConverterEvents_EventProvider()
        {
            Release();
        }

        private void Release()
        {
            lock (this)
            {
                try
                {
                    if (m_ConnectionPoint != null)
                    {
                        // If the list is null while the connection point is not, this foreach
                        // throws a NullReferenceException that the catch swallows, and nothing is
                        // released or cleared.
                        foreach (IConverterEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                        // ReleaseComObject lowers the wrapper's reference count by one and returns
                        // the new count, which is ignored here; the underlying COM object is
                        // released only when that count reaches zero.
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }
    }

    internal sealed partial class ITextEvents_EventProvider
    {
        ~ITextEvents_EventProvider()
        {
            Release();
        }

        /// <summary>
        /// This copy differs from the other providers' Release only in the sink helper type named
        /// in the loop, so a change to teardown has to be made in every copy.
        /// </summary>
        private void Release()
        {
            lock (this)
            {
                try
                {
                    if (m_ConnectionPoint != null)
                    {
                        foreach (ITextEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                        // Setting the field to null after the release is what makes the check
                        // above fail on any later call.
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }
    }

    internal sealed partial class IPolylineEvents_EventProvider
    {
        ~IPolylineEvents_EventProvider()
        {
            Release();
        }

        private void Release()
        {
            lock (this)
            {
                try
                {
                    // Only the connection point is tested here, so the loop below runs whenever it
                    // is non-null, whatever the state of the sink list.
                    if (m_ConnectionPoint != null)
                    {
                        foreach (IPolylineEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            // Sinks are unadvised in the order the list returns them, one Unadvise
                            // call per helper.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }
    }

    internal sealed partial class ILayerEvents_EventProvider
    {
        ~ILayerEvents_EventProvider()
        {
            Release();
        }

        private void Release()
        {
            // The lock is taken outside the try, so the lock statement releases the monitor even
            // when the catch swallows an exception.
            lock (this)
            {
                try
                {
                    if (m_ConnectionPoint != null)
                    {
                        foreach (ILayerEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                        // After this call the connection point must not be used again through this
                        // provider, so the field is set to null next.
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }
    }

    internal sealed partial class IVertexEvents_EventProvider
    {
        ~IVertexEvents_EventProvider()
        {
            // A finalizer takes no arguments, so everything Release needs comes from the two
            // instance fields.
            Release();
        }

        private void Release()
        {
            lock (this)
            {
                try
                {
                    if (m_ConnectionPoint != null)
                    {
                        foreach (IVertexEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            // Reads each helper's m_dwCookie as it stands at teardown and hands it
                            // to Unadvise unchanged.
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }
    }

    internal sealed partial class IEllipseEvents_EventProvider
    {
        ~IEllipseEvents_EventProvider()
        {
            Release();
        }

        /// <summary>
        /// Release returns nothing and reports nothing, so a caller can tell a finished teardown
        /// from one the catch cut short only by whether the connection point is still non-null.
        /// </summary>
        private void Release()
        {
            lock (this)
            {
                try
                {
                    if (m_ConnectionPoint != null)
                    {
                        foreach (IEllipseEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }
    }

    internal sealed partial class IArcEvents_EventProvider
    {
        ~IArcEvents_EventProvider()
        {
            Release();
        }

        private void Release()
        {
            // Locking on the instance also shuts out any other code that locks on this same
            // provider object while the sinks are being unadvised.
            lock (this)
            {
                try
                {
                    if (m_ConnectionPoint != null)
                    {
                        foreach (IArcEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }
    }

    internal sealed partial class IGroupEvents_EventProvider
    {
        ~IGroupEvents_EventProvider()
        {
            Release();
        }

        private void Release()
        {
            lock (this)
            {
                try
                {
                    // After a complete run both fields are null, so this test is what keeps a
                    // repeat call from dereferencing the null list in the loop.
                    if (m_ConnectionPoint != null)
                    {
                        foreach (IGroupEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }
    }

    internal sealed partial class IInsertEvents_EventProvider
    {
        ~IInsertEvents_EventProvider()
        {
            Release();
        }

        private void Release()
        {
            lock (this)
            {
                try
                {
                    if (m_ConnectionPoint != null)
                    {
                        foreach (IInsertEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                        // Because the release happens only after every Unadvise has succeeded, the
                        // wrapper is never freed while a connection made through it is still in
                        // place.
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }
    }

    internal sealed partial class ICircleEvents_EventProvider
    {
        ~ICircleEvents_EventProvider()
        {
            Release();
        }

        private void Release()
        {
            // The monitor is reentrant, so a thread that already holds the lock on this provider
            // can call Release without deadlocking.
            lock (this)
            {
                try
                {
                    if (m_ConnectionPoint != null)
                    {
                        foreach (ICircleEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }
    }

    internal sealed partial class IEntityEvents_EventProvider
    {
        /// <summary>
        /// The finalizer does no work of its own beyond calling Release, so any change to teardown
        /// belongs in Release.
        /// </summary>
        ~IEntityEvents_EventProvider()
        {
            Release();
        }

        private void Release()
        {
            lock (this)
            {
                try
                {
                    if (m_ConnectionPoint != null)
                    {
                        foreach (IEntityEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }
    }

}
