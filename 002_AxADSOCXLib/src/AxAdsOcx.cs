/*
 * Hosts a COM ActiveX control inside a Windows Forms AxHost so .NET code can read and set its
 * properties, call its methods and subscribe to its events. The constructor only hands the base
 * class the control's class id. The AxHost lifecycle then calls AttachInterfaces, which casts the
 * live object to _DAdsOcx and stores it in ocx, and CreateSink, which registers an
 * AxAdsOcxEventMulticaster built around this control as the event sink; DetachSink later
 * disconnects it through the saved cookie. Every property and public method first checks ocx and
 * throws InvalidActiveXStateException while it is null, then forwards to the interface member of
 * the same name, with ref arguments carrying results back. Event subscriptions are kept in private
 * delegate fields, and the internal RaiseOn methods, reachable from other types in the assembly
 * such as the multicaster that is given this control, invoke them.
 */
namespace AxADSOCXLib {
    
    
    /// <summary>
    ///Represents the ActiveX based Ads Control.
    ///</summary>
    [System.ComponentModel.DesignTimeVisibleAttribute(true)]
    [System.ComponentModel.DefaultEvent("AdsWriteConf")]
    [System.Windows.Forms.AxHost.ClsidAttribute("{40dd8ea3-284b-11d0-a7b0-0020aff929f4}")]
    public class AxAdsOcx : System.Windows.Forms.AxHost {
        
        /// <summary>
        /// The typed COM interface that every property and public method forwards to. It stays null
        /// from construction until AttachInterfaces succeeds, and stays null for good if that cast
        /// fails, so its null check is what turns early or failed use into
        /// InvalidActiveXStateException rather than a NullReferenceException.
        /// </summary>
        private ADSOCXLib._DAdsOcx ocx;
        
        /// <summary>
        /// The sink object registered with the control's connection point in CreateSink. It is
        /// created with a reference back to this control, which is how incoming COM events can
        /// reach the internal RaiseOn methods below.
        /// </summary>
        private AxAdsOcxEventMulticaster eventMulticaster;
        
        /// <summary>
        /// The registration handle returned when the sink is connected; DetachSink calls Disconnect
        /// on it. It remains null if CreateSink fails before the assignment, and DetachSink's catch
        /// then absorbs the resulting exception.
        /// </summary>
        private System.Windows.Forms.AxHost.ConnectionPointCookie cookie;
        
        /// <summary>
        /// Passes the class id string, the same value given in ClsidAttribute on the class, to
        /// AxHost, which uses it to create the COM object later. No COM object exists when this
        /// constructor returns, so ocx is still null and any member access at this point throws.
        /// </summary>
        public AxAdsOcx() : 
                base("40dd8ea3-284b-11d0-a7b0-0020aff929f4") {
            // Registers AboutBox as the host's about-box callback. Because AboutBox checks ocx
            // like every other member, asking for the about box before the control is attached
            // throws InvalidActiveXStateException.
            SetAboutBoxDelegate(new System.Windows.Forms.AxHost.AboutBoxDelegate(AboutBox));
        }
        
        /// <summary>
        /// Exposes AdsClientVersion as a short under dispatch id 1. Hidden serialization keeps the
        /// designer from writing this value into form setup code, so it is only read or set at run
        /// time against the live control.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        public virtual short AdsClientVersion {
            // Each read goes straight to the control; nothing is cached in this wrapper, so two
            // reads can return different values if the control changes it in between.
            get {
                // ocx is null before AttachInterfaces has run or if its cast failed. The exception
                // carries the property name and marks the access as a get, which tells the caller
                // which member was used too early.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsClientVersion", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsClientVersion;
            }
            // The value is handed over unchanged; no range check happens here, so any short,
            // negative values included, reaches the control.
            set {
                // Same guard as the getter but flagged PropertySet, so a write before attachment
                // throws instead of being dropped silently.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsClientVersion", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsClientVersion = value;
            }
        }
        
        /// <summary>
        /// Short property under dispatch id 2, forwarded in both directions to the control with the
        /// same null guard as AdsClientVersion.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        public virtual short AdsClientRevision {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsClientRevision", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsClientRevision;
            }
            set {
                // A write before the control is attached throws here; the value is not stored
                // anywhere for later.
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsClientRevision", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsClientRevision = value;
            }
        }
        
        /// <summary>
        /// Short property under dispatch id 3; reads and writes pass through to the control with no
        /// conversion.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        public virtual short AdsClientBuild {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsClientBuild", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsClientBuild;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsClientBuild", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsClientBuild = value;
            }
        }
        
        /// <summary>
        /// String property under dispatch id 4. The string passes through as is, so a null
        /// assignment is forwarded to the control without any check in this wrapper.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        public virtual string AdsClientType {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsClientType", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsClientType;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsClientType", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsClientType = value;
            }
        }
        
        /// <summary>
        /// Short property under dispatch id 5, forwarded to the control on every get and set.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        public virtual short AdsClientDeviceState {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsClientDeviceState", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsClientDeviceState;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsClientDeviceState", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsClientDeviceState = value;
            }
        }
        
        /// <summary>
        /// String property under dispatch id 6; a get returns whatever string the control supplies,
        /// and a set forwards the caller's string, null included.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        public virtual string AdsClientAdsState {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsClientAdsState", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsClientAdsState;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsClientAdsState", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsClientAdsState = value;
            }
        }
        
        /// <summary>
        /// Short property under dispatch id 7; the wrapper adds only the null guard around each
        /// access.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        public virtual short AdsClientDeviceControl {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsClientDeviceControl", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsClientDeviceControl;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsClientDeviceControl", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsClientDeviceControl = value;
            }
        }
        
        /// <summary>
        /// String property under dispatch id 8, hidden from designer serialization like the rest,
        /// so its value is not saved with the form.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        public virtual string AdsClientAdsControl {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsClientAdsControl", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsClientAdsControl;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsClientAdsControl", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsClientAdsControl = value;
            }
        }
        
        /// <summary>
        /// Boolean property under dispatch id 9; COM interop converts the bool to and from the
        /// control's own boolean representation on each access.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        public virtual bool AdsServerWatchDogEnable {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerWatchDogEnable", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsServerWatchDogEnable;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerWatchDogEnable", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsServerWatchDogEnable = value;
            }
        }
        
        /// <summary>
        /// Int property under dispatch id 10. The int is forwarded unchecked, so zero or negative
        /// values reach the control as given.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        public virtual int AdsServerRefreshTimerInterval {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerRefreshTimerInterval", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsServerRefreshTimerInterval;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerRefreshTimerInterval", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsServerRefreshTimerInterval = value;
            }
        }
        
        /// <summary>
        /// String property under dispatch id 11; reads and writes go straight to the control each
        /// time.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        public virtual string AdsServerAdsControl {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerAdsControl", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsServerAdsControl;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerAdsControl", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsServerAdsControl = value;
            }
        }
        
        /// <summary>
        /// String property under dispatch id 12, guarded and forwarded like the other string
        /// members.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        public virtual string AdsServerAdsState {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerAdsState", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsServerAdsState;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerAdsState", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsServerAdsState = value;
            }
        }
        
        /// <summary>
        /// Short property under dispatch id 13. Its dispatch id is lower than AdsServerVersion's,
        /// so the id order here differs from the client properties above; the ids are what COM
        /// dispatch uses, not the declaration order.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(13)]
        public virtual short AdsServerRevision {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerRevision", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsServerRevision;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerRevision", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsServerRevision = value;
            }
        }
        
        /// <summary>
        /// Short property under dispatch id 14, forwarded in both directions.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        public virtual short AdsServerVersion {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerVersion", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsServerVersion;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerVersion", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsServerVersion = value;
            }
        }
        
        /// <summary>
        /// String property under dispatch id 15; no trimming or validation happens in this wrapper.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(15)]
        public virtual string AdsServerType {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerType", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsServerType;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerType", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsServerType = value;
            }
        }
        
        /// <summary>
        /// Short property under dispatch id 16, forwarded to the control with the usual null guard.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(16)]
        public virtual short AdsServerDeviceControl {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerDeviceControl", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsServerDeviceControl;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerDeviceControl", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsServerDeviceControl = value;
            }
        }
        
        /// <summary>
        /// Short property under dispatch id 17; any short value written here reaches the control
        /// unchanged.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        public virtual short AdsServerDeviceState {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerDeviceState", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsServerDeviceState;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerDeviceState", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsServerDeviceState = value;
            }
        }
        
        /// <summary>
        /// Int property under dispatch id 18. This wrapper applies no unit conversion or bounds, so
        /// the number set is the number the control receives.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        public virtual int AdsAmsCommTimeout {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAmsCommTimeout", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsAmsCommTimeout;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAmsCommTimeout", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsAmsCommTimeout = value;
            }
        }
        
        /// <summary>
        /// String property under dispatch id 19, read and written through the control on every
        /// access.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(19)]
        public virtual string AdsServerLastMessage {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerLastMessage", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsServerLastMessage;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerLastMessage", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsServerLastMessage = value;
            }
        }
        
        /// <summary>
        /// Int property under dispatch id 20; each read fetches the current value from the control.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(20)]
        public virtual int AdsServerLastMessageNo {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerLastMessageNo", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsServerLastMessageNo;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerLastMessageNo", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsServerLastMessageNo = value;
            }
        }
        
        /// <summary>
        /// Int property under dispatch id 21, forwarded both ways with no caching.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(21)]
        public virtual int AdsServerLastMessageSubNo {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerLastMessageSubNo", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsServerLastMessageSubNo;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerLastMessageSubNo", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsServerLastMessageSubNo = value;
            }
        }
        
        /// <summary>
        /// String property under dispatch id 22. The string is passed as given; any format it must
        /// follow is enforced, if at all, by the control and not here.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(22)]
        public virtual string AdsAmsClientNetId {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAmsClientNetId", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsAmsClientNetId;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAmsClientNetId", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsAmsClientNetId = value;
            }
        }
        
        /// <summary>
        /// String property under dispatch id 23, forwarded unchanged in both directions.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(23)]
        public virtual string AdsAmsServerNetId {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAmsServerNetId", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsAmsServerNetId;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAmsServerNetId", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsAmsServerNetId = value;
            }
        }
        
        /// <summary>
        /// Boolean property under dispatch id 24. It has a setter as well as a getter, and a write
        /// is simply forwarded; whatever effect it has is decided by the control.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(24)]
        public virtual bool AdsAmsConnected {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAmsConnected", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsAmsConnected;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAmsConnected", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsAmsConnected = value;
            }
        }
        
        /// <summary>
        /// Int property under dispatch id 25; reads and writes go straight through.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(25)]
        public virtual int AdsAmsClientPort {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAmsClientPort", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsAmsClientPort;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAmsClientPort", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsAmsClientPort = value;
            }
        }
        
        /// <summary>
        /// Int property under dispatch id 26, forwarded both ways with the usual guard.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(26)]
        public virtual int AdsAmsServerPort {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAmsServerPort", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsAmsServerPort;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAmsServerPort", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsAmsServerPort = value;
            }
        }
        
        /// <summary>
        /// Short property under dispatch id 27, placed after the AMS properties in id order even
        /// though it sits with the other server values by name.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(27)]
        public virtual short AdsServerBuild {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerBuild", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsServerBuild;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsServerBuild", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsServerBuild = value;
            }
        }
        
        /// <summary>
        /// Boolean property under dispatch id 28, forwarded to the control on every get and set.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(28)]
        public virtual bool AdsAmsSaveClientPort {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAmsSaveClientPort", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AdsAmsSaveClientPort;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAmsSaveClientPort", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AdsAmsSaveClientPort = value;
            }
        }
        
        /// <summary>
        /// Boolean property under dispatch id 132. Dispatch ids jump here from 28, so the ids are
        /// not contiguous; each one must match the control's own id for the member.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(132)]
        public virtual bool EnableErrorHandling {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableErrorHandling", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.EnableErrorHandling;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableErrorHandling", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.EnableErrorHandling = value;
            }
        }
        
        /// <summary>
        /// Boolean property under dispatch id 145, the highest dispatch id among the properties
        /// here; it is forwarded like the others.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(145)]
        public virtual bool EnablePointerSymbols {
            get {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnablePointerSymbols", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.EnablePointerSymbols;
            }
            set {
                if ((this.ocx == null)) {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnablePointerSymbols", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.EnablePointerSymbols = value;
            }
        }
        
        // Handles the AdsWriteConf event.
        private _DAdsOcxEvents_AdsWriteConfEventHandler AdsWriteConfEvent;
        
        /// <summary>
        ///Event AdsWriteConf 
        ///</summary>
        public event _DAdsOcxEvents_AdsWriteConfEventHandler AdsWriteConf {
            // Adds a handler to the delegate list that RaiseOnAdsWriteConf invokes.
            // Delegate.Combine with a null value leaves the list as it was, and adding the same
            // handler twice makes it run twice. This is the class's default event, so a designer
            // double-click wires this one.
            add {
                this.AdsWriteConfEvent = (_DAdsOcxEvents_AdsWriteConfEventHandler) System.Delegate.Combine(this.AdsWriteConfEvent, value);
            }
            // Delegate.Remove takes off the last occurrence of the given handler; removing one
            // that was never added changes nothing, and removing the only one sets the field back
            // to null.
            remove {
                this.AdsWriteConfEvent = (_DAdsOcxEvents_AdsWriteConfEventHandler) System.Delegate.Remove(this.AdsWriteConfEvent, value);
            }
        }
        
        // Handles the AdsWriteControlConf event.
        private _DAdsOcxEvents_AdsWriteControlConfEventHandler AdsWriteControlConfEvent;
        
        /// <summary>
        ///Event AdsWriteControlConf 
        ///</summary>
        public event _DAdsOcxEvents_AdsWriteControlConfEventHandler AdsWriteControlConf {
            // Adds a handler that RaiseOnAdsWriteControlConf will call; the field starts null and
            // only becomes non-null through this accessor.
            add {
                this.AdsWriteControlConfEvent = (_DAdsOcxEvents_AdsWriteControlConfEventHandler) System.Delegate.Combine(this.AdsWriteControlConfEvent, value);
            }
            // Removing the last handler returns the field to null, which makes
            // RaiseOnAdsWriteControlConf skip invocation.
            remove {
                this.AdsWriteControlConfEvent = (_DAdsOcxEvents_AdsWriteControlConfEventHandler) System.Delegate.Remove(this.AdsWriteControlConfEvent, value);
            }
        }
        
        // Handles the AdsWriteControlInd event.
        private _DAdsOcxEvents_AdsWriteControlIndEventHandler AdsWriteControlIndEvent;
        
        /// <summary>
        ///Event AdsWriteControlInd 
        ///</summary>
        public event _DAdsOcxEvents_AdsWriteControlIndEventHandler AdsWriteControlInd {
            // Combines the handler into AdsWriteControlIndEvent; handlers later run in the order
            // they were added.
            add {
                this.AdsWriteControlIndEvent = (_DAdsOcxEvents_AdsWriteControlIndEventHandler) System.Delegate.Combine(this.AdsWriteControlIndEvent, value);
            }
            // Removes one matching handler; a handler added twice needs two removals to stop
            // firing.
            remove {
                this.AdsWriteControlIndEvent = (_DAdsOcxEvents_AdsWriteControlIndEventHandler) System.Delegate.Remove(this.AdsWriteControlIndEvent, value);
            }
        }
        
        // Handles the AdsReadStateInd event.
        private _DAdsOcxEvents_AdsReadStateIndEventHandler AdsReadStateIndEvent;
        
        /// <summary>
        ///Event AdsReadStateInd 
        ///</summary>
        public event _DAdsOcxEvents_AdsReadStateIndEventHandler AdsReadStateInd {
            // Combines the handler into the list invoked by RaiseOnAdsReadStateInd. The combine
            // and store are two separate steps with no lock around them.
            add {
                this.AdsReadStateIndEvent = (_DAdsOcxEvents_AdsReadStateIndEventHandler) System.Delegate.Combine(this.AdsReadStateIndEvent, value);
            }
            // Unsubscribing a handler that is not present leaves AdsReadStateIndEvent unchanged
            // and does not throw.
            remove {
                this.AdsReadStateIndEvent = (_DAdsOcxEvents_AdsReadStateIndEventHandler) System.Delegate.Remove(this.AdsReadStateIndEvent, value);
            }
        }
        
        // Handles the AdsReadStateConf event.
        private _DAdsOcxEvents_AdsReadStateConfEventHandler AdsReadStateConfEvent;
        
        /// <summary>
        ///Event AdsReadStateConf 
        ///</summary>
        public event _DAdsOcxEvents_AdsReadStateConfEventHandler AdsReadStateConf {
            // Adds the handler to AdsReadStateConfEvent, which RaiseOnAdsReadStateConf invokes
            // with the sender and arguments it receives.
            add {
                this.AdsReadStateConfEvent = (_DAdsOcxEvents_AdsReadStateConfEventHandler) System.Delegate.Combine(this.AdsReadStateConfEvent, value);
            }
            // Takes the handler back off AdsReadStateConfEvent; once the list is empty the raise
            // method does nothing.
            remove {
                this.AdsReadStateConfEvent = (_DAdsOcxEvents_AdsReadStateConfEventHandler) System.Delegate.Remove(this.AdsReadStateConfEvent, value);
            }
        }
        
        // Handles the AdsReadDeviceInfoInd event.
        private _DAdsOcxEvents_AdsReadDeviceInfoIndEventHandler AdsReadDeviceInfoIndEvent;
        
        /// <summary>
        ///Event AdsReadDeviceInfoInd 
        ///</summary>
        public event _DAdsOcxEvents_AdsReadDeviceInfoIndEventHandler AdsReadDeviceInfoInd {
            // Adds the handler for AdsReadDeviceInfoInd; the cast back to the handler type is
            // needed because Delegate.Combine returns the base Delegate type.
            add {
                this.AdsReadDeviceInfoIndEvent = (_DAdsOcxEvents_AdsReadDeviceInfoIndEventHandler) System.Delegate.Combine(this.AdsReadDeviceInfoIndEvent, value);
            }
            // Delegate.Remove also returns the base type, hence the cast back before storing.
            remove {
                this.AdsReadDeviceInfoIndEvent = (_DAdsOcxEvents_AdsReadDeviceInfoIndEventHandler) System.Delegate.Remove(this.AdsReadDeviceInfoIndEvent, value);
            }
        }
        
        // Handles the AdsReadDeviceInfoConf event.
        private _DAdsOcxEvents_AdsReadDeviceInfoConfEventHandler AdsReadDeviceInfoConfEvent;
        
        /// <summary>
        ///Event AdsReadDeviceInfoConf 
        ///</summary>
        public event _DAdsOcxEvents_AdsReadDeviceInfoConfEventHandler AdsReadDeviceInfoConf {
            // Adds the handler for AdsReadDeviceInfoConf to the delegate field used by
            // RaiseOnAdsReadDeviceInfoConf.
            add {
                this.AdsReadDeviceInfoConfEvent = (_DAdsOcxEvents_AdsReadDeviceInfoConfEventHandler) System.Delegate.Combine(this.AdsReadDeviceInfoConfEvent, value);
            }
            // Removes the handler for AdsReadDeviceInfoConf; the field becomes null when none
            // remain.
            remove {
                this.AdsReadDeviceInfoConfEvent = (_DAdsOcxEvents_AdsReadDeviceInfoConfEventHandler) System.Delegate.Remove(this.AdsReadDeviceInfoConfEvent, value);
            }
        }
        
        // Handles the AdsAddDevNotificationInd event.
        private _DAdsOcxEvents_AdsAddDevNotificationIndEventHandler AdsAddDevNotificationIndEvent;
        
        /// <summary>
        ///Event AdsAddDevNotificationInd 
        ///</summary>
        public event _DAdsOcxEvents_AdsAddDevNotificationIndEventHandler AdsAddDevNotificationInd {
            // Adds the handler for AdsAddDevNotificationInd; duplicate subscriptions are kept as
            // separate entries.
            add {
                this.AdsAddDevNotificationIndEvent = (_DAdsOcxEvents_AdsAddDevNotificationIndEventHandler) System.Delegate.Combine(this.AdsAddDevNotificationIndEvent, value);
            }
            // Removes one entry for AdsAddDevNotificationInd, searching from the end of the list.
            remove {
                this.AdsAddDevNotificationIndEvent = (_DAdsOcxEvents_AdsAddDevNotificationIndEventHandler) System.Delegate.Remove(this.AdsAddDevNotificationIndEvent, value);
            }
        }
        
        // Handles the AdsAddDevNotificationConf event.
        private _DAdsOcxEvents_AdsAddDevNotificationConfEventHandler AdsAddDevNotificationConfEvent;
        
        /// <summary>
        ///Event AdsAddDevNotificationConf 
        ///</summary>
        public event _DAdsOcxEvents_AdsAddDevNotificationConfEventHandler AdsAddDevNotificationConf {
            // Adds the handler for AdsAddDevNotificationConf; handlers are stored only here, not
            // on the COM control.
            add {
                this.AdsAddDevNotificationConfEvent = (_DAdsOcxEvents_AdsAddDevNotificationConfEventHandler) System.Delegate.Combine(this.AdsAddDevNotificationConfEvent, value);
            }
            // Removes the handler for AdsAddDevNotificationConf; removal has no effect on the COM
            // connection, which CreateSink and DetachSink manage.
            remove {
                this.AdsAddDevNotificationConfEvent = (_DAdsOcxEvents_AdsAddDevNotificationConfEventHandler) System.Delegate.Remove(this.AdsAddDevNotificationConfEvent, value);
            }
        }
        
        // Handles the AdsDelDevNotificationInd event.
        private _DAdsOcxEvents_AdsDelDevNotificationIndEventHandler AdsDelDevNotificationIndEvent;
        
        /// <summary>
        ///Event AdsDelDevNotificationInd 
        ///</summary>
        public event _DAdsOcxEvents_AdsDelDevNotificationIndEventHandler AdsDelDevNotificationInd {
            // Adds the handler for AdsDelDevNotificationInd to the list
            // RaiseOnAdsDelDevNotificationInd invokes.
            add {
                this.AdsDelDevNotificationIndEvent = (_DAdsOcxEvents_AdsDelDevNotificationIndEventHandler) System.Delegate.Combine(this.AdsDelDevNotificationIndEvent, value);
            }
            // Removes the handler for AdsDelDevNotificationInd; a null argument leaves the list
            // unchanged.
            remove {
                this.AdsDelDevNotificationIndEvent = (_DAdsOcxEvents_AdsDelDevNotificationIndEventHandler) System.Delegate.Remove(this.AdsDelDevNotificationIndEvent, value);
            }
        }
        
        // Handles the AdsDelDevNotificationConf event.
        private _DAdsOcxEvents_AdsDelDevNotificationConfEventHandler AdsDelDevNotificationConfEvent;
        
        /// <summary>
        ///Event AdsDelDevNotificationConf 
        ///</summary>
        public event _DAdsOcxEvents_AdsDelDevNotificationConfEventHandler AdsDelDevNotificationConf {
            // Adds the handler for AdsDelDevNotificationConf; a null value passed in leaves the
            // existing list intact.
            add {
                this.AdsDelDevNotificationConfEvent = (_DAdsOcxEvents_AdsDelDevNotificationConfEventHandler) System.Delegate.Combine(this.AdsDelDevNotificationConfEvent, value);
            }
            // Removes the handler for AdsDelDevNotificationConf, setting the field to null when it
            // was the last one.
            remove {
                this.AdsDelDevNotificationConfEvent = (_DAdsOcxEvents_AdsDelDevNotificationConfEventHandler) System.Delegate.Remove(this.AdsDelDevNotificationConfEvent, value);
            }
        }
        
        // Handles the AdsDeviceNotificationInd event.
        private _DAdsOcxEvents_AdsDeviceNotificationIndEventHandler AdsDeviceNotificationIndEvent;
        
        /// <summary>
        ///Event AdsDeviceNotificationInd 
        ///</summary>
        public event _DAdsOcxEvents_AdsDeviceNotificationIndEventHandler AdsDeviceNotificationInd {
            // Adds the handler for AdsDeviceNotificationInd, invoked by
            // RaiseOnAdsDeviceNotificationInd.
            add {
                this.AdsDeviceNotificationIndEvent = (_DAdsOcxEvents_AdsDeviceNotificationIndEventHandler) System.Delegate.Combine(this.AdsDeviceNotificationIndEvent, value);
            }
            // Removes the handler for AdsDeviceNotificationInd; other subscribers stay in their
            // original order.
            remove {
                this.AdsDeviceNotificationIndEvent = (_DAdsOcxEvents_AdsDeviceNotificationIndEventHandler) System.Delegate.Remove(this.AdsDeviceNotificationIndEvent, value);
            }
        }
        
        // Handles the AdsWriteLongInd event.
        private _DAdsOcxEvents_AdsWriteLongIndEventHandler AdsWriteLongIndEvent;
        
        /// <summary>
        ///Event AdsWriteLongInd 
        ///</summary>
        public event _DAdsOcxEvents_AdsWriteLongIndEventHandler AdsWriteLongInd {
            // Adds the handler for AdsWriteLongInd; subscribing is possible before the control is
            // attached, since this accessor never touches ocx.
            add {
                this.AdsWriteLongIndEvent = (_DAdsOcxEvents_AdsWriteLongIndEventHandler) System.Delegate.Combine(this.AdsWriteLongIndEvent, value);
            }
            // Removes the handler for AdsWriteLongInd without touching the control.
            remove {
                this.AdsWriteLongIndEvent = (_DAdsOcxEvents_AdsWriteLongIndEventHandler) System.Delegate.Remove(this.AdsWriteLongIndEvent, value);
            }
        }
        
        // Handles the AdsWriteIntegerInd event.
        private _DAdsOcxEvents_AdsWriteIntegerIndEventHandler AdsWriteIntegerIndEvent;
        
        /// <summary>
        ///Event AdsWriteIntegerInd 
        ///</summary>
        public event _DAdsOcxEvents_AdsWriteIntegerIndEventHandler AdsWriteIntegerInd {
            // Adds the handler for AdsWriteIntegerInd to the private delegate field of the same
            // name plus Event.
            add {
                this.AdsWriteIntegerIndEvent = (_DAdsOcxEvents_AdsWriteIntegerIndEventHandler) System.Delegate.Combine(this.AdsWriteIntegerIndEvent, value);
            }
            // Removes the handler for AdsWriteIntegerInd; a handler that was never added is
            // ignored.
            remove {
                this.AdsWriteIntegerIndEvent = (_DAdsOcxEvents_AdsWriteIntegerIndEventHandler) System.Delegate.Remove(this.AdsWriteIntegerIndEvent, value);
            }
        }
        
        // Handles the AdsWriteDoubleInd event.
        private _DAdsOcxEvents_AdsWriteDoubleIndEventHandler AdsWriteDoubleIndEvent;
        
        /// <summary>
        ///Event AdsWriteDoubleInd 
        ///</summary>
        public event _DAdsOcxEvents_AdsWriteDoubleIndEventHandler AdsWriteDoubleInd {
            // Adds the handler for AdsWriteDoubleInd; it runs each time RaiseOnAdsWriteDoubleInd
            // is called.
            add {
                this.AdsWriteDoubleIndEvent = (_DAdsOcxEvents_AdsWriteDoubleIndEventHandler) System.Delegate.Combine(this.AdsWriteDoubleIndEvent, value);
            }
            // Removes the handler for AdsWriteDoubleInd, one occurrence per call.
            remove {
                this.AdsWriteDoubleIndEvent = (_DAdsOcxEvents_AdsWriteDoubleIndEventHandler) System.Delegate.Remove(this.AdsWriteDoubleIndEvent, value);
            }
        }
        
        // Handles the AdsWriteStringInd event.
        private _DAdsOcxEvents_AdsWriteStringIndEventHandler AdsWriteStringIndEvent;
        
        /// <summary>
        ///Event AdsWriteStringInd 
        ///</summary>
        public event _DAdsOcxEvents_AdsWriteStringIndEventHandler AdsWriteStringInd {
            // Adds the handler for AdsWriteStringInd; all subscribers share the same event
            // argument object when raised.
            add {
                this.AdsWriteStringIndEvent = (_DAdsOcxEvents_AdsWriteStringIndEventHandler) System.Delegate.Combine(this.AdsWriteStringIndEvent, value);
            }
            // Removes the handler for AdsWriteStringInd; the field reverts to null once empty.
            remove {
                this.AdsWriteStringIndEvent = (_DAdsOcxEvents_AdsWriteStringIndEventHandler) System.Delegate.Remove(this.AdsWriteStringIndEvent, value);
            }
        }
        
        // Handles the AdsReadLongInd event.
        private _DAdsOcxEvents_AdsReadLongIndEventHandler AdsReadLongIndEvent;
        
        /// <summary>
        ///Event AdsReadLongInd 
        ///</summary>
        public event _DAdsOcxEvents_AdsReadLongIndEventHandler AdsReadLongInd {
            // Adds the handler for AdsReadLongInd to the list RaiseOnAdsReadLongInd invokes.
            add {
                this.AdsReadLongIndEvent = (_DAdsOcxEvents_AdsReadLongIndEventHandler) System.Delegate.Combine(this.AdsReadLongIndEvent, value);
            }
            // Removes the handler for AdsReadLongInd; removal order does not affect the order of
            // those that remain.
            remove {
                this.AdsReadLongIndEvent = (_DAdsOcxEvents_AdsReadLongIndEventHandler) System.Delegate.Remove(this.AdsReadLongIndEvent, value);
            }
        }
        
        // Handles the AdsReadIntegerInd event.
        private _DAdsOcxEvents_AdsReadIntegerIndEventHandler AdsReadIntegerIndEvent;
        
        /// <summary>
        ///Event AdsReadIntegerInd 
        ///</summary>
        public event _DAdsOcxEvents_AdsReadIntegerIndEventHandler AdsReadIntegerInd {
            // Adds the handler for AdsReadIntegerInd; subscription works the same whether or not
            // the control exists yet.
            add {
                this.AdsReadIntegerIndEvent = (_DAdsOcxEvents_AdsReadIntegerIndEventHandler) System.Delegate.Combine(this.AdsReadIntegerIndEvent, value);
            }
            // Removes the handler for AdsReadIntegerInd from its delegate field.
            remove {
                this.AdsReadIntegerIndEvent = (_DAdsOcxEvents_AdsReadIntegerIndEventHandler) System.Delegate.Remove(this.AdsReadIntegerIndEvent, value);
            }
        }
        
        // Handles the AdsReadDoubleInd event.
        private _DAdsOcxEvents_AdsReadDoubleIndEventHandler AdsReadDoubleIndEvent;
        
        /// <summary>
        ///Event AdsReadDoubleInd 
        ///</summary>
        public event _DAdsOcxEvents_AdsReadDoubleIndEventHandler AdsReadDoubleInd {
            // Adds the handler for AdsReadDoubleInd; adding the same method twice doubles its
            // calls.
            add {
                this.AdsReadDoubleIndEvent = (_DAdsOcxEvents_AdsReadDoubleIndEventHandler) System.Delegate.Combine(this.AdsReadDoubleIndEvent, value);
            }
            // Removes one instance of the handler for AdsReadDoubleInd.
            remove {
                this.AdsReadDoubleIndEvent = (_DAdsOcxEvents_AdsReadDoubleIndEventHandler) System.Delegate.Remove(this.AdsReadDoubleIndEvent, value);
            }
        }
        
        // Handles the AdsReadStringInd event.
        private _DAdsOcxEvents_AdsReadStringIndEventHandler AdsReadStringIndEvent;
        
        /// <summary>
        ///Event AdsReadStringInd 
        ///</summary>
        public event _DAdsOcxEvents_AdsReadStringIndEventHandler AdsReadStringInd {
            // Adds the handler for AdsReadStringInd to the delegate field read by
            // RaiseOnAdsReadStringInd.
            add {
                this.AdsReadStringIndEvent = (_DAdsOcxEvents_AdsReadStringIndEventHandler) System.Delegate.Combine(this.AdsReadStringIndEvent, value);
            }
            // Removes the handler for AdsReadStringInd; nothing happens if it is absent.
            remove {
                this.AdsReadStringIndEvent = (_DAdsOcxEvents_AdsReadStringIndEventHandler) System.Delegate.Remove(this.AdsReadStringIndEvent, value);
            }
        }
        
        // Handles the AdsReadLongConf event.
        private _DAdsOcxEvents_AdsReadLongConfEventHandler AdsReadLongConfEvent;
        
        /// <summary>
        ///Event AdsReadLongConf 
        ///</summary>
        public event _DAdsOcxEvents_AdsReadLongConfEventHandler AdsReadLongConf {
            // Adds the handler for AdsReadLongConf, invoked by RaiseOnAdsReadLongConf.
            add {
                this.AdsReadLongConfEvent = (_DAdsOcxEvents_AdsReadLongConfEventHandler) System.Delegate.Combine(this.AdsReadLongConfEvent, value);
            }
            // Removes the handler for AdsReadLongConf, restoring null when none are left.
            remove {
                this.AdsReadLongConfEvent = (_DAdsOcxEvents_AdsReadLongConfEventHandler) System.Delegate.Remove(this.AdsReadLongConfEvent, value);
            }
        }
        
        // Handles the AdsReadIntegerConf event.
        private _DAdsOcxEvents_AdsReadIntegerConfEventHandler AdsReadIntegerConfEvent;
        
        /// <summary>
        ///Event AdsReadIntegerConf 
        ///</summary>
        public event _DAdsOcxEvents_AdsReadIntegerConfEventHandler AdsReadIntegerConf {
            // Adds the handler for AdsReadIntegerConf to its private list.
            add {
                this.AdsReadIntegerConfEvent = (_DAdsOcxEvents_AdsReadIntegerConfEventHandler) System.Delegate.Combine(this.AdsReadIntegerConfEvent, value);
            }
            // Removes the handler for AdsReadIntegerConf; other subscribers are unaffected.
            remove {
                this.AdsReadIntegerConfEvent = (_DAdsOcxEvents_AdsReadIntegerConfEventHandler) System.Delegate.Remove(this.AdsReadIntegerConfEvent, value);
            }
        }
        
        // Handles the AdsReadDoubleConf event.
        private _DAdsOcxEvents_AdsReadDoubleConfEventHandler AdsReadDoubleConfEvent;
        
        /// <summary>
        ///Event AdsReadDoubleConf 
        ///</summary>
        public event _DAdsOcxEvents_AdsReadDoubleConfEventHandler AdsReadDoubleConf {
            // Adds the handler for AdsReadDoubleConf, later invoked in subscription order.
            add {
                this.AdsReadDoubleConfEvent = (_DAdsOcxEvents_AdsReadDoubleConfEventHandler) System.Delegate.Combine(this.AdsReadDoubleConfEvent, value);
            }
            // Removes the handler for AdsReadDoubleConf from its list.
            remove {
                this.AdsReadDoubleConfEvent = (_DAdsOcxEvents_AdsReadDoubleConfEventHandler) System.Delegate.Remove(this.AdsReadDoubleConfEvent, value);
            }
        }
        
        // Handles the AdsReadStringConf event.
        private _DAdsOcxEvents_AdsReadStringConfEventHandler AdsReadStringConfEvent;
        
        /// <summary>
        ///Event AdsReadStringConf 
        ///</summary>
        public event _DAdsOcxEvents_AdsReadStringConfEventHandler AdsReadStringConf {
            // Adds the handler for AdsReadStringConf; the list lives only in this wrapper
            // instance.
            add {
                this.AdsReadStringConfEvent = (_DAdsOcxEvents_AdsReadStringConfEventHandler) System.Delegate.Combine(this.AdsReadStringConfEvent, value);
            }
            // Removes the handler for AdsReadStringConf; unknown handlers are ignored.
            remove {
                this.AdsReadStringConfEvent = (_DAdsOcxEvents_AdsReadStringConfEventHandler) System.Delegate.Remove(this.AdsReadStringConfEvent, value);
            }
        }
        
        // Handles the AdsAmsTimeout event.
        private _DAdsOcxEvents_AdsAmsTimeoutEventHandler AdsAmsTimeoutEvent;
        
        /// <summary>
        ///Event AdsAmsTimeout 
        ///</summary>
        public event _DAdsOcxEvents_AdsAmsTimeoutEventHandler AdsAmsTimeout {
            // Adds the handler for AdsAmsTimeout to the list RaiseOnAdsAmsTimeout invokes.
            add {
                this.AdsAmsTimeoutEvent = (_DAdsOcxEvents_AdsAmsTimeoutEventHandler) System.Delegate.Combine(this.AdsAmsTimeoutEvent, value);
            }
            // Removes the handler for AdsAmsTimeout; the field becomes null when emptied.
            remove {
                this.AdsAmsTimeoutEvent = (_DAdsOcxEvents_AdsAmsTimeoutEventHandler) System.Delegate.Remove(this.AdsAmsTimeoutEvent, value);
            }
        }
        
        // Handles the AdsAmsConnectTimeout event.
        private _DAdsOcxEvents_AdsAmsConnectTimeoutEventHandler AdsAmsConnectTimeoutEvent;
        
        /// <summary>
        ///Event AdsAmsConnectTimeout 
        ///</summary>
        public event _DAdsOcxEvents_AdsAmsConnectTimeoutEventHandler AdsAmsConnectTimeout {
            // Adds the handler for AdsAmsConnectTimeout; duplicates are allowed and each runs.
            add {
                this.AdsAmsConnectTimeoutEvent = (_DAdsOcxEvents_AdsAmsConnectTimeoutEventHandler) System.Delegate.Combine(this.AdsAmsConnectTimeoutEvent, value);
            }
            // Removes one occurrence of the handler for AdsAmsConnectTimeout.
            remove {
                this.AdsAmsConnectTimeoutEvent = (_DAdsOcxEvents_AdsAmsConnectTimeoutEventHandler) System.Delegate.Remove(this.AdsAmsConnectTimeoutEvent, value);
            }
        }
        
        // Handles the AdsConnectError event.
        private _DAdsOcxEvents_AdsConnectErrorEventHandler AdsConnectErrorEvent;
        
        /// <summary>
        ///Event AdsConnectError 
        ///</summary>
        public event _DAdsOcxEvents_AdsConnectErrorEventHandler AdsConnectError {
            // Adds the handler for AdsConnectError to the list RaiseOnAdsConnectError invokes.
            add {
                this.AdsConnectErrorEvent = (_DAdsOcxEvents_AdsConnectErrorEventHandler) System.Delegate.Combine(this.AdsConnectErrorEvent, value);
            }
            // Removes the handler for AdsConnectError; removing an absent one is a no-op.
            remove {
                this.AdsConnectErrorEvent = (_DAdsOcxEvents_AdsConnectErrorEventHandler) System.Delegate.Remove(this.AdsConnectErrorEvent, value);
            }
        }
        
        // Handles the AdsReadSingleConf event.
        private _DAdsOcxEvents_AdsReadSingleConfEventHandler AdsReadSingleConfEvent;
        
        /// <summary>
        ///Event AdsReadSingleConf 
        ///</summary>
        public event _DAdsOcxEvents_AdsReadSingleConfEventHandler AdsReadSingleConf {
            // Adds the handler for AdsReadSingleConf, invoked by RaiseOnAdsReadSingleConf.
            add {
                this.AdsReadSingleConfEvent = (_DAdsOcxEvents_AdsReadSingleConfEventHandler) System.Delegate.Combine(this.AdsReadSingleConfEvent, value);
            }
            // Removes the handler for AdsReadSingleConf from its delegate field.
            remove {
                this.AdsReadSingleConfEvent = (_DAdsOcxEvents_AdsReadSingleConfEventHandler) System.Delegate.Remove(this.AdsReadSingleConfEvent, value);
            }
        }
        
        // Handles the AdsReadConnectUpdate event.
        private _DAdsOcxEvents_AdsReadConnectUpdateEventHandler AdsReadConnectUpdateEvent;
        
        /// <summary>
        ///Event AdsReadConnectUpdate 
        ///</summary>
        public event _DAdsOcxEvents_AdsReadConnectUpdateEventHandler AdsReadConnectUpdate {
            // Adds the handler for AdsReadConnectUpdate; subscribers receive the argument object
            // passed to RaiseOnAdsReadConnectUpdate.
            add {
                this.AdsReadConnectUpdateEvent = (_DAdsOcxEvents_AdsReadConnectUpdateEventHandler) System.Delegate.Combine(this.AdsReadConnectUpdateEvent, value);
            }
            // Removes the handler for AdsReadConnectUpdate; the list is null once empty.
            remove {
                this.AdsReadConnectUpdateEvent = (_DAdsOcxEvents_AdsReadConnectUpdateEventHandler) System.Delegate.Remove(this.AdsReadConnectUpdateEvent, value);
            }
        }
        
        // Handles the AdsRouterShutdown event.
        private System.EventHandler AdsRouterShutdownEvent;
        
        /// <summary>
        ///Event AdsRouterShutdown 
        ///</summary>
        public event System.EventHandler AdsRouterShutdown {
            // Adds a plain EventHandler for AdsRouterShutdown; this event carries only
            // System.EventArgs, with no payload from the control.
            add {
                this.AdsRouterShutdownEvent = (System.EventHandler) System.Delegate.Combine(this.AdsRouterShutdownEvent, value);
            }
            // Removes the AdsRouterShutdown handler; absent handlers are ignored.
            remove {
                this.AdsRouterShutdownEvent = (System.EventHandler) System.Delegate.Remove(this.AdsRouterShutdownEvent, value);
            }
        }
        
        // Handles the AdsRouterStart event.
        private System.EventHandler AdsRouterStartEvent;
        
        /// <summary>
        ///Event AdsRouterStart 
        ///</summary>
        public event System.EventHandler AdsRouterStart {
            // Adds a plain EventHandler for AdsRouterStart, which like AdsRouterShutdown carries
            // no data of its own.
            add {
                this.AdsRouterStartEvent = (System.EventHandler) System.Delegate.Combine(this.AdsRouterStartEvent, value);
            }
            // Removes the AdsRouterStart handler, one occurrence at a time.
            remove {
                this.AdsRouterStartEvent = (System.EventHandler) System.Delegate.Remove(this.AdsRouterStartEvent, value);
            }
        }
        
        // Handles the AdsRouterRemove event.
        private System.EventHandler AdsRouterRemoveEvent;
        
        /// <summary>
        ///Event AdsRouterRemove 
        ///</summary>
        public event System.EventHandler AdsRouterRemove {
            // Adds a plain EventHandler for AdsRouterRemove, invoked by RaiseOnAdsRouterRemove.
            add {
                this.AdsRouterRemoveEvent = (System.EventHandler) System.Delegate.Combine(this.AdsRouterRemoveEvent, value);
            }
            // Removes the AdsRouterRemove handler; the field becomes null when none remain.
            remove {
                this.AdsRouterRemoveEvent = (System.EventHandler) System.Delegate.Remove(this.AdsRouterRemoveEvent, value);
            }
        }
        
        // Handles the AdsServerStateChanged event.
        private _DAdsOcxEvents_AdsServerStateChangedEventHandler AdsServerStateChangedEvent;
        
        /// <summary>
        ///Event AdsServerStateChanged 
        ///</summary>
        public event _DAdsOcxEvents_AdsServerStateChangedEventHandler AdsServerStateChanged {
            // Adds the handler for AdsServerStateChanged; unlike the router events it uses a
            // dedicated handler and argument type.
            add {
                this.AdsServerStateChangedEvent = (_DAdsOcxEvents_AdsServerStateChangedEventHandler) System.Delegate.Combine(this.AdsServerStateChangedEvent, value);
            }
            // Removes the handler for AdsServerStateChanged from its list.
            remove {
                this.AdsServerStateChangedEvent = (_DAdsOcxEvents_AdsServerStateChangedEventHandler) System.Delegate.Remove(this.AdsServerStateChangedEvent, value);
            }
        }
        
        // Handles the AdsServerSymChanged event.
        private System.EventHandler AdsServerSymChangedEvent;
        
        /// <summary>
        ///Event AdsServerSymChanged 
        ///</summary>
        public event System.EventHandler AdsServerSymChanged {
            // Adds a plain EventHandler for AdsServerSymChanged, whose arguments are only
            // System.EventArgs.
            add {
                this.AdsServerSymChangedEvent = (System.EventHandler) System.Delegate.Combine(this.AdsServerSymChangedEvent, value);
            }
            // Removes the AdsServerSymChanged handler; duplicates need one removal each.
            remove {
                this.AdsServerSymChangedEvent = (System.EventHandler) System.Delegate.Remove(this.AdsServerSymChangedEvent, value);
            }
        }
        
        // Handles the AdsLogNotification event.
        private _DAdsOcxEvents_AdsLogNotificationEventHandler AdsLogNotificationEvent;
        
        /// <summary>
        ///Event AdsLogNotification 
        ///</summary>
        public event _DAdsOcxEvents_AdsLogNotificationEventHandler AdsLogNotification {
            // Adds the handler for AdsLogNotification to the list RaiseOnAdsLogNotification
            // invokes.
            add {
                this.AdsLogNotificationEvent = (_DAdsOcxEvents_AdsLogNotificationEventHandler) System.Delegate.Combine(this.AdsLogNotificationEvent, value);
            }
            // Removes the handler for AdsLogNotification; unknown handlers leave the list as is.
            remove {
                this.AdsLogNotificationEvent = (_DAdsOcxEvents_AdsLogNotificationEventHandler) System.Delegate.Remove(this.AdsLogNotificationEvent, value);
            }
        }
        
        // Handles the AdsReadConnectUpdateEx event.
        private _DAdsOcxEvents_AdsReadConnectUpdateExEventHandler AdsReadConnectUpdateExEvent;
        
        /// <summary>
        ///Event AdsReadConnectUpdateEx 
        ///</summary>
        public event _DAdsOcxEvents_AdsReadConnectUpdateExEventHandler AdsReadConnectUpdateEx {
            // Adds the handler for AdsReadConnectUpdateEx, a separate list from
            // AdsReadConnectUpdate and AdsReadConnectUpdateEx2; subscribing to one does not
            // subscribe to the others.
            add {
                this.AdsReadConnectUpdateExEvent = (_DAdsOcxEvents_AdsReadConnectUpdateExEventHandler) System.Delegate.Combine(this.AdsReadConnectUpdateExEvent, value);
            }
            // Removes the handler for AdsReadConnectUpdateEx only; the other update events keep
            // their subscribers.
            remove {
                this.AdsReadConnectUpdateExEvent = (_DAdsOcxEvents_AdsReadConnectUpdateExEventHandler) System.Delegate.Remove(this.AdsReadConnectUpdateExEvent, value);
            }
        }
        
        // Handles the AdsReadConnectUpdateEx2 event.
        private _DAdsOcxEvents_AdsReadConnectUpdateEx2EventHandler AdsReadConnectUpdateEx2Event;
        
        /// <summary>
        ///Event AdsReadConnectUpdateEx2 
        ///</summary>
        public event _DAdsOcxEvents_AdsReadConnectUpdateEx2EventHandler AdsReadConnectUpdateEx2 {
            // Adds the handler for AdsReadConnectUpdateEx2, raised through
            // RaiseOnAdsReadConnectUpdateEx2.
            add {
                this.AdsReadConnectUpdateEx2Event = (_DAdsOcxEvents_AdsReadConnectUpdateEx2EventHandler) System.Delegate.Combine(this.AdsReadConnectUpdateEx2Event, value);
            }
            // Removes the handler for AdsReadConnectUpdateEx2 from its own list.
            remove {
                this.AdsReadConnectUpdateEx2Event = (_DAdsOcxEvents_AdsReadConnectUpdateEx2EventHandler) System.Delegate.Remove(this.AdsReadConnectUpdateEx2Event, value);
            }
        }
        
        // Handles the AdsReadConvertConnectUpdate event.
        private _DAdsOcxEvents_AdsReadConvertConnectUpdateEventHandler AdsReadConvertConnectUpdateEvent;
        
        /// <summary>
        ///Event AdsReadConvertConnectUpdate 
        ///</summary>
        public event _DAdsOcxEvents_AdsReadConvertConnectUpdateEventHandler AdsReadConvertConnectUpdate {
            // Adds the handler for AdsReadConvertConnectUpdate, raised through
            // RaiseOnAdsReadConvertConnectUpdate.
            add {
                this.AdsReadConvertConnectUpdateEvent = (_DAdsOcxEvents_AdsReadConvertConnectUpdateEventHandler) System.Delegate.Combine(this.AdsReadConvertConnectUpdateEvent, value);
            }
            // Removes the handler for AdsReadConvertConnectUpdate; the field becomes null once
            // empty.
            remove {
                this.AdsReadConvertConnectUpdateEvent = (_DAdsOcxEvents_AdsReadConvertConnectUpdateEventHandler) System.Delegate.Remove(this.AdsReadConvertConnectUpdateEvent, value);
            }
        }
        
        /// <summary>
        ///Invokes method AdsReadVarConnectEx2.
        ///</summary>
        public virtual int AdsReadVarConnectEx2(string adsVarName, ADSOCXLib.ADSOCXTRANSMODE nRefreshType, int nCycleTime, ref int phConnect) {
            // This overload omits hUser. The interface method takes a fifth argument, so rather
            // than a direct call the argument list is built by hand and invoked through reflection
            // with that slot left as Missing.Value, which COM treats as an omitted optional
            // argument.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadVarConnectEx2", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Slot order must match the interface signature exactly: name, refresh type, cycle
            // time, phConnect at index 3, then the omitted hUser. phConnect's current value is
            // boxed in as the starting value.
            object[] paramsArray = new object[] {
                    adsVarName,
                    nRefreshType,
                    nCycleTime,
                    phConnect,
                    System.Reflection.Missing.Value};
            // The method is looked up on the interface type rather than on the runtime COM object,
            // so binding uses the declared signature.
            System.Type t = typeof(ADSOCXLib._DAdsOcx);
            // Invoke writes by-ref results back into paramsArray. An exception raised by the
            // control arrives wrapped in TargetInvocationException here, unlike the five-argument
            // overload where it surfaces directly. The boxed return value is unboxed to int.
            int result = ((int)(t.GetMethod("AdsReadVarConnectEx2").Invoke(this.ocx, paramsArray)));
            // Copies the handle the call left in slot 3 back to the caller. Reading this slot
            // before Invoke, or reading another index, would just return what was passed in.
            phConnect = ((int)(paramsArray[3]));
            return result;
        }
        
        /// <summary>
        ///Invokes method AdsReadVarConnectEx2.
        ///</summary>
        public virtual int AdsReadVarConnectEx2(string adsVarName, ADSOCXLib.ADSOCXTRANSMODE nRefreshType, int nCycleTime, ref int phConnect, object hUser) {
            // Overload with hUser: calls the interface directly, passing hUser through as an
            // object and letting phConnect come back by ref, so exceptions are not wrapped as in
            // the reflection overload.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadVarConnectEx2", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadVarConnectEx2(adsVarName, nRefreshType, nCycleTime, ref phConnect, hUser);
        }
        
        /// <summary>
        ///Invokes method AdsSyncReadWriteReq.
        ///</summary>
        public virtual int AdsSyncReadWriteReq(int nIndexGroup, int nIndexOffset, ref int pcbRead, ref object pReadData, int cbWrite, ref object pWriteData) {
            // pcbRead, pReadData and pWriteData all travel by ref, so the control can replace any
            // of them, the write buffer included; cbWrite, the index group and the offset go by
            // value. The int result is returned unchanged.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncReadWriteReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncReadWriteReq(nIndexGroup, nIndexOffset, ref pcbRead, ref pReadData, cbWrite, ref pWriteData);
        }
        
        /// <summary>
        ///Invokes method AdsSetFirstDynSymbol.
        ///</summary>
        public virtual int AdsSetFirstDynSymbol(bool bForceReload) {
            // Only the flag crosses to the control. This wrapper keeps no state between this call
            // and AdsGetNextDynSymbol; whatever links successive calls is held inside the control.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSetFirstDynSymbol", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSetFirstDynSymbol(bForceReload);
        }
        
        /// <summary>
        ///Invokes method AdsGetNextDynSymbol.
        ///</summary>
        public virtual int AdsGetNextDynSymbol(ADSOCXLib.ADSGETDYNSYMBOLTYPE navType, ref string bstrName, ref string bstrFullName, ref string bstrType, ref string bstrComment, ref int adsType, ref int cbSymbolSize, ref int nIndexGroup, ref int nIndexOffset) {
            // navType goes by value; the eight ref arguments, four strings then four ints, come
            // back as the control sets them. Each is copied back whatever the returned int is, so
            // the result decides whether they hold new data.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsGetNextDynSymbol", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsGetNextDynSymbol(navType, ref bstrName, ref bstrFullName, ref bstrType, ref bstrComment, ref adsType, ref cbSymbolSize, ref nIndexGroup, ref nIndexOffset);
        }
        
        /// <summary>
        ///Invokes method AdsReadVarConvertConnect.
        ///</summary>
        public virtual int AdsReadVarConvertConnect(string adsVarName, ADSOCXLib.ADSOCXTRANSMODE nRefreshType, int nCycleTime, ref int phConnect, object usrConvertType) {
            // Five-argument overload that omits hUser; like the AdsReadVarConnectEx2 overload it
            // calls through reflection so the trailing argument can be passed as Missing.Value.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadVarConvertConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // usrConvertType sits at index 4 and the omitted hUser at index 5, while phConnect
            // stays at index 3, which is the slot read after Invoke; adding or reordering a slot
            // would break that read.
            object[] paramsArray = new object[] {
                    adsVarName,
                    nRefreshType,
                    nCycleTime,
                    phConnect,
                    usrConvertType,
                    System.Reflection.Missing.Value};
            // Resolves the method by name on the interface type; the string must match the
            // interface member name exactly.
            System.Type t = typeof(ADSOCXLib._DAdsOcx);
            // The control's own exceptions come back wrapped in TargetInvocationException from
            // this call, and the result is unboxed from object to int.
            int result = ((int)(t.GetMethod("AdsReadVarConvertConnect").Invoke(this.ocx, paramsArray)));
            // Copies the handle the control wrote into slot 3 back into the caller's ref variable.
            phConnect = ((int)(paramsArray[3]));
            return result;
        }
        
        /// <summary>
        ///Invokes method AdsReadVarConvertConnect.
        ///</summary>
        public virtual int AdsReadVarConvertConnect(string adsVarName, ADSOCXLib.ADSOCXTRANSMODE nRefreshType, int nCycleTime, ref int phConnect, object usrConvertType, object hUser) {
            // Six-argument overload: all values, hUser included, are passed straight to the
            // interface, and phConnect returns by ref without the reflection round trip.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadVarConvertConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadVarConvertConnect(adsVarName, nRefreshType, nCycleTime, ref phConnect, usrConvertType, hUser);
        }
        
        /// <summary>
        ///Invokes method AboutBox.
        ///</summary>
        public virtual void AboutBox() {
            // Also reached through the about-box delegate registered in the constructor; the guard
            // means that path throws too if the control is not attached.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AboutBox", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AboutBox();
        }
        
        /// <summary>
        ///Invokes method AdsSyncWriteIntegerReq.
        ///</summary>
        public virtual int AdsSyncWriteIntegerReq(int indexGroup, int indexOffset, int length, ref short pData) {
            // pData goes by ref even though this is a write, so the caller's variable can come
            // back changed. length is forwarded as given, with no check here against the two bytes
            // a short holds.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncWriteIntegerReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncWriteIntegerReq(indexGroup, indexOffset, length, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncWriteDoubleReq.
        ///</summary>
        public virtual int AdsSyncWriteDoubleReq(int indexGroup, int indexOffset, int length, ref double pData) {
            // Same shape as the short write but for a double; length is forwarded unchecked
            // against the eight bytes of a double, and pData is copied back after the call.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncWriteDoubleReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncWriteDoubleReq(indexGroup, indexOffset, length, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncWriteStringReq.
        ///</summary>
        public virtual int AdsSyncWriteStringReq(int indexGroup, int indexOffset, int length, string pData) {
            // The string goes by value, so unlike the numeric writes nothing comes back to the
            // caller except the int result.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncWriteStringReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncWriteStringReq(indexGroup, indexOffset, length, pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncReadLongReq.
        ///</summary>
        public virtual int AdsSyncReadLongReq(int indexGroup, int indexOffset, int length, ref int pData) {
            // The value read arrives through ref pData, which is copied back whatever the returned
            // int is; callers should check the result before trusting pData.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncReadLongReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncReadLongReq(indexGroup, indexOffset, length, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncReadIntegerReq.
        ///</summary>
        public virtual int AdsSyncReadIntegerReq(int indexGroup, int indexOffset, int length, ref short pData) {
            // Short counterpart of AdsSyncReadLongReq; pData is overwritten with what the control
            // supplies, and length is passed without comparison to a short's size.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncReadIntegerReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncReadIntegerReq(indexGroup, indexOffset, length, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncReadDoubleReq.
        ///</summary>
        public virtual int AdsSyncReadDoubleReq(int indexGroup, int indexOffset, int length, ref double pData) {
            // Double counterpart of the synchronous reads, returning the value through ref pData
            // and the status as the int result.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncReadDoubleReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncReadDoubleReq(indexGroup, indexOffset, length, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncWriteControlReq.
        ///</summary>
        public virtual int AdsSyncWriteControlReq(int aDSSTATE, int deviceState, int length, ref short pData) {
            // The first two ints are passed by value as given; pData is a ref short, so the
            // control can write back into it. No checks occur on any of the four arguments here.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncWriteControlReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncWriteControlReq(aDSSTATE, deviceState, length, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncReadStateReq.
        ///</summary>
        public virtual int AdsSyncReadStateReq(ref int pAdsState, ref int pDeviceState) {
            // Both outputs come back through ref ints; the values passed in are only the starting
            // values of the ref slots.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncReadStateReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncReadStateReq(ref pAdsState, ref pDeviceState);
        }
        
        /// <summary>
        ///Invokes method AdsSyncReadDeviceInfoReq.
        ///</summary>
        public virtual int AdsSyncReadDeviceInfoReq(ref string pDevName, ref int pVersion) {
            // The name string and version int come back by ref; the initial values act only as
            // starting contents of those slots.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncReadDeviceInfoReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Both pDevName and pVersion are filled in through the ref parameters.
            return this.ocx.AdsSyncReadDeviceInfoReq(ref pDevName, ref pVersion);
        }
        
        /// <summary>
        ///Invokes method AdsReadLongConnect.
        ///</summary>
        public virtual int AdsReadLongConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref int pData) {
            // Index group, offset and length go by value, refresh type and cycle time are shorts
            // here, unlike the ADSOCXTRANSMODE and int pair in AdsReadConnect; pData is passed by
            // ref for the control to fill.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadLongConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadLongConnect(nIndexGroup, nIndexOffset, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadLongDisconnect.
        ///</summary>
        public virtual int AdsReadLongDisconnect(ref int pData) {
            // Takes only pData by ref; which earlier connection it applies to is decided by the
            // control, not by this wrapper.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadLongDisconnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadLongDisconnect(ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadDoubleConnect.
        ///</summary>
        public virtual int AdsReadDoubleConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref double pData) {
            // Double version of AdsReadLongConnect, with the same short refresh type and cycle
            // time and a ref double target.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadDoubleConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadDoubleConnect(nIndexGroup, nIndexOffset, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadDoubleDisconnect.
        ///</summary>
        public virtual int AdsReadDoubleDisconnect(ref double pData) {
            // Double counterpart of AdsReadLongDisconnect; pData is passed by ref and copied back
            // after the call.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadDoubleDisconnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadDoubleDisconnect(ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadIntegerConnect.
        ///</summary>
        public virtual int AdsReadIntegerConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref short pData) {
            // Short version of the connect pattern; nRefreshType and nCycleTime are shorts, so
            // values outside the short range cannot be passed from here.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadIntegerConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadIntegerConnect(nIndexGroup, nIndexOffset, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadIntegerDisconnect.
        ///</summary>
        public virtual int AdsReadIntegerDisconnect(ref short pData) {
            // Short counterpart of the disconnect calls, with pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadIntegerDisconnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadIntegerDisconnect(ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadStringConnect.
        ///</summary>
        public virtual int AdsReadStringConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref string pData) {
            // String version of the read connect; pData is a ref string, so the caller's string
            // reference can be replaced.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadStringConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadStringConnect(nIndexGroup, nIndexOffset, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteLongConnect.
        ///</summary>
        public virtual int AdsWriteLongConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref int pData) {
            // Write-side connect for an int; pData is by ref as in the read version, and the two
            // short parameters are forwarded unchanged.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteLongConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteLongConnect(nIndexGroup, nIndexOffset, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteLongDisconnect.
        ///</summary>
        public virtual int AdsWriteLongDisconnect(ref int pData) {
            // Write-side disconnect for an int, taking pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteLongDisconnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteLongDisconnect(ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteDoubleConnect.
        ///</summary>
        public virtual int AdsWriteDoubleConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref double pData) {
            // Write-side connect for a double, forwarding all six arguments in order with pData by
            // ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteDoubleConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteDoubleConnect(nIndexGroup, nIndexOffset, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteDoubleDisconnect.
        ///</summary>
        public virtual int AdsWriteDoubleDisconnect(ref double pData) {
            // Write-side disconnect for a double, with pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteDoubleDisconnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteDoubleDisconnect(ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteIntegerConnect.
        ///</summary>
        public virtual int AdsWriteIntegerConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref short pData) {
            // Write-side connect for a short, forwarding the arguments unchanged.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteIntegerConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteIntegerConnect(nIndexGroup, nIndexOffset, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteIntegerDisconnect.
        ///</summary>
        public virtual int AdsWriteIntegerDisconnect(ref short pData) {
            // Write-side disconnect for a short, passing pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteIntegerDisconnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteIntegerDisconnect(ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteStringConnect.
        ///</summary>
        public virtual int AdsWriteStringConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, string pData) {
            // Write-side connect for a string; unlike the read version the string goes by value,
            // so nothing is written back to the caller.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteStringConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteStringConnect(nIndexGroup, nIndexOffset, cbLength, nRefreshType, nCycleTime, pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteStringDisconnect.
        ///</summary>
        public virtual int AdsWriteStringDisconnect(string pData) {
            // Write-side string disconnect; the string goes by value, so only the int result comes
            // back.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteStringDisconnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteStringDisconnect(pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncReadStringReq.
        ///</summary>
        public virtual int AdsSyncReadStringReq(int indexGroup, int indexOffset, int length, ref string pString) {
            // Reads a string into the ref pString; length is forwarded as given and the caller's
            // reference is replaced with what the control returns.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncReadStringReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncReadStringReq(indexGroup, indexOffset, length, ref pString);
        }
        
        /// <summary>
        ///Invokes method AdsSyncWriteLongVarReq.
        ///</summary>
        public virtual int AdsSyncWriteLongVarReq(int hVar, int length, ref int pData) {
            // Addresses the target by a handle in hVar instead of an index group and offset; such
            // a handle comes from AdsCreateVarHandle. pData goes by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncWriteLongVarReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncWriteLongVarReq(hVar, length, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncWriteIntegerVarReq.
        ///</summary>
        public virtual int AdsSyncWriteIntegerVarReq(int hVar, int length, ref short pData) {
            // Handle-based write for a short; hVar and length are forwarded by value and pData by
            // ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncWriteIntegerVarReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncWriteIntegerVarReq(hVar, length, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncWriteDoubleVarReq.
        ///</summary>
        public virtual int AdsSyncWriteDoubleVarReq(int hVar, int length, ref double pData) {
            // Handle-based write for a double, forwarding the handle, length and ref value.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncWriteDoubleVarReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncWriteDoubleVarReq(hVar, length, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncWriteStringVarReq.
        ///</summary>
        public virtual int AdsSyncWriteStringVarReq(int hVar, int length, string pData) {
            // Handle-based write for a string, passed by value so nothing comes back but the
            // result.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncWriteStringVarReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncWriteStringVarReq(hVar, length, pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncReadLongVarReq.
        ///</summary>
        public virtual int AdsSyncReadLongVarReq(int hVar, int length, ref int pData) {
            // Handle-based read for an int; the value read returns through ref pData.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncReadLongVarReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncReadLongVarReq(hVar, length, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncReadIntegerVarReq.
        ///</summary>
        public virtual int AdsSyncReadIntegerVarReq(int hVar, int length, ref short pData) {
            // Handle-based read for a short, filled through ref pData.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncReadIntegerVarReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncReadIntegerVarReq(hVar, length, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncReadDoubleVarReq.
        ///</summary>
        public virtual int AdsSyncReadDoubleVarReq(int hVar, int length, ref double pData) {
            // Handle-based read for a double, filled through ref pData.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncReadDoubleVarReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncReadDoubleVarReq(hVar, length, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncReadStringVarReq.
        ///</summary>
        public virtual int AdsSyncReadStringVarReq(int hVar, int length, ref string pData) {
            // Handle-based read for a string; the caller's string reference is replaced through
            // ref pData.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncReadStringVarReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncReadStringVarReq(hVar, length, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsCreateVarHandle.
        ///</summary>
        public virtual int AdsCreateVarHandle(string varName, ref int hVar) {
            // Sends the variable name and receives the handle through ref hVar; that handle is
            // what the Var read and write methods above take. The int result tells whether hVar
            // holds a new value.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsCreateVarHandle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsCreateVarHandle(varName, ref hVar);
        }
        
        /// <summary>
        ///Invokes method AdsDeleteVarHandle.
        ///</summary>
        public virtual int AdsDeleteVarHandle(int hVar) {
            // Passes a handle from AdsCreateVarHandle back by value; this wrapper does not track
            // which handles are live, so using one after this call is not caught here.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsDeleteVarHandle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsDeleteVarHandle(hVar);
        }
        
        /// <summary>
        ///Invokes method AdsReadLongVarConnect.
        ///</summary>
        public virtual int AdsReadLongVarConnect(string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref int pData) {
            // Name-based connect for an int: the variable is named by adsVarName rather than index
            // group and offset, with pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadLongVarConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadLongVarConnect(adsVarName, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadIntegerVarConnect.
        ///</summary>
        public virtual int AdsReadIntegerVarConnect(string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref short pData) {
            // Name-based connect for a short, forwarding the name, length, the two shorts and ref
            // pData.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadIntegerVarConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadIntegerVarConnect(adsVarName, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadDoubleVarConnect.
        ///</summary>
        public virtual int AdsReadDoubleVarConnect(string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref double pData) {
            // Name-based connect for a double with pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadDoubleVarConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadDoubleVarConnect(adsVarName, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadStringVarConnect.
        ///</summary>
        public virtual int AdsReadStringVarConnect(string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref string pData) {
            // Name-based connect for a string; pData is a ref string and can be replaced.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadStringVarConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadStringVarConnect(adsVarName, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteLongVarConnect.
        ///</summary>
        public virtual int AdsWriteLongVarConnect(string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref int pData) {
            // Name-based write connect for an int, passing pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteLongVarConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteLongVarConnect(adsVarName, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteIntegerVarConnect.
        ///</summary>
        public virtual int AdsWriteIntegerVarConnect(string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref short pData) {
            // Name-based write connect for a short with pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteIntegerVarConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteIntegerVarConnect(adsVarName, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteDoubleVarConnect.
        ///</summary>
        public virtual int AdsWriteDoubleVarConnect(string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref double pData) {
            // Name-based write connect for a double with pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteDoubleVarConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteDoubleVarConnect(adsVarName, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteStringVarConnect.
        ///</summary>
        public virtual int AdsWriteStringVarConnect(string adsVarName, int cbLength, short nRefreshType, short nCycleTime, string pData) {
            // Name-based write connect for a string; the string goes by value.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteStringVarConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteStringVarConnect(adsVarName, cbLength, nRefreshType, nCycleTime, pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncReadBoolVarReq.
        ///</summary>
        public virtual int AdsSyncReadBoolVarReq(int hVar, int cbLength, ref bool pData) {
            // Handle-based read of a bool; pData is a ref bool converted between the managed bool
            // and the control's boolean by COM interop.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncReadBoolVarReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncReadBoolVarReq(hVar, cbLength, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncWriteBoolVarReq.
        ///</summary>
        public virtual int AdsSyncWriteBoolVarReq(int hVar, int cbLength, ref bool pData) {
            // Handle-based write of a bool; pData still goes by ref, so the caller's variable may
            // come back changed.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncWriteBoolVarReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncWriteBoolVarReq(hVar, cbLength, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadBoolVarConnect.
        ///</summary>
        public virtual int AdsReadBoolVarConnect(string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref bool pData) {
            // Name-based read connect for a bool, with the two shorts forwarded unchanged and
            // pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadBoolVarConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadBoolVarConnect(adsVarName, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteBoolVarConnect.
        ///</summary>
        public virtual int AdsWriteBoolVarConnect(string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref bool pData) {
            // Name-based write connect for a bool, pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteBoolVarConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteBoolVarConnect(adsVarName, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadSingleReq.
        ///</summary>
        public virtual int AdsReadSingleReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength) {
            // Takes an invoke id with the index group, offset and length and no data argument; the
            // method returns only the int result, so any value read must come some other way, such
            // as the AdsReadSingleConf event.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadSingleReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadSingleReq(nInvokeId, nIndexGroup, nIndexOffset, cbLength);
        }
        
        /// <summary>
        ///Invokes method AdsSyncReadSingleReq.
        ///</summary>
        public virtual int AdsSyncReadSingleReq(int nIndexGroup, int nIndexOffset, int cbLength, ref float pData) {
            // Synchronous single-precision read into ref pData; cbLength is forwarded without a
            // check against a float's four bytes.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncReadSingleReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncReadSingleReq(nIndexGroup, nIndexOffset, cbLength, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncWriteSingleReq.
        ///</summary>
        public virtual int AdsSyncWriteSingleReq(int nIndexGroup, int nIndexOffset, int cbLength, ref float pData) {
            // Synchronous single-precision write with pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncWriteSingleReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncWriteSingleReq(nIndexGroup, nIndexOffset, cbLength, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteSingleConnect.
        ///</summary>
        public virtual int AdsWriteSingleConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref float pData) {
            // Single-precision write connect by index group and offset, pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteSingleConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteSingleConnect(nIndexGroup, nIndexOffset, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadSingleConnect.
        ///</summary>
        public virtual int AdsReadSingleConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref float pData) {
            // Single-precision read connect by index group and offset, pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadSingleConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadSingleConnect(nIndexGroup, nIndexOffset, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteSingleReq.
        ///</summary>
        public virtual int AdsWriteSingleReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref float pData) {
            // Single-precision write with an invoke id; the id is forwarded as given and not
            // tracked by this wrapper.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteSingleReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteSingleReq(nInvokeId, nIndexGroup, nIndexOffset, cbLength, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadSingleDisconnect.
        ///</summary>
        public virtual int AdsReadSingleDisconnect(ref float pData) {
            // Single-precision read disconnect with pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadSingleDisconnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadSingleDisconnect(ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteSingleDisconnect.
        ///</summary>
        public virtual int AdsWriteSingleDisconnect(ref float pData) {
            // Single-precision write disconnect with pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteSingleDisconnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteSingleDisconnect(ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncReadSingleVarReq.
        ///</summary>
        public virtual int AdsSyncReadSingleVarReq(int hVar, int length, ref float pData) {
            // Handle-based single-precision read into ref pData.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncReadSingleVarReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncReadSingleVarReq(hVar, length, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncWriteSingleVarReq.
        ///</summary>
        public virtual int AdsSyncWriteSingleVarReq(int hVar, int length, ref float pData) {
            // Handle-based single-precision write, pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncWriteSingleVarReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncWriteSingleVarReq(hVar, length, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteSingleVarConnect.
        ///</summary>
        public virtual int AdsWriteSingleVarConnect(string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref float pData) {
            // Name-based single-precision write connect with pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteSingleVarConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteSingleVarConnect(adsVarName, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadSingleVarConnect.
        ///</summary>
        public virtual int AdsReadSingleVarConnect(string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref float pData) {
            // Name-based single-precision read connect with pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadSingleVarConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadSingleVarConnect(adsVarName, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method ShowPropertyPages.
        ///</summary>
        public virtual int ShowPropertyPages() {
            // Asks the control to show its property pages and returns its int result; like all
            // members, it throws before attachment.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowPropertyPages", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ShowPropertyPages();
        }
        
        /// <summary>
        ///Invokes method AdsReadBoolDisconnect.
        ///</summary>
        public virtual int AdsReadBoolDisconnect(ref bool pData) {
            // Bool read disconnect with pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadBoolDisconnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadBoolDisconnect(ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteBoolDisconnect.
        ///</summary>
        public virtual int AdsWriteBoolDisconnect(ref bool pData) {
            // Bool write disconnect with pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteBoolDisconnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteBoolDisconnect(ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadBoolConnect.
        ///</summary>
        public virtual int AdsReadBoolConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref bool pData) {
            // Bool read connect by index group and offset; refresh type and cycle time are shorts.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadBoolConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadBoolConnect(nIndexGroup, nIndexOffset, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteBoolConnect.
        ///</summary>
        public virtual int AdsWriteBoolConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref bool pData) {
            // Bool write connect by index group and offset with pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteBoolConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteBoolConnect(nIndexGroup, nIndexOffset, cbLength, nRefreshType, nCycleTime, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadStringDisconnect.
        ///</summary>
        public virtual int AdsReadStringDisconnect(ref string pData) {
            // String read disconnect; the caller's string reference can be replaced through ref
            // pData.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadStringDisconnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadStringDisconnect(ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsAmsConnect.
        ///</summary>
        public virtual int AdsAmsConnect() {
            // Takes no arguments and returns the control's int result. The AdsAmsConnected
            // property is a separate member; this wrapper does not update it.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAmsConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsAmsConnect();
        }
        
        /// <summary>
        ///Invokes method AdsAmsDisconnect.
        ///</summary>
        public virtual int AdsAmsDisconnect() {
            // Counterpart of AdsAmsConnect, likewise forwarding with no arguments.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAmsDisconnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsAmsDisconnect();
        }
        
        /// <summary>
        ///Invokes method AdsSyncReadReq.
        ///</summary>
        public virtual int AdsSyncReadReq(int nIndexGroup, int nIndexOffset, int cbLength, object data) {
            // Unlike the typed reads, data is an object passed by value; any filling of it depends
            // on the control working on that same object, since no ref copy-back happens.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncReadReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncReadReq(nIndexGroup, nIndexOffset, cbLength, data);
        }
        
        /// <summary>
        ///Invokes method AdsSyncWriteReq.
        ///</summary>
        public virtual int AdsSyncWriteReq(int nIndexGroup, int nIndexOffset, int cbLength, object data) {
            // Object-based write; data goes by value, with the index group, offset and length
            // forwarded unchanged.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncWriteReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncWriteReq(nIndexGroup, nIndexOffset, cbLength, data);
        }
        
        /// <summary>
        ///Invokes method AdsWriteVarConnect.
        ///</summary>
        public virtual int AdsWriteVarConnect(string szAdsVarName, int cbLength, ADSOCXLib.ADSOCXTRANSMODE nRefreshType, int nCycleTime, object var) {
            // Name-based write connect that takes ADSOCXTRANSMODE and an int cycle time instead of
            // two shorts; var is an object passed by value.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteVarConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteVarConnect(szAdsVarName, cbLength, nRefreshType, nCycleTime, var);
        }
        
        /// <summary>
        ///Invokes method AdsReadVarConnect.
        ///</summary>
        public virtual int AdsReadVarConnect(string szAdsVarName, int cbLength, ADSOCXLib.ADSOCXTRANSMODE nRefreshType, int nCycleTime, object var) {
            // Name-based read connect with the enum refresh type and object target passed by
            // value.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadVarConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadVarConnect(szAdsVarName, cbLength, nRefreshType, nCycleTime, var);
        }
        
        /// <summary>
        ///Invokes method AdsReadConnect.
        ///</summary>
        public virtual int AdsReadConnect(int nIndexGroup, int nIndexOffset, int cbLength, ADSOCXLib.ADSOCXTRANSMODE nRefreshType, int nCycleTime, object var) {
            // Index-based read connect using the enum refresh type and int cycle time; var is
            // passed by value.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadConnect(nIndexGroup, nIndexOffset, cbLength, nRefreshType, nCycleTime, var);
        }
        
        /// <summary>
        ///Invokes method AdsWriteConnect.
        ///</summary>
        public virtual int AdsWriteConnect(int nIndexGroup, int nIndexOffset, int cbLength, ADSOCXLib.ADSOCXTRANSMODE nRefreshType, int nCycleTime, object var) {
            // Index-based write connect using the enum refresh type; var is passed by value.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteConnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteConnect(nIndexGroup, nIndexOffset, cbLength, nRefreshType, nCycleTime, var);
        }
        
        /// <summary>
        ///Invokes method AdsLogFmtString.
        ///</summary>
        public virtual int AdsLogFmtString(ADSOCXLib.ADSLOGMSGTYPE nMsgType, string strFmt, object arg0, object arg1, object arg2, object arg3) {
            // Passes the message type, format string and exactly four argument objects; any of
            // them may be null, and this wrapper does no formatting itself.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsLogFmtString", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsLogFmtString(nMsgType, strFmt, arg0, arg1, arg2, arg3);
        }
        
        /// <summary>
        ///Invokes method AdsReadDisconnect.
        ///</summary>
        public virtual int AdsReadDisconnect(object var) {
            // Object-based read disconnect; var goes by value, matching the object passed to
            // AdsReadConnect or AdsReadVarConnect.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadDisconnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadDisconnect(var);
        }
        
        /// <summary>
        ///Invokes method AdsWriteDisconnect.
        ///</summary>
        public virtual int AdsWriteDisconnect(object var) {
            // Object-based write disconnect, forwarding var by value.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteDisconnect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteDisconnect(var);
        }
        
        /// <summary>
        ///Invokes method AdsEnableLogNotification.
        ///</summary>
        public virtual int AdsEnableLogNotification(int nBasePort, int nPorts, int dwCtrlMask) {
            // The three ints are forwarded as given; nothing here checks that nPorts is positive
            // or what bits dwCtrlMask holds.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsEnableLogNotification", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsEnableLogNotification(nBasePort, nPorts, dwCtrlMask);
        }
        
        /// <summary>
        ///Invokes method AdsAmsPortEnabled.
        ///</summary>
        public virtual bool AdsAmsPortEnabled() {
            // The only method here returning bool rather than int; the value comes straight from
            // the control.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAmsPortEnabled", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsAmsPortEnabled();
        }
        
        /// <summary>
        ///Invokes method AdsSyncReadBoolReq.
        ///</summary>
        public virtual int AdsSyncReadBoolReq(int nIndexGroup, int nIndexOffset, int cbLength, ref bool pData) {
            // Bool read by index group and offset into ref pData.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncReadBoolReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncReadBoolReq(nIndexGroup, nIndexOffset, cbLength, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncWriteBoolReq.
        ///</summary>
        public virtual int AdsSyncWriteBoolReq(int nIndexGroup, int nIndexOffset, int cbLength, ref bool pData) {
            // Bool write by index group and offset with pData by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncWriteBoolReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncWriteBoolReq(nIndexGroup, nIndexOffset, cbLength, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadSymbolInfo.
        ///</summary>
        public virtual int AdsReadSymbolInfo(ref int pSymbolsAvailable, ref int pBufSizeNeeded) {
            // Both counts come back through ref ints; their starting values are only the initial
            // slot contents.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadSymbolInfo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadSymbolInfo(ref pSymbolsAvailable, ref pBufSizeNeeded);
        }
        
        /// <summary>
        ///Invokes method AdsEnumSymbols.
        ///</summary>
        public virtual int AdsEnumSymbols(ref string strSymbolName, ref int nSymbolType, ref int cbSymbolSize, ref string strComment, ref int nIndexGroup, ref int nIndexOffset, bool bNext) {
            // bNext is the only by-value argument after the six ref outputs; each output is copied
            // back whatever the int result.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsEnumSymbols", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsEnumSymbols(ref strSymbolName, ref nSymbolType, ref cbSymbolSize, ref strComment, ref nIndexGroup, ref nIndexOffset, bNext);
        }
        
        /// <summary>
        ///Invokes method AdsReadVarConnectEx.
        ///</summary>
        public virtual int AdsReadVarConnectEx(string adsVarName, ADSOCXLib.ADSOCXTRANSMODE nRefreshType, int nCycleTime, ref int phConnect) {
            // Four-argument overload that omits hUser, invoked through reflection with
            // Missing.Value in the last slot, following the same pattern as AdsReadVarConnectEx2.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadVarConnectEx", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // phConnect is at index 3, the slot read back after Invoke; the fifth slot stands for
            // the omitted hUser.
            object[] paramsArray = new object[] {
                    adsVarName,
                    nRefreshType,
                    nCycleTime,
                    phConnect,
                    System.Reflection.Missing.Value};
            // Looks up the method on the interface type by its exact name.
            System.Type t = typeof(ADSOCXLib._DAdsOcx);
            // Exceptions from the control reach the caller wrapped in TargetInvocationException,
            // and the result is unboxed to int.
            int result = ((int)(t.GetMethod("AdsReadVarConnectEx").Invoke(this.ocx, paramsArray)));
            // Copies the handle from slot 3 back to the caller's ref variable.
            phConnect = ((int)(paramsArray[3]));
            return result;
        }
        
        /// <summary>
        ///Invokes method AdsReadVarConnectEx.
        ///</summary>
        public virtual int AdsReadVarConnectEx(string adsVarName, ADSOCXLib.ADSOCXTRANSMODE nRefreshType, int nCycleTime, ref int phConnect, object hUser) {
            // Overload with hUser, calling the interface directly and returning phConnect by ref.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadVarConnectEx", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadVarConnectEx(adsVarName, nRefreshType, nCycleTime, ref phConnect, hUser);
        }
        
        /// <summary>
        ///Invokes method AdsDisconnectEx.
        ///</summary>
        public virtual int AdsDisconnectEx(int hConnect) {
            // Takes a connection handle by value, such as one returned through phConnect by the Ex
            // connect methods; this wrapper does not track open handles.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsDisconnectEx", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsDisconnectEx(hConnect);
        }
        
        /// <summary>
        ///Invokes method AdsReadSymbolDesc.
        ///</summary>
        public virtual int AdsReadSymbolDesc(string strSymbolName, ref ADSOCXLib.ADSDATATYPEID nSymbolType, ref int cbSymbolSize, ref string strComment, ref int nIndexGroup, ref int nIndexOffset) {
            // The symbol name goes by value; type, size, comment, index group and offset return by
            // ref, with the type typed as ADSDATATYPEID.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadSymbolDesc", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadSymbolDesc(strSymbolName, ref nSymbolType, ref cbSymbolSize, ref strComment, ref nIndexGroup, ref nIndexOffset);
        }
        
        /// <summary>
        ///Invokes method AdsWriteLongReq.
        ///</summary>
        public virtual int AdsWriteLongReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref int pData) {
            // Takes an invoke id plus index group, offset and length; pData is by ref even for
            // this write.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteLongReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteLongReq(nInvokeId, nIndexGroup, nIndexOffset, cbLength, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteIntegerReq.
        ///</summary>
        public virtual int AdsWriteIntegerReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref short pData) {
            // Short write with invoke id and ref pData.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteIntegerReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteIntegerReq(nInvokeId, nIndexGroup, nIndexOffset, cbLength, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteDoubleReq.
        ///</summary>
        public virtual int AdsWriteDoubleReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref double pData) {
            // Double write with invoke id and ref pData.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteDoubleReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteDoubleReq(nInvokeId, nIndexGroup, nIndexOffset, cbLength, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteStringReq.
        ///</summary>
        public virtual int AdsWriteStringReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, string pData) {
            // String write with invoke id; the string goes by value.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteStringReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteStringReq(nInvokeId, nIndexGroup, nIndexOffset, cbLength, pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadIntegerReq.
        ///</summary>
        public virtual int AdsReadIntegerReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength) {
            // Takes no data argument and returns only the int result; a value read would have to
            // arrive separately, such as through AdsReadIntegerConf.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadIntegerReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadIntegerReq(nInvokeId, nIndexGroup, nIndexOffset, cbLength);
        }
        
        /// <summary>
        ///Invokes method AdsReadLongReq.
        ///</summary>
        public virtual int AdsReadLongReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength) {
            // Like AdsReadIntegerReq but for an int; only the int result returns directly, with
            // AdsReadLongConf as the separate delivery event.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadLongReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadLongReq(nInvokeId, nIndexGroup, nIndexOffset, cbLength);
        }
        
        /// <summary>
        ///Invokes method AdsReadDoubleReq.
        ///</summary>
        public virtual int AdsReadDoubleReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength) {
            // Double counterpart; only the int result returns here, with AdsReadDoubleConf as the
            // separate delivery event.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadDoubleReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadDoubleReq(nInvokeId, nIndexGroup, nIndexOffset, cbLength);
        }
        
        /// <summary>
        ///Invokes method AdsReadStringReq.
        ///</summary>
        public virtual int AdsReadStringReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength) {
            // String counterpart; only the int result returns, with AdsReadStringConf as the
            // separate delivery event.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadStringReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadStringReq(nInvokeId, nIndexGroup, nIndexOffset, cbLength);
        }
        
        /// <summary>
        ///Invokes method AdsWriteControlReq.
        ///</summary>
        public virtual int AdsWriteControlReq(int nInvokeId, int nAdsState, int nDeviceState, int cbLength, ref short pData) {
            // The invoke id, both state values and length go by value; pData is a ref short.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteControlReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteControlReq(nInvokeId, nAdsState, nDeviceState, cbLength, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsWriteControlRes.
        ///</summary>
        public virtual int AdsWriteControlRes(int nInvokeId, int nResult) {
            // Forwards an invoke id and result value; no pairing between the id and an earlier
            // indication is checked here.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteControlRes", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteControlRes(nInvokeId, nResult);
        }
        
        /// <summary>
        ///Invokes method AdsReadStateReq.
        ///</summary>
        public virtual int AdsReadStateReq(int nInvokeId) {
            // Takes only an invoke id and returns the int result.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadStateReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadStateReq(nInvokeId);
        }
        
        /// <summary>
        ///Invokes method AdsReadStateRes.
        ///</summary>
        public virtual int AdsReadStateRes(int nInvokeId, int nResult, int nAdsState, int nDeviceState) {
            // Sends an invoke id, result and two state values, all by value.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadStateRes", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadStateRes(nInvokeId, nResult, nAdsState, nDeviceState);
        }
        
        /// <summary>
        ///Invokes method AdsAddDeviceNotificationRes.
        ///</summary>
        public virtual int AdsAddDeviceNotificationRes(int nInvokeId, int nResult, int hNotification) {
            // Forwards the invoke id, result and notification handle unchanged.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAddDeviceNotificationRes", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsAddDeviceNotificationRes(nInvokeId, nResult, hNotification);
        }
        
        /// <summary>
        ///Invokes method AdsAddDeviceNotificationReq.
        ///</summary>
        public virtual int AdsAddDeviceNotificationReq(int nInvokeId, int nTransMode, int nCycleTime, int nChangeFilter, int nIndexGroup, int nIndexOffset) {
            // All six ints are forwarded by value in this order: invoke id, transmission mode,
            // cycle time, change filter, index group, offset; swapping two would still compile, so
            // the order must be kept by hand.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsAddDeviceNotificationReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsAddDeviceNotificationReq(nInvokeId, nTransMode, nCycleTime, nChangeFilter, nIndexGroup, nIndexOffset);
        }
        
        /// <summary>
        ///Invokes method AdsDelDeviceNotificationReq.
        ///</summary>
        public virtual int AdsDelDeviceNotificationReq(int nInvokeId, int hDeviceNotification) {
            // Forwards an invoke id and a notification handle by value.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsDelDeviceNotificationReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsDelDeviceNotificationReq(nInvokeId, hDeviceNotification);
        }
        
        /// <summary>
        ///Invokes method AdsDelDeviceNotificationRes.
        ///</summary>
        public virtual int AdsDelDeviceNotificationRes(int nInvokeId, int nResult) {
            // Forwards an invoke id and result by value.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsDelDeviceNotificationRes", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsDelDeviceNotificationRes(nInvokeId, nResult);
        }
        
        /// <summary>
        ///Invokes method AdsDeviceNotificationReq.
        ///</summary>
        public virtual int AdsDeviceNotificationReq(int nInvokeId, int hDeviceNotification, int nResult, ref short pNotificationData) {
            // The notification data is a single ref short; the other three ints go by value.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsDeviceNotificationReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsDeviceNotificationReq(nInvokeId, hDeviceNotification, nResult, ref pNotificationData);
        }
        
        /// <summary>
        ///Invokes method AdsReadDeviceInfoReq.
        ///</summary>
        public virtual int AdsReadDeviceInfoReq(int nInvokeId) {
            // Takes only an invoke id and returns the int result.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadDeviceInfoReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadDeviceInfoReq(nInvokeId);
        }
        
        /// <summary>
        ///Invokes method AdsReadDeviceInfoRes.
        ///</summary>
        public virtual int AdsReadDeviceInfoRes(int nInvokeId, int nResult, string pName, int nVersion) {
            // Sends a name string and version int by value along with the invoke id and result.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadDeviceInfoRes", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadDeviceInfoRes(nInvokeId, nResult, pName, nVersion);
        }
        
        /// <summary>
        ///Invokes method AdsWriteRes.
        ///</summary>
        public virtual int AdsWriteRes(int nInvokeId, int nResult) {
            // Forwards an invoke id and result by value.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsWriteRes", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsWriteRes(nInvokeId, nResult);
        }
        
        /// <summary>
        ///Invokes method AdsReadLongRes.
        ///</summary>
        public virtual int AdsReadLongRes(int nInvokeId, int nResult, int cbLength, ref int pData) {
            // Sends an int value by ref with the invoke id, result and length.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadLongRes", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadLongRes(nInvokeId, nResult, cbLength, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadIntegerRes.
        ///</summary>
        public virtual int AdsReadIntegerRes(int nInvokeId, int nResult, int cbLength, ref short pData) {
            // Sends a short value by ref with the invoke id, result and length.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadIntegerRes", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadIntegerRes(nInvokeId, nResult, cbLength, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadDoubleRes.
        ///</summary>
        public virtual int AdsReadDoubleRes(int nInvokeId, int nResult, int cbLength, ref double pData) {
            // Sends a double value by ref with the invoke id, result and length.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadDoubleRes", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadDoubleRes(nInvokeId, nResult, cbLength, ref pData);
        }
        
        /// <summary>
        ///Invokes method AdsReadStringRes.
        ///</summary>
        public virtual int AdsReadStringRes(int nInvokeId, int nResult, int cbLength, string pData) {
            // Sends a string by value with the invoke id, result and length; length is not
            // compared to the string here.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsReadStringRes", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsReadStringRes(nInvokeId, nResult, cbLength, pData);
        }
        
        /// <summary>
        ///Invokes method AdsSyncWriteLongReq.
        ///</summary>
        public virtual int AdsSyncWriteLongReq(int indexGroup, int indexOffset, int length, ref int pData) {
            // Synchronous int write by index group and offset; pData goes by ref and can come back
            // changed.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AdsSyncWriteLongReq", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.AdsSyncWriteLongReq(indexGroup, indexOffset, length, ref pData);
        }

        /// <summary>
        /// Called by AxHost to hook up events: builds the multicaster around this control and
        /// registers it with the control's connection point for _DAdsOcxEvents, using ocx as the
        /// source, so it depends on AttachInterfaces having set ocx.
        /// </summary>
        protected override void CreateSink() {
            // Any failure while creating the multicaster or the cookie is caught and dropped,
            // leaving events unconnected and cookie possibly null; subscribers then receive
            // nothing.
            try {
                this.eventMulticaster = new AxAdsOcxEventMulticaster(this);
                // The cookie is kept so DetachSink can undo exactly this registration.
                this.cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(ADSOCXLib._DAdsOcxEvents));
            }
            catch (System.Exception) {
            }
        }
        
        /// <summary>
        /// Called by AxHost when the sink is to be removed; disconnects the multicaster so the
        /// control stops calling into it.
        /// </summary>
        protected override void DetachSink() {
            // If cookie was never set or is already disconnected, the exception is caught here and
            // does not propagate, so this method is callable in any state.
            try {
                this.cookie.Disconnect();
            }
            catch (System.Exception) {
            }
        }
        
        /// <summary>
        /// Called by AxHost to bind the typed interface: GetOcx returns the underlying COM object
        /// and the cast picks out _DAdsOcx.
        /// </summary>
        protected override void AttachInterfaces() {
            // If the cast fails, the exception is absorbed and ocx stays null, so every later
            // property or method call throws InvalidActiveXStateException instead.
            try {
                this.ocx = ((ADSOCXLib._DAdsOcx)(this.GetOcx()));
            }
            catch (System.Exception) {
            }
        }
        
        /// <summary>
        /// Invokes the AdsWriteConf subscribers with the given sender and argument object
        /// unchanged, skipping the call when none are attached. Handlers run in subscription order,
        /// and an exception from one stops the rest and propagates to the caller of this method.
        /// </summary>
        internal void RaiseOnAdsWriteConf(object sender, _DAdsOcxEvents_AdsWriteConfEvent e) {
            if ((this.AdsWriteConfEvent != null)) {
                this.AdsWriteConfEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Passes the sender and arguments to every AdsWriteControlConf subscriber in order;
        /// nothing happens with no subscribers.
        /// </summary>
        internal void RaiseOnAdsWriteControlConf(object sender, _DAdsOcxEvents_AdsWriteControlConfEvent e) {
            if ((this.AdsWriteControlConfEvent != null)) {
                this.AdsWriteControlConfEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsWriteControlInd subscribers; the null check prevents a NullReferenceException
        /// when none are attached.
        /// </summary>
        internal void RaiseOnAdsWriteControlInd(object sender, _DAdsOcxEvents_AdsWriteControlIndEvent e) {
            if ((this.AdsWriteControlIndEvent != null)) {
                this.AdsWriteControlIndEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsReadStateInd subscribers with the same argument object, so a change one
        /// handler makes to it is visible to the next.
        /// </summary>
        internal void RaiseOnAdsReadStateInd(object sender, _DAdsOcxEvents_AdsReadStateIndEvent e) {
            if ((this.AdsReadStateIndEvent != null)) {
                this.AdsReadStateIndEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsReadStateConf subscribers in order; exceptions propagate to the caller.
        /// </summary>
        internal void RaiseOnAdsReadStateConf(object sender, _DAdsOcxEvents_AdsReadStateConfEvent e) {
            if ((this.AdsReadStateConfEvent != null)) {
                this.AdsReadStateConfEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsReadDeviceInfoInd subscribers, or does nothing when the list is null.
        /// </summary>
        internal void RaiseOnAdsReadDeviceInfoInd(object sender, _DAdsOcxEvents_AdsReadDeviceInfoIndEvent e) {
            if ((this.AdsReadDeviceInfoIndEvent != null)) {
                this.AdsReadDeviceInfoIndEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsReadDeviceInfoConf subscribers with the sender passed in, not necessarily
        /// this control.
        /// </summary>
        internal void RaiseOnAdsReadDeviceInfoConf(object sender, _DAdsOcxEvents_AdsReadDeviceInfoConfEvent e) {
            if ((this.AdsReadDeviceInfoConfEvent != null)) {
                this.AdsReadDeviceInfoConfEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsAddDevNotificationInd subscribers; all share one argument object.
        /// </summary>
        internal void RaiseOnAdsAddDevNotificationInd(object sender, _DAdsOcxEvents_AdsAddDevNotificationIndEvent e) {
            if ((this.AdsAddDevNotificationIndEvent != null)) {
                this.AdsAddDevNotificationIndEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsAddDevNotificationConf subscribers in subscription order.
        /// </summary>
        internal void RaiseOnAdsAddDevNotificationConf(object sender, _DAdsOcxEvents_AdsAddDevNotificationConfEvent e) {
            if ((this.AdsAddDevNotificationConfEvent != null)) {
                this.AdsAddDevNotificationConfEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsDelDevNotificationInd subscribers when any are attached.
        /// </summary>
        internal void RaiseOnAdsDelDevNotificationInd(object sender, _DAdsOcxEvents_AdsDelDevNotificationIndEvent e) {
            if ((this.AdsDelDevNotificationIndEvent != null)) {
                this.AdsDelDevNotificationIndEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsDelDevNotificationConf subscribers; one that throws prevents later ones from
        /// running.
        /// </summary>
        internal void RaiseOnAdsDelDevNotificationConf(object sender, _DAdsOcxEvents_AdsDelDevNotificationConfEvent e) {
            if ((this.AdsDelDevNotificationConfEvent != null)) {
                this.AdsDelDevNotificationConfEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsDeviceNotificationInd subscribers with the given sender and arguments.
        /// </summary>
        internal void RaiseOnAdsDeviceNotificationInd(object sender, _DAdsOcxEvents_AdsDeviceNotificationIndEvent e) {
            if ((this.AdsDeviceNotificationIndEvent != null)) {
                this.AdsDeviceNotificationIndEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsWriteLongInd subscribers, skipping when none exist.
        /// </summary>
        internal void RaiseOnAdsWriteLongInd(object sender, _DAdsOcxEvents_AdsWriteLongIndEvent e) {
            if ((this.AdsWriteLongIndEvent != null)) {
                this.AdsWriteLongIndEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsWriteIntegerInd subscribers in order.
        /// </summary>
        internal void RaiseOnAdsWriteIntegerInd(object sender, _DAdsOcxEvents_AdsWriteIntegerIndEvent e) {
            if ((this.AdsWriteIntegerIndEvent != null)) {
                this.AdsWriteIntegerIndEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsWriteDoubleInd subscribers with the shared argument object.
        /// </summary>
        internal void RaiseOnAdsWriteDoubleInd(object sender, _DAdsOcxEvents_AdsWriteDoubleIndEvent e) {
            if ((this.AdsWriteDoubleIndEvent != null)) {
                this.AdsWriteDoubleIndEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsWriteStringInd subscribers when any are attached.
        /// </summary>
        internal void RaiseOnAdsWriteStringInd(object sender, _DAdsOcxEvents_AdsWriteStringIndEvent e) {
            if ((this.AdsWriteStringIndEvent != null)) {
                this.AdsWriteStringIndEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsReadLongInd subscribers; returns without effect when there are none.
        /// </summary>
        internal void RaiseOnAdsReadLongInd(object sender, _DAdsOcxEvents_AdsReadLongIndEvent e) {
            if ((this.AdsReadLongIndEvent != null)) {
                this.AdsReadLongIndEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsReadIntegerInd subscribers in subscription order.
        /// </summary>
        internal void RaiseOnAdsReadIntegerInd(object sender, _DAdsOcxEvents_AdsReadIntegerIndEvent e) {
            if ((this.AdsReadIntegerIndEvent != null)) {
                this.AdsReadIntegerIndEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsReadDoubleInd subscribers with the sender passed in.
        /// </summary>
        internal void RaiseOnAdsReadDoubleInd(object sender, _DAdsOcxEvents_AdsReadDoubleIndEvent e) {
            if ((this.AdsReadDoubleIndEvent != null)) {
                this.AdsReadDoubleIndEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsReadStringInd subscribers; the field is read twice, once for the check and
        /// once for the call.
        /// </summary>
        internal void RaiseOnAdsReadStringInd(object sender, _DAdsOcxEvents_AdsReadStringIndEvent e) {
            if ((this.AdsReadStringIndEvent != null)) {
                this.AdsReadStringIndEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsReadLongConf subscribers, delivering whatever the argument object carries.
        /// </summary>
        internal void RaiseOnAdsReadLongConf(object sender, _DAdsOcxEvents_AdsReadLongConfEvent e) {
            if ((this.AdsReadLongConfEvent != null)) {
                this.AdsReadLongConfEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsReadIntegerConf subscribers with the given arguments.
        /// </summary>
        internal void RaiseOnAdsReadIntegerConf(object sender, _DAdsOcxEvents_AdsReadIntegerConfEvent e) {
            if ((this.AdsReadIntegerConfEvent != null)) {
                this.AdsReadIntegerConfEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsReadDoubleConf subscribers in order.
        /// </summary>
        internal void RaiseOnAdsReadDoubleConf(object sender, _DAdsOcxEvents_AdsReadDoubleConfEvent e) {
            if ((this.AdsReadDoubleConfEvent != null)) {
                this.AdsReadDoubleConfEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsReadStringConf subscribers when any are attached.
        /// </summary>
        internal void RaiseOnAdsReadStringConf(object sender, _DAdsOcxEvents_AdsReadStringConfEvent e) {
            if ((this.AdsReadStringConfEvent != null)) {
                this.AdsReadStringConfEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsAmsTimeout subscribers; exceptions they throw reach the caller.
        /// </summary>
        internal void RaiseOnAdsAmsTimeout(object sender, _DAdsOcxEvents_AdsAmsTimeoutEvent e) {
            if ((this.AdsAmsTimeoutEvent != null)) {
                this.AdsAmsTimeoutEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsAmsConnectTimeout subscribers with the given sender and arguments.
        /// </summary>
        internal void RaiseOnAdsAmsConnectTimeout(object sender, _DAdsOcxEvents_AdsAmsConnectTimeoutEvent e) {
            if ((this.AdsAmsConnectTimeoutEvent != null)) {
                this.AdsAmsConnectTimeoutEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsConnectError subscribers, or nothing if none are subscribed.
        /// </summary>
        internal void RaiseOnAdsConnectError(object sender, _DAdsOcxEvents_AdsConnectErrorEvent e) {
            if ((this.AdsConnectErrorEvent != null)) {
                this.AdsConnectErrorEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsReadSingleConf subscribers with the shared argument object.
        /// </summary>
        internal void RaiseOnAdsReadSingleConf(object sender, _DAdsOcxEvents_AdsReadSingleConfEvent e) {
            if ((this.AdsReadSingleConfEvent != null)) {
                this.AdsReadSingleConfEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsReadConnectUpdate subscribers only; the Ex and Ex2 variants have their own
        /// raise methods.
        /// </summary>
        internal void RaiseOnAdsReadConnectUpdate(object sender, _DAdsOcxEvents_AdsReadConnectUpdateEvent e) {
            if ((this.AdsReadConnectUpdateEvent != null)) {
                this.AdsReadConnectUpdateEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsRouterShutdown subscribers with plain System.EventArgs.
        /// </summary>
        internal void RaiseOnAdsRouterShutdown(object sender, System.EventArgs e) {
            if ((this.AdsRouterShutdownEvent != null)) {
                this.AdsRouterShutdownEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsRouterStart subscribers with plain System.EventArgs.
        /// </summary>
        internal void RaiseOnAdsRouterStart(object sender, System.EventArgs e) {
            if ((this.AdsRouterStartEvent != null)) {
                this.AdsRouterStartEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsRouterRemove subscribers with plain System.EventArgs.
        /// </summary>
        internal void RaiseOnAdsRouterRemove(object sender, System.EventArgs e) {
            if ((this.AdsRouterRemoveEvent != null)) {
                this.AdsRouterRemoveEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsServerStateChanged subscribers with its dedicated argument type.
        /// </summary>
        internal void RaiseOnAdsServerStateChanged(object sender, _DAdsOcxEvents_AdsServerStateChangedEvent e) {
            if ((this.AdsServerStateChangedEvent != null)) {
                this.AdsServerStateChangedEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsServerSymChanged subscribers with plain System.EventArgs.
        /// </summary>
        internal void RaiseOnAdsServerSymChanged(object sender, System.EventArgs e) {
            if ((this.AdsServerSymChangedEvent != null)) {
                this.AdsServerSymChangedEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsLogNotification subscribers in subscription order.
        /// </summary>
        internal void RaiseOnAdsLogNotification(object sender, _DAdsOcxEvents_AdsLogNotificationEvent e) {
            if ((this.AdsLogNotificationEvent != null)) {
                this.AdsLogNotificationEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsReadConnectUpdateEx subscribers, separate from the plain and Ex2 update
        /// events.
        /// </summary>
        internal void RaiseOnAdsReadConnectUpdateEx(object sender, _DAdsOcxEvents_AdsReadConnectUpdateExEvent e) {
            if ((this.AdsReadConnectUpdateExEvent != null)) {
                this.AdsReadConnectUpdateExEvent(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsReadConnectUpdateEx2 subscribers with the given arguments.
        /// </summary>
        internal void RaiseOnAdsReadConnectUpdateEx2(object sender, _DAdsOcxEvents_AdsReadConnectUpdateEx2Event e) {
            if ((this.AdsReadConnectUpdateEx2Event != null)) {
                this.AdsReadConnectUpdateEx2Event(sender, e);
            }
        }
        
        /// <summary>
        /// Invokes AdsReadConvertConnectUpdate subscribers, the last of the raise methods,
        /// following the same null-checked pattern as the rest.
        /// </summary>
        internal void RaiseOnAdsReadConvertConnectUpdate(object sender, _DAdsOcxEvents_AdsReadConvertConnectUpdateEvent e) {
            if ((this.AdsReadConvertConnectUpdateEvent != null)) {
                this.AdsReadConvertConnectUpdateEvent(sender, e);
            }
        }
    }
}
