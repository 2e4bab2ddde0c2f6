/*
 * Implements ITextEvents by relaying OnDraw and OnBoxPointProc to public delegate fields that
 * callers assign. Each callback checks its field for null first, so with no handler attached the
 * event is simply ignored.
 */
namespace CADViewLib
{
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden), System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class ITextEvents_SinkHelper : ITextEvents
    {
        public ITextEvents_OnDrawEventHandler m_OnDrawDelegate;
        public ITextEvents_OnBoxPointProcEventHandler m_OnBoxPointProcDelegate;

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
        /// The arguments reach the handler in the same order a, b, c, with no conversion or
        /// validation on the way.
        /// </summary>
        public void OnBoxPointProc(double a, double b, double c)
        {
            if ((null != m_OnBoxPointProcDelegate))
            {
                m_OnBoxPointProcDelegate(a, b, c);
                return;
            }
        }
        
        internal ITextEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnDrawDelegate = null;
            m_OnBoxPointProcDelegate = null;
        }
    }
}
