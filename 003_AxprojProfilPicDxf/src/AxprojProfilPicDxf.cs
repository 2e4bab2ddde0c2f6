/*
 * Hosts an ActiveX control, found by its class id, as a Windows Forms control, and forwards
 * picture, marking and grid calls to it. AxHost calls AttachInterfaces to store the control's
 * interface in ocx, CreateSink to connect an event sink, and DetachSink to disconnect it. Every
 * forwarding method throws InvalidActiveXStateException while ocx is null. The shorter overloads
 * fill the missing arguments with fixed values, call through reflection and copy ref results back
 * from the argument array. Control events reach subscribers through the internal Raise methods as
 * two argument classes with public fields.
 */
using System.ComponentModel;
using AxHost=System.Windows.Forms.AxHost;

namespace AxprojProfilPicDxf
{
    [AxHost.ClsidAttribute("{0deadf22-493b-4d34-82ae-ad74bdf1004a}")]
    [DesignTimeVisible(true)]
    [DefaultEvent("ChangedProfildata")]
    public class AxctrlProfilPicDxf : AxHost
    {
        /// <summary>
        /// Interface of the hosted control. It is null until AttachInterfaces succeeds, and each
        /// public method checks it before forwarding.
        /// </summary>
        private projProfilPicDxf._ctrlProfilPicDxf ocx;
        /// <summary>
        /// Sink object handed to the connection point in CreateSink, typed by the
        /// __ctrlProfilPicDxf event interface.
        /// </summary>
        private AxctrlProfilPicDxfEventMulticaster eventMulticaster;
        /// <summary>
        /// Connection returned by CreateSink. DetachSink needs it to disconnect, and it stays null
        /// if CreateSink failed.
        /// </summary>
        private AxHost.ConnectionPointCookie cookie;

        /// <summary>
        /// Passes the same class id as the ClsidAttribute, which AxHost uses to create the control.
        /// </summary>
        public AxctrlProfilPicDxf() : 
                base("0deadf22-493b-4d34-82ae-ad74bdf1004a")
        {
        }

        public event __ctrlProfilPicDxf_ChangedProfildataEventHandler ChangedProfildata;

        public event __ctrlProfilPicDxf_ErrorProfilDisplayEventHandler ErrorProfilDisplay;

        /// <summary>
        /// Exposed as a method, not a property, and read directly from the control on each call.
        /// </summary>
        public virtual bool get_Mirror()
        {
            if ((ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("get_Mirror", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.get_Mirror();
        }

        /// <summary>
        /// Fills the other five arguments with fixed values and calls the full method by name
        /// through reflection. For example "P1" is sent as ("P1", 0, "", 0.0, 16711680, true). The
        /// name goes in by value, so nothing is copied back from the array.
        /// </summary>
        public virtual object LoadProfilBearbeitungsPicture(string profilname)
        {
            if ((ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("LoadProfilBearbeitungsPicture", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            object[] paramArray = new object[] {
                    profilname,
                    0,
                    "",
                    0.0,
                    16711680,
                    true};
            System.Type type = typeof(projProfilPicDxf._ctrlProfilPicDxf);
            System.Reflection.MethodInfo methInfo = type.GetMethod("LoadProfilBearbeitungsPicture");
            return methInfo.Invoke(ocx, paramArray);
        }

        /// <summary>
        /// Passes all six arguments straight to the control and returns its result without changes.
        /// </summary>
        public virtual object LoadProfilBearbeitungsPicture(string profilname, int bNr, string paramName, double paramVal, int toolColor, bool withGrid)
        {
            if ((ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("LoadProfilBearbeitungsPicture", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.LoadProfilBearbeitungsPicture(profilname, bNr, paramName, paramVal, toolColor, withGrid);
        }

        /// <summary>
        /// The control may change paramName, and the new value reaches the caller through the ref
        /// argument.
        /// </summary>
        public virtual short ShowProfilWerkzeugParameter(ref string paramName)
        {
            if ((ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ShowProfilWerkzeugParameter", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.ShowProfilWerkzeugParameter(ref paramName);
        }

        /// <summary>
        /// Sends withGrid as true. Reflection writes ref results back into paramArray, so the
        /// possibly changed name is read from slot 0. The result is unboxed to short, which needs
        /// the control to return a boxed short.
        /// </summary>
        public virtual short LoadDXFProfilPicture(ref string profilname)
        {
            if ((ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("LoadDXFProfilPicture", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            object[] paramArray = new object[] {
                    profilname,
                    true};
            System.Type type = typeof(projProfilPicDxf._ctrlProfilPicDxf);
            System.Reflection.MethodInfo methInfo = type.GetMethod("LoadDXFProfilPicture");
            object returnItem = ((object)(methInfo.Invoke(ocx, paramArray)));
            profilname = ((string)(paramArray[0]));
            return ((short)(returnItem));
        }

        public virtual short LoadDXFProfilPicture(ref string profilname, ref bool withGrid)
        {
            if ((ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("LoadDXFProfilPicture", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.LoadDXFProfilPicture(ref profilname, ref withGrid);
        }

        /// <summary>
        /// The four caller values go in slots 0 to 3, with rot 0.0, colour 0 and empty text after
        /// them. Only slots 0 to 3 are copied back, so anything the control writes to the defaulted
        /// slots is dropped.
        /// </summary>
        public virtual short AddDXFToolPicture(ref string tool, ref double yPrePos, ref double zPrePos, ref double depth)
        {
            if ((ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("AddDXFToolPicture", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            object[] paramArray = new object[] {
                    tool,
                    yPrePos,
                    zPrePos,
                    depth,
                    0.0,
                    0,
                    ""};
            System.Type type = typeof(projProfilPicDxf._ctrlProfilPicDxf);
            System.Reflection.MethodInfo methInfo = type.GetMethod("AddDXFToolPicture");
            object returnItem = ((object)(methInfo.Invoke(ocx, paramArray)));
            tool = ((string)(paramArray[0]));
            yPrePos = ((double)(paramArray[1]));
            zPrePos = ((double)(paramArray[2]));
            depth = ((double)(paramArray[3]));
            return ((short)(returnItem));
        }

        /// <summary>
        /// Forwards all seven ref arguments, so every change the control makes reaches the caller.
        /// </summary>
        public virtual short AddDXFToolPicture(ref string tool, ref double yPrePos, ref double zPrePos, ref double depth, ref double rot, ref int colour, ref string toolText)
        {
            if ((ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("AddDXFToolPicture", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.AddDXFToolPicture(ref tool, ref yPrePos, ref zPrePos, ref depth, ref rot, ref colour, ref toolText);
        }

        public virtual object RemoveToolFromPicture(ref string tool)
        {
            if ((ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("RemoveToolFromPicture", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.RemoveToolFromPicture(ref tool);
        }

        /// <summary>
        /// Every argument after marking is defaulted. The kind slot is boxed as short to match its
        /// ref short parameter, because reflection does not narrow a boxed int. Only marking, in
        /// slot 0, is copied back.
        /// </summary>
        public virtual short AddMarkingToPicture(ref string marking)
        {
            if ((ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("AddMarkingToPicture", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            object[] paramArray = new object[] {
                    marking,
                    0.0,
                    0.0,
                    0.0,
                    0.0,
                    ((short)(0)),
                    "",
                    0,
                    ""};
            System.Type type = typeof(projProfilPicDxf._ctrlProfilPicDxf);
            System.Reflection.MethodInfo methInfo = type.GetMethod("AddMarkingToPicture");
            object returnItem = ((object)(methInfo.Invoke(ocx, paramArray)));
            marking = ((string)(paramArray[0]));
            return ((short)(returnItem));
        }

        /// <summary>
        /// Full form. Kind, colour and the two text arguments go to the control unchanged, and all
        /// nine are passed by ref.
        /// </summary>
        public virtual short AddMarkingToPicture(ref string marking, ref double yPos, ref double zPos, ref double depth, ref double rot, ref short kind, ref string moveToolPic, ref int colour, ref string markingText)
        {
            if ((ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("AddMarkingToPicture", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.AddMarkingToPicture(ref marking, ref yPos, ref zPos, ref depth, ref rot, ref kind, ref moveToolPic, ref colour, ref markingText);
        }

        /// <summary>
        /// The result comes back as object, exactly as the control returns it.
        /// </summary>
        public virtual object RemoveMarkingFromPicture(ref string marking)
        {
            if ((ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("RemoveMarkingFromPicture", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return ocx.RemoveMarkingFromPicture(ref marking);
        }

        public virtual void ToggleGrid()
        {
            if ((ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ToggleGrid", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.ToggleGrid();
        }

        /// <summary>
        /// Declared virtual without override, so it hides Control.Refresh. Calls through a Control
        /// reference still repaint the host and do not reach this method.
        /// </summary>
        public virtual void Refresh()
        {
            if ((ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Refresh", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.Refresh();
        }

        public virtual void Clear()
        {
            if ((ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Clear", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.Clear();
        }

        /// <summary>
        /// Passes button, shift and coordinates by ref to the control, so the control may change
        /// them.
        /// </summary>
        public virtual void MouseDown_Call(ref short button, ref short shift, ref float x, ref float y)
        {
            if ((ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("MouseDown_Call", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.MouseDown_Call(ref button, ref shift, ref x, ref y);
        }

        /// <summary>
        /// Reads ocx, so it relies on AttachInterfaces having set it. Any exception is swallowed,
        /// which leaves cookie unset and no events delivered.
        /// </summary>
        protected override void CreateSink()
        {
            try
            {
                eventMulticaster = new AxctrlProfilPicDxfEventMulticaster(this);
                cookie = new AxHost.ConnectionPointCookie(ocx, eventMulticaster, typeof(projProfilPicDxf.__ctrlProfilPicDxf));
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// If CreateSink failed, cookie is null and the call throws, and the catch absorbs it.
        /// </summary>
        protected override void DetachSink()
        {
            try
            {
                cookie.Disconnect();
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// On a failed cast or lookup, ocx stays null and every forwarding method then throws
        /// InvalidActiveXStateException.
        /// </summary>
        protected override void AttachInterfaces()
        {
            try
            {
                ocx = ((projProfilPicDxf._ctrlProfilPicDxf)(GetOcx()));
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Internal, so only code in this assembly can raise the public event. The null check skips
        /// the call when nobody has subscribed.
        /// </summary>
        internal void RaiseOnChangedProfildata(object sender, __ctrlProfilPicDxf_ChangedProfildataEvent e)
        {
            if ((ChangedProfildata != null))
            {
                ChangedProfildata(sender, e);
            }
        }

        /// <summary>
        /// Same pattern as RaiseOnChangedProfildata, for the error event.
        /// </summary>
        internal void RaiseOnErrorProfilDisplay(object sender, __ctrlProfilPicDxf_ErrorProfilDisplayEvent e)
        {
            if ((ErrorProfilDisplay != null))
            {
                ErrorProfilDisplay(sender, e);
            }
        }
    }

    public delegate void __ctrlProfilPicDxf_ChangedProfildataEventHandler(object sender, __ctrlProfilPicDxf_ChangedProfildataEvent e);

    public delegate void __ctrlProfilPicDxf_ErrorProfilDisplayEventHandler(object sender, __ctrlProfilPicDxf_ErrorProfilDisplayEvent e);

    /// <summary>
    /// Carries the profile name and number given when the event is raised. The fields are public
    /// and mutable, so a handler can change what later handlers see.
    /// </summary>
    public class __ctrlProfilPicDxf_ChangedProfildataEvent
    {
        public string profilname;

        public int bNr;

        public __ctrlProfilPicDxf_ChangedProfildataEvent(string profilname, int bNr)
        {
            this.profilname = profilname;
            this.bNr = bNr;
        }
    }

    /// <summary>
    /// Holds the error text and number exactly as passed to the constructor, with no checks on
    /// them.
    /// </summary>
    public class __ctrlProfilPicDxf_ErrorProfilDisplayEvent
    {
        public string errString;

        public int errNum;

        public __ctrlProfilPicDxf_ErrorProfilDisplayEvent(string errString, int errNum)
        {
            this.errString = errString;
            this.errNum = errNum;
        }
    }
}
