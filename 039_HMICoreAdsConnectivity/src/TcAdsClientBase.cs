/*
 * Wraps a TwinCAT ADS connection for the HMI. A TcAdsSystem object watches the target system's
 * state, and a TcAdsClient carries out reads, writes and device notifications. Constructors fix
 * the net id and port, and CreateObject builds the locks, both clients and the notification list.
 * Connect first checks that a TwinCAT system service is running locally, then connects both
 * clients, hooks the state and notification events, and registers each listed notification that
 * has no handle yet. State events reconnect the client and register or drop notification handles.
 * Reads and writes return 0, null or false unless the system client reports Run, and failures are
 * reported through Error rather than thrown.
 */
namespace HMI.Core.AdsConnectivity
{
    #region Using
    using HMI.Core.Events;
    using HMI.Core.Interfaces;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Linq;
    using System.ServiceProcess;
    using System.Threading.Tasks;
    using TwinCAT.Ads;
    #endregion

    /// <summary>
    /// Meant as a base class: adsClient and several On… hooks are protected or virtual, so derived
    /// classes can add their own reads, writes and connect logic on top of this connection
    /// handling.
    /// </summary>
    public class TcAdsClientBase : IDisposable
    {
        #region Public Events
        /// <summary>
        /// Raised by OnError. Exceptions caught in notification delivery, connecting, state reads,
        /// reads and writes are not rethrown; they reach callers only through this event.
        /// </summary>
        public event EventHandler<ErrorEventArgs> Error;
        /// <summary>
        /// Raised only when the system client reports a state that differs from the stored
        /// AdsSystemState, so repeated reports of the same state raise nothing.
        /// </summary>
        public event EventHandler<AdsState> AdsSystemStateChanged;
        /// <summary>
        /// Raised from ReadClientState only when the state it reads differs from the stored
        /// AdsClientState.
        /// </summary>
        public event EventHandler<AdsState> AdsClientStateChanged;
        #endregion

        #region Private Memebers
        /// <summary>
        /// This list is guarded by notificationListLock while entries are added, removed, connected or
        /// disconnected.
        /// </summary>
        private List<TcAdsNotificationItem> notificationList;
        /// <summary>
        /// Rebuilt around streamAdsConnect each time OnConnect runs, so every connect replaces the
        /// previous reader.
        /// </summary>
        private AdsBinaryReader readerAdsConnect;
        /// <summary>
        /// A 5000-byte stream created once in CreateObject; every reader that OnConnect creates
        /// shares it.
        /// </summary>
        private AdsStream streamAdsConnect;
        private object notificationListLock;
        /// <summary>
        /// Serialises Read and ReadAny calls on this instance; writes use writerLock instead, so a
        /// read and a write can still run at the same time.
        /// </summary>
        private object readerLock;
        private object writerLock;
        private object symbolCacheAddLock;

        /// <summary>
        /// Connect goes ahead when either of these services is running, so TwinCAT 2 and TwinCAT 3
        /// hosts are both accepted.
        /// </summary>
        protected const string Tc2Service = "TwinCAT System Service";
        protected const string Tc3Service = "TcSysSrv";

        /// <summary>
        /// Its AdsSystemState, not this class's AdsSystemState property, decides whether Read,
        /// ReadAny, Write, WriteAny and OnConnectAdsObjects do anything.
        /// </summary>
        private TcAdsSystem adsSystemClient;
        protected TcAdsClient adsClient;
        
        private bool disposed;
        /// <summary>
        /// Set to true by Connect(AmsNetId, int) and to false by Disconnect and by system Stop or
        /// Shutdown events; while it is false, ConnectAdsClient does nothing and returns false.
        /// </summary>
        private bool connect;
        #endregion

        #region Public Properties
        /// <summary>
        /// Connect(AmsNetId, int) overwrites this as well, so later parameterless Connect calls
        /// reuse the last target.
        /// </summary>
        public AmsNetId ClientNetId { get; set; }

        public int ClientPortNo { get; set; }

        /// <summary>
        /// Updated from system state events and forced to Stop by Disconnect. It is separate from
        /// adsSystemClient.AdsSystemState, which is what gates reads and writes.
        /// </summary>
        public AdsState AdsSystemState { get; private set; }

        public AdsState AdsClientState { get; private set; }

        public ILogger Logger { get; set; }

        /// <summary>
        /// Write-only. The value goes to the system client; the ADS client only has Synchronize
        /// switched on and is not given the value, even when the value is null.
        /// </summary>
        public ISynchronizeInvoke SynchronizingObject
        {
            set
            {
                if (adsSystemClient != null)
                    adsSystemClient.SynchronizingObject = value;

                if (adsClient != null)
                    adsClient.Synchronize = true;
            }
        }
        #endregion

        #region Construktors
        /// <summary>
        /// Targets the local net id on port 0.
        /// </summary>
        public TcAdsClientBase()
            : this(AmsNetId.Local, 0)
        {
        }

        /// <summary>
        /// A blank or unparsable netID falls back to AmsNetId.Local. ClientPortNo is left at its
        /// default 0.
        /// </summary>
        public TcAdsClientBase(string netID)
        {
            //ADS Server
            if (!string.IsNullOrWhiteSpace(netID))
            {
                if (AmsNetId.TryParse(netID, out AmsNetId parsedValue))
                    this.ClientNetId = parsedValue;
                else
                    this.ClientNetId = AmsNetId.Local;
            }
            else
                this.ClientNetId = AmsNetId.Local;

            this.CreateObject();
        }

        public TcAdsClientBase(int adsPortNo)
            : this(AmsNetId.Local, adsPortNo)
        {
        }

        /// <summary>
        /// Uses the same netID fallback as the single-string constructor and then takes adsPortNo
        /// as given. Net id and port must be set before CreateObject, which hands both to the
        /// system client.
        /// </summary>
        public TcAdsClientBase(string netID, int adsPortNo)
        {
            //ADS Server
            if (!string.IsNullOrWhiteSpace(netID))
            {
                if (AmsNetId.TryParse(netID, out AmsNetId parsedValue))
                    this.ClientNetId = parsedValue;
                else
                    this.ClientNetId = AmsNetId.Local;
            }
            else
                this.ClientNetId = AmsNetId.Local;

            //PlcVariable
            this.ClientPortNo = adsPortNo;

            this.CreateObject();
        }

        /// <summary>
        /// netID is taken without checks; CreateObject calls ClientNetId.ToString(), so a null
        /// netID throws there.
        /// </summary>
        public TcAdsClientBase(AmsNetId netID, int adsPortNo)
        {
            //PlcVariable
            this.ClientPortNo = adsPortNo;

            //ADS Server
            this.ClientNetId = netID;

            this.CreateObject();
        }
        #endregion

        #region Method => Variable Creation
        /// <summary>
        /// The locks and clients are created here rather than in field initialisers, so every
        /// constructor gets them after ClientNetId and ClientPortNo are set. The ADS client is
        /// created unconnected; only Connect opens it.
        /// </summary>
        private void CreateObject()
        {
            readerLock = new object();
            writerLock = new object();
            symbolCacheAddLock = new object();
            notificationListLock = new object();

            // The system client starts from the constructor's net id and port; ConnectAdsClient
            // later passes the current ClientNetId and ClientPortNo to it again.
            adsSystemClient = new TcAdsSystem(this.ClientNetId.ToString(), this.ClientPortNo);
            // The system-client handlers are attached once here and stay attached for the object's
            // lifetime; Disconnect detaches only the ADS client's handlers.
            adsSystemClient.TcAdsSystemStateChanged += AdsSystemClient_TcAdsSystemStateChanged;
            adsSystemClient.TcAdsSystemRemoteIsRunning += AdsSystemClient_TcAdsSystemRemoteIsRunning;

            adsClient = new TcAdsClient();
            notificationList = new List<TcAdsNotificationItem>();
            streamAdsConnect = new AdsStream(5000);
        }
        #endregion

        #region Method => public overides
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// With disposing true, Disconnect runs first so device notifications are deleted while
        /// adsClient is still usable, then both clients are disposed. The finalizer path only sets
        /// the flag, and a second call does nothing.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposed)
            {
                if (disposing)
                {
                    this.Disconnect();
                    this.adsSystemClient.Dispose();
                    this.adsClient.Dispose();
                }
                disposed = true;
            }
        }

        ~TcAdsClientBase()
        {
            this.Dispose(false);
        }
        #endregion

        #region Method => Events
        /// <summary>
        /// ReadClientState returns Invalid when the client is not connected, so a disconnected
        /// client or any state other than Run triggers a reconnect here.
        /// </summary>
        private void AdsSystemClient_TcAdsSystemRemoteIsRunning(object sender, TcAdsStateChangedEventArgs e)
        {
            if (ReadClientState() != AdsState.Run)
            {
                Connect();
            }

            if (DebugMode) Log("Method:" + nameof(AdsSystemClient_TcAdsSystemRemoteIsRunning), LogLevel.Debug);
        }

        /// <summary>
        /// Attached in ConnectAdsClient. ReadClientState refreshes AdsClientState and may raise
        /// AdsClientStateChanged, which re-registers or drops notifications; if the connection is
        /// gone, Connect is tried again.
        /// </summary>
        private void AdsClient_AdsStateChanged(object sender, AdsStateChangedEventArgs e)
        {
            ReadClientState();

            if (!adsClient.IsConnected)
                Connect();
        }

        /// <summary>
        /// The stored state and event are updated only on a real change, but the switch runs on
        /// every report. Start or Run reconnects (Connect returns false when no service runs). Stop
        /// clears the connect flag and deletes every active handle, NotDisconnect items included.
        /// Shutdown only clears the flag; other states do nothing.
        /// </summary>
        private void AdsSystemClient_TcAdsSystemStateChanged(object sender, TcAdsStateChangedEventArgs e)
        {
            if (AdsSystemState != e.AdsState)
            {
                AdsSystemState = e.AdsState;
                ReadClientState();
                this.OnAdsSystemStateChanged(e.AdsState);
            }

            switch (e.AdsState)
            {
                case AdsState.Start:
                case AdsState.Run:
                    Connect();
                    break;
                case AdsState.Stop:
                    connect = false;
                    OnDisconnectAdsObjects(true);
                    break;
                case AdsState.Shutdown:
                    connect = false;
                    break;
            }
        }

        private void OnAdsNotification(object sender, AdsNotificationExEventArgs e)
        {
            try
            {
                // OnConnectAdsObjects passes item.ValueChangedEvent as the notification's user
                // data, so this cast recovers the handler for that registration. A failed cast is
                // caught below and reported through Error.
                var eventHandler = (TcAdsValueChangedEventHandler)e.UserData;
                if (eventHandler != null)
                {
                    // Matches by handle, so a notification whose handle is no longer in the list
                    // is dropped without a call.
                    var notificationItem = notificationList.Find(p => e.NotificationHandle == p.NotificationHandle);
                    if (notificationItem != null)
                    {
                        // The item keeps only the latest event args, and the item itself is passed
                        // to the handler as the event data.
                        notificationItem.NotificationEventArgs = e;
                        eventHandler(this, notificationItem);
                    }
                }
            }
            catch (Exception ex)
            {
                this.OnError(new ErrorEventArgs(nameof(OnAdsNotification), ex));
            }
        }
        #endregion

        #region Method => Events Invoke
        protected virtual void OnAdsSystemStateChanged(AdsState state)
        {
            this.AdsSystemStateChanged?.Invoke(this, state);
        }

        /// <summary>
        /// Subscribers hear about the change before notifications are touched. On Run, dropping
        /// first sets the handles of items without NotDisconnect to 0, so ConnectNotifications,
        /// which only handles zero-handle items, registers them again; NotDisconnect items keep
        /// their handles. On Stop, only the non-NotDisconnect handles are deleted.
        /// </summary>
        protected virtual void OnAdsClientStateChanged(AdsState state)
        {
            this.AdsClientStateChanged?.Invoke(this, state);

            if (AdsClientState == AdsState.Run)
            {
                this.DisconnectAdsNotifications();
                this.ConnectNotifications();
            }

            if (AdsClientState == AdsState.Stop)
                this.DisconnectAdsNotifications();
        }

        /// <summary>
        /// Overridable hook; the base version only returns true.
        /// </summary>
        protected virtual bool OnDisconnect()
        {
            return true;
        }

        protected virtual void OnError(ErrorEventArgs e)
        {
            this.Error?.Invoke(this, e);
        }
        #endregion

        #region Method => Notification
        /// <summary>
        /// Adds a new notification to the list.
        /// </summary>
        /// <param name="item">Notification to add.</param>
        /// <returns>Returns <c>true</c> if the notification could be added, otherwise <c>false</c>.</returns>
        public virtual bool AddAdsNotification(TcAdsNotificationItem item)
        {
            // Refuses items whose index group or offset is 0 or whose DataType is null before
            // touching the list. An item addressed only by symbol name, with IndexGroup 0, is
            // therefore refused by this overload.
            bool valueReturn = false;
            if (item.IndexGroup == 0 || item.IndexOffset == 0 || item.DataType == null)
                return valueReturn;

            valueReturn = OnAddAdsNotification(item);

            if (valueReturn)
            {
                // Registers every zero-handle item, not only the new one, and only while the
                // system client reports Run; otherwise the item waits in the list until the next
                // connect or client Run.
                this.ConnectNotifications();
            }

            return valueReturn;
        }

        /// <summary>
        /// Same checks as the item overload. It passes an empty symbol name so registration uses
        /// index group and offset, no connection tag, and args as array sizes.
        /// </summary>
        public bool AddAdsNotification(long indexGroup, long indexOffset, int size, TcAdsValueChangedEventHandler handler, int cycleTime, AdsTransMode adsTransMode, Type dataType, params int[] args)
        {
            bool valueReturn = false;
            if (indexGroup == 0 || indexOffset == 0 || dataType == null)
                return valueReturn;

            valueReturn = this.OnAddAdsNotification(string.Empty, handler, cycleTime, adsTransMode, indexGroup, indexOffset, size, null, dataType, args);

            if (valueReturn)
            {
                this.ConnectNotifications();
            }

            return valueReturn;
        }

        /// <summary>
        /// Adds a new notification to the list.
        /// </summary>
        /// <param name="plcVariableName">Symbol name.</param>
        /// <param name="handler">Event handler.</param>
        /// <param name="cycleTime">Desired maximum cycle time.</param>
        /// <param name="adsTransMode">Transmission mode.</param>
        /// <param name="connectionTag">Application-defined object that contains state information.</param>
        /// <param name="dataType">Type of the notification variable.</param>
        /// <param name="args">Array sizes.</param>
        /// <returns>Returns <c>true</c> if the notification could be added, otherwise <c>false</c>.</returns>
        protected bool OnAddAdsNotification(string plcVariableName, TcAdsValueChangedEventHandler handler, int cycleTime, AdsTransMode adsTransMode, long indexGroup, long indexOffset, int size, object connectionTag, Type dataType, params int[] args)
        {
            // Refuses only when both the name is blank and the index group is 0; either one alone
            // is enough. Duplicates are not checked, so adding the same handler twice gives two
            // list entries and two device notifications.
            if (string.IsNullOrWhiteSpace(plcVariableName) && indexGroup == 0) return false;

            // The item starts with the handle it is given, and OnConnectAdsObjects only registers
            // items whose NotificationHandle is 0.
            var item = new TcAdsNotificationItem(plcVariableName, handler, cycleTime, adsTransMode, 0, indexGroup, indexOffset, size, connectionTag, dataType, args);

            lock (notificationListLock)
            {
                notificationList.Add(item);
            }

            return true;
        }

        /// <summary>
        /// Adds a new notification to the list.
        /// </summary>
        /// <param name="item">Notification to add.</param>
        /// <returns>Returns <c>true</c> if the notification could be added, otherwise <c>false</c>.</returns>
        protected bool OnAddAdsNotification(TcAdsNotificationItem item)
        {
            // Same acceptance rule as the other overload: a symbol name or a non-zero index group
            // is enough. The item is stored as given.
            if (string.IsNullOrWhiteSpace(item.SymbolName) && item.IndexGroup == 0) return false;

            lock (notificationListLock)
            {
                notificationList.Add(item);
            }

            return true;
        }

        /// <summary>
        /// Establises all notifcations on the ADS device.
        /// </summary>
        public void ConnectNotifications()
        {
            this.OnConnectAdsObjects();
        }

        /// <summary>
        /// Establishes all notifications that are in the list.
        /// </summary>
        protected virtual void OnConnectAdsObjects()
        {
            // Does nothing unless the system client reports Run. The whole pass holds
            // notificationListLock, so adds and deletes wait until registration ends.
            if (this.adsSystemClient.AdsSystemState == AdsState.Run)
            {
                lock (notificationListLock)
                {
                    // Only items without a handle are registered. An item that fails keeps handle
                    // 0 and is tried again on the next pass.
                    foreach (var item in notificationList.Where(item => item.NotificationHandle == 0))
                    {
                        try
                        {
                            // An item without DataType takes it from the symbol info. It needs a
                            // symbol name to look that up, and it is skipped when the name is
                            // blank or the lookup returns null.
                            if (item.DataType == null)
                            {
                                if (string.IsNullOrWhiteSpace(item.SymbolName))
                                {
                                    continue;
                                }

                                var symbol = (ITcAdsSymbol5)this.adsClient.ReadSymbolInfo(item.SymbolName);

                                if (symbol != null)
                                {
                                    item.DataType = symbol.DataType.ManagedType;

                                    // Strings get the symbol's byte size as their single array
                                    // argument, for example Size 81 gives Args { 81 }, so the
                                    // value is read at the declared length.
                                    if (symbol.DataType.ManagedType == typeof(string))
                                        item.Args = new int[] { symbol.Size };
                                }
                                else
                                {
                                    continue;
                                }
                            }

                            // A symbol name takes precedence over index group and offset. Max
                            // delay is 0, and the handler is passed as user data for
                            // OnAdsNotification. Args.Length is read without a null check, so an
                            // item with null Args fails here and is reported.
                            if (!string.IsNullOrWhiteSpace(item.SymbolName))
                            {
                                if (item.Args.Length == 0)
                                    item.NotificationHandle = this.adsClient.AddDeviceNotificationEx(item.SymbolName, item.TransMode, item.CycleTime, 0, item.ValueChangedEvent, item.DataType);
                                else
                                    item.NotificationHandle = this.adsClient.AddDeviceNotificationEx(item.SymbolName, item.TransMode, item.CycleTime, 0, item.ValueChangedEvent, item.DataType, item.Args);
                            }
                            else
                            {
                                if (item.Args.Length == 0)
                                    item.NotificationHandle = this.adsClient.AddDeviceNotificationEx(item.IndexGroup, item.IndexOffset, item.TransMode, item.CycleTime, 0, item.ValueChangedEvent, item.DataType);
                                else
                                    item.NotificationHandle = this.adsClient.AddDeviceNotificationEx(item.IndexGroup, item.IndexOffset, item.TransMode, item.CycleTime, 0, item.ValueChangedEvent, item.DataType, item.Args);
                            }
                        }
                        catch (AdsErrorException ex)
                        {
                            // Errors are reported per item and the loop goes on, so one bad symbol
                            // does not stop the others from being registered.
                            this.OnError(new ErrorEventArgs("OnConnectPlcObjects", ex));
                        }
                        catch (Exception ex)
                        {
                            this.OnError(new ErrorEventArgs("OnConnectPlcObjects", ex));
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Disconnects all notifications.
        /// </summary>
        public void DisconnectAdsNotifications()
        {
            // Passes false, so items flagged NotDisconnect keep their device notifications.
            this.OnDisconnectAdsObjects(false);
        }

        /// <summary>
        /// Disconnects all notifications.
        /// </summary>
        /// <param name="disconnectAll">Diconnect all</param>
        protected void OnDisconnectAdsObjects(bool disconnectAll)
        {
            lock (notificationListLock)
            {
                if (disconnectAll)
                {
                    // Deletions run in parallel while the calling thread holds the lock;
                    // Parallel.ForEach returns only when all are done. Failures other than
                    // AdsErrorException come out wrapped in an AggregateException.
                    Parallel.ForEach(notificationList.Where(plcVar => plcVar.NotificationHandle != 0), plcVar =>
                    {
                        DeleteDeviceNotification(plcVar.NotificationHandle);
                        plcVar.NotificationHandle = 0;
                    });
                }
                else
                {
                    Parallel.ForEach(notificationList.Where(plcVar => !plcVar.NotDisconnect), plcVar =>
                    {
                        DeleteDeviceNotification(plcVar.NotificationHandle);
                        plcVar.NotificationHandle = 0;
                    });
                }
            }
        }

        /// <summary>
        /// Handle 0 means not registered or already deleted, so there is nothing to delete.
        /// AdsErrorException is reported through Error; other exception types pass to the caller.
        /// </summary>
        private void DeleteDeviceNotification(int deviceNotificationHandle)
        {
            if(deviceNotificationHandle != 0
                && adsClient != null)
            {
                try
                {
                    this.adsClient.DeleteDeviceNotification(deviceNotificationHandle);
                }
                catch (AdsErrorException ex)
                {
                    this.OnError(new ErrorEventArgs(nameof(DeleteDeviceNotification), ex));
                }
            }
        }


        /// <summary>
        /// Deletes a notification from the list.
        /// </summary>
        /// <param name="indexGroup">Index Group</param>
        /// <param name="indexOffset">Index Offset</param>
        /// <param name="plcVariableHandler">Event handler.</param>
        /// <returns>Returns <c>true</c> if the variable could be deleted, otherwise <c>false</c>.</returns>
        public bool DeleteAdsNotification(long indexGroup, long indexOffset, TcAdsValueChangedEventHandler plcVariableHandler)
        {
            // Only the first entry with matching group, offset and an equal handler delegate is
            // removed. It returns false when nothing matches or when deletion throws; an exception
            // is reported through Error.
            bool valueReturn = false;

            try
            {
                lock (notificationListLock)
                {
                    foreach (var storedItem in notificationList)
                    {
                        if (storedItem.IndexGroup == indexGroup && storedItem.IndexOffset == indexOffset && storedItem.ValueChangedEvent == plcVariableHandler)
                        {
                            this.DeleteDeviceNotification(storedItem.NotificationHandle);
                            // Returning at once after removing from the list ends the foreach, so
                            // the changed list is not enumerated further.
                            return this.RemoveNotificationItem(storedItem);
                        }
                    }
                }

                return valueReturn;
            }
            catch (Exception ex)
            {
                valueReturn = false;
                this.OnError(new ErrorEventArgs($"Unable to disconnect Ads variable: >>{indexGroup},{indexOffset}<< {ex.Message}", ex));
            }

            return valueReturn;
        }

        /// <summary>
        /// Deletes a notification from the list.
        /// </summary>
        /// <param name="plcVariableName">Variable name.</param>
        /// <param name="plcVariableHandler">Event handler.</param>
        /// <returns>Returns <c>true</c> if the variable could be deleted, otherwise <c>false</c>.</returns>
        public bool DeleteAdsNotification(string plcVariableName, TcAdsValueChangedEventHandler plcVariableHandler)
        {
            // Same flow as the group and offset overload, matching by symbol name and handler
            // instead. Items added by group and offset have an empty SymbolName, so an empty name
            // matches the first of those that has the same handler.
            bool valueReturn = false;

            try
            {
                lock (notificationListLock)
                {
                    foreach (var storedItem in notificationList)
                    {
                        if (storedItem.SymbolName == plcVariableName && storedItem.ValueChangedEvent == plcVariableHandler)
                        {
                            this.DeleteDeviceNotification(storedItem.NotificationHandle);
                            return this.RemoveNotificationItem(storedItem);
                        }
                    }
                }

                return valueReturn;
            }
            catch (Exception ex)
            {
                valueReturn = false;
                this.OnError(new ErrorEventArgs($"Unable to disconnect Plc variable: >>{plcVariableName}<< {ex.Message}", ex));
            }

            return valueReturn;
        }

        /// <summary>
        /// Deletes a notification from the list.
        /// </summary>
        /// <param name="item">Notification to remove.</param>
        /// <returns>Returns <c>true</c> if the variable could be deleted, otherwise <c>false</c>.</returns>
        public bool DeleteAdsNotification(TcAdsNotificationItem item)
        {
            // Matches by the item's name and handler, not by reference, so an equal entry that was
            // added earlier is the one removed.
            return DeleteAdsNotification(item.SymbolName, item.ValueChangedEvent);
        }

        /// <summary>
        /// Takes no lock of its own; both callers already hold notificationListLock.
        /// </summary>
        private bool RemoveNotificationItem(TcAdsNotificationItem item)
        {
            return notificationList.Remove(item);
        }
        #endregion

        #region Method => Connections
        /// <summary>
        /// Searches the services of the local computer for an exact, case-sensitive ServiceName
        /// match. Returns null for a blank name or when no service matches.
        /// </summary>
        private ServiceController GetService(string serviceName)
        {
            ServiceController valueReturn = null;

            if (!string.IsNullOrWhiteSpace(serviceName))
                valueReturn = ServiceController.GetServices().FirstOrDefault(s => s.ServiceName == serviceName);

            return valueReturn;
        }

        /// <summary>
        /// Only Running counts; a service that is starting, stopping or paused gives false, as does
        /// one that is not found.
        /// </summary>
        protected bool CheckServiceRun(string serviceName)
        {
            if (string.IsNullOrWhiteSpace(serviceName)) return false;

            ServiceController ctrl = GetService(serviceName);

            if (ctrl == null) return false;

            if (ctrl.Status == ServiceControllerStatus.Running)
                return true;

            return false;
        }
        #endregion

        #region Method => Connection
        /// <summary>
        /// Connects a <see cref="TcAdsClientBase"/> object to the ADS service.
        /// </summary>
        /// <returns>Returns <c>true</c> if the connection could be established, otherwise <c>false</c>.</returns>
        public bool Connect()
        {
            // Uses the stored ClientNetId and ClientPortNo, which the state handlers rely on to
            // reconnect to the last target.
            return this.Connect(ClientPortNo);
        }

        /// <summary>
        /// Connects a <see cref="TcAdsClientBase"/> object to the ADS service.
        /// </summary>
        /// <param name="adsPortNo">Port</param>
        /// <returns>Returns <c>true</c> if the connection could be established, otherwise <c>false</c>.</returns>
        public bool Connect(int adsPortNo)
        {
            return this.Connect(this.ClientNetId, adsPortNo);
        }

        /// <summary>
        /// The string is parsed by the AmsNetId constructor directly, without the fallback to Local
        /// that the constructors use.
        /// </summary>
        public bool Connect(string netId, int adsPortNo)
        {
            return this.Connect(new AmsNetId(netId), adsPortNo);
        }

        /// <summary>
        /// Connects a <see cref="TcAdsClientBase"/> object to the ADS service.
        /// </summary>
        /// <param name="netId">Network id, of the ADS router or PLC.</param>
        /// <param name="adsPortNo">Port</param>
        /// <returns>Returns <c>true</c> if the connection could be established, otherwise <c>false</c>.</returns>
        public bool Connect(AmsNetId netId, int adsPortNo)
        {
            // False when neither the TwinCAT 2 nor the TwinCAT 3 system service is running, or
            // when ConnectAdsClient fails; such failures are also reported through Error.
            if (!CheckServiceRun(Tc2Service) && !CheckServiceRun(Tc3Service)) return false;

            // The target is stored before connecting, so reconnects from state events go back to
            // it.
            this.ClientNetId = netId;
            this.ClientPortNo = adsPortNo;

            this.connect = true;

            return ConnectAdsClient();
        }

        /// <summary>
        /// Both clients are connected to the same target, system client first. The state handler is
        /// attached only when a client state can be read, removing it first so it never stays
        /// attached twice. Any exception is logged, reported and gives false, while the connect
        /// flag stays true.
        /// </summary>
        private bool ConnectAdsClient()
        {
            try
            {
                if (this.connect)
                {
                    adsSystemClient.Connect(ClientNetId, ClientPortNo);
                    adsClient.Connect(ClientNetId, ClientPortNo);
                    ReadRouterState();
                    // ReadClientState may already raise AdsClientStateChanged here and re-register
                    // notifications, before OnConnect attaches the notification handler.
                    if (AdsState.Invalid != ReadClientState())
                    {
                        adsClient.AdsStateChanged -= AdsClient_AdsStateChanged;
                        adsClient.AdsStateChanged += AdsClient_AdsStateChanged;
                    }

                    // The timeout, in milliseconds, is set after connecting and applies to the
                    // later synchronous reads and writes.
                    adsClient.Timeout = 500;

                    // OnConnect attaches the notification handler before ConnectNotifications
                    // registers the pending items.
                    this.OnConnect();
                    this.ConnectNotifications();
                    return true;
                }

                return false;
            }
            catch (Exception ex)
            {
                this.Log("Method:" + nameof(ConnectAdsClient), LogLevel.Error, ex);
                OnError(new ErrorEventArgs("Method:" + nameof(ConnectAdsClient), ex));
                return false;
            }
        }

        /// <summary>
        /// Removing the handler before adding it keeps exactly one subscription across repeated
        /// connects. An override that skips the base call leaves OnAdsNotification unsubscribed, so
        /// no value-change handlers run.
        /// </summary>
        protected virtual bool OnConnect()
        {
            readerAdsConnect = new AdsBinaryReader(streamAdsConnect);
            this.adsClient.AdsNotificationEx -= OnAdsNotification;
            this.adsClient.AdsNotificationEx += OnAdsNotification;
            return true;
        }

        /// <summary>
        /// Disconnects a <see cref="TcAdsClientBase"/> object from the ADS service.
        /// </summary>
        /// <returns>Returns <c>true</c> if the connection could be release, otherwise <c>false</c>.</returns>
        public bool Disconnect()
        {
            return this.DisconnectAdsClient();
        }

        /// <summary>
        /// When the client exists and is not disposed, handles are deleted before the connection
        /// closes, and the connect flag is cleared so ConnectAdsClient refuses until Connect runs
        /// again. AdsSystemState is forced to Stop in every case without raising
        /// AdsSystemStateChanged, and the result is always true.
        /// </summary>
        private bool DisconnectAdsClient()
        {
            if ((adsClient != null) && !adsClient.Disposed)
            {
                OnDisconnectAdsObjects(true);
                adsClient.Disconnect();
                connect = false;
                adsClient.AdsStateChanged -= AdsClient_AdsStateChanged;
                adsClient.AdsNotificationEx -= OnAdsNotification;
            }

            AdsSystemState = AdsState.Stop;

            return true;
        }
        #endregion

        #region Method => Read
        /// <summary>
        /// Returns Invalid when not connected or on an exception. A changed state is stored before
        /// OnAdsClientStateChanged runs, because that method checks the property. Example: stored
        /// Stop and read Run stores Run and re-registers notifications, and a second read of Run
        /// does nothing.
        /// </summary>
        private AdsState ReadClientState()
        {
            try
            {
                if (adsClient.IsConnected)
                {
                    AdsErrorCode statResult = adsClient.TryReadState(out StateInfo stateInfo);
                    if (AdsClientState != stateInfo.AdsState)
                    {
                        AdsClientState = stateInfo.AdsState;
                        OnAdsClientStateChanged(stateInfo.AdsState);
                    }

                    return stateInfo.AdsState;
                }
                return AdsState.Invalid;
            }
            catch (Exception ex)
            {
                Log("Method:" + nameof(ReadClientState), LogLevel.Error, ex);
                OnError(new ErrorEventArgs(nameof(ReadClientState), ex));
                return AdsState.Invalid;
            }
        }

        private void ReadRouterState()
        {
            AmsRouterState amsRouterState = adsClient.RouterState;
        }
        #endregion

        #region Method => Loger
        /// <summary>
        /// Without a Logger this is a no-op. The source passed is the runtime type name, so derived
        /// classes log under their own name.
        /// </summary>
        protected void Log(string message, LogLevel logLevel)
        {
            if (Logger == null) return;

            this.Logger.Write("Class " + nameof(TcAdsClientBase) + ", " + message, logLevel, this.GetType().Name);
        }

        /// <summary>
        /// Unlike the other overload, no class-name prefix is added to the message.
        /// </summary>
        protected void Log(string message, LogLevel logLevel, Exception ex)
        {
            if (Logger == null) return;

            this.Logger.Write(message, logLevel, ex, this.GetType().Name);
        }
        #endregion

        #region Method => Read

        /// <summary>
        /// Within this file it only enables the debug log line in the remote-is-running handler.
        /// </summary>
        public bool DebugMode { get; set; }

        /// <summary>
        /// Reads data from an ADS symbol.
        /// </summary>
        /// <param name="symbol">Symbol to read.</param>
        /// <param name="dataStream">Stream to read the data.</param>
        /// <returns>Returns the number of bytes that were read, otherwise 0.</returns>
        public int Read(ITcAdsSymbol5 symbol, ref AdsStream dataStream)
        {
            if (symbol == null) return 0;

            return Read(symbol.IndexGroup, symbol.IndexOffset, ref dataStream);
        }

        /// <summary>
        /// Reads data synchronously.
        /// </summary>
        /// <param name="indexGroup">Index group of the data to read.</param>
        /// <param name="indexOffset">Index offset of the data to read.</param>
        /// <param name="dataStream">Stream to read the data.</param>
        /// <returns>Returns the number of bytes that were read, otherwise 0.</returns>
        public int Read(long indexGroup, long indexOffset, ref AdsStream dataStream)
        {
            int bytesRead = 0;

            if ((adsSystemClient.AdsSystemState != AdsState.Run) || (indexGroup <= 0) || (indexOffset <= 0)) return bytesRead;

            lock (readerLock)
            {
                try
                {
                    bytesRead = adsClient.Read(indexGroup, indexOffset, dataStream);
                }
                catch (AdsErrorException ex)
                {
                    this.OnError(new ErrorEventArgs(nameof(Read), ex));
                    bytesRead = 0;
                }
                catch (Exception ex)
                {
                    this.OnError(new ErrorEventArgs(nameof(Read), ex));
                    bytesRead = 0;
                }
            }

            return bytesRead;
        }

        /// <summary>
        /// Reads data synchronously.
        /// </summary>
        /// <param name="indexGroup">Index group of the data to read.</param>
        /// <param name="indexOffset">Index offset of the data to read.</param>
        /// <param name="dataStream">Stream to read the data.</param>
        /// <param name="offset">Starting index in the datastream.</param>
        /// <param name="length">Number of bytes to read.</param>
        /// <returns>Returns the number of bytes that were read, otherwise 0.</returns>
        public int Read(long indexGroup, long indexOffset, ref AdsStream dataStream, int offset, int length)
        {
            int bytesRead = 0;
            if ((adsSystemClient.AdsSystemState != AdsState.Run) || (indexGroup <= 0) || (indexOffset <= 0)) return bytesRead;
            lock (readerLock)
            {
                try
                {
                    bytesRead = adsClient.Read(indexGroup, indexOffset, dataStream, offset, length);
                }
                catch (AdsErrorException ex)
                {
                    this.OnError(new ErrorEventArgs(nameof(Read), ex));
                    bytesRead = 0;
                }
                catch (Exception ex)
                {
                    this.OnError(new ErrorEventArgs(nameof(Read), ex));
                    bytesRead = 0;
                }
            }
            return bytesRead;
        }

        /// <summary>
        /// Reads data from the ADS device and converts it to any data type.
        /// </summary>
        /// <param name="symbol">Symbol to read.</param>
        /// <param name="type">Type of value to read.</param>
        /// <returns>Data with data type specified by the <paramref name="type"/> parameter.</returns>
        public object ReadAny(ITcAdsSymbol5 symbol, Type type, int max)
        {
            if (symbol == null) return null;

            return ReadAny(symbol.IndexGroup, symbol.IndexOffset, type, max);
        }

        /// <summary>
        /// Reads data from the ADS device and converts it to any data type.
        /// </summary>
        /// <param name="indexGroup">Index group of the data to read.</param>
        /// <param name="indexOffset">Index offset of the data to read.</param>
        /// <param name="type">Type of value to read.</param>
        /// <returns>Data with data type specified by the <paramref name="type"/> parameter.</returns>
        public object ReadAny(long indexGroup, long indexOffset, Type type, int max)
        {
            object value = null;

            if ((this.adsSystemClient.AdsSystemState != AdsState.Run) || (indexGroup <= 0) || (indexOffset <= 0)) return value;

            lock (readerLock)
            {
                try
                {
                    value = this.adsClient.ReadAny(indexGroup, indexOffset, type, new int[] { max });
                }
                catch (Exception ex)
                {
                    OnError(new ErrorEventArgs($"ReadAny IndexGroup:{indexGroup} IndexOffset{indexOffset} failed", ex));
                }
            }

            return value;
        }

        /// <summary>
        /// Reads data from the ADS device and converts it to any data type.
        /// </summary>
        /// <param name="indexGroup">Index group of the data to read.</param>
        /// <param name="indexOffset">Index offset of the data to read.</param>
        /// <param name="type">Type of value to read.</param>
        /// <returns>Data with data type specified by the <paramref name="type"/> parameter.</returns>
        public object ReadAny(long indexGroup, long indexOffset, Type type)
        {
            object value = null;

            if ((adsSystemClient.AdsSystemState != AdsState.Run) || (indexGroup <= 0) || (indexOffset <= 0)) return value;

            lock (readerLock)
            {
                try
                {
                    value = adsClient.ReadAny(indexGroup, indexOffset, type);
                }
                catch (Exception ex)
                {
                    OnError(new ErrorEventArgs($"ReadAny IndexGroup:{indexGroup} IndexOffset{indexOffset} failed", ex));
                }
            }

            return value;
        }

        /// <summary>
        /// Decodes a value from binReader's current position using the symbol's metadata. A
        /// TypeName starting with "ARRAY" selects the array branch; otherwise one value is read by
        /// DataTypeId, and a STRING is read at the symbol's byte size.
        /// </summary>
        private object ReadData(ITcAdsSymbol5 symbol, AdsBinaryReader binReader)
        {
            if (!symbol.TypeName.StartsWith("ARRAY"))
            {
                switch (symbol.DataTypeId)
                {
                    case AdsDatatypeId.ADST_INT16:
                        return binReader.ReadInt16();
                    case AdsDatatypeId.ADST_INT32:
                        return binReader.ReadInt32();
                    case AdsDatatypeId.ADST_REAL32:
                        return binReader.ReadSingle();
                    case AdsDatatypeId.ADST_REAL64:
                        return binReader.ReadDouble();
                    case AdsDatatypeId.ADST_INT8:
                        return binReader.ReadSByte();
                    case AdsDatatypeId.ADST_UINT8:
                        return binReader.ReadByte();
                    case AdsDatatypeId.ADST_UINT16:
                        return binReader.ReadUInt16();
                    case AdsDatatypeId.ADST_UINT32:
                        return binReader.ReadUInt32();
                    case AdsDatatypeId.ADST_INT64:
                        return binReader.ReadInt64();
                    case AdsDatatypeId.ADST_UINT64:
                        return binReader.ReadUInt64();
                    case AdsDatatypeId.ADST_STRING:
                        return binReader.ReadPlcAnsiString(symbol.Size);
                    case AdsDatatypeId.ADST_BIT:
                        return binReader.ReadBoolean();
                    // Ids not listed fall back on TypeName. DATE and DT, TIME and TOD use a fresh
                    // reader over the same base stream; anything else is returned as Size raw
                    // bytes.
                    default:
                        switch (symbol.TypeName)
                        {
                            case "DATE":
                            case "DT":
                                return new AdsBinaryReader((AdsStream)binReader.BaseStream).ReadPlcDATE();
                            case "TIME":
                            case "TOD":
                                return new AdsBinaryReader((AdsStream)binReader.BaseStream).ReadPlcTIME();
                            default:
                                return binReader.ReadBytes(symbol.Size);
                        }
                }
            }

            // Element count is Size divided by the element width, for example an INT32 array with
            // Size 40 gives 10 ints and a REAL64 array with Size 24 gives 3 doubles. A Size that
            // is not a multiple of the width leaves the remaining bytes unread.
            switch (symbol.DataTypeId)
            {
                case AdsDatatypeId.ADST_INT16:
                    var dataI16 = new short[symbol.Size / 2];
                    for (uint i = 0; i < symbol.Size / 2; i++)
                    {
                        dataI16[i] = binReader.ReadInt16();
                    }
                    return dataI16;
                case AdsDatatypeId.ADST_INT32:
                    var dataI32 = new int[symbol.Size / 4];
                    for (uint i = 0; i < symbol.Size / 4; i++)
                    {
                        dataI32[i] = binReader.ReadInt32();
                    }
                    return dataI32;
                case AdsDatatypeId.ADST_REAL32:
                    var dataF32 = new float[symbol.Size / 4];
                    for (uint i = 0; i < symbol.Size / 4; i++)
                    {
                        dataF32[i] = binReader.ReadSingle();
                    }
                    return dataF32;
                case AdsDatatypeId.ADST_REAL64:
                    var dataD = new double[symbol.Size / 8];
                    for (uint i = 0; i < symbol.Size / 8; i++)
                    {
                        dataD[i] = binReader.ReadDouble();
                    }
                    return dataD;
                case AdsDatatypeId.ADST_INT8:
                    var dataI8 = new sbyte[symbol.Size];
                    for (uint i = 0; i < symbol.Size; i++)
                    {
                        dataI8[i] = binReader.ReadSByte();
                    }
                    return dataI8;
                case AdsDatatypeId.ADST_UINT8:
                    var dataUI8 = new byte[symbol.Size];
                    for (uint i = 0; i < symbol.Size; i++)
                    {
                        dataUI8[i] = binReader.ReadByte();
                    }
                    return dataUI8;
                case AdsDatatypeId.ADST_UINT16:
                    var dataUI16 = new ushort[symbol.Size / 2];
                    for (uint i = 0; i < symbol.Size / 2; i++)
                    {
                        dataUI16[i] = binReader.ReadUInt16();
                    }
                    return dataUI16;
                case AdsDatatypeId.ADST_UINT32:
                    var dataUI32 = new uint[symbol.Size / 4];
                    for (uint i = 0; i < symbol.Size / 4; i++)
                    {
                        dataUI32[i] = binReader.ReadUInt32();
                    }
                    return dataUI32;
                case AdsDatatypeId.ADST_INT64:
                    var dataI64 = new long[symbol.Size / 8];
                    for (uint i = 0; i < symbol.Size / 8; i++)
                    {
                        dataI64[i] = binReader.ReadInt64();
                    }
                    return dataI64;
                case AdsDatatypeId.ADST_UINT64:
                    var dataUI64 = new ulong[symbol.Size / 8];
                    for (uint i = 0; i < symbol.Size / 8; i++)
                    {
                        dataUI64[i] = binReader.ReadUInt64();
                    }
                    return dataUI64;
                case AdsDatatypeId.ADST_STRING:
                    // A string array is read as 255 characters in one string, whatever the
                    // symbol's size.
                    return new string(binReader.ReadChars(255));
                case AdsDatatypeId.ADST_BIT:
                    // One boolean is read per byte of Size.
                    var dataB = new bool[symbol.Size];
                    for (uint i = 0; i < symbol.Size; i++)
                    {
                        dataB[i] = binReader.ReadBoolean();
                    }
                    return dataB;
                case AdsDatatypeId.ADST_BIGTYPE:
                    return binReader.ReadBytes(symbol.Size);
            }

            // Array element types not handled above give null.
            return null;
        }
        #endregion

        #region Method => Write

        #region Var
        /// <summary>
        /// Writes data to an ADS variable.
        /// </summary>
        /// <param name="symbol">Symbol.</param>
        /// <param name="dataStream">Stream to write the data.</param>
        /// <returns><c>true</c> when it was a writed value.</returns>
        public bool Write(ITcAdsSymbol symbol, AdsStream dataStream)
        {
            if (symbol == null) return false;

            return Write(symbol.IndexGroup, symbol.IndexOffset, dataStream);
        }

        /// <summary>
        /// Writes a <see cref="System.IO.Stream"/> to the ADS device.
        /// </summary>
        /// <param name="indexGroup">Index group to write data to.</param>
        /// <param name="indexOffset">Index offset to write data to.</param>
        /// <param name="dataStream">Stream to write the data.</param>
        /// <returns><c>true</c> when it was a writed value.</returns>
        public bool Write(long indexGroup, long indexOffset, AdsStream dataStream)
        {
            bool valueReturn = false;
            if ((this.adsSystemClient.AdsSystemState != AdsState.Run) || (indexGroup <= 0) || (indexOffset <= 0)) return valueReturn;
            lock (writerLock)
            {
                try
                {
                    this.adsClient.Write(indexGroup, indexOffset, dataStream);
                    valueReturn = true;
                }
                catch (Exception ex)
                {
                    Log("Method:" + nameof(Write), LogLevel.Error, ex);
                    this.OnError(new ErrorEventArgs("Method:" + nameof(Write), ex));
                    valueReturn = false;
                }
            }
            return valueReturn;
        }
        #endregion

        #region Any
        /// <summary>
        /// Writes the value of any data type to the ADS variable.
        /// </summary>
        /// <param name="symbol">Symbol</param>
        /// <param name="value">Value to write.</param>
        /// <returns><c>true</c> when it was a writed value.</returns>
        public bool WriteAny(ITcAdsSymbol symbol, object value)
        {
            bool valueReturn = false;

            if (symbol == null) return false;
            
            try
            {
                if (value.GetType().Equals(typeof(string)))
                {
                    return WriteAny(symbol.IndexGroup, symbol.IndexOffset, value, value.ToString().Length);
                }

                valueReturn = WriteAny(symbol.IndexGroup, symbol.IndexOffset, value);
            }
            catch (Exception ex)
            {
                Log("Method:" + nameof(WriteAny), LogLevel.Error, ex);
                this.OnError(new ErrorEventArgs("Method:" + nameof(WriteAny), ex));
                valueReturn = false;
            }

            return valueReturn;
        }

        /// <summary>
        /// Writes the value of any data type to the ADS variable.
        /// </summary>
        /// <param name="indexGroup">Index group to write data to.</param>
        /// <param name="indexOffset">Index offset to write data to.</param>
        /// <param name="value">Value to write.</param>
        /// <remarks>The value can be of any data type. The value will be marshaled into the appropriate system-parameter type automatically.</remarks>
        /// <returns><c>true</c> when it was a writed value.</returns>
        public bool WriteAny(long indexGroup, long indexOffset, object value)
        {
            bool valueReturn = false;
            if ((this.adsSystemClient.AdsSystemState != AdsState.Run) || (indexGroup <= 0) || (indexOffset <= 0)) return valueReturn;
            lock (writerLock)
            {
                try
                {
                    this.adsClient.WriteAny(indexGroup, indexOffset, value);
                    valueReturn = true;
                }
                catch (Exception ex)
                {
                    Log("Method:" + nameof(WriteAny), LogLevel.Error, ex);
                    this.OnError(new ErrorEventArgs("Method:" + nameof(WriteAny), ex));
                    valueReturn = false;
                }
            }
            return valueReturn;
        }

        /// <summary>
        /// Writes the value of any data type to the ADS variable.
        /// </summary>
        /// <param name="indexGroup">Index group to write data to.</param>
        /// <param name="indexOffset">Index offset to write data to.</param>
        /// <param name="value">Value to write.</param>
        /// <remarks>The value can be of any data type. The value will be marshaled into the appropriate system-parameter type automatically.</remarks>
        /// <returns><c>true</c> when it was a writed value.</returns>
        public bool WriteAny(long indexGroup, long indexOffset, object value, int max)
        {
            bool valueReturn = false;
            if ((this.adsSystemClient.AdsSystemState != AdsState.Run) || (indexGroup <= 0) || (indexOffset <= 0)) return valueReturn;
            lock (writerLock)
            {
                try
                {
                    this.adsClient.WriteAny(indexGroup, indexOffset, value, new int[]{ max});
                    valueReturn = true;
                }
                catch (Exception ex)
                {
                    Log("Method:" + nameof(WriteAny), LogLevel.Error, ex);
                    this.OnError(new ErrorEventArgs("Method:" + nameof(WriteAny), ex));
                    valueReturn = false;
                }
            }
            return valueReturn;
        }
        #endregion 
        #endregion
    }
}
