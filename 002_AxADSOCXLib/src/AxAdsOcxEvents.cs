/*
 * Passes events from the ADS control, received through a COM interop interface, on to an AxAdsOcx
 * wrapper as .NET calls. The control calls a method of AxAdsOcxEventMulticaster. That method
 * copies its arguments into a new instance of the matching argument class and calls the parent's
 * RaiseOn method for that event, passing the parent as sender. For parameters passed by reference,
 * the value held in the argument object is copied back once the Raise call returns, so a handler
 * can hand a value back to the control. The delegate types give the (sender, argument) signature
 * for each event. The argument classes are plain holders whose public fields are set by their
 * constructors.
 */
namespace AxADSOCXLib {
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Receives the events of the ADS control (_DAdsOcxEvents) and passes each on to the
    /// AxAdsOcx that owns it, packed in its event-argument class. A by-ref argument is read back
    /// from the argument object after the handlers ran.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class AxAdsOcxEventMulticaster : ADSOCXLib._DAdsOcxEvents {
        
        /// <summary>
        /// The AxAdsOcx that every sink method reports to. It is set only by the constructor, so
        /// one multicaster serves one wrapper for its whole life. Every Raise call also passes this
        /// same object as sender, so handlers never see the multicaster itself.
        /// </summary>
        private AxAdsOcx parent;
        
        /// <summary>
        /// No null check is made here. A null parent is accepted and fails with a
        /// NullReferenceException only when the first event arrives and a Raise method is called on
        /// it.
        /// </summary>
        public AxAdsOcxEventMulticaster(AxAdsOcx parent) {
            // The reference itself is kept, not any state copied from the parent, so each Raise
            // call reaches the live wrapper object.
            this.parent = parent;
        }
        
        /// <summary>
        /// Every sink method follows the same steps: build a fresh argument object from its
        /// parameters, call the parent's matching Raise method synchronously, and return. A new
        /// object is made per call, so nothing a handler stores on one argument object is seen by
        /// the next event. The methods are virtual, so a subclass can override one; an override
        /// that does not call the base method stops that event from reaching the parent.
        /// </summary>
        public virtual void AdsWriteConf(int nInvokeId, int nResult) {
            _DAdsOcxEvents_AdsWriteConfEvent e = new _DAdsOcxEvents_AdsWriteConfEvent(nInvokeId, nResult);
            // No try/catch surrounds the Raise call, so an exception that comes out of it also
            // leaves this method. In the by-ref methods, such an exception means the write-back
            // step after the call is skipped.
            this.parent.RaiseOnAdsWriteConf(this.parent, e);
        }

        public virtual void AdsWriteControlConf(int nInvokeId, int nResult) {
            _DAdsOcxEvents_AdsWriteControlConfEvent e = new _DAdsOcxEvents_AdsWriteControlConfEvent(nInvokeId, nResult);
            this.parent.RaiseOnAdsWriteControlConf(this.parent, e);
        }

        /// <summary>
        /// Worked example of the by-ref pattern: if the control passes pData = 5 and a handler sets
        /// e.pData = 12, the caller sees 12 once this method returns. If no handler touches it, 5
        /// goes back unchanged. cbLength is passed along as is and does not size or limit pData
        /// here.
        /// </summary>
        public virtual void AdsWriteControlInd(int nInvokeId, int nAdsState, int nDeviceState, int cbLength, ref short pData) {
            _DAdsOcxEvents_AdsWriteControlIndEvent e = new _DAdsOcxEvents_AdsWriteControlIndEvent(nInvokeId, nAdsState, nDeviceState, cbLength, pData);
            this.parent.RaiseOnAdsWriteControlInd(this.parent, e);
            // This write-back must stay after the Raise call. If it is moved before the call,
            // every handler change is lost and the incoming value is simply echoed back.
            pData = e.pData;
        }

        /// <summary>
        /// Carries only the id. The argument class has no field for a handler to fill in, and
        /// nothing is returned to the caller.
        /// </summary>
        public virtual void AdsReadStateInd(int nInvokeId) {
            _DAdsOcxEvents_AdsReadStateIndEvent e = new _DAdsOcxEvents_AdsReadStateIndEvent(nInvokeId);
            this.parent.RaiseOnAdsReadStateInd(this.parent, e);
        }

        /// <summary>
        /// nAdsState arrives here as a plain int, whereas AdsServerStateChanged receives the
        /// ADSSTATE enum type. The two are not converted into each other anywhere in this file.
        /// </summary>
        public virtual void AdsReadStateConf(int nInvokeId, int nResult, int nAdsState, int nDeviceState) {
            _DAdsOcxEvents_AdsReadStateConfEvent e = new _DAdsOcxEvents_AdsReadStateConfEvent(nInvokeId, nResult, nAdsState, nDeviceState);
            this.parent.RaiseOnAdsReadStateConf(this.parent, e);
        }

        /// <summary>
        /// Like AdsReadStateInd, only the id is forwarded and nothing comes back to the caller.
        /// </summary>
        public virtual void AdsReadDeviceInfoInd(int nInvokeId) {
            _DAdsOcxEvents_AdsReadDeviceInfoIndEvent e = new _DAdsOcxEvents_AdsReadDeviceInfoIndEvent(nInvokeId);
            this.parent.RaiseOnAdsReadDeviceInfoInd(this.parent, e);
        }

        /// <summary>
        /// pName is a string taken by value. A handler may reassign e.pName, but the new string is
        /// not passed back to the caller.
        /// </summary>
        public virtual void AdsReadDeviceInfoConf(int nInvokeId, int nResult, string pName, int nVersion) {
            _DAdsOcxEvents_AdsReadDeviceInfoConfEvent e = new _DAdsOcxEvents_AdsReadDeviceInfoConfEvent(nInvokeId, nResult, pName, nVersion);
            this.parent.RaiseOnAdsReadDeviceInfoConf(this.parent, e);
        }

        /// <summary>
        /// All six values are copied field for field. The argument constructor takes them in the
        /// same order as this method, so swapping two int parameters in either place would still
        /// compile and silently mix them up.
        /// </summary>
        public virtual void AdsAddDevNotificationInd(int nInvokeId, int nTransMode, int nCycleTime, int nChangeFilter, int nIndexGroup, int nIndexOffset) {
            _DAdsOcxEvents_AdsAddDevNotificationIndEvent e = new _DAdsOcxEvents_AdsAddDevNotificationIndEvent(nInvokeId, nTransMode, nCycleTime, nChangeFilter, nIndexGroup, nIndexOffset);
            this.parent.RaiseOnAdsAddDevNotificationInd(this.parent, e);
        }

        /// <summary>
        /// hNotification is delivered only through the argument object. Nothing here records it, so
        /// code that needs it later must keep it from within its own handler.
        /// </summary>
        public virtual void AdsAddDevNotificationConf(int nInvokeId, int nResult, int hNotification) {
            _DAdsOcxEvents_AdsAddDevNotificationConfEvent e = new _DAdsOcxEvents_AdsAddDevNotificationConfEvent(nInvokeId, nResult, hNotification);
            this.parent.RaiseOnAdsAddDevNotificationConf(this.parent, e);
        }

        public virtual void AdsDelDevNotificationInd(int nInvokeId, int hDeviceNotification) {
            _DAdsOcxEvents_AdsDelDevNotificationIndEvent e = new _DAdsOcxEvents_AdsDelDevNotificationIndEvent(nInvokeId, hDeviceNotification);
            this.parent.RaiseOnAdsDelDevNotificationInd(this.parent, e);
        }

        public virtual void AdsDelDevNotificationConf(int nInvokeId, int nResult) {
            _DAdsOcxEvents_AdsDelDevNotificationConfEvent e = new _DAdsOcxEvents_AdsDelDevNotificationConfEvent(nInvokeId, nResult);
            this.parent.RaiseOnAdsDelDevNotificationConf(this.parent, e);
        }

        /// <summary>
        /// Same write-back pattern as AdsWriteControlInd, but for pNotification: whatever
        /// e.pNotification holds when the Raise call returns becomes the caller's value.
        /// </summary>
        public virtual void AdsDeviceNotificationInd(int nInvokeId, int hDeviceNotification, int cbLength, ref short pNotification) {
            _DAdsOcxEvents_AdsDeviceNotificationIndEvent e = new _DAdsOcxEvents_AdsDeviceNotificationIndEvent(nInvokeId, hDeviceNotification, cbLength, pNotification);
            this.parent.RaiseOnAdsDeviceNotificationInd(this.parent, e);
            pNotification = e.pNotification;
        }

        /// <summary>
        /// Typed variant for a 32-bit int. With pData = 100 coming in and a handler adding 1 to
        /// e.pData, 101 is returned.
        /// </summary>
        public virtual void AdsWriteLongInd(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref int pData) {
            _DAdsOcxEvents_AdsWriteLongIndEvent e = new _DAdsOcxEvents_AdsWriteLongIndEvent(nInvokeId, nIndexGroup, nIndexOffset, cbLength, pData);
            this.parent.RaiseOnAdsWriteLongInd(this.parent, e);
            pData = e.pData;
        }

        /// <summary>
        /// Same pattern for a short. Because the field is typed short, a handler that assigns an
        /// int expression to e.pData needs an explicit cast.
        /// </summary>
        public virtual void AdsWriteIntegerInd(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref short pData) {
            _DAdsOcxEvents_AdsWriteIntegerIndEvent e = new _DAdsOcxEvents_AdsWriteIntegerIndEvent(nInvokeId, nIndexGroup, nIndexOffset, cbLength, pData);
            this.parent.RaiseOnAdsWriteIntegerInd(this.parent, e);
            pData = e.pData;
        }

        /// <summary>
        /// Same pattern for a double. The value passes through a double field, so it comes back
        /// unchanged unless a handler assigns a new one.
        /// </summary>
        public virtual void AdsWriteDoubleInd(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref double pData) {
            _DAdsOcxEvents_AdsWriteDoubleIndEvent e = new _DAdsOcxEvents_AdsWriteDoubleIndEvent(nInvokeId, nIndexGroup, nIndexOffset, cbLength, pData);
            this.parent.RaiseOnAdsWriteDoubleInd(this.parent, e);
            pData = e.pData;
        }

        /// <summary>
        /// Unlike the other write methods, pData here is a by-value string, so there is no
        /// write-back step. A handler's change to e.pData stays in the argument object.
        /// </summary>
        public virtual void AdsWriteStringInd(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, string pData) {
            _DAdsOcxEvents_AdsWriteStringIndEvent e = new _DAdsOcxEvents_AdsWriteStringIndEvent(nInvokeId, nIndexGroup, nIndexOffset, cbLength, pData);
            this.parent.RaiseOnAdsWriteStringInd(this.parent, e);
        }

        /// <summary>
        /// The four read methods from here on take no data parameter at all. Their argument objects
        /// hold only the id, index group, index offset and cbLength, and nothing is returned
        /// through them.
        /// </summary>
        public virtual void AdsReadLongInd(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength) {
            _DAdsOcxEvents_AdsReadLongIndEvent e = new _DAdsOcxEvents_AdsReadLongIndEvent(nInvokeId, nIndexGroup, nIndexOffset, cbLength);
            this.parent.RaiseOnAdsReadLongInd(this.parent, e);
        }

        public virtual void AdsReadIntegerInd(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength) {
            _DAdsOcxEvents_AdsReadIntegerIndEvent e = new _DAdsOcxEvents_AdsReadIntegerIndEvent(nInvokeId, nIndexGroup, nIndexOffset, cbLength);
            this.parent.RaiseOnAdsReadIntegerInd(this.parent, e);
        }

        public virtual void AdsReadDoubleInd(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength) {
            _DAdsOcxEvents_AdsReadDoubleIndEvent e = new _DAdsOcxEvents_AdsReadDoubleIndEvent(nInvokeId, nIndexGroup, nIndexOffset, cbLength);
            this.parent.RaiseOnAdsReadDoubleInd(this.parent, e);
        }

        public virtual void AdsReadStringInd(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength) {
            _DAdsOcxEvents_AdsReadStringIndEvent e = new _DAdsOcxEvents_AdsReadStringIndEvent(nInvokeId, nIndexGroup, nIndexOffset, cbLength);
            this.parent.RaiseOnAdsReadStringInd(this.parent, e);
        }

        /// <summary>
        /// For the long, integer, double and single Conf variants, the data is by ref and written
        /// back after the handlers. The string variant is not.
        /// </summary>
        public virtual void AdsReadLongConf(int nInvokeId, int nResult, int cbLength, ref int pData) {
            _DAdsOcxEvents_AdsReadLongConfEvent e = new _DAdsOcxEvents_AdsReadLongConfEvent(nInvokeId, nResult, cbLength, pData);
            this.parent.RaiseOnAdsReadLongConf(this.parent, e);
            // A handler that only reads e.pData makes this assignment write the same value back,
            // so the caller sees no change.
            pData = e.pData;
        }

        public virtual void AdsReadIntegerConf(int nInvokeId, int nResult, int cbLength, ref short pData) {
            _DAdsOcxEvents_AdsReadIntegerConfEvent e = new _DAdsOcxEvents_AdsReadIntegerConfEvent(nInvokeId, nResult, cbLength, pData);
            this.parent.RaiseOnAdsReadIntegerConf(this.parent, e);
            pData = e.pData;
        }

        public virtual void AdsReadDoubleConf(int nInvokeId, int nResult, int cbLength, ref double pData) {
            _DAdsOcxEvents_AdsReadDoubleConfEvent e = new _DAdsOcxEvents_AdsReadDoubleConfEvent(nInvokeId, nResult, cbLength, pData);
            this.parent.RaiseOnAdsReadDoubleConf(this.parent, e);
            pData = e.pData;
        }

        /// <summary>
        /// No write-back here because pData is not by ref; compare AdsReadLongConf above.
        /// </summary>
        public virtual void AdsReadStringConf(int nInvokeId, int nResult, int cbLength, string pData) {
            _DAdsOcxEvents_AdsReadStringConfEvent e = new _DAdsOcxEvents_AdsReadStringConfEvent(nInvokeId, nResult, cbLength, pData);
            this.parent.RaiseOnAdsReadStringConf(this.parent, e);
        }

        /// <summary>
        /// Only the id is forwarded; this argument class has no result code.
        /// </summary>
        public virtual void AdsAmsTimeout(int nInvokeId) {
            _DAdsOcxEvents_AdsAmsTimeoutEvent e = new _DAdsOcxEvents_AdsAmsTimeoutEvent(nInvokeId);
            this.parent.RaiseOnAdsAmsTimeout(this.parent, e);
        }

        /// <summary>
        /// Uses lower-case indexGroup and indexOffset as both parameter and field names, while the
        /// read and write methods use nIndexGroup and nIndexOffset. Code that refers to these
        /// fields must use the spelling of each class.
        /// </summary>
        public virtual void AdsAmsConnectTimeout(int indexGroup, int indexOffset) {
            _DAdsOcxEvents_AdsAmsConnectTimeoutEvent e = new _DAdsOcxEvents_AdsAmsConnectTimeoutEvent(indexGroup, indexOffset);
            this.parent.RaiseOnAdsAmsConnectTimeout(this.parent, e);
        }

        /// <summary>
        /// errorCode is passed through as a raw int. It is not checked or turned into an exception
        /// here.
        /// </summary>
        public virtual void AdsConnectError(int indexGroup, int indexOffset, int errorCode) {
            _DAdsOcxEvents_AdsConnectErrorEvent e = new _DAdsOcxEvents_AdsConnectErrorEvent(indexGroup, indexOffset, errorCode);
            this.parent.RaiseOnAdsConnectError(this.parent, e);
        }

        /// <summary>
        /// The only sink method here that carries a float value. It follows the same write-back
        /// pattern as the other by-ref Conf methods.
        /// </summary>
        public virtual void AdsReadSingleConf(int nInvokeId, int nResult, int cbLength, ref float pData) {
            _DAdsOcxEvents_AdsReadSingleConfEvent e = new _DAdsOcxEvents_AdsReadSingleConfEvent(nInvokeId, nResult, cbLength, pData);
            this.parent.RaiseOnAdsReadSingleConf(this.parent, e);
            pData = e.pData;
        }

        /// <summary>
        /// Carries only the index pair. The Ex and Ex2 variants below add a timestamp, a handle and
        /// object payloads.
        /// </summary>
        public virtual void AdsReadConnectUpdate(int nIndexGroup, int nIndexOffset) {
            _DAdsOcxEvents_AdsReadConnectUpdateEvent e = new _DAdsOcxEvents_AdsReadConnectUpdateEvent(nIndexGroup, nIndexOffset);
            this.parent.RaiseOnAdsReadConnectUpdate(this.parent, e);
        }

        /// <summary>
        /// The three router methods take no parameters, so a fresh System.EventArgs instance is
        /// sent. Handlers learn nothing beyond the fact that the event happened.
        /// </summary>
        public virtual void AdsRouterShutdown() {
            System.EventArgs e = new System.EventArgs();
            this.parent.RaiseOnAdsRouterShutdown(this.parent, e);
        }

        public virtual void AdsRouterStart() {
            System.EventArgs e = new System.EventArgs();
            this.parent.RaiseOnAdsRouterStart(this.parent, e);
        }

        /// <summary>
        /// As with the other router methods, e is a new object on each call, so comparing it by
        /// reference between events never matches.
        /// </summary>
        public virtual void AdsRouterRemove() {
            System.EventArgs e = new System.EventArgs();
            this.parent.RaiseOnAdsRouterRemove(this.parent, e);
        }

        /// <summary>
        /// nAdsState keeps its ADSSTATE enum type all the way into the argument field, so handlers
        /// can compare it with enum members without a cast. nDeviceState stays an int.
        /// </summary>
        public virtual void AdsServerStateChanged(ADSOCXLib.ADSSTATE nAdsState, int nDeviceState) {
            _DAdsOcxEvents_AdsServerStateChangedEvent e = new _DAdsOcxEvents_AdsServerStateChangedEvent(nAdsState, nDeviceState);
            this.parent.RaiseOnAdsServerStateChanged(this.parent, e);
        }

        public virtual void AdsServerSymChanged() {
            System.EventArgs e = new System.EventArgs();
            this.parent.RaiseOnAdsServerSymChanged(this.parent, e);
        }

        /// <summary>
        /// dateTime and nMs arrive as separate values and are stored separately. Nothing here folds
        /// the millisecond part into the DateTime.
        /// </summary>
        public virtual void AdsLogNotification(System.DateTime dateTime, int nMs, int dwMsgCtrl, int nServerPort, string szDeviceName, string szLogMsg) {
            _DAdsOcxEvents_AdsLogNotificationEvent e = new _DAdsOcxEvents_AdsLogNotificationEvent(dateTime, nMs, dwMsgCtrl, nServerPort, szDeviceName, szLogMsg);
            this.parent.RaiseOnAdsLogNotification(this.parent, e);
        }

        /// <summary>
        /// data and hUser are of type object and taken by value. Unlike the Ex2 variant below,
        /// reassigning e.data or e.hUser in a handler does not reach the caller.
        /// </summary>
        public virtual void AdsReadConnectUpdateEx(System.DateTime dateTime, int nMs, int hConnect, object data, object hUser) {
            _DAdsOcxEvents_AdsReadConnectUpdateExEvent e = new _DAdsOcxEvents_AdsReadConnectUpdateExEvent(dateTime, nMs, hConnect, data, hUser);
            this.parent.RaiseOnAdsReadConnectUpdateEx(this.parent, e);
        }

        /// <summary>
        /// Both object parameters are by ref, so two values are written back after the handlers
        /// run. A handler may replace either one independently.
        /// </summary>
        public virtual void AdsReadConnectUpdateEx2(System.DateTime dateTime, int nMs, int hConnect, ref object data, ref object hUser) {
            _DAdsOcxEvents_AdsReadConnectUpdateEx2Event e = new _DAdsOcxEvents_AdsReadConnectUpdateEx2Event(dateTime, nMs, hConnect, data, hUser);
            this.parent.RaiseOnAdsReadConnectUpdateEx2(this.parent, e);
            // Each value is restored from its own field. For example, a handler that sets e.data =
            // null also makes the caller's data null.
            data = e.data;
            hUser = e.hUser;
        }

        /// <summary>
        /// Same arguments and write-back as AdsReadConnectUpdateEx2, but with its own argument
        /// class and Raise method. The delegate types differ by argument class, so a handler method
        /// typed for one cannot be used for the other.
        /// </summary>
        public virtual void AdsReadConvertConnectUpdate(System.DateTime dateTime, int nMs, int hConnect, ref object data, ref object hUser) {
            _DAdsOcxEvents_AdsReadConvertConnectUpdateEvent e = new _DAdsOcxEvents_AdsReadConvertConnectUpdateEvent(dateTime, nMs, hConnect, data, hUser);
            this.parent.RaiseOnAdsReadConvertConnectUpdate(this.parent, e);
            data = e.data;
            hUser = e.hUser;
        }
    }
    
    /// <summary>
    /// Each delegate pairs an object sender with one argument class. The multicaster passes the
    /// owning AxAdsOcx as sender to every Raise method.
    /// </summary>
    public delegate void _DAdsOcxEvents_AdsWriteConfEventHandler(object sender, _DAdsOcxEvents_AdsWriteConfEvent e);

    public delegate void _DAdsOcxEvents_AdsWriteControlConfEventHandler(object sender, _DAdsOcxEvents_AdsWriteControlConfEvent e);

    public delegate void _DAdsOcxEvents_AdsWriteControlIndEventHandler(object sender, _DAdsOcxEvents_AdsWriteControlIndEvent e);

    public delegate void _DAdsOcxEvents_AdsReadStateIndEventHandler(object sender, _DAdsOcxEvents_AdsReadStateIndEvent e);

    public delegate void _DAdsOcxEvents_AdsReadStateConfEventHandler(object sender, _DAdsOcxEvents_AdsReadStateConfEvent e);

    public delegate void _DAdsOcxEvents_AdsReadDeviceInfoIndEventHandler(object sender, _DAdsOcxEvents_AdsReadDeviceInfoIndEvent e);

    public delegate void _DAdsOcxEvents_AdsReadDeviceInfoConfEventHandler(object sender, _DAdsOcxEvents_AdsReadDeviceInfoConfEvent e);

    public delegate void _DAdsOcxEvents_AdsAddDevNotificationIndEventHandler(object sender, _DAdsOcxEvents_AdsAddDevNotificationIndEvent e);

    public delegate void _DAdsOcxEvents_AdsAddDevNotificationConfEventHandler(object sender, _DAdsOcxEvents_AdsAddDevNotificationConfEvent e);

    public delegate void _DAdsOcxEvents_AdsDelDevNotificationIndEventHandler(object sender, _DAdsOcxEvents_AdsDelDevNotificationIndEvent e);

    public delegate void _DAdsOcxEvents_AdsDelDevNotificationConfEventHandler(object sender, _DAdsOcxEvents_AdsDelDevNotificationConfEvent e);

    public delegate void _DAdsOcxEvents_AdsDeviceNotificationIndEventHandler(object sender, _DAdsOcxEvents_AdsDeviceNotificationIndEvent e);

    public delegate void _DAdsOcxEvents_AdsWriteLongIndEventHandler(object sender, _DAdsOcxEvents_AdsWriteLongIndEvent e);

    public delegate void _DAdsOcxEvents_AdsWriteIntegerIndEventHandler(object sender, _DAdsOcxEvents_AdsWriteIntegerIndEvent e);

    public delegate void _DAdsOcxEvents_AdsWriteDoubleIndEventHandler(object sender, _DAdsOcxEvents_AdsWriteDoubleIndEvent e);

    public delegate void _DAdsOcxEvents_AdsWriteStringIndEventHandler(object sender, _DAdsOcxEvents_AdsWriteStringIndEvent e);

    public delegate void _DAdsOcxEvents_AdsReadLongIndEventHandler(object sender, _DAdsOcxEvents_AdsReadLongIndEvent e);

    public delegate void _DAdsOcxEvents_AdsReadIntegerIndEventHandler(object sender, _DAdsOcxEvents_AdsReadIntegerIndEvent e);

    public delegate void _DAdsOcxEvents_AdsReadDoubleIndEventHandler(object sender, _DAdsOcxEvents_AdsReadDoubleIndEvent e);

    public delegate void _DAdsOcxEvents_AdsReadStringIndEventHandler(object sender, _DAdsOcxEvents_AdsReadStringIndEvent e);

    public delegate void _DAdsOcxEvents_AdsReadLongConfEventHandler(object sender, _DAdsOcxEvents_AdsReadLongConfEvent e);

    public delegate void _DAdsOcxEvents_AdsReadIntegerConfEventHandler(object sender, _DAdsOcxEvents_AdsReadIntegerConfEvent e);

    public delegate void _DAdsOcxEvents_AdsReadDoubleConfEventHandler(object sender, _DAdsOcxEvents_AdsReadDoubleConfEvent e);

    public delegate void _DAdsOcxEvents_AdsReadStringConfEventHandler(object sender, _DAdsOcxEvents_AdsReadStringConfEvent e);

    public delegate void _DAdsOcxEvents_AdsAmsTimeoutEventHandler(object sender, _DAdsOcxEvents_AdsAmsTimeoutEvent e);

    public delegate void _DAdsOcxEvents_AdsAmsConnectTimeoutEventHandler(object sender, _DAdsOcxEvents_AdsAmsConnectTimeoutEvent e);

    public delegate void _DAdsOcxEvents_AdsConnectErrorEventHandler(object sender, _DAdsOcxEvents_AdsConnectErrorEvent e);

    public delegate void _DAdsOcxEvents_AdsReadSingleConfEventHandler(object sender, _DAdsOcxEvents_AdsReadSingleConfEvent e);

    public delegate void _DAdsOcxEvents_AdsReadConnectUpdateEventHandler(object sender, _DAdsOcxEvents_AdsReadConnectUpdateEvent e);

    public delegate void _DAdsOcxEvents_AdsServerStateChangedEventHandler(object sender, _DAdsOcxEvents_AdsServerStateChangedEvent e);

    public delegate void _DAdsOcxEvents_AdsLogNotificationEventHandler(object sender, _DAdsOcxEvents_AdsLogNotificationEvent e);

    /// <summary>
    /// The Ex, Ex2 and Convert delegates differ only in the argument class they take.
    /// </summary>
    public delegate void _DAdsOcxEvents_AdsReadConnectUpdateExEventHandler(object sender, _DAdsOcxEvents_AdsReadConnectUpdateExEvent e);

    public delegate void _DAdsOcxEvents_AdsReadConnectUpdateEx2EventHandler(object sender, _DAdsOcxEvents_AdsReadConnectUpdateEx2Event e);

    public delegate void _DAdsOcxEvents_AdsReadConvertConnectUpdateEventHandler(object sender, _DAdsOcxEvents_AdsReadConvertConnectUpdateEvent e);

    /// <summary>
    /// The argument classes from here on are plain holders: public mutable fields plus a
    /// constructor that copies each parameter into the field of the same name. They derive directly
    /// from object, not System.EventArgs, and do no validation, so any value, including a negative
    /// int, is stored as given.
    /// </summary>
    public class _DAdsOcxEvents_AdsWriteConfEvent {
        
        public int nInvokeId;
        public int nResult;
        
        public _DAdsOcxEvents_AdsWriteConfEvent(int nInvokeId, int nResult) {
            this.nInvokeId = nInvokeId;
            this.nResult = nResult;
        }
    }

    public class _DAdsOcxEvents_AdsWriteControlConfEvent {
        
        public int nInvokeId;
        public int nResult;
        
        public _DAdsOcxEvents_AdsWriteControlConfEvent(int nInvokeId, int nResult) {
            this.nInvokeId = nInvokeId;
            this.nResult = nResult;
        }
    }

    /// <summary>
    /// One of the classes whose data field the multicaster reads back. Its pData is the only field
    /// whose handler-set value leaves this object.
    /// </summary>
    public class _DAdsOcxEvents_AdsWriteControlIndEvent {
        
        public int nInvokeId;
        public int nAdsState;
        public int nDeviceState;
        public int cbLength;
        /// <summary>
        /// Typed short to match the by-ref parameter of AdsWriteControlInd. Widening it to int
        /// would break the assignment back to that parameter, which would then need a cast.
        /// </summary>
        public short pData;
        
        public _DAdsOcxEvents_AdsWriteControlIndEvent(int nInvokeId, int nAdsState, int nDeviceState, int cbLength, short pData) {
            this.nInvokeId = nInvokeId;
            this.nAdsState = nAdsState;
            this.nDeviceState = nDeviceState;
            this.cbLength = cbLength;
            this.pData = pData;
        }
    }

    public class _DAdsOcxEvents_AdsReadStateIndEvent {
        
        public int nInvokeId;
        
        public _DAdsOcxEvents_AdsReadStateIndEvent(int nInvokeId) {
            this.nInvokeId = nInvokeId;
        }
    }

    public class _DAdsOcxEvents_AdsReadStateConfEvent {
        
        public int nInvokeId;
        public int nResult;
        public int nAdsState;
        public int nDeviceState;
        
        public _DAdsOcxEvents_AdsReadStateConfEvent(int nInvokeId, int nResult, int nAdsState, int nDeviceState) {
            this.nInvokeId = nInvokeId;
            this.nResult = nResult;
            this.nAdsState = nAdsState;
            this.nDeviceState = nDeviceState;
        }
    }

    public class _DAdsOcxEvents_AdsReadDeviceInfoIndEvent {
        
        public int nInvokeId;
        
        public _DAdsOcxEvents_AdsReadDeviceInfoIndEvent(int nInvokeId) {
            this.nInvokeId = nInvokeId;
        }
    }

    /// <summary>
    /// Holds the name string and the int nVersion exactly as received; nVersion is not split into
    /// parts here.
    /// </summary>
    public class _DAdsOcxEvents_AdsReadDeviceInfoConfEvent {
        
        public int nInvokeId;
        public int nResult;
        public string pName;
        public int nVersion;
        
        public _DAdsOcxEvents_AdsReadDeviceInfoConfEvent(int nInvokeId, int nResult, string pName, int nVersion) {
            this.nInvokeId = nInvokeId;
            this.nResult = nResult;
            this.pName = pName;
            this.nVersion = nVersion;
        }
    }

    public class _DAdsOcxEvents_AdsAddDevNotificationIndEvent {
        
        public int nInvokeId;
        public int nTransMode;
        public int nCycleTime;
        public int nChangeFilter;
        public int nIndexGroup;
        public int nIndexOffset;
        
        public _DAdsOcxEvents_AdsAddDevNotificationIndEvent(int nInvokeId, int nTransMode, int nCycleTime, int nChangeFilter, int nIndexGroup, int nIndexOffset) {
            this.nInvokeId = nInvokeId;
            this.nTransMode = nTransMode;
            this.nCycleTime = nCycleTime;
            this.nChangeFilter = nChangeFilter;
            this.nIndexGroup = nIndexGroup;
            this.nIndexOffset = nIndexOffset;
        }
    }

    public class _DAdsOcxEvents_AdsAddDevNotificationConfEvent {
        
        public int nInvokeId;
        public int nResult;
        public int hNotification;
        
        public _DAdsOcxEvents_AdsAddDevNotificationConfEvent(int nInvokeId, int nResult, int hNotification) {
            this.nInvokeId = nInvokeId;
            this.nResult = nResult;
            this.hNotification = hNotification;
        }
    }

    public class _DAdsOcxEvents_AdsDelDevNotificationIndEvent {
        
        public int nInvokeId;
        public int hDeviceNotification;
        
        public _DAdsOcxEvents_AdsDelDevNotificationIndEvent(int nInvokeId, int hDeviceNotification) {
            this.nInvokeId = nInvokeId;
            this.hDeviceNotification = hDeviceNotification;
        }
    }

    public class _DAdsOcxEvents_AdsDelDevNotificationConfEvent {
        
        public int nInvokeId;
        public int nResult;
        
        public _DAdsOcxEvents_AdsDelDevNotificationConfEvent(int nInvokeId, int nResult) {
            this.nInvokeId = nInvokeId;
            this.nResult = nResult;
        }
    }

    public class _DAdsOcxEvents_AdsDeviceNotificationIndEvent {
        
        public int nInvokeId;
        public int hDeviceNotification;
        public int cbLength;
        /// <summary>
        /// Held as a single short, the same type as the ref parameter it is copied back into.
        /// </summary>
        public short pNotification;
        
        public _DAdsOcxEvents_AdsDeviceNotificationIndEvent(int nInvokeId, int hDeviceNotification, int cbLength, short pNotification) {
            this.nInvokeId = nInvokeId;
            this.hDeviceNotification = hDeviceNotification;
            this.cbLength = cbLength;
            this.pNotification = pNotification;
        }
    }

    /// <summary>
    /// Among the four typed write classes, the pData field is copied back for the long, integer and
    /// double ones, but not for the string class.
    /// </summary>
    public class _DAdsOcxEvents_AdsWriteLongIndEvent {
        
        public int nInvokeId;
        public int nIndexGroup;
        public int nIndexOffset;
        public int cbLength;
        public int pData;
        
        public _DAdsOcxEvents_AdsWriteLongIndEvent(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, int pData) {
            this.nInvokeId = nInvokeId;
            this.nIndexGroup = nIndexGroup;
            this.nIndexOffset = nIndexOffset;
            this.cbLength = cbLength;
            this.pData = pData;
        }
    }

    public class _DAdsOcxEvents_AdsWriteIntegerIndEvent {
        
        public int nInvokeId;
        public int nIndexGroup;
        public int nIndexOffset;
        public int cbLength;
        public short pData;
        
        public _DAdsOcxEvents_AdsWriteIntegerIndEvent(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, short pData) {
            this.nInvokeId = nInvokeId;
            this.nIndexGroup = nIndexGroup;
            this.nIndexOffset = nIndexOffset;
            this.cbLength = cbLength;
            this.pData = pData;
        }
    }

    public class _DAdsOcxEvents_AdsWriteDoubleIndEvent {
        
        public int nInvokeId;
        public int nIndexGroup;
        public int nIndexOffset;
        public int cbLength;
        public double pData;
        
        public _DAdsOcxEvents_AdsWriteDoubleIndEvent(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, double pData) {
            this.nInvokeId = nInvokeId;
            this.nIndexGroup = nIndexGroup;
            this.nIndexOffset = nIndexOffset;
            this.cbLength = cbLength;
            this.pData = pData;
        }
    }

    public class _DAdsOcxEvents_AdsWriteStringIndEvent {
        
        public int nInvokeId;
        public int nIndexGroup;
        public int nIndexOffset;
        public int cbLength;
        public string pData;
        
        public _DAdsOcxEvents_AdsWriteStringIndEvent(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, string pData) {
            this.nInvokeId = nInvokeId;
            this.nIndexGroup = nIndexGroup;
            this.nIndexOffset = nIndexOffset;
            this.cbLength = cbLength;
            this.pData = pData;
        }
    }

    public class _DAdsOcxEvents_AdsReadLongIndEvent {
        
        public int nInvokeId;
        public int nIndexGroup;
        public int nIndexOffset;
        public int cbLength;
        
        public _DAdsOcxEvents_AdsReadLongIndEvent(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength) {
            this.nInvokeId = nInvokeId;
            this.nIndexGroup = nIndexGroup;
            this.nIndexOffset = nIndexOffset;
            this.cbLength = cbLength;
        }
    }

    public class _DAdsOcxEvents_AdsReadIntegerIndEvent {
        
        public int nInvokeId;
        public int nIndexGroup;
        public int nIndexOffset;
        public int cbLength;
        
        public _DAdsOcxEvents_AdsReadIntegerIndEvent(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength) {
            this.nInvokeId = nInvokeId;
            this.nIndexGroup = nIndexGroup;
            this.nIndexOffset = nIndexOffset;
            this.cbLength = cbLength;
        }
    }

    public class _DAdsOcxEvents_AdsReadDoubleIndEvent {
        
        public int nInvokeId;
        public int nIndexGroup;
        public int nIndexOffset;
        public int cbLength;
        
        public _DAdsOcxEvents_AdsReadDoubleIndEvent(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength) {
            this.nInvokeId = nInvokeId;
            this.nIndexGroup = nIndexGroup;
            this.nIndexOffset = nIndexOffset;
            this.cbLength = cbLength;
        }
    }

    public class _DAdsOcxEvents_AdsReadStringIndEvent {
        
        public int nInvokeId;
        public int nIndexGroup;
        public int nIndexOffset;
        public int cbLength;
        
        public _DAdsOcxEvents_AdsReadStringIndEvent(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength) {
            this.nInvokeId = nInvokeId;
            this.nIndexGroup = nIndexGroup;
            this.nIndexOffset = nIndexOffset;
            this.cbLength = cbLength;
        }
    }

    /// <summary>
    /// The read Conf classes mirror the write Ind classes: they drop index group and offset, add
    /// nResult, and type pData to match each method.
    /// </summary>
    public class _DAdsOcxEvents_AdsReadLongConfEvent {
        
        public int nInvokeId;
        public int nResult;
        public int cbLength;
        public int pData;
        
        public _DAdsOcxEvents_AdsReadLongConfEvent(int nInvokeId, int nResult, int cbLength, int pData) {
            this.nInvokeId = nInvokeId;
            this.nResult = nResult;
            this.cbLength = cbLength;
            this.pData = pData;
        }
    }

    public class _DAdsOcxEvents_AdsReadIntegerConfEvent {
        
        public int nInvokeId;
        public int nResult;
        public int cbLength;
        public short pData;
        
        public _DAdsOcxEvents_AdsReadIntegerConfEvent(int nInvokeId, int nResult, int cbLength, short pData) {
            this.nInvokeId = nInvokeId;
            this.nResult = nResult;
            this.cbLength = cbLength;
            this.pData = pData;
        }
    }

    public class _DAdsOcxEvents_AdsReadDoubleConfEvent {
        
        public int nInvokeId;
        public int nResult;
        public int cbLength;
        public double pData;
        
        public _DAdsOcxEvents_AdsReadDoubleConfEvent(int nInvokeId, int nResult, int cbLength, double pData) {
            this.nInvokeId = nInvokeId;
            this.nResult = nResult;
            this.cbLength = cbLength;
            this.pData = pData;
        }
    }

    /// <summary>
    /// pData is a string here. cbLength is kept beside it and is not compared with the string's
    /// Length.
    /// </summary>
    public class _DAdsOcxEvents_AdsReadStringConfEvent {
        
        public int nInvokeId;
        public int nResult;
        public int cbLength;
        public string pData;
        
        public _DAdsOcxEvents_AdsReadStringConfEvent(int nInvokeId, int nResult, int cbLength, string pData) {
            this.nInvokeId = nInvokeId;
            this.nResult = nResult;
            this.cbLength = cbLength;
            this.pData = pData;
        }
    }

    public class _DAdsOcxEvents_AdsAmsTimeoutEvent {
        
        public int nInvokeId;
        
        public _DAdsOcxEvents_AdsAmsTimeoutEvent(int nInvokeId) {
            this.nInvokeId = nInvokeId;
        }
    }

    /// <summary>
    /// Unlike most classes here, this one and the ConnectError class carry no invoke id, only the
    /// index pair.
    /// </summary>
    public class _DAdsOcxEvents_AdsAmsConnectTimeoutEvent {
        
        public int indexGroup;
        public int indexOffset;
        
        public _DAdsOcxEvents_AdsAmsConnectTimeoutEvent(int indexGroup, int indexOffset) {
            this.indexGroup = indexGroup;
            this.indexOffset = indexOffset;
        }
    }

    public class _DAdsOcxEvents_AdsConnectErrorEvent {
        
        public int indexGroup;
        public int indexOffset;
        public int errorCode;
        
        public _DAdsOcxEvents_AdsConnectErrorEvent(int indexGroup, int indexOffset, int errorCode) {
            this.indexGroup = indexGroup;
            this.indexOffset = indexOffset;
            this.errorCode = errorCode;
        }
    }

    /// <summary>
    /// Like the other read Conf classes, but pData is a float, matching the ref float parameter of
    /// AdsReadSingleConf.
    /// </summary>
    public class _DAdsOcxEvents_AdsReadSingleConfEvent {
        
        public int nInvokeId;
        public int nResult;
        public int cbLength;
        public float pData;
        
        public _DAdsOcxEvents_AdsReadSingleConfEvent(int nInvokeId, int nResult, int cbLength, float pData) {
            this.nInvokeId = nInvokeId;
            this.nResult = nResult;
            this.cbLength = cbLength;
            this.pData = pData;
        }
    }

    public class _DAdsOcxEvents_AdsReadConnectUpdateEvent {
        
        public int nIndexGroup;
        public int nIndexOffset;
        
        public _DAdsOcxEvents_AdsReadConnectUpdateEvent(int nIndexGroup, int nIndexOffset) {
            this.nIndexGroup = nIndexGroup;
            this.nIndexOffset = nIndexOffset;
        }
    }

    /// <summary>
    /// The only argument class whose state field uses the ADSSTATE enum rather than int.
    /// </summary>
    public class _DAdsOcxEvents_AdsServerStateChangedEvent {
        
        public ADSOCXLib.ADSSTATE nAdsState;
        public int nDeviceState;
        
        public _DAdsOcxEvents_AdsServerStateChangedEvent(ADSOCXLib.ADSSTATE nAdsState, int nDeviceState) {
            this.nAdsState = nAdsState;
            this.nDeviceState = nDeviceState;
        }
    }

    /// <summary>
    /// The constructor stores both strings without checks, so either may be null as far as this
    /// class is concerned.
    /// </summary>
    public class _DAdsOcxEvents_AdsLogNotificationEvent {
        
        public System.DateTime dateTime;
        public int nMs;
        public int dwMsgCtrl;
        public int nServerPort;
        public string szDeviceName;
        public string szLogMsg;
        
        public _DAdsOcxEvents_AdsLogNotificationEvent(System.DateTime dateTime, int nMs, int dwMsgCtrl, int nServerPort, string szDeviceName, string szLogMsg) {
            this.dateTime = dateTime;
            this.nMs = nMs;
            this.dwMsgCtrl = dwMsgCtrl;
            this.nServerPort = nServerPort;
            this.szDeviceName = szDeviceName;
            this.szLogMsg = szLogMsg;
        }
    }

    /// <summary>
    /// data and hUser are of type object, so handlers must cast them. Their runtime types are
    /// whatever the caller passes and are not constrained here.
    /// </summary>
    public class _DAdsOcxEvents_AdsReadConnectUpdateExEvent {
        
        public System.DateTime dateTime;
        public int nMs;
        public int hConnect;
        public object data;
        public object hUser;
        
        public _DAdsOcxEvents_AdsReadConnectUpdateExEvent(System.DateTime dateTime, int nMs, int hConnect, object data, object hUser) {
            this.dateTime = dateTime;
            this.nMs = nMs;
            this.hConnect = hConnect;
            this.data = data;
            this.hUser = hUser;
        }
    }

    /// <summary>
    /// Same shape as the Ex class above. The difference is that the multicaster copies data and
    /// hUser from this object back to its ref parameters.
    /// </summary>
    public class _DAdsOcxEvents_AdsReadConnectUpdateEx2Event {
        
        public System.DateTime dateTime;
        public int nMs;
        public int hConnect;
        public object data;
        public object hUser;
        
        public _DAdsOcxEvents_AdsReadConnectUpdateEx2Event(System.DateTime dateTime, int nMs, int hConnect, object data, object hUser) {
            this.dateTime = dateTime;
            this.nMs = nMs;
            this.hConnect = hConnect;
            this.data = data;
            this.hUser = hUser;
        }
    }

    /// <summary>
    /// Has the same fields as the Ex2 class and is used the same way, with both object fields
    /// written back.
    /// </summary>
    public class _DAdsOcxEvents_AdsReadConvertConnectUpdateEvent {
        
        public System.DateTime dateTime;
        public int nMs;
        public int hConnect;
        public object data;
        public object hUser;
        
        public _DAdsOcxEvents_AdsReadConvertConnectUpdateEvent(System.DateTime dateTime, int nMs, int hConnect, object data, object hUser) {
            this.dateTime = dateTime;
            this.nMs = nMs;
            this.hConnect = hConnect;
            this.data = data;
            this.hUser = hUser;
        }
    }
}
