using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace projProfilPicDxf
{
    /// <summary>
    /// The coclass interface of the control: the class interface and its events in one type.
    /// </summary>
    [ComImport, Guid("8ACACBAD-F303-4777-9CA1-9B5B59B2AC73"), CoClass(typeof(ctrlProfilPicDxfClass))]
    public interface ctrlProfilPicDxf : _ctrlProfilPicDxf, __ctrlProfilPicDxf_Event
    {
    }

    /// <summary>
    /// The .NET event form of __ctrlProfilPicDxf; __ctrlProfilPicDxf_EventProvider connects each
    /// event to the control's connection point.
    /// </summary>
    [ComVisible(false), ComEventInterface(typeof(__ctrlProfilPicDxf), typeof(__ctrlProfilPicDxf_EventProvider))]
    public interface __ctrlProfilPicDxf_Event
    {
        event __ctrlProfilPicDxf_ChangedProfildataEventHandler ChangedProfildata;

        event __ctrlProfilPicDxf_ErrorProfilDisplayEventHandler ErrorProfilDisplay;
    }

    public partial class ctrlProfilPicDxfClass
    {
        public virtual extern event __ctrlProfilPicDxf_ChangedProfildataEventHandler ChangedProfildata;

        public virtual extern event __ctrlProfilPicDxf_ErrorProfilDisplayEventHandler ErrorProfilDisplay;
    }

    internal sealed partial class __ctrlProfilPicDxf_EventProvider
    {
        event __ctrlProfilPicDxf_ChangedProfildataEventHandler __ctrlProfilPicDxf_Event.ChangedProfildata { add { add_ChangedProfildata(value); } remove { remove_ChangedProfildata(value); } }

        event __ctrlProfilPicDxf_ErrorProfilDisplayEventHandler __ctrlProfilPicDxf_Event.ErrorProfilDisplay { add { add_ErrorProfilDisplay(value); } remove { remove_ErrorProfilDisplay(value); } }

        ~__ctrlProfilPicDxf_EventProvider()
        {
            Release();
        }

        /// <summary>
        /// Unadvises every helper still connected and drops the connection point, as the last
        /// remove does.
        /// </summary>
        private void Release()
        {
            lock (this)
            {
                try
                {
                    if (m_ConnectionPoint != null)
                    {
                        foreach (__ctrlProfilPicDxf_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        {
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        }
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        m_ConnectionPoint = null;
                        m_aEventSinkHelpers = null;
                    }
                }
                catch (Exception)
                {
                }
            }
        }
    }
}
