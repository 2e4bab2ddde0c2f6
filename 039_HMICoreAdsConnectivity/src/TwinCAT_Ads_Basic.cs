/*
 * Keeps an ADS client on a target's system port (10000) and tracks that system's state, and drives
 * one NC axis through a second client. TcAdsSystem does nothing until Connect is called: OnConnect
 * opens the client, and GetAdsState reads the state, stores it through SetAdsState and starts or
 * stops a polling timer. After that, the timer callback and the router notification handler update
 * the same adsState and raise events, and on an Invalid reading the timer tears the client down
 * and reconnects. TcAxis connects its own client in the constructor, subscribes to the axis
 * position, reads four parameters and writes manual start commands.
 */
using System;
using System.Linq;
using System.ComponentModel;
using System.Timers;

using TwinCAT.Ads;

using HMI.Core.Events;
using HMI.Core.AdsConnectivity;

namespace HMI.Core.AdsConnectivity {
    /// <summary>
    /// Several threads share one state cache (adsState, SystemIsRunning) and one client: the
    /// caller, the timer's Elapsed handler (thread pool unless SynchronizingObject is set) and the
    /// router notification. Every state change goes through SetAdsState, so TcAdsSystemStateChanged
    /// is raised only when the value really differs.
    /// </summary>
    public class TcAdsSystem : IDisposable {

        #region System events

        /// <summary>
        /// Raised instead of throwing for connect, disconnect, state-read and device-info failures,
        /// so callers must subscribe to see them.
        /// </summary>
        public event EventHandler<ErrorEventArgs> Error;
        public event EventHandler<TcAdsStateChangedEventArgs> TcAdsSystemStateChanged;
        /// <summary>
        /// Raised on every timer tick that reads Run, even when the state was already Run, unlike
        /// TcAdsSystemStateChanged.
        /// </summary>
        public event EventHandler<TcAdsStateChangedEventArgs> TcAdsSystemRemoteIsRunning;
        #endregion

        /// <summary>
        /// Null before the first Connect and again after Disconnect(true); a later Connect creates
        /// a new instance.
        /// </summary>
        private TcAdsClient			adsSystemClient;
        private object				clientLock = new object();
		private AdsState			adsState;
        /// <summary>
        /// Net id the client was last connected to, compared with ClientNetId in Reconnect to
        /// decide whether the client must be replaced.
        /// </summary>
        private AmsNetId			systemNetId;

        bool disposed;

        /// <summary>
        /// Polls a remote or failing system: it starts at 3000 and grows by 3000 on each sync
        /// timeout seen in GetAdsState, capped at 20000.
        /// </summary>
        private Timer tmrRemoteAds;
        private const int TimerRemoteControlInterval = 3000;
        private const int TimerRemoteTimeoutMax = 20000;
        int tmrInterval;

        #region Properties
        public AmsNetId ClientNetId { get; set; }
        /// <summary>
        /// Within this class the port is only read by the timer check; connections always use
        /// SystemPortNo.
        /// </summary>
        public int ClientPortNo { get; set; }
        public AdsState AdsSystemState              { get { return adsState; } }
        /// <summary>
        /// True for Start, Run and Config, recomputed in SetAdsState.
        /// </summary>
        public bool SystemIsRunning                 { get; private set; }
		public int SystemPortNo						{ get { return 10000; } }
        public TcAdsClient TcAdsSystemClient		{ get { return adsSystemClient;} }
        public string SystemVersionString           { get; private set; }
        public System.ComponentModel.ISynchronizeInvoke SynchronizingObject { get; set; }

        /// <summary>
        /// Needs a client, so it throws until Connect has created one.
        /// </summary>
        public bool IsLocal {
            get {
                return this.adsSystemClient.IsLocal || this.ClientNetId.IsLocal;
            }
        }
        public bool IsConnected {
            get {
                // The timer's reconnect disposes and drops the client only under this lock.
                lock(this.clientLock) {
                    if(this.adsSystemClient == null)
                        return false;
                    // For a local target the client's own connection flag is enough; a remote one
                    // counts as connected only if a state read returns Run or Config, and a thrown
                    // read reports false.
                    if(this.adsSystemClient.IsLocal) {
                        return this.adsSystemClient.IsConnected;
                    } else {
                        try {
                            StateInfo st;
                            this.adsSystemClient.TryReadState(out st);
                            return st.AdsState == AdsState.Run || st.AdsState == AdsState.Config;
                        }
                        catch {
                            return false;
                        }
                    }
                }
            }
        }

        #endregion

        #region Constructor

        /// <summary>
        /// Targets the local system with port 0; with port 0 the timer only acts while the cached
        /// state is Stop.
        /// </summary>
        public TcAdsSystem()
            : this(AmsNetId.Local, 0) {
        }

        /// <summary>
        /// A blank or unparsable net id falls back to the local id instead of failing.
        /// </summary>
        public TcAdsSystem(string netId, int clientPortNo) {
            if(string.IsNullOrWhiteSpace(netId))
                this.ClientNetId = AmsNetId.Local;
            else {
                AmsNetId newNetId;
                if(AmsNetId.TryParse(netId, out newNetId))
                    this.ClientNetId = newNetId;
                else
                    this.ClientNetId = AmsNetId.Local;
            }
            this.ClientPortNo = clientPortNo;

            // Only sets defaults and builds the timer unstarted; no connection is made until
            // Connect.
            this.Initialize();
        }

        public TcAdsSystem(AmsNetId netId, int clientPortNo) {
            if(netId != null)
                this.ClientNetId = netId;
            else
                this.ClientNetId = AmsNetId.Local;
            this.ClientPortNo = clientPortNo;

            this.Initialize();
        }

        /// <summary>
        /// State starts as Suspend, so the first state read always differs and raises
        /// TcAdsSystemStateChanged.
        /// </summary>
        private void Initialize() {
            systemNetId = AmsNetId.Empty;
			adsState = AdsState.Suspend;
			this.SystemVersionString = "";

            // Remote connection monitoring timer
            tmrRemoteAds = new Timer(TimerRemoteControlInterval);
            tmrRemoteAds.AutoReset = true;
            tmrRemoteAds.Elapsed += new ElapsedEventHandler(TmrRemoteAds_Elapsed);
            tmrInterval = TimerRemoteControlInterval;
        }

        /// <summary>
        /// Stops polling, sets Stop (raising the event if it changes) and disposes the client
        /// through Disconnect(true).
        /// </summary>
        public virtual void Dispose() {
            // Dispose of unmanaged resources.
            Dispose(true);

            GC.SuppressFinalize(this);

        }

        /// <summary>
        /// The finalizer path only marks the object disposed and leaves the client untouched.
        /// </summary>
        private void Dispose(bool disposing) {
            if(!this.disposed) {
                if(disposing) {
                    Disconnect(true);
                }

                disposed = true;
            }
        }

        /// <summary>
        /// Runs only if Dispose was never called, because Dispose suppresses finalization.
        /// </summary>
        ~TcAdsSystem() {
            Dispose(false);
        }

        #endregion

        #region Connectivity

        public bool Connect() {
            return OnConnect();
        }
        public bool Connect(int clientPortNo) {
            this.ClientPortNo = clientPortNo;
            return OnConnect();
        }
		/// <summary>
		/// Unlike the string constructor, this parses with new AmsNetId and has no fallback to the
		/// local id.
		/// </summary>
		public bool Connect(string netId, int clientPortNo) {
			this.ClientNetId = new AmsNetId(netId);
            this.ClientPortNo = clientPortNo;
            return OnConnect();
        }
        public bool Connect(AmsNetId netId, int clientPortNo) {
            this.ClientNetId = netId;
            this.ClientPortNo = clientPortNo;
            return OnConnect();
        }

        /// <summary>
        /// Returns true once the client connected and the state read ran; the target's state itself
        /// is reported through AdsSystemState and events, not this result.
        /// </summary>
        private bool OnConnect() {
            bool success = false;
            try {
                // An existing client is reused, so after Reconnect keeps the client it is
                // connected again to the current ClientNetId.
                if(this.adsSystemClient == null) {
                    this.adsSystemClient = new TcAdsClient();
                }
				// Recorded before connecting, so Reconnect compares against the id this attempt
				// used.
				this.systemNetId = this.ClientNetId;
                this.adsSystemClient.Connect(this.systemNetId, this.SystemPortNo);

                // Tweak: Shorter Timeout:
                this.adsSystemClient.Timeout = 500;

                // Attach AdsRouter Notification Callback
                this.adsSystemClient.AmsRouterNotification -= new AmsRouterNotificationEventHandler(TcSystemClient_AmsRouterNotification);
                // The handler is removed before it is added so that repeated Connect calls on a
                // reused client leave exactly one subscription.
                this.adsSystemClient.AmsRouterNotification += new AmsRouterNotificationEventHandler(TcSystemClient_AmsRouterNotification);

                StateInfo si;
                AdsErrorCode err = this.adsSystemClient.TryReadState(out si);
                GetAdsState();

                success = true;
            }
            catch(Exception e) {
                success = false;
                OnError(new ErrorEventArgs("Error connecting to TwinCAT system port (10000)!", e));
            }
            return success;
        }

        /// <summary>
        /// Stopping the timer first keeps ticks from reading a client that is about to be disposed;
        /// with false the client stays and only the state drops to Stop.
        /// </summary>
        private void Disconnect(bool disconnectAdsClient) {
            try {
                tmrRemoteAds.Stop();

                // This raises TcAdsSystemStateChanged with Stop unless the state was already Stop.
                this.SetAdsState(AdsState.Stop);

                lock(this.clientLock) {
                    if(this.adsSystemClient != null && disconnectAdsClient) {
                        // Remove Notification Callback
                        this.adsSystemClient.AmsRouterNotification -= new AmsRouterNotificationEventHandler(TcSystemClient_AmsRouterNotification);

                        // Dispose AdsClient
                        this.adsSystemClient.Dispose();
                        this.adsSystemClient = null;
                    }
                }
            }
            catch(Exception e) {
                OnError(new ErrorEventArgs("Error disconnecting from TwinCAT system port (10000)!", e));
            }
        }

        /// <summary>
        /// In the shown code this runs only after the timer stored Invalid, so the condition is
        /// true and the old client is disposed before Connect builds a new one.
        /// </summary>
        private void Reconnect() {
            Disconnect(this.systemNetId != this.ClientNetId || this.adsState == AdsState.Invalid);
            Connect();
        }

        /// <summary>
        /// Returns true only for Run or Config; Run also refreshes SystemVersionString, and any
        /// state other than Start, Run, Stop and Config is stored as Stop.
        /// </summary>
        private bool GetAdsState() {
            bool result = false;
            try {
                StateInfo si;
                AdsErrorCode err = this.adsSystemClient.TryReadState(out si);
                switch(si.AdsState) {
                    case AdsState.Start: {
						SetAdsState(AdsState.Start);
                        break;
                    }
                    case AdsState.Run: {
                        SystemVersionString = this.ReadDeviceInfoString();
						SetAdsState(AdsState.Run);
                        result = true;
                        break;
                    }
                    case AdsState.Stop: {
                        // Remote System is in stop mode
						SetAdsState(AdsState.Stop);
                        break;
                    }
                    case AdsState.Config: {
                        // Remote System is in configure mode !!
						SetAdsState(AdsState.Config);
                        result = true;
                        break;
                    }
                    default: {
						SetAdsState(AdsState.Stop);
                        break;
                    }
                }

                // Backoff on the error code: each ClientSyncTimeOut adds 3000, so 3000 becomes
                // 6000, 9000 and so on, and the sixth timeout in a row gives 21000, clamped to
                // 20000; any other code resets to 3000.
                switch(err) {
                    case AdsErrorCode.ClientSyncTimeOut: {
                        this.tmrRemoteAds.Interval += TimerRemoteControlInterval;
                        if(this.tmrRemoteAds.Interval >= TimerRemoteTimeoutMax) {
                            this.tmrRemoteAds.Interval = TimerRemoteTimeoutMax;
                        }
                        break;
                    }
                    default: {
                        this.tmrRemoteAds.Interval = TimerRemoteControlInterval;
                        break;
                    }
                }
                this.tmrRemoteAds.SynchronizingObject = SynchronizingObject;
                // A remote target is always polled; a local one is polled only after an error
                // other than DeviceServiceNotSupported, and polling stops on a clean local read. A
                // local DeviceServiceNotSupported leaves the timer as it was.
                if( !this.IsLocal || (err != AdsErrorCode.NoError && err != AdsErrorCode.DeviceServiceNotSupported) )
                    this.tmrRemoteAds.Start();
                else if(this.IsLocal && err == AdsErrorCode.NoError)
                    this.tmrRemoteAds.Stop();
            }
            catch(AdsErrorException e) {
                OnError(new ErrorEventArgs(e));
            }
            return result;
        }


		/// <summary>
		/// Returns false and raises nothing when the state is unchanged, so handlers see each
		/// transition once.
		/// </summary>
		private bool SetAdsState(AdsState state) {
            if(this.adsState == state)
				return false;
			
			this.adsState = state;

			this.SystemIsRunning = this.adsState == AdsState.Start ||
				this.adsState == AdsState.Run || 
				this.adsState == AdsState.Config;

			OnTcAdsSystemStateChanged(new TcAdsStateChangedEventArgs(state));
            return true;
        }
        /// <summary>
        /// Formats name, version, revision and build; for example version 2, revision 5, build 17
        /// gives "Name V2.5 (Build 17)". On failure it raises Error and returns an empty string.
        /// </summary>
        private string ReadDeviceInfoString() {
            string deviceInfoString = "";
            try {
                DeviceInfo info = this.adsSystemClient.ReadDeviceInfo();
                deviceInfoString = info.Name.ToString() + " V" + info.Version.Version + "." + info.Version.Revision + " (Build " +
                    info.Version.Build + ")";
            }
            catch(Exception e) {
                OnError(new ErrorEventArgs("Error during reading device info!", e));
            }
            return deviceInfoString;
        }

        #endregion

        #region Event Handler

        /// <summary>
        /// Exceptions here are swallowed, so a failing poll leaves the cached state as it was until
        /// the next tick.
        /// </summary>
        private void TmrRemoteAds_Elapsed(object sender, ElapsedEventArgs e) {

            // By operator precedence this is (net id set and port non-zero) or cached state Stop,
            // so a zero port still polls while the system is believed stopped.
            if((!(ClientNetId == null)) && (ClientPortNo != 0) || AdsSystemState == AdsState.Stop) {

                    try {
                        StateInfo state;
                        adsSystemClient.TryReadState(out state);

                        switch(state.AdsState) {
							// Invalid is stored before Reconnect so that Reconnect sees it and
							// replaces the client.
							case AdsState.Invalid: {
								this.SetAdsState(AdsState.Invalid);
								Reconnect();
								break;
							}
                            case AdsState.Idle:
                            case AdsState.Reset:
                            case AdsState.Init:
                            case AdsState.Start: {
                                // Ignore Remote System startup modes
                                break;
                            }
                            // Start and the earlier startup states are skipped above, so the
                            // cached state keeps its previous value until Run, Stop or Config is
                            // read.
                            case AdsState.Run: {
                                // Remote System is in run mode !!
                                OnTcAdsSystemRemoteIsRunning(new TcAdsStateChangedEventArgs(state.AdsState));
								this.SetAdsState(AdsState.Run);
                                break;
                            }
                            case AdsState.Stop: {
                                // Remote System is in stop mode
								this.SetAdsState(AdsState.Stop);
                                break;
                            }
                            case AdsState.Config: {
                                // Remote System is in configure mode !!
								this.SetAdsState(AdsState.Config);
                                break;
                            }
                        }
                    }
                    catch {
                        // Be silent!
                    }
            }
        }

        /// <summary>
        /// Router Stop and Removed map straight to Stop; router Start needs a fresh read, which
        /// also re-arms or stops the timer. Other router states are ignored.
        /// </summary>
        private void TcSystemClient_AmsRouterNotification(object sender, AmsRouterNotificationEventArgs e) {
            switch(e.State) {
                case AmsRouterState.Stop: {
					this.SetAdsState(AdsState.Stop);
                    break;
                }
                case AmsRouterState.Start: {
                    GetAdsState();
                    break;
                }
                case AmsRouterState.Removed: {
					this.SetAdsState(AdsState.Stop);
                    break;
                }
            }
        }

        #endregion

        #region Error handling

        protected virtual void OnError(ErrorEventArgs e) {
            EventHandler<ErrorEventArgs> handler = Error;
            if(handler != null) {
                handler(this, e);
            }
        }

        protected virtual void OnTcAdsSystemStateChanged(TcAdsStateChangedEventArgs e) {
            EventHandler<TcAdsStateChangedEventArgs> handler = TcAdsSystemStateChanged;
            if(handler != null) {
                handler(this, e);
            }
        }

        protected virtual void OnTcAdsSystemRemoteIsRunning(TcAdsStateChangedEventArgs e) {
            EventHandler<TcAdsStateChangedEventArgs> handler = TcAdsSystemRemoteIsRunning;
            if(handler != null) {
                handler(this, e);
            }
        }
        #endregion

        #region Helper

        /// <summary>
        /// Returns the text before the first NUL, for example "abc\0xyz" gives "abc"; a string with
        /// no NUL gives an empty string, not the whole text.
        /// </summary>
        public string GetString(string tmp) {
            int len = tmp.IndexOf('\0');
            if(len != -1) {
                return tmp.Substring(0, len);
            }
            return "";
        }

        #endregion

    }
}

namespace HMI.Core.AdsConnectivity.Achsen {
    /// <summary>
    /// Connects in every constructor, and holds one position notification for the current axis
    /// number while that number is between 1 and 254.
    /// </summary>
    public class TcAxis : IDisposable {

        #region AXIS constants

        /// <summary>
        /// Offsets within index group 0x4000 plus the axis number; for axis 3 that group is 0x4003.
        /// </summary>
        private enum ParamOffsets : int {
            AxisMinPos      = 0x1000D     ,
            AxisMaxPos      = 0x1000E     ,
            ManVeloSlow     = 0x0008      ,
            ManVeloFast     = 0x0009      ,
        }

        private enum StateOffsets : int {
            ActPos          = 0x10002     ,
        }

        #endregion

        /// <summary>
        /// Opened on port 501, remote only when a non-local net id was given.
        /// </summary>
        private TcAdsNcClient tcNcClient;

        /// <summary>
        /// 0 means no axis is selected: no notification is registered and Parameter keeps its
        /// defaults.
        /// </summary>
        int axisNo;
        AmsNetId clientNetId;

        bool disposed;

		#region Event definition
        public event EventHandler<AxisValuesChangedEventArgs> AxisValuesChanged;
		#endregion

		#region Constructor
		public TcAxis() {
            InitAdsClient();
            this.Parameter = new AxisParameter();
		}

		public TcAxis(int axisNo) {
            InitAdsClient();
            this.Parameter = new AxisParameter();

            // Numbers outside 1..254 are ignored without error, leaving the client connected but
            // unsubscribed.
            if(axisNo > 0 && axisNo < 255) {
                this.axisNo = axisNo;
                AddNotification();
                ReadParameter();
            }
		}

		/// <summary>
		/// clientNetId must be set before InitAdsClient, which reads it to choose between a remote
		/// and a local connection.
		/// </summary>
		public TcAxis(string amsNetId, int axisNo) {
            if(!string.IsNullOrWhiteSpace(amsNetId))
                clientNetId = new AmsNetId(amsNetId);

            InitAdsClient();
            this.Parameter = new AxisParameter();

            if(axisNo > 0 && axisNo < 255) {
                this.axisNo = axisNo;
                AddNotification();
                ReadParameter();
            }
		}
		#endregion

        #region Destructor / disposing

        public virtual void Dispose() {
            // Dispose of unmanaged resources.
            Dispose(true);

            GC.SuppressFinalize(this);
        }
        /// <summary>
        /// Removes the position notification for the current axis and then disposes the client; the
        /// finalizer path does neither.
        /// </summary>
        private void Dispose(bool disposing) {
            if(!this.disposed) {
                if(disposing) {
                    this.tcNcClient.DeleteAdsNotification(0x4100 + this.axisNo, 0x10002, new TcAdsValueChangedEventHandler(AxisPositionChanged));

                    // Dispose AdsClient
                    this.tcNcClient.Dispose();
                }

                this.disposed = true;
            }
        }


        #endregion

        #region Axis properties

        public AxisParameter Parameter { get; set; }
        /// <summary>
        /// Each of the four reads has its own try, so one failing value becomes 0 without affecting
        /// the others.
        /// </summary>
        private void ReadParameter() {
            double? val = 0D;

            if(this.Parameter == null)
                this.Parameter = new AxisParameter();

            try {
                val = (double?)this.tcNcClient.ReadAny(0x4000 + this.axisNo, (uint)ParamOffsets.AxisMinPos, typeof(double));
                if(val.HasValue)
                    this.Parameter.AxisMinPos = val.Value;
                else
                    this.Parameter.AxisMinPos = 0;
            }
            catch {
                this.Parameter.AxisMinPos = 0;
            }
            try {
                val = (double?)this.tcNcClient.ReadAny(0x4000 + this.axisNo, (uint)ParamOffsets.AxisMaxPos, typeof(double));
                if(val.HasValue)
                    this.Parameter.AxisMaxPos = val.Value;
                else
                    this.Parameter.AxisMaxPos = 0;
            }
            catch {
                this.Parameter.AxisMaxPos = 0;
            }

            try {
                val = (double?)this.tcNcClient.ReadAny(0x4000 + this.axisNo, (uint)ParamOffsets.ManVeloSlow, typeof(double));
                if(val.HasValue)
                    this.Parameter.ManVeloSlow = val.Value;
                else
                    this.Parameter.ManVeloSlow = 0;
            }
            catch {
                this.Parameter.ManVeloSlow = 0;
            }
            try {
                val = (double?)this.tcNcClient.ReadAny(0x4000 + this.axisNo, (uint)ParamOffsets.ManVeloFast, typeof(double));
                if(val.HasValue)
                    this.Parameter.ManVeloFast = val.Value;
                else
                    this.Parameter.ManVeloFast = 0;
            }
            catch {
                this.Parameter.ManVeloFast = 0;
            }
        }

        /// <summary>
        /// Switching axes removes the old notification first, so only the new axis raises
        /// AxisValuesChanged; an out-of-range value is ignored.
        /// </summary>
        public int AxisNo {
            get { return axisNo; }
            set {
                if(value > 0 && value < 255) {
                    if(axisNo > 0)
                        this.tcNcClient.DeleteAdsNotification(0x4100 + this.axisNo, 0x10002, new TcAdsValueChangedEventHandler(AxisPositionChanged));
                    axisNo = value;
                    AddNotification();
                    ReadParameter();
                }
            }
        }

        public double CurrentPosition { get; private set; }
        /// <summary>
        /// The value is unboxed as double, matching the type requested in AddNotification, and
        /// CurrentPosition is updated before the event is raised.
        /// </summary>
        void AxisPositionChanged(object sender, TcAdsNotificationItem notificationItem) {

            // Handle event
            if(notificationItem == null || notificationItem.NotificationEventArgs.Value == null)
                return;

            CurrentPosition = (double)notificationItem.NotificationEventArgs.Value;
            OnAxisValuesChanged(new AxisValuesChangedEventArgs(axisNo, this.CurrentPosition));
        }
        /// <summary>
        /// Watches 8 bytes at offset 0x10002 of group 0x4100 plus the axis number, for example
        /// 0x4103 for axis 3, sent on change with a cycle of 50.
        /// </summary>
        private void AddNotification() {
            this.tcNcClient.AddAdsNotification(
                0x4100 + this.axisNo,                   // indexGroup
                0x10002,                                // indexOffset
                8,                                      // length
                new TcAdsValueChangedEventHandler(AxisPositionChanged), // TcAdsValueChangedEventHandler
                50,                                     // cycle time
                AdsTransMode.OnChange,                  // AdsTransMode
                typeof(double)                          // type
            );
        }
        /// <summary>
        /// A null or local net id both use the local constructor.
        /// </summary>
        private void InitAdsClient() {
            if(clientNetId != null && !clientNetId.IsLocal)
                this.tcNcClient = new TcAdsNcClient(clientNetId, 501);
            else
                this.tcNcClient = new TcAdsNcClient(501);

            this.tcNcClient.Connect();
        }


        protected virtual void OnAxisValuesChanged(AxisValuesChangedEventArgs e) {
            EventHandler<AxisValuesChangedEventArgs> handler = AxisValuesChanged;
            if(handler != null) {
                handler(this, e);
            }
        }
        #endregion

        #region Axis methods
        /// <summary>
        /// negative selects StartType 4 and otherwise 3; the velocity is ManVeloSlow, which is 0 if
        /// its read failed.
        /// </summary>
        public void StartAxisManSlow(bool negative) {
            try {
                AxisStartConfig cfg;
                if(negative)
                    cfg = new AxisStartConfig() { StartType = 4, EndPos = 0, Velocity = this.Parameter.ManVeloSlow };
                else
                    cfg = new AxisStartConfig() { StartType = 3, EndPos = 0, Velocity = this.Parameter.ManVeloSlow };
                // Written to offset 32 of group 0x4200 plus the axis number; exceptions are
                // swallowed, so the caller gets no sign of failure.
                this.tcNcClient.WriteAny(0x4200 + this.axisNo, 32, cfg);
            }
            catch(Exception) {
            }
        }

        /// <summary>
        /// Same command as StartAxisManSlow with ManVeloFast as the velocity.
        /// </summary>
        public void StartAxisManFast(bool negative) {
            try {
                AxisStartConfig cfg;
                if(negative)
                    cfg = new AxisStartConfig() { StartType = 4, EndPos = 0, Velocity = this.Parameter.ManVeloFast };
                else
                    cfg = new AxisStartConfig() { StartType = 3, EndPos = 0, Velocity = this.Parameter.ManVeloFast };
                this.tcNcClient.WriteAny(0x4200 + this.axisNo, 32, cfg);
            }
            catch(Exception) {
            }
        }
        #endregion
    }



}
