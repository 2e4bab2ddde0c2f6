/*
 * Declares a sealed, hidden IConverterEvents implementation that adds no event methods of its own
 * and carries only the public int m_dwCookie, set to 0.
 */
namespace CADViewLib
{
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden), System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class IConverterEvents_SinkHelper : IConverterEvents
    {
        public int m_dwCookie;
        
        internal IConverterEvents_SinkHelper()
        {
            m_dwCookie = 0;
        }
    }
}
