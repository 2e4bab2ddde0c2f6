/*
 * Receives IEllipseEvents calls from the component and forwards each one to the matching delegate
 * field when that field is set. Otherwise it drops the event and returns quietly.
 */
namespace CADViewLib
{
    /// <summary>
    /// Forwards IEllipseEvents calls to optional .NET delegates.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden), System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class IEllipseEvents_SinkHelper : IEllipseEvents
    {
        public IEllipseEvents_OnDrawEventHandler m_OnDrawDelegate;
        public IEllipseEvents_OnBoxPointProcEventHandler m_OnBoxPointProcDelegate;
        public IEllipseEvents_OnIterateEventHandler m_OnIterateDelegate;

        /// <summary>
        /// The constructor sets this to 0. The event provider's Release passes it to Unadvise, so
        /// it must hold the value returned when this sink was advised.
        /// </summary>
        public int m_dwCookie;
        
        public void OnDraw()
        {
            if ((null != m_OnDrawDelegate))
            {
                m_OnDrawDelegate();
                return;
            }
        }
        
        public void OnBoxPointProc(double a, double b, double c)
        {
            if ((null != m_OnBoxPointProcDelegate))
            {
                // The three doubles reach the delegate in the order the component sent them, with
                // no checks.
                m_OnBoxPointProcDelegate(a, b, c);
                return;
            }
        }
        
        public void OnIterate(object a)
        {
            if ((null != m_OnIterateDelegate))
            {
                m_OnIterateDelegate(a);
                return;
            }
        }
        
        /// <summary>
        /// Only code in this assembly can build a sink. With all three delegates null, each event
        /// is a no-op until a handler is assigned.
        /// </summary>
        internal IEllipseEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnDrawDelegate = null;
            m_OnBoxPointProcDelegate = null;
            m_OnIterateDelegate = null;
        }
    }
}
