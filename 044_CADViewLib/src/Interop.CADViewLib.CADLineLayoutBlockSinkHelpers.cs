#pragma warning disable 1591

namespace CADViewLib
{

    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class ICADLineEvents_SinkHelper : CADViewLib.ICADLineEvents
    {
        
        /// <summary>
        /// Left null, incoming OnDraw calls do nothing; assigning a delegate is the only way to
        /// receive them.
        /// </summary>
        public CADViewLib.ICADLineEvents_OnDrawEventHandler m_OnDrawDelegate;
        
        public CADViewLib.ICADLineEvents_OnBoxPointProcEventHandler m_OnBoxPointProcDelegate;
        
        public CADViewLib.ICADLineEvents_OnIterateEventHandler m_OnIterateDelegate;
        
        /// <summary>
        /// Only the constructor touches this field, setting it to zero; nothing in this class reads
        /// it.
        /// </summary>
        public int m_dwCookie;
        
        public void OnDraw()
        {
            if ((this.m_OnDrawDelegate != null))
            {
                this.m_OnDrawDelegate();
            }
        }
        
        /// <summary>
        /// The three doubles reach the delegate unchanged and in the same order, with no checks on
        /// their range.
        /// </summary>
        public void OnBoxPointProc(double a, double b, double c)
        {
            if ((this.m_OnBoxPointProcDelegate != null))
            {
                this.m_OnBoxPointProcDelegate(a, b, c);
            }
        }
        
        /// <summary>
        /// The object argument is passed through as is, without casting or conversion.
        /// </summary>
        public void OnIterate(object a)
        {
            if ((this.m_OnIterateDelegate != null))
            {
                this.m_OnIterateDelegate(a);
            }
        }
        
        /// <summary>
        /// Being internal, only code in the same assembly can create these sinks, and every
        /// delegate starts null, so each callback is a no-op until one is assigned.
        /// </summary>
        internal ICADLineEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_OnDrawDelegate = null;
            this.m_OnBoxPointProcDelegate = null;
            this.m_OnIterateDelegate = null;
        }
    }
}

namespace CADViewLib
{

    /// <summary>
    /// Same forwarding pattern as the line sink, but for layout events; the field order differs,
    /// but the behaviour is identical.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class ILayoutEvents_SinkHelper : CADViewLib.ILayoutEvents
    {
        
        public CADViewLib.ILayoutEvents_OnIterateEventHandler m_OnIterateDelegate;
        
        public CADViewLib.ILayoutEvents_OnDrawEventHandler m_OnDrawDelegate;
        
        public CADViewLib.ILayoutEvents_OnBoxPointProcEventHandler m_OnBoxPointProcDelegate;
        
        /// <summary>
        /// As in the other sinks, this field is only zeroed in the constructor and never read here.
        /// </summary>
        public int m_dwCookie;
        
        public void OnIterate(object a)
        {
            if ((this.m_OnIterateDelegate != null))
            {
                this.m_OnIterateDelegate(a);
            }
        }
        
        public void OnDraw()
        {
            if ((this.m_OnDrawDelegate != null))
            {
                this.m_OnDrawDelegate();
            }
        }
        
        public void OnBoxPointProc(double a, double b, double c)
        {
            if ((this.m_OnBoxPointProcDelegate != null))
            {
                this.m_OnBoxPointProcDelegate(a, b, c);
            }
        }
        
        internal ILayoutEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_OnIterateDelegate = null;
            this.m_OnDrawDelegate = null;
            this.m_OnBoxPointProcDelegate = null;
        }
    }
}

namespace CADViewLib
{

    /// <summary>
    /// Block events use the same null-checked forwarding, so an unassigned delegate again drops its
    /// callback.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class IBlockEvents_SinkHelper : CADViewLib.IBlockEvents
    {
        
        public CADViewLib.IBlockEvents_OnDrawEventHandler m_OnDrawDelegate;
        
        public CADViewLib.IBlockEvents_OnBoxPointProcEventHandler m_OnBoxPointProcDelegate;
        
        public CADViewLib.IBlockEvents_OnIterateEventHandler m_OnIterateDelegate;
        
        public int m_dwCookie;
        
        public void OnDraw()
        {
            if ((this.m_OnDrawDelegate != null))
            {
                this.m_OnDrawDelegate();
            }
        }
        
        public void OnBoxPointProc(double a, double b, double c)
        {
            if ((this.m_OnBoxPointProcDelegate != null))
            {
                this.m_OnBoxPointProcDelegate(a, b, c);
            }
        }
        
        public void OnIterate(object a)
        {
            if ((this.m_OnIterateDelegate != null))
            {
                this.m_OnIterateDelegate(a);
            }
        }
        
        internal IBlockEvents_SinkHelper()
        {
            // Resetting all four fields here gives every new block sink the same empty starting
            // state as the line and layout sinks.
            this.m_dwCookie = 0;
            this.m_OnDrawDelegate = null;
            this.m_OnBoxPointProcDelegate = null;
            this.m_OnIterateDelegate = null;
        }
    }
}

#pragma warning restore 1591
