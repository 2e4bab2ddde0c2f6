/*
 * Declares a sealed, hidden IToolBoxEvents implementation with no event methods of its own,
 * holding only the public int m_dwCookie, which starts at 0.
 */
namespace CADViewLib
{
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden), System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class IToolBoxEvents_SinkHelper : IToolBoxEvents
    {
        public int m_dwCookie;
        
        internal IToolBoxEvents_SinkHelper()
        {
            m_dwCookie = 0;
        }
    }
}
