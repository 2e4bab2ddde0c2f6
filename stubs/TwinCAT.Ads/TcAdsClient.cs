// Stand-in for the TwinCAT.Ads library: TcAdsClient, the ADS client of the parts, here talking to
// the in-memory PLC of this process (PlcRuntime). Reads return what was written; a read or write of a
// name the PLC lacks fails with ADS's symbol-not-found, as on a PLC; change notifications arrive (asynchronously, on the creating thread's
// synchronization context where there is one) when the watched bytes change.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Threading;

[assembly: InternalsVisibleTo("TCXMLDATASRVLib")]

namespace TwinCAT.Ads
{
    public class TcAdsClient : IDisposable
    {
        private PlcDevice device;
        private string netKey;
        private bool connected;
        private bool disposed;
        private readonly SynchronizationContext context;
        private readonly Queue<Action> pending = new Queue<Action>();
        private bool pumping;
        private readonly Dictionary<int, PlcNotification> notifications = new Dictionary<int, PlcNotification>();
        private AdsStateChangedEventHandler adsStateChanged;

        public TcAdsClient()
        {
            SynchronizationContext current = SynchronizationContext.Current;
            context = current != null && current.GetType() != typeof(SynchronizationContext) ? current : null;
            Synchronize = true;
            Timeout = 5000;
        }

        public event AdsNotificationExEventHandler AdsNotificationEx;
        public event AdsNotificationEventHandler AdsNotification;
        public event AmsRouterNotificationEventHandler AmsRouterNotification;
        public event EventHandler AdsSymbolVersionChanged;

        /// <summary>A handler added while connected first hears the current state.</summary>
        public event AdsStateChangedEventHandler AdsStateChanged
        {
            add
            {
                adsStateChanged += value;
                if (IsConnected) PostState(value);
            }
            remove { adsStateChanged -= value; }
        }

        public bool Synchronize { get; set; }
        public ISynchronizeInvoke SynchronizingObject { get; set; }
        public int Timeout { get; set; }
        public bool Disposed { get { return disposed; } }
        public bool IsConnected { get { return connected && !disposed; } }
        public bool IsLocal { get { return netKey == null || netKey == PlcRuntime.LocalNetId; } }
        public string ClientNetID { get { return PlcRuntime.LocalNetId; } }
        public AmsRouterState RouterState { get { return PlcRuntime.RouterState; } }

        #region connection
        public void Connect(int port)
        {
            Connect((string)null, port);
        }

        public void Connect(AmsNetId netId, int port)
        {
            Connect(netId == null ? null : netId.ToString(), port);
        }

        public void Connect(string netId, int port)
        {
            CheckDisposed();
            if (connected) Disconnect();
            netKey = PlcRuntime.NetKey(netId);
            device = PlcRuntime.Device(netKey, port);
            connected = true;
            PlcRuntime.Register(this);
            AdsStateChangedEventHandler h = adsStateChanged;
            if (h != null) PostState(h);
        }

        public bool Disconnect()
        {
            if (!connected) return false;
            PlcRuntime.Unregister(this);
            lock (notifications) notifications.Clear();
            connected = false;
            return true;
        }

        public void Dispose()
        {
            if (disposed) return;
            Disconnect();
            disposed = true;
        }

        private void CheckDisposed()
        {
            if (disposed) throw new ObjectDisposedException(nameof(TcAdsClient));
        }

        private PlcDevice Target()
        {
            CheckDisposed();
            if (!connected) throw new AdsErrorException(AdsErrorCode.ClientPortNotOpen, "The ADS client is not connected");
            if (PlcRuntime.RouterState != AmsRouterState.Start) throw new AdsErrorException(AdsErrorCode.TargetPortNotFound, "The ADS router is not running");
            return device;
        }
        #endregion

        #region state
        public StateInfo ReadState()
        {
            PlcDevice d = Target();
            lock (d.Sync) return new StateInfo(d.State, d.DeviceState);
        }

        public AdsErrorCode TryReadState(out StateInfo state)
        {
            try
            {
                state = ReadState();
                return AdsErrorCode.NoError;
            }
            catch (AdsErrorException ex)
            {
                state = new StateInfo(AdsState.Invalid, 0);
                return ex.ErrorCode;
            }
        }

        public void WriteControl(StateInfo state)
        {
            PlcDevice d = Target();
            // The ADS state is set directly in this process's PLC, and the device state in the
            // StateInfo is not passed on.
            PlcRuntime.SetState(d.Key.Substring(0, d.Key.LastIndexOf(':')), d.Port, state.AdsState);
        }

        public DeviceInfo ReadDeviceInfo()
        {
            PlcDevice d = Target();
            // The name and version are fixed here, chosen only by port number, whereas the
            // TwinCAT.Ads client reads both from the target device.
            string name = d.Port == 10000 ? "TwinCAT System" : d.Port == 500 || d.Port == 501 ? "TCNC" : "TCatPlcCtrl";
            return new DeviceInfo(name, new AdsVersion(2, 11, 0));
        }

        internal void DeviceStateChanged(PlcDevice d)
        {
            if (IsConnected && d == device) PostState(null);
        }

        internal void SymbolsChanged(PlcDevice d)
        {
            if (IsConnected && d == device) Post(() => AdsSymbolVersionChanged?.Invoke(this, EventArgs.Empty));
        }

        internal void RouterStateChanged(AmsRouterState state)
        {
            Post(() => AmsRouterNotification?.Invoke(this, new AmsRouterNotificationEventArgs(state)));
        }

        private void PostState(AdsStateChangedEventHandler h)
        {
            StateInfo info;
            lock (device.Sync) info = new StateInfo(device.State, device.DeviceState);
            Post(() => { if (connected) (h ?? adsStateChanged)?.Invoke(this, new AdsStateChangedEventArgs(info)); });
        }
        #endregion

        #region symbols and handles
        public ITcAdsSymbol ReadSymbolInfo(string name)
        {
            PlcSymbol s = Target().Find(name);
            return s == null ? null : new TcAdsSymbolInfo(s);
        }

        public TcAdsSymbolInfoLoader CreateSymbolInfoLoader()
        {
            Target();
            return new TcAdsSymbolInfoLoader(this);
        }

        internal List<TcAdsSymbolInfo> LoadSymbols()
        {
            return Target().AllSymbols().ConvertAll(s => new TcAdsSymbolInfo(s));
        }

        internal PlcDevice Device { get { return Target(); } }

        /// <summary>A handle of a name; a read or write through it fails while the PLC lacks the symbol.</summary>
        public int CreateVariableHandle(string name)
        {
            if (string.IsNullOrWhiteSpace(name)) throw new AdsErrorException(AdsErrorCode.DeviceSymbolNotFound, "Symbol not found: " + name);
            return Target().CreateHandle(name);
        }

        public void DeleteVariableHandle(int handle)
        {
            Target().DeleteHandle(handle);
        }

        private PlcSymbol Symbol(string name)
        {
            PlcSymbol s = Target().Find(name);
            if (s == null) throw new AdsErrorException(AdsErrorCode.DeviceSymbolNotFound, "Symbol not found: " + name);
            return s;
        }

        private PlcSymbol HandleSymbol(int handle)
        {
            return Symbol(Target().HandleName(handle));
        }
        #endregion

        #region read
        public object ReadAny(long indexGroup, long indexOffset, Type type)
        {
            return ReadAny(indexGroup, indexOffset, type, null);
        }

        public object ReadAny(long indexGroup, long indexOffset, Type type, int[] args)
        {
            byte[] data = Target().Read(indexGroup, indexOffset, PlcMarshal.SizeOf(type, args));
            return PlcMarshal.FromBytes(data, 0, type, args);
        }

        public object ReadAny(int variableHandle, Type type)
        {
            return ReadAny(variableHandle, type, null);
        }

        public object ReadAny(int variableHandle, Type type, int[] args)
        {
            PlcSymbol s = HandleSymbol(variableHandle);
            return ReadAny(s.IndexGroup, s.IndexOffset, type, args ?? PlcMarshal.ArgsFor(type, s.DataTypeId, s.Size));
        }

        public int Read(long indexGroup, long indexOffset, AdsStream dataStream)
        {
            return Read(indexGroup, indexOffset, dataStream, 0, (int)dataStream.Length);
        }

        public int Read(long indexGroup, long indexOffset, AdsStream dataStream, int offset, int length)
        {
            byte[] data = Target().Read(indexGroup, indexOffset, length);
            if (dataStream.Length < offset + length) dataStream.SetLength(offset + length);
            long pos = dataStream.Position;
            dataStream.Position = offset;
            dataStream.Write(data, 0, length);
            dataStream.Position = pos;
            return length;
        }

        public int Read(int variableHandle, AdsStream dataStream)
        {
            PlcSymbol s = HandleSymbol(variableHandle);
            return Read(s.IndexGroup, s.IndexOffset, dataStream);
        }

        public object ReadSymbol(string name, Type type, bool reloadSymbolInfo)
        {
            PlcSymbol s = Symbol(name);
            // reloadSymbolInfo is ignored in this stub. The symbol is looked up again by name on
            // every call, so the result does not depend on it. In the TwinCAT.Ads library, true
            // makes the client reload its symbol information first.
            return ReadAny(s.IndexGroup, s.IndexOffset, type, PlcMarshal.ArgsFor(type, s.DataTypeId, s.Size));
        }

        public object ReadSymbol(ITcAdsSymbol symbol)
        {
            PlcSymbol s = Symbol(symbol.Name);
            if (s.ManagedType == null) return Target().Read(s.IndexGroup, s.IndexOffset, s.Size);
            return ReadAny(s.IndexGroup, s.IndexOffset, s.ManagedType, PlcMarshal.ArgsFor(s.ManagedType, s.DataTypeId, s.Size));
        }

        /// <summary>Index group 0xF080 (sum read): the write stream holds group, offset and length of each of
        /// indexOffset requests; the read stream gets an error code for each, then their data.</summary>
        public int ReadWrite(long indexGroup, long indexOffset, AdsStream rdDataStream, AdsStream wrDataStream)
        {
            PlcDevice d = Target();
            byte[] request = wrDataStream.ToArray();
            byte[] reply;
            // Only sum reads and handle-by-name requests are served here, and any other index
            // group throws DeviceServiceNotSupported. The TwinCAT.Ads client instead sends every
            // ReadWrite to the device.
            if (indexGroup == (long)AdsReservedIndexGroups.SumCommandRead)
            {
                int n = (int)indexOffset;
                List<byte> errors = new List<byte>();
                List<byte> data = new List<byte>();
                for (int i = 0; i < n; i++)
                {
                    long ig = BitConverter.ToUInt32(request, i * 12);
                    long io = BitConverter.ToUInt32(request, i * 12 + 4);
                    int len = BitConverter.ToInt32(request, i * 12 + 8);
                    AdsErrorCode err = AdsErrorCode.NoError;
                    byte[] value;
                    try { value = d.Read(ig, io, len); }
                    catch (AdsErrorException ex) { err = ex.ErrorCode; value = new byte[len]; }
                    errors.AddRange(BitConverter.GetBytes((int)err));
                    data.AddRange(value);
                }
                errors.AddRange(data);
                reply = errors.ToArray();
            }
            else if (indexGroup == (long)AdsReservedIndexGroups.SymbolHandleByName)
            {
                reply = BitConverter.GetBytes(CreateVariableHandle(PlcText.FromBytes(request, 0, request.Length)));
            }
            else
                throw new AdsErrorException(AdsErrorCode.DeviceServiceNotSupported, "ReadWrite of index group 0x" + indexGroup.ToString("X"));
            int count = (int)Math.Min(reply.Length, rdDataStream.Length);
            rdDataStream.Position = 0;
            rdDataStream.Write(reply, 0, count);
            rdDataStream.Position = 0;
            return count;
        }
        #endregion

        #region write
        public void WriteAny(long indexGroup, long indexOffset, object value)
        {
            WriteAny(indexGroup, indexOffset, value, null);
        }

        public void WriteAny(long indexGroup, long indexOffset, object value, int[] args)
        {
            byte[] data = PlcMarshal.ToBytes(value, args);
            Target().Write(indexGroup, indexOffset, data, 0, data.Length);
        }

        public void WriteAny(int variableHandle, object value)
        {
            WriteAny(variableHandle, value, null);
        }

        public void WriteAny(int variableHandle, object value, int[] args)
        {
            WriteValue(HandleSymbol(variableHandle), value, args);
        }

        public void Write(long indexGroup, long indexOffset, AdsStream dataStream)
        {
            Write(indexGroup, indexOffset, dataStream, 0, (int)dataStream.Length);
        }

        public void Write(long indexGroup, long indexOffset, AdsStream dataStream, int offset, int length)
        {
            byte[] data = dataStream.ToArray();
            Target().Write(indexGroup, indexOffset, data, offset, Math.Min(length, data.Length - offset));
        }

        public void Write(int variableHandle, AdsStream dataStream)
        {
            PlcSymbol s = HandleSymbol(variableHandle);
            Write(s.IndexGroup, s.IndexOffset, dataStream);
        }

        /// <summary>Writes a value to a symbol; a name the PLC lacks is symbol-not-found.</summary>
        public void WriteSymbol(string name, object value, bool reloadSymbolInfo)
        {
            // reloadSymbolInfo is ignored here as well; the name is resolved afresh on each call.
            WriteValue(Symbol(name), value, null);
        }

        public void WriteSymbol(ITcAdsSymbol symbol, object value)
        {
            WriteValue(Symbol(symbol.Name), value, null);
        }

        /// <summary>The value, in the symbol's own type, over the symbol's bytes.</summary>
        private void WriteValue(PlcSymbol s, object value, int[] args)
        {
            Type t = s.ManagedType;
            object v = value;
            if (t != null && !t.IsArray && t != typeof(string) && v != null && v.GetType() != t && v is IConvertible && t.IsPrimitive)
                v = Convert.ChangeType(v, t, System.Globalization.CultureInfo.InvariantCulture);
            if (t == typeof(string) && v != null && !(v is string)) v = Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture);
            if (v is string) args = new[] { s.Size - 1 };
            byte[] data = PlcMarshal.ToBytes(v, args);
            Target().Write(s.IndexGroup, s.IndexOffset, data, 0, Math.Min(data.Length, s.Size));
        }
        #endregion

        #region notifications
        public int AddDeviceNotificationEx(string variableName, AdsTransMode transMode, int cycleTime, int maxDelay, object userData, Type type)
        {
            return AddDeviceNotificationEx(variableName, transMode, cycleTime, maxDelay, userData, type, null);
        }

        public int AddDeviceNotificationEx(string variableName, AdsTransMode transMode, int cycleTime, int maxDelay, object userData, Type type, int[] args)
        {
            PlcSymbol s = Symbol(variableName);
            // transMode and maxDelay are not passed on in this stub, so a cyclic subscription
            // behaves like an on-change one. In the TwinCAT.Ads library, cyclic mode sends the
            // value every cycle time, and maxDelay bounds how long samples may be held back.
            return AddNotificationEx(s.IndexGroup, s.IndexOffset, cycleTime, userData, type, args ?? PlcMarshal.ArgsFor(type, s.DataTypeId, s.Size));
        }

        public int AddDeviceNotificationEx(long indexGroup, long indexOffset, AdsTransMode transMode, int cycleTime, int maxDelay, object userData, Type type)
        {
            return AddDeviceNotificationEx(indexGroup, indexOffset, transMode, cycleTime, maxDelay, userData, type, null);
        }

        public int AddDeviceNotificationEx(long indexGroup, long indexOffset, AdsTransMode transMode, int cycleTime, int maxDelay, object userData, Type type, int[] args)
        {
            Target().Resolve(ref indexGroup, ref indexOffset);
            return AddNotificationEx(indexGroup, indexOffset, cycleTime, userData, type, args);
        }

        private int AddNotificationEx(long ig, long io, int cycleTime, object userData, Type type, int[] args)
        {
            PlcNotification n = new PlcNotification { Handle = PlcRuntime.NextHandle(), Client = this, IndexGroup = ig, IndexOffset = io, Length = PlcMarshal.SizeOf(type, args), CycleTime = cycleTime, Type = type, Args = args, UserData = userData };
            return Add(n);
        }

        public int AddDeviceNotification(string variableName, AdsStream dataStream, int offset, int length, AdsTransMode transMode, int cycleTime, int maxDelay, object userData)
        {
            PlcSymbol s = Symbol(variableName);
            return AddDeviceNotification(s.IndexGroup, s.IndexOffset, dataStream, offset, length, transMode, cycleTime, maxDelay, userData);
        }

        public int AddDeviceNotification(long indexGroup, long indexOffset, AdsStream dataStream, int offset, int length, AdsTransMode transMode, int cycleTime, int maxDelay, object userData)
        {
            Target().Resolve(ref indexGroup, ref indexOffset);
            PlcNotification n = new PlcNotification { Handle = PlcRuntime.NextHandle(), Client = this, IndexGroup = indexGroup, IndexOffset = indexOffset, Length = length, CycleTime = cycleTime, Stream = dataStream, StreamOffset = offset, UserData = userData };
            return Add(n);
        }

        private int Add(PlcNotification n)
        {
            PlcDevice d = Target();
            lock (notifications) notifications[n.Handle] = n;
            d.AddNotification(n);
            return n.Handle;
        }

        public void DeleteDeviceNotification(int notificationHandle)
        {
            PlcDevice d = Target();
            bool known;
            lock (notifications) known = notifications.Remove(notificationHandle);
            if (!known || !d.RemoveNotification(this, notificationHandle))
                throw new AdsErrorException(AdsErrorCode.DeviceNotifyHandleInvalid, "Invalid notification handle " + notificationHandle);
        }

        /// <summary>Called by the device when the watched bytes changed (and once on registration).</summary>
        internal void Notify(PlcNotification n, byte[] data)
        {
            long stamp = DateTime.Now.ToFileTime();
            if (n.Stream == null)
            {
                object value = PlcMarshal.FromBytes(data, 0, n.Type, n.Args);
                Post(() =>
                {
                    bool active;
                    lock (notifications) active = notifications.ContainsKey(n.Handle);
                    AdsNotificationExEventHandler h = AdsNotificationEx;
                    if (active && h != null) h(this, new AdsNotificationExEventArgs(stamp, n.UserData, n.Handle, value));
                });
            }
            else
            {
                Post(() =>
                {
                    bool active;
                    lock (notifications) active = notifications.ContainsKey(n.Handle);
                    AdsNotificationEventHandler h = AdsNotification;
                    if (!active || h == null) return;
                    if (n.Stream.Length < n.StreamOffset + n.Length) n.Stream.SetLength(n.StreamOffset + n.Length);
                    n.Stream.Position = n.StreamOffset;
                    n.Stream.Write(data, 0, n.Length);
                    n.Stream.Position = n.StreamOffset;
                    h(this, new AdsNotificationEventArgs(stamp, n.UserData, n.Handle, n.Length, n.StreamOffset, n.Stream));
                });
            }
        }
        #endregion

        #region event delivery
        /// <summary>Events arrive in order, on the synchronizing object or context where there is one, else on a worker thread.</summary>
        private void Post(Action deliver)
        {
            Action action = () => { if (!disposed) deliver(); };
            if (Synchronize && SynchronizingObject != null)
            {
                SynchronizingObject.BeginInvoke(action, null);
                return;
            }
            if (Synchronize && context != null)
            {
                context.Post(_ => action(), null);
                return;
            }
            lock (pending)
            {
                pending.Enqueue(action);
                if (pumping) return;
                pumping = true;
            }
            ThreadPool.QueueUserWorkItem(_ => Pump());
        }

        private void Pump()
        {
            while (true)
            {
                Action a;
                lock (pending)
                {
                    if (pending.Count == 0)
                    {
                        pumping = false;
                        return;
                    }
                    a = pending.Dequeue();
                }
                try { a(); }
                catch (Exception) { }
            }
        }
        #endregion
    }
}
