/*
 * Implements IPolylineEvents by passing OnDraw, OnBoxPointProc and OnIterate on to matching public
 * delegate fields. Any field left null makes its callback a no-op. The three doubles of
 * OnBoxPointProc and the object of OnIterate reach the handler unchanged.
 */
namespace CADViewLib
{
    /// <summary>
    /// FHidden marks the type as not to be shown by type-library browsers, and
    /// ClassInterfaceType.None means no class interface is exposed, so COM clients see only
    /// IPolylineEvents.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden), System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class IPolylineEvents_SinkHelper : IPolylineEvents
    {
        public IPolylineEvents_OnDrawEventHandler m_OnDrawDelegate;
        public IPolylineEvents_OnBoxPointProcEventHandler m_OnBoxPointProcDelegate;
        public IPolylineEvents_OnIterateEventHandler m_OnIterateDelegate;
        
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
        
        internal IPolylineEvents_SinkHelper()
        {
            // m_dwCookie starts at 0, and nothing in this class changes it afterwards.
            m_dwCookie = 0;
            m_OnDrawDelegate = null;
            m_OnBoxPointProcDelegate = null;
            m_OnIterateDelegate = null;
        }
    }
}
