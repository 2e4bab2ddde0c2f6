/*
 * Monitors a TwinCAT system's state over ADS. OnConnect creates one TcAdsClient on system port
 * 10000 of ClientNetId, and GetAdsState maps the state it reads to Start, Run, Stop or Config.
 * After construction, adsState changes only in SetAdsState, which updates SystemIsRunning and
 * raises TcAdsSystemStateChanged only on a real change. GetAdsState also decides whether the
 * polling timer runs and sets its interval; timer ticks re-read the state and call Reconnect on
 * Invalid. Router notifications force Stop or trigger a fresh GetAdsState. Failures are reported
 * through the Error event instead of being thrown from Connect.
 */
using System;
using System.ComponentModel;
using System.ServiceProcess;
using HMI.Core.Events;
using HMI.Core.DiagnosticUtilities;
using HMI.Core.DataUtilities;
using TwinCAT.Ads;
using System.Timers;

namespace HMI.Core.AdsConnectivity
{
    public class TcAdsSystem : IDisposable
    {
        #region members

        /// <summary>
        /// Created lazily in OnConnect and set back to null after a failed connect or a disposing
        /// disconnect, so null means no client exists yet.
        /// </summary>
        TcAdsClient adsSystemClient;
        /// <summary>
        /// Starts as Suspend, which none of the mapped states equal, so the first real state read
        /// always counts as a change and raises the event.
        /// </summary>
        AdsState adsState;

        private bool disposed;
        /// <summary>
        /// Net id the current client was connected with; Reconnect compares it with ClientNetId to
        /// decide whether the client must be recreated.
        /// </summary>
        private string systemNetId;
        /// <summary>
        /// Polls a remote target's state; GetAdsState lengthens its Interval on sync timeouts, and
        /// each tick runs TmrRemoteAds_Elapsed.
        /// </summary>
        private Timer tmrRemoteAds;

        private const int TimerRemoteControlInterval = 3000;
        private const int TimerRemoteTimeoutMax = 20000;
        private int tmrInterval;
        #endregion

        #region events

        public event EventHandler<ErrorEventArgs> Error;

        /// <summary>
        /// Raised from SetAdsState only when the stored state actually changes.
        /// </summary>
        public event EventHandler<TcAdsStateChangedEventArgs> TcAdsSystemStateChanged;

        /// <summary>
        /// Raised from the timer on every tick that reads Run, even when the stored state was
        /// already Run.
        /// </summary>
        public event EventHandler<TcAdsStateChangedEventArgs> TcAdsSystemRemoteIsRunning;

        #endregion

        #region properties

        // netId of the target PC
        public string ClientNetId { get; set; }

        // portNr of the twincat engine to connect to
        public int ClientPortNo { get; set; }
        public AdsState AdsSystemState { get { return adsState; } }
        /// <summary>
        /// True when the stored state is Start, Run or Config; set only in SetAdsState.
        /// </summary>
        public bool SystemIsRunning { get; private set; }
        /// <summary>
        /// Fixed port of the TwinCAT system service; OnConnect always connects here, never to
        /// ClientPortNo.
        /// </summary>
        public int SystemPortNo { get { return 10000; } }
        public TcAdsClient TcAdsSystemClient { get { return adsSystemClient; } }
        public string SystemVersionString { get; private set; }
        /// <summary>
        /// Passed to the timer in GetAdsState, so when it is set, timer ticks are marshalled onto
        /// this object's thread.
        /// </summary>
        public ISynchronizeInvoke SynchronizingObject { get; set; }      
        public bool IsLocal
        {
            get
            {
                // Dereferences the client, so it can only be read after OnConnect has created it;
                // an empty net id counts as local.
                return ((adsSystemClient.IsLocal) || (string.IsNullOrWhiteSpace(ClientNetId)));
            }
        }
        public bool IsConnected
        {
            get 
            {
                if (adsSystemClient == null)
                    return false;
                // A local client reports its connection flag directly; a remote one counts as
                // connected only when a state read returns Run or Config, and any exception during
                // that read means not connected.
                if (adsSystemClient.IsLocal)
                    return adsSystemClient.IsConnected;
                else
                {
                    try
                    {
                        StateInfo stateInfo;
                        adsSystemClient.TryReadState(out stateInfo);
                        return ((stateInfo.AdsState == AdsState.Run) || (stateInfo.AdsState == AdsState.Config));
                    }
                    catch
                    {
                        return false;
                    }
                }
            }
        }
        #endregion

        #region constructor

        public TcAdsSystem() 
            : this("", 0)
        {
        }

        public TcAdsSystem(string netId, int clientPortNo) 
        {
            // A blank net id is stored as an empty string, which IsLocal treats as the local
            // system.
            if (string.IsNullOrWhiteSpace(netId)) ClientNetId = "";
            else ClientNetId = netId;
            ClientPortNo = clientPortNo;

            systemNetId = "";
            adsState = AdsState.Suspend;
            SystemVersionString = "";

            // The timer is only configured here; GetAdsState starts or stops it after the first
            // state read.
            tmrRemoteAds = new Timer(TimerRemoteControlInterval);
            tmrRemoteAds.AutoReset = true;
            tmrRemoteAds.Elapsed += TmrRemoteAds_Elapsed;
            tmrInterval = TimerRemoteControlInterval;
        }

        #endregion

        #region IDispose
        public virtual void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            // The flag turns every Dispose call after the first into a no-op.
            if (!disposed)
            {
                disposed = true;
                // Passing true stops the timer, sets the state to Stop (raising the change event)
                // and disposes the client.
                Disconnect(true);
            }
        }
        #endregion

        #region methods
        public bool Connect()
        {
            return OnConnect();
        }

        public bool Connect(int clientPortNo)
        {
            // ClientPortNo is not used for the connection itself; in this class it only feeds the
            // condition in TmrRemoteAds_Elapsed.
            ClientPortNo = clientPortNo;
            return OnConnect();
        }

        private bool OnConnect()
        {
            bool result = false;

            try
            {
                // An existing client is reused, so a repeated Connect only re-reads the state; a
                // changed ClientNetId takes effect only once the client has been disposed and
                // nulled.
                if (adsSystemClient == null)
                {
                    adsSystemClient = new TcAdsClient();
                    systemNetId = ClientNetId;
                    try
                    {
                        adsSystemClient.Connect(systemNetId, SystemPortNo);
                    }
                    catch
                    {
                        // A failed connect leaves no half-built client behind, so the next Connect
                        // starts fresh; the rethrow reaches the outer catch, which raises Error
                        // and returns false.
                        adsSystemClient.Dispose();
                        adsSystemClient = null;
                        throw;
                    }
                    // Timeout in milliseconds for synchronous ADS calls such as the state reads
                    // that follow.
                    adsSystemClient.Timeout = 500;
                    // Removing before adding keeps the handler from being attached twice to the
                    // same client.
                    adsSystemClient.AmsRouterNotification -= TcSystemClient_AmsRouterNotification;
                    adsSystemClient.AmsRouterNotification += TcSystemClient_AmsRouterNotification;
                }

                StateInfo stateInfo;
                AdsErrorCode errorCode = adsSystemClient.TryReadState(out stateInfo);

                // Updates the state, version string and timer; its return value is discarded, so
                // Connect returns true even when the target is stopped.
                GetAdsState();
                result = true;

            }
            catch (Exception ex)
            {
                result = false;
                OnError(new ErrorEventArgs("Error connecting to TwinCAT system port (10000)!", ex));
            }
             return result;
        }

        private void Disconnect(bool disconnectAdsClient)
        {
            try
            {
                tmrRemoteAds.Stop();

                // Raises TcAdsSystemStateChanged unless the state is already Stop.
                SetAdsState(AdsState.Stop);

                // With false the client stays connected and only the timer and state are reset.
                if ((adsSystemClient != null) && (disconnectAdsClient))
                {
                    adsSystemClient.AmsRouterNotification -= TcSystemClient_AmsRouterNotification;
                    adsSystemClient.Dispose();
                    adsSystemClient = null;
                }
            }
            catch (Exception ex)
            {
                OnError(new ErrorEventArgs("Error disconnecting from TwinCAT system port (10000)!", ex));
            }
        }

        private void Reconnect()
        {
            // The client is rebuilt only when the target net id changed or the stored state is
            // Invalid; otherwise Connect reuses it and just reads the state again. Example: after
            // a tick stores Invalid, Disconnect(true) disposes the client and Connect creates a
            // new one for ClientNetId.
            Disconnect((systemNetId != ClientNetId) || (adsState == AdsState.Invalid));
            Connect();
        }

        private void Reconnect(int portNr, string netId)
        {
            // Sets the target before reconnecting, so a net id different from systemNetId forces a
            // new client.
            ClientPortNo = portNr;
            ClientNetId = netId;
            Reconnect();
        }

        /// <summary>
        /// Needs an existing client; only AdsErrorException is caught here, so other exceptions
        /// pass to the caller.
        /// </summary>
        private bool GetAdsState()
        {
            bool result = false;

            try
            {
                StateInfo stateInfo;
                // The error code drives the polling back-off below; the switch maps whatever state
                // came back, even when the read failed.
                AdsErrorCode errorCode = adsSystemClient.TryReadState(out stateInfo);
                // Any state other than Start, Run, Stop and Config is stored as Stop; only Run and
                // Config make the method return true.
                switch (stateInfo.AdsState)
                {
                    case AdsState.Start:
                        SetAdsState(AdsState.Start);
                        break;

                    case AdsState.Run:
                        // The version string is refreshed only when the system is in Run.
                        SystemVersionString = ReadDeviceInfoString();
                        SetAdsState(AdsState.Run);
                        result = true;
                        break;

                    case AdsState.Stop:
                        SetAdsState(AdsState.Stop);
                        break;

                    case AdsState.Config:
                        SetAdsState(AdsState.Config);
                        result = true;
                        break;

                    default:
                        SetAdsState(AdsState.Stop);
                        break;
                }

                // Each sync timeout adds 3000 ms: 3000, 6000, 9000, up to 18000, then 21000 is
                // clamped to 20000; any other result resets the interval to 3000.
                if (errorCode == AdsErrorCode.ClientSyncTimeOut)
                {
                    tmrRemoteAds.Interval += Constants.TimerRemoteControlInterval;  // try again later
                    if (tmrRemoteAds.Interval >= Constants.TimerRemoteTimeoutMax)
                    {
                        tmrRemoteAds.Interval = Constants.TimerRemoteTimeoutMax;
                    }
                }
                else tmrRemoteAds.Interval = Constants.TimerRemoteControlInterval;  // normal syncing ... start syncing

                tmrRemoteAds.SynchronizingObject = SynchronizingObject;
                
                // Polling runs for any remote target and for a local one whose read failed; a
                // local target with a clean read has the timer stopped and relies on router
                // notifications.
                if ((!IsLocal) || (errorCode != AdsErrorCode.NoError))
                    tmrRemoteAds.Start();
                else if ((IsLocal) && (errorCode == AdsErrorCode.NoError))
                    tmrRemoteAds.Stop();
            }
            catch (AdsErrorException ex)
            {
                OnError(new ErrorEventArgs(ex));
            }

            return result;
        }

        private bool SetAdsState(AdsState state)
        {
            // Setting the same state again raises no event and returns false.
            if (adsState == state)
                return false;
            else 
            {
                adsState = state;
                SystemIsRunning = ((adsState == AdsState.Start) || (adsState == AdsState.Run) || (adsState == AdsState.Config));

                OnTcAdsSystemStateChanged(new TcAdsStateChangedEventArgs(state));
                return true;
            }
        }

        /// <summary>
        /// Builds text such as "Sys V3.1 (Build 4024)" from name Sys, version 3, revision 1 and
        /// build 4024; on failure it raises Error and returns an empty string.
        /// </summary>
        private string ReadDeviceInfoString()
        {            
            string text = "";

            try
            {
                DeviceInfo deviceInfo = adsSystemClient.ReadDeviceInfo();
                text = deviceInfo.Name.ToString() +
                       " V" + deviceInfo.Version.Version.ToString() +
                       "." + deviceInfo.Version.Revision +
                       " (Build " + deviceInfo.Version.Build + ")";
            }
            catch (Exception ex)
            {
                OnError(new ErrorEventArgs("Error during reading device info!", ex));
            }

            return text;
        }

        #endregion


        #region events

        private void TmrRemoteAds_Elapsed(object sender, ElapsedEventArgs e)
        {
            // && binds tighter than ||, so a tick polls when both a net id and a non-zero port are
            // set, or whenever the stored state is Stop.
            if ((!string.IsNullOrEmpty(ClientNetId)) && (ClientPortNo != 0) || (AdsSystemState == AdsState.Stop))
            {
                try
                {
                    StateInfo stateInfo;
                    // If the client is null or the read throws, the empty catch drops the tick and
                    // the next one tries again.
                    adsSystemClient.TryReadState(out stateInfo);

                    switch (stateInfo.AdsState)
                    {
                        case AdsState.Invalid:   //if the system was disconnected or rebooted, re-connect to get system info
                            // Storing Invalid first makes Reconnect dispose and recreate the
                            // client.
                            SetAdsState(AdsState.Invalid);
                            Reconnect();
                            break;
                        // Transitional states leave the stored state unchanged until a later tick.
                        case AdsState.Idle:
                        case AdsState.Reset:
                        case AdsState.Init:
                        case AdsState.Start:
                            break;
                        case AdsState.Run:
                            OnTcAdsSystemRemoteIsRunning(new TcAdsStateChangedEventArgs(stateInfo.AdsState));
                            SetAdsState(AdsState.Run);
                            break;
                        case AdsState.Stop:
                            SetAdsState(AdsState.Stop);
                            break;
                        case AdsState.Config:
                            SetAdsState(AdsState.Config);
                            break;
                    }
                }
                catch 
                {
                }
            }
        }

        /// <summary>
        /// On router Stop or Removed the state becomes Stop; on Start the real state is re-read and
        /// the timer reconfigured; other router states are ignored.
        /// </summary>
        private void TcSystemClient_AmsRouterNotification(object sender, AmsRouterNotificationEventArgs e)
        {
            switch(e.State)
            {
                case AmsRouterState.Stop:
                    SetAdsState(AdsState.Stop);
                    break;
                case AmsRouterState.Start:
                    GetAdsState();
                    break;
                case AmsRouterState.Removed:
                    SetAdsState(AdsState.Stop);
                    break;
            }
        }

        protected virtual void OnError(ErrorEventArgs e)
        {
            // Copying the delegate first means a handler removed on another thread between the
            // null check and the call cannot cause a null reference.
            EventHandler<ErrorEventArgs> handler = Error;
            if (handler != null)
            {
                handler(this, e);
            }
        }

        protected virtual void OnTcAdsSystemStateChanged(TcAdsStateChangedEventArgs e)
        {
            // Same local-copy pattern as OnError.
            EventHandler<TcAdsStateChangedEventArgs> handler = TcAdsSystemStateChanged;

            if (handler != null)
            {
                handler(this, e);
            }
        }

        protected virtual void OnTcAdsSystemRemoteIsRunning(TcAdsStateChangedEventArgs e)
        {
            // Same local-copy pattern as OnError.
            EventHandler<TcAdsStateChangedEventArgs> handler = TcAdsSystemRemoteIsRunning;

            if (handler != null)
            {
                handler(this, e);
            }
        }
        #endregion

        /// <summary>
        /// Returns the text before the first null character, e.g. "ABC\0xyz" gives "ABC"; input
        /// without a null character gives an empty string, not the whole input.
        /// </summary>
        public string GetString(string tmp)
        {
            int endIndex = tmp.IndexOf('\0');

            if(endIndex != -1)
            {
                return tmp.Substring(0, endIndex);
            }
            return "";
        }

        
    }
}
