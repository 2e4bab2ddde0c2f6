/*
 * Implements ILayerEvents by passing each callback on to a public delegate field, so callers
 * attach a handler by assigning m_OnDrawDelegate or m_OnBoxPointProcDelegate. A field left null
 * turns its callback into a silent no-op.
 */
namespace CADViewLib
{
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden), System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class ILayerEvents_SinkHelper : ILayerEvents
    {
        public ILayerEvents_OnDrawEventHandler m_OnDrawDelegate;
        public ILayerEvents_OnBoxPointProcEventHandler m_OnBoxPointProcDelegate;
        
        public int m_dwCookie;
        
        public void OnDraw()
        {
            // Because of this null check, a draw callback that arrives before any handler is
            // assigned is dropped rather than throwing.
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
                m_OnBoxPointProcDelegate(a, b, c);
                return;
            }
        }
        
        /// <summary>
        /// Internal, so only code in this assembly can create the helper; m_dwCookie starts at 0
        /// and both handlers start unset.
        /// </summary>
        internal ILayerEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnDrawDelegate = null;
            m_OnBoxPointProcDelegate = null;
        }
    }
}
