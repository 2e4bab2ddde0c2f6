/*
 * Keeps an ADS connection to a target NetId and port by wrapping a TcAdsSystem, which reports
 * system state, and a TcAdsClient, which does the reads. Constructors fix NetId and Port and build
 * both clients. The Connect overloads first require one of two Windows services to be running,
 * rebuild the clients if an earlier Disconnect disposed them, then set the shared connect flag and
 * connect both clients. State events update the cached states, call virtual hooks and reconnect
 * when the target comes back, while Stop and Shutdown clear the flag. Errors are logged through
 * Logger when it is set and raised through the Error event.
 */
using System;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.ServiceProcess;
using HMI.Core.Events;
using HMI.Core.Interfaces;
using TwinCAT.Ads;

namespace HMI.Core.AdsConnectivity
{
    public class TcAdsConnection : IDisposable
    {
        /// <summary>
        /// These two service names are the only ones checked, both to choose a port in
        /// Connect(bool) and to allow any connection attempt.
        /// </summary>
        private const string Tc2Service = "TwinCAT System Service";
        private const string Tc3Service = "TcSysSrv";
        private TcAdsSystem adsSystemClient;
        protected TcAdsClient adsClient;
        private bool disposed;
        /// <summary>
        /// Set by DisconnectAdsClient; tells Connect(AmsNetId, int) to build fresh clients, because
        /// the current ones have been disposed.
        /// </summary>
        private bool clientsDisposed;
        /// <summary>
        /// ConnectAdsClient does nothing while this is false; it is set by Connect and cleared by
        /// Disconnect and by Stop or Shutdown events.
        /// </summary>
        private bool connect;
        public event EventHandler<ErrorEventArgs> Error;

        public AmsNetId NetId { get; set; }
        public int Port { get; set; }
        public AdsState AdsSystemState { get; private set; }
        public AdsState AdsClientState { get; private set; }
        public ILogger Logger { get; set; }

        /// <summary>
        /// Write-only: the value is stored on the system client, and Connect copies it onto a
        /// rebuilt client.
        /// </summary>
        public ISynchronizeInvoke SynchronizingObject
        {
            set
            {
                if (adsSystemClient != null)
                    adsSystemClient.SynchronizingObject = value;
            }
        }
        public bool DebugMode { get; set; }

        public TcAdsConnection() : this(AmsNetId.Empty, 0)
        {
        }

        /// <summary>
        /// An empty, whitespace or unparsable id falls back to AmsNetId.Empty, and Port stays 0.
        /// </summary>
        public TcAdsConnection(string netID)
        {
            if (!string.IsNullOrWhiteSpace(netID))
            {
                AmsNetId _netId;
                if (AmsNetId.TryParse(netID, out _netId))
                    NetId = _netId;
                else
                    NetId = AmsNetId.Empty;
            }
            else
                NetId = AmsNetId.Empty;
            CreateObject();
        }

        public TcAdsConnection(int adsPortNo) : this(AmsNetId.Empty, adsPortNo)
        {
        }

        public TcAdsConnection(string netID, int adsPortNo)
        {
            if (!string.IsNullOrWhiteSpace(netID))
            {
                AmsNetId _netId;
                if (AmsNetId.TryParse(netID, out _netId))
                    NetId = _netId;
                else
                    NetId = AmsNetId.Empty;
            }
            else
                NetId = AmsNetId.Empty;
            Port = adsPortNo;
            CreateObject();
        }

        public TcAdsConnection(AmsNetId netID, int adsPortNo)
        {
            Port = adsPortNo;
            NetId = netID;
            CreateObject();
        }

        /// <summary>
        /// Runs from every constructor and again from Connect after disposal; it subscribes the
        /// system client's handlers. The ADS client's handler is added later, in ConnectAdsClient.
        /// </summary>
        private void CreateObject()
        {
            adsSystemClient = new TcAdsSystem(((NetId)).ToString(), Port);
            adsSystemClient.TcAdsSystemStateChanged +=
                AdsSystemClient_TcAdsSystemStateChanged;
            adsSystemClient.TcAdsSystemRemoteIsRunning +=
                AdsSystemClient_TcAdsSystemRemoteIsRunning;
            adsClient = new TcAdsClient();
        }

        ~TcAdsConnection()
        {
            Disconnect();
        }

        public void Dispose()
        {
            Dispose(true);
            // Use SupressFinalize in case a subclass
            // of this type implements a finalizer.
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Guarded so that repeated calls run Disconnect only once; the disposing argument is not
        /// consulted.
        /// </summary>
        protected void Dispose(bool disposing)
        {
            if (!disposed)
            {
                disposed = true;
                Disconnect();
            }
        }

        /// <summary>
        /// ReadClientState returns Invalid whenever the client is not connected, so a disconnected
        /// client always leads to a Connect call here.
        /// </summary>
        private void AdsSystemClient_TcAdsSystemRemoteIsRunning(object sender, TcAdsStateChangedEventArgs e)
        {
            if (ReadClientState() != AdsState.Run)
            {
                //一連結不到就再連結
                Connect();
            }
            if (DebugMode)
                Log("Method:AdsSystemClient_TcAdsSystemRemoteIsRunning", LogLevel.Verbose);
        }

        /// <summary>
        /// Refreshes the cached client state and reconnects if the client has dropped.
        /// </summary>
        private void AdsClient_AdsStateChanged(object sender, AdsStateChangedEventArgs e)
        {
            ReadClientState();
            if (!adsClient.IsConnected)
                Connect();
        }

        /// <summary>
        /// The hook and the state read fire only when the state really changes, but the switch runs
        /// on every event. Each Start or Run event therefore retries Connect, and states not listed
        /// leave the flag as it is.
        /// </summary>
        private void AdsSystemClient_TcAdsSystemStateChanged(object sender, TcAdsStateChangedEventArgs e)
        {
            if (AdsSystemState != e.AdsState)
            {
                AdsSystemState = e.AdsState;
                ReadClientState();
                OnAdsSystemStateChanged(e.AdsState);
            }

            switch (e.AdsState)
            {
                case AdsState.Stop:
                    {
                        connect = false;
                        break;
                    }
                case AdsState.Start:
                case AdsState.Run:
                    {
                        Connect();

                        break;
                    }
                case AdsState.Shutdown:
                    {
                        connect = false;
                        break;
                    }
            }
        }

        /// <summary>
        /// The return values of these hooks are not used by this class; they exist for subclasses
        /// to override.
        /// </summary>
        protected virtual bool OnAdsSystemStateChanged(AdsState state)
        {
            return true;
        }

        protected virtual bool OnAdsStateChanged(AdsState state)
        {
            return true;
        }

        protected virtual bool OnConnect()
        {
            return true;
        }

        protected virtual bool OnDisconnect()
        {
            return true;
        }

        /// <summary>
        /// The delegate is copied to a local first, so a handler removed between the null check and
        /// the call cannot cause a null invocation.
        /// </summary>
        protected virtual void OnError(ErrorEventArgs e)
        {
            var handler = Error;
            if (handler != null)
                handler(this, e);
        }

        /// <summary>
        /// Returns null for a blank name or when no installed service matches; the name comparison
        /// is exact and case-sensitive.
        /// </summary>
        private ServiceController GetService(string serviceName)
        {
            ServiceController service = null;

            if (!string.IsNullOrWhiteSpace(serviceName))
                service = ServiceController.GetServices().FirstOrDefault(s => s.ServiceName == serviceName);
            return service;
        }

        private bool CheckServiceRun(string serviceName)
        {
            if (string.IsNullOrWhiteSpace(serviceName))
                return false;

            var service = GetService(serviceName);

            if (service == null)
                return false;

            if (service.Status == ServiceControllerStatus.Running)
                return true;

            return false;
        }

        public bool Connect()
        {
            return Connect(Port);
        }

        /// <summary>
        /// Example: with autoConnect true and only the second service running, Port becomes 851 and
        /// Connect(NetId, 851) runs. With neither service running, Port becomes 0 and the call
        /// returns false. Without autoConnect, the current Port is used, and a value of 0 or less
        /// returns false.
        /// </summary>
        public bool Connect(bool autoConnect)
        {
            if (autoConnect)
            {
                if (CheckServiceRun(Tc2Service))
                    Port = 801;
                else if (CheckServiceRun(Tc3Service))
                    Port = 851;
                else
                    Port = 0;
            }

            if (Port > 0)
                return Connect(NetId, Port);
            else
                return false;

        }

        public bool Connect(int adsPortNo)
        {
            return Connect(NetId, adsPortNo);
        }

        public bool Connect(string netId, int adsPortNo)
        {
            // Parses with the AmsNetId constructor, without the Empty fallback that the string
            // constructors use.
            return Connect((new AmsNetId(netId)), adsPortNo);
        }

        public bool Connect(AmsNetId netId, int adsPortNo)
        {
            // Returns early, leaving NetId and Port unchanged, when neither service is running.
            if (!CheckServiceRun(Tc2Service) && !CheckServiceRun(Tc3Service))
                return false;

            NetId = netId;
            Port = adsPortNo;

            if (clientsDisposed)
            {
                // The new system client keeps the synchronizing object given to the old one.
                ISynchronizeInvoke synchronizingObject = adsSystemClient.SynchronizingObject;
                CreateObject();
                adsSystemClient.SynchronizingObject = synchronizingObject;
                clientsDisposed = false;
            }

            connect = true;
            return ConnectAdsClient();
        }

        /// <summary>
        /// Connects the system client and then the ADS client to the stored NetId and Port. The
        /// handler is removed before it is added, so repeated connects never stack subscriptions.
        /// Any exception is logged, raised through Error and reported as false.
        /// </summary>
        private bool ConnectAdsClient()
        {
            try
            {
                if (connect)
                {
                    adsSystemClient.Connect(Port);
                    adsClient.Connect(NetId, Port);

                    ReadRouterState();

                    if (ReadClientState() != AdsState.Invalid)
                    {
                        adsClient.AdsStateChanged -= AdsClient_AdsStateChanged;
                        adsClient.AdsStateChanged += AdsClient_AdsStateChanged;
                    }
                    // Set on every successful pass, after the connect calls.
                    adsClient.Timeout = 500;
                    OnConnect();
                    return true;
                }
                return false;
            }
            catch (Exception e)
            {
                Log("Method:ConnectAdsClient", LogLevel.Error, e);
                OnError(new ErrorEventArgs("Method:ConnectAdsClient", e));
                return false;
            }

        }

        public bool Disconnect()
        {
            return DisconnectAdsClient();
        }

        /// <summary>
        /// Disposes both clients but keeps the objects, so the next Connect must rebuild them. Only
        /// AdsSystemState is reset; AdsClientState keeps its last value.
        /// </summary>
        private bool DisconnectAdsClient()
        {
            connect = false;
            adsSystemClient.Dispose();
            adsClient.Dispose();
            clientsDisposed = true;
            AdsSystemState = AdsState.Stop;
            return true;
        }

        /// <summary>
        /// Returns Invalid when the client is not connected or a read throws. OnAdsStateChanged
        /// fires only when the value read differs from the cached AdsClientState.
        /// </summary>
        private AdsState ReadClientState()
        {
            try
            {
                if (adsClient.IsConnected)
                {
                    StateInfo adsStateInfo;
                    adsClient.TryReadState(out adsStateInfo);

                    if (AdsClientState != adsStateInfo.AdsState)
                    {
                        AdsClientState = adsStateInfo.AdsState;
                        OnAdsStateChanged(adsStateInfo.AdsState);
                    }

                    return adsStateInfo.AdsState;
                }
                return AdsState.Invalid;

            }
            catch (Exception ex)
            {
                Log("Method:ReadClientState", LogLevel.Error, ex);
                OnError(new ErrorEventArgs("ReadClientState", ex));
                return AdsState.Invalid;
            }
        }

        private void ReadRouterState()
        {
            AmsRouterState state = adsClient.RouterState;
        }

        /// <summary>
        /// This overload adds the class prefix to the message, while the exception overload writes
        /// the message as given. Both do nothing when Logger is null.
        /// </summary>
        protected void Log(string message, LogLevel logLevel)
        {
            if (Logger == null)
                return;

            Logger.Write(("Class TcAdsConnection, " + message), logLevel, GetType().Name);
        }

        protected void Log(string message, LogLevel logLevel, Exception ex)
        {
            if (Logger == null)
                return;

            Logger.Write(message, logLevel, ex, GetType().Name);
        }
    }

}
