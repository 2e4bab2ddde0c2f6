/*
 * Connects COM event callbacks to .NET delegates for five event interfaces: group, insert, circle,
 * entity and DXF image. Each sealed helper implements one event interface, so the event source
 * calls its methods directly. Each method checks the matching public delegate field and, when one
 * is set, passes the same arguments to it; otherwise it returns without effect. The classes share
 * no state, and each holds only its delegates and an integer cookie.
 */
namespace CADViewLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Hidden from type-library browsers and given no class interface, so COM clients see this
    /// object only through the event interface it implements.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class IGroupEvents_SinkHelper : IGroupEvents
    {
        /// <summary>
        /// Stays null until code outside assigns it, because the field is public; while null, the
        /// matching callback does nothing instead of throwing.
        /// </summary>
        public IGroupEvents_OnDrawEventHandler m_OnDrawDelegate;
        public IGroupEvents_OnBoxPointProcEventHandler m_OnBoxPointProcDelegate;
        public IGroupEvents_OnIterateEventHandler m_OnIterateDelegate;
        /// <summary>
        /// Starts at zero, and no method of this class reads or changes it.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Internal, so only code in this assembly can create a helper; every delegate starts unset
        /// and the cookie starts at zero.
        /// </summary>
        internal IGroupEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_OnDrawDelegate = null;
            this.m_OnBoxPointProcDelegate = null;
            this.m_OnIterateDelegate = null;
        }

        public void OnDraw()
        {
            if (this.m_OnDrawDelegate != null)
            {
                this.m_OnDrawDelegate();
            }
        }

        /// <summary>
        /// The three doubles go to the delegate unchanged and in order, so a call with 1.0, 2.0,
        /// 3.0 reaches the handler as 1.0, 2.0, 3.0.
        /// </summary>
        public void OnBoxPointProc(double a, double b, double c)
        {
            if (this.m_OnBoxPointProcDelegate != null)
            {
                this.m_OnBoxPointProcDelegate(a, b, c);
            }
        }

        /// <summary>
        /// The argument is passed on as a plain object reference, with no type check or conversion
        /// here.
        /// </summary>
        public void OnIterate(object a)
        {
            if (this.m_OnIterateDelegate != null)
            {
                this.m_OnIterateDelegate(a);
            }
        }
    }

    /// <summary>
    /// Works like the group helper but has only the draw and box-point callbacks, because this
    /// interface has no iterate callback.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class IInsertEvents_SinkHelper : IInsertEvents
    {
        public IInsertEvents_OnDrawEventHandler m_OnDrawDelegate;
        public IInsertEvents_OnBoxPointProcEventHandler m_OnBoxPointProcDelegate;
        public int m_dwCookie;

        internal IInsertEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_OnDrawDelegate = null;
            this.m_OnBoxPointProcDelegate = null;
        }

        public void OnDraw()
        {
            if (this.m_OnDrawDelegate != null)
            {
                this.m_OnDrawDelegate();
            }
        }

        public void OnBoxPointProc(double a, double b, double c)
        {
            if (this.m_OnBoxPointProcDelegate != null)
            {
                this.m_OnBoxPointProcDelegate(a, b, c);
            }
        }
    }
    
    /// <summary>
    /// Has the same shape as the group helper: three callbacks, each guarded by its own null check.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class ICircleEvents_SinkHelper : ICircleEvents
    {
        public ICircleEvents_OnDrawEventHandler m_OnDrawDelegate;
        public ICircleEvents_OnBoxPointProcEventHandler m_OnBoxPointProcDelegate;
        public ICircleEvents_OnIterateEventHandler m_OnIterateDelegate;
        public int m_dwCookie;

        internal ICircleEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_OnDrawDelegate = null;
            this.m_OnBoxPointProcDelegate = null;
            this.m_OnIterateDelegate = null;
        }

        public void OnDraw()
        {
            if (this.m_OnDrawDelegate != null)
            {
                this.m_OnDrawDelegate();
            }
        }

        public void OnBoxPointProc(double a, double b, double c)
        {
            if (this.m_OnBoxPointProcDelegate != null)
            {
                this.m_OnBoxPointProcDelegate(a, b, c);
            }
        }

        public void OnIterate(object a)
        {
            if (this.m_OnIterateDelegate != null)
            {
                this.m_OnIterateDelegate(a);
            }
        }
    }
    
    /// <summary>
    /// Has the same two callbacks as the insert helper.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class IEntityEvents_SinkHelper : IEntityEvents
    {
        public IEntityEvents_OnDrawEventHandler m_OnDrawDelegate;
        public IEntityEvents_OnBoxPointProcEventHandler m_OnBoxPointProcDelegate;
        public int m_dwCookie;

        internal IEntityEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_OnDrawDelegate = null;
            this.m_OnBoxPointProcDelegate = null;
        }

        public void OnDraw()
        {
            if (this.m_OnDrawDelegate != null)
            {
                this.m_OnDrawDelegate();
            }
        }

        public void OnBoxPointProc(double a, double b, double c)
        {
            if (this.m_OnBoxPointProcDelegate != null)
            {
                this.m_OnBoxPointProcDelegate(a, b, c);
            }
        }
    }
    
    /// <summary>
    /// Handles five callbacks: four take no arguments, and only Progress carries data.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class IDXFImageEvents_SinkHelper : IDXFImageEvents
    {
        public IDXFImageEvents_OnLayoutChangeEventHandler m_OnLayoutChangeDelegate;
        public IDXFImageEvents_OnConnectEventHandler m_OnConnectDelegate;
        public IDXFImageEvents_OnDisconnectEventHandler m_OnDisconnectDelegate;
        public IDXFImageEvents_ChangedEventHandler m_ChangedDelegate;
        public IDXFImageEvents_ProgressEventHandler m_ProgressDelegate;
        /// <summary>
        /// Set to zero and not touched by these methods, as in the other helpers.
        /// </summary>
        public int m_dwCookie;

        internal IDXFImageEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_OnLayoutChangeDelegate = null;
            this.m_OnConnectDelegate = null;
            this.m_OnDisconnectDelegate = null;
            this.m_ChangedDelegate = null;
            this.m_ProgressDelegate = null;
        }

        public void OnLayoutChange()
        {
            if (this.m_OnLayoutChangeDelegate != null)
            {
                this.m_OnLayoutChangeDelegate();
            }
        }

        public void OnConnect()
        {
            if (this.m_OnConnectDelegate != null)
            {
                this.m_OnConnectDelegate();
            }
        }

        /// <summary>
        /// Nothing happens here on disconnect beyond the optional delegate call.
        /// </summary>
        public void OnDisconnect()
        {
            if (this.m_OnDisconnectDelegate != null)
            {
                this.m_OnDisconnectDelegate();
            }
        }

        public void Changed()
        {
            if (this.m_ChangedDelegate != null)
            {
                this.m_ChangedDelegate();
            }
        }

        /// <summary>
        /// All five values (stage, byte, flag, rectangle and string) pass straight through without
        /// checks, so a null string reaches the handler as null.
        /// </summary>
        public void Progress(TxProgressStage a, byte b, bool c, TxRectLong d, string e)
        {
            if (this.m_ProgressDelegate != null)
            {
                this.m_ProgressDelegate(a, b, c, d, e);
            }
        }
    }
}
