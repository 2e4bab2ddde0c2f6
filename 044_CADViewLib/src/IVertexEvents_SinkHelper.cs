/*
 * Receives IVertexEvents calls and passes each one to its delegate field if that field is set.
 * With a null delegate, the call returns having done nothing.
 */
namespace CADViewLib
{
    /// <summary>
    /// Forwards IVertexEvents calls to optional .NET delegates.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden), System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class IVertexEvents_SinkHelper : IVertexEvents
    {
        public IVertexEvents_OnDrawEventHandler m_OnDrawDelegate;
        public IVertexEvents_OnBoxPointProcEventHandler m_OnBoxPointProcDelegate;

        /// <summary>
        /// Holds the connection cookie, which stays 0 until assigned. The event provider's Release
        /// reads it to unadvise this sink.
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
        
        /// <summary>
        /// This sink handles only draw and box point events. Unlike the ellipse sink, it has no
        /// OnIterate handler.
        /// </summary>
        public void OnBoxPointProc(double a, double b, double c)
        {
            if ((null != m_OnBoxPointProcDelegate))
            {
                m_OnBoxPointProcDelegate(a, b, c);
                return;
            }
        }
        
        internal IVertexEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnDrawDelegate = null;
            m_OnBoxPointProcDelegate = null;
        }
    }
}
