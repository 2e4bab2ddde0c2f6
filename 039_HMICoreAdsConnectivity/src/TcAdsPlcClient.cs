/*
 * Wraps an ADS connection to a TwinCAT PLC, where ports 801 and 851 select the TC2 and TC3 code
 * paths, and turns variable names into symbol objects that are used to read, write and subscribe
 * to PLC values. GetAdsSymbol serves a name from a per-instance dictionary or, on a miss, from one
 * of two symbol loaders or a direct symbol-info read, and caches each hit. Connecting subscribes
 * to the PLC online-change counter, and a later change drops the cache and loaders so names
 * resolve again. Reads share readerLock, writes share writerLock, and batch reads pack many
 * variables into one ADS sum command.
 */
using HMI.Core.Events;
using HMI.Core.Interfaces;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.ServiceProcess;
using System.Text;
using TwinCAT;
using TwinCAT.Ads;
using TwinCAT.Ads.SumCommand;
using TwinCAT.Ads.TypeSystem;
using TwinCAT.TypeSystem;
using TwinCAT.TypeSystem.Generic;
using ErrorEventArgs = HMI.Core.Events.ErrorEventArgs;

namespace HMI.Core.AdsConnectivity
{
    public class TcAdsPlcClient : TcAdsClientBase
    {
        #region region private memter and consturctors
        private object notificationListLock;
        /// <summary>
        /// readerLock guards the symbol lookup, the cache and loader reset in OnOnlineChangeCount,
        /// and the reads made directly on adsClient here. writerLock serializes the writes made
        /// directly on adsClient by handle or by name.
        /// </summary>
        private object readerLock;
        private object writerLock;
        /// <summary>
        /// Held only around Dictionary.Add. Its caller inside GetAdsSymbol already holds
        /// readerLock.
        /// </summary>
        private object symbolCacheAddLock;
        /// <summary>
        /// Two alternative lookup sources. GetAdsSymbol uses symbolLoader when it is set and tries
        /// symbolLoaderTc2 only when symbolLoader is null.
        /// </summary>
        private TcAdsSymbolInfoLoader symbolLoaderTc2;
        private IAdsSymbolLoader symbolLoader;
        private bool symbolCaching;
        /// <summary>
        /// Keys are the exact variable names as passed, compared case-sensitively, so "MAIN.x" and
        /// "main.x" become two separate entries.
        /// </summary>
        private Dictionary<string, ITcAdsSymbol5> symbolCache;
        private bool disposed;
        private Int32 onlineChangeCounter;

        /// <summary>
        /// Every constructor runs CreateObjects after the base constructor, so the locks and the
        /// cache exist before any other member can use them.
        /// </summary>
        public TcAdsPlcClient() { CreateObjects(); }
        public TcAdsPlcClient(string netID) : base(netID) { CreateObjects(); }
        public TcAdsPlcClient(int adsPortNo) : base(adsPortNo) { CreateObjects(); }
        public TcAdsPlcClient(string netID, int adsPortNo) : base(netID, adsPortNo) { CreateObjects(); }
        public TcAdsPlcClient(AmsNetId netID, int adsPortNo) : base(netID, adsPortNo) { CreateObjects(); }

        private void CreateObjects()
        {
            readerLock = new object();
            writerLock = new object();
            symbolCacheAddLock = new object();
            notificationListLock = new object();
            symbolCaching = true;
            symbolCache = new Dictionary<string, ITcAdsSymbol5>();
        }

        ~TcAdsPlcClient()
        {
            Dispose(false);
        }

        /// <summary>
        /// Only an explicit Dispose reaches the base class. From the finalizer only the flag is
        /// set, and a second call does nothing.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (!disposed)
            {
                if (disposing)
                {
                    base.Dispose(true);
                }

                disposed = true;
            }
        }
        #endregion region private memter and consturctors

        #region public functions
        /// <summary>
        /// With autoConnect, the port comes from which service is running: 801 if Tc2Service runs,
        /// otherwise 851 if Tc3Service runs, otherwise 0. Without autoConnect, the ClientPortNo
        /// already set is used. A port of 0 or below returns false without trying to connect.
        /// Example: Tc2Service stopped and Tc3Service running gives ClientPortNo 851 and a call to
        /// Connect(ClientNetId, 851).
        /// </summary>
        public bool Connect(bool autoConnect)
        {
            if (autoConnect)
            {
                if (CheckServiceRun(Tc2Service))
                    ClientPortNo = 801;
                else if (CheckServiceRun(Tc3Service))
                    ClientPortNo = 851;
                else
                    ClientPortNo = 0;
            }

            if (ClientPortNo > 0)
                return this.Connect(ClientNetId, ClientPortNo);

            return false;
        }

        /// <summary>
        /// The counter notification is set up before the base connect logic runs. Port 851 watches
        /// the TC3 counter symbol and every other port the other one. Each connect first deletes
        /// the item by name and handler and then adds it again, with a cycle time of 400 in
        /// OnChange mode.
        /// </summary>
        protected override bool OnConnect()
        {
            if (ClientPortNo == 851)
            {
                DeleteAdsNotification(PlcConstants.SystemInfoOnlineChangeCountTC3, new TcAdsValueChangedEventHandler(OnOnlineChangeCount));
                AddAdsNotification(new TcAdsNotificationItem(PlcConstants.SystemInfoOnlineChangeCountTC3, new TcAdsValueChangedEventHandler(OnOnlineChangeCount), 400, AdsTransMode.OnChange, null, true));
            }
            else
            {
                DeleteAdsNotification(PlcConstants.SystemInfoOnlineChangeCount, new TcAdsValueChangedEventHandler(OnOnlineChangeCount));
                AddAdsNotification(new TcAdsNotificationItem(PlcConstants.SystemInfoOnlineChangeCount, new TcAdsValueChangedEventHandler(OnOnlineChangeCount), 400, AdsTransMode.OnChange, null, true));
            }

            return base.OnConnect();
        }

        protected override void OnAdsClientStateChanged(AdsState state)
        {
            base.OnAdsClientStateChanged(state);
        }
        #endregion public functions


        #region building symbols cache
        /// <summary>
        /// The cache is cleared first so that no symbol from an earlier source stays cached.
        /// Synchronize is turned off on the client before the loader is built. If creation throws,
        /// the error is logged and raised through OnError, and symbolLoader keeps its previous
        /// value.
        /// </summary>
        private void CreateSymbolInfoLoader()
        {
            try
            {
                SymbolCacheClear();
                adsClient.Synchronize = false;
                symbolLoader = (IAdsSymbolLoader)TwinCAT.Ads.TypeSystem.SymbolLoaderFactory.Create(adsClient, TwinCAT.Ads.SymbolLoaderSettings.Default);
            }
            catch (Exception e)
            {
                Log("Method:CreateSymbolInfoLoader", LogLevel.Error, e);
                OnError(new ErrorEventArgs("Method:CreateSymbolInfoLoader", e));
            }
        }

        /// <summary>
        /// After building the TC2 loader, it runs the base class's disconnect (with false) and
        /// connect for its ADS objects. Errors are logged and raised under the same method label as
        /// CreateSymbolInfoLoader.
        /// </summary>
        private void CreateSymbolInfoLoaderTc2()
        {
            try
            {
                SymbolCacheClear();
                symbolLoaderTc2 = adsClient.CreateSymbolInfoLoader();
                this.OnDisconnectAdsObjects(false);
                this.OnConnectAdsObjects();
            }
            catch (Exception e)
            {
                Log("Method:CreateSymbolInfoLoader", LogLevel.Error, e);
                OnError(new ErrorEventArgs("Method:CreateSymbolInfoLoader", e));
            }
        }

        private void LoadSymbols()
        {
            return;
        }

        /// <summary>
        /// A blank name counts as not cached. With symbolCaching off, every name counts as not
        /// cached, so each lookup goes to a source.
        /// </summary>
        private bool IsSymbolCached(string plcVariableName)
        {
            if (string.IsNullOrWhiteSpace(plcVariableName))
                return false;

            return symbolCaching && symbolCache.ContainsKey(plcVariableName);
        }

        /// <summary>
        /// Indexes the dictionary directly, so a name absent from the cache throws
        /// KeyNotFoundException. GetAdsSymbol calls it only after IsSymbolCached returned true.
        /// </summary>
        private ITcAdsSymbol5 SymbolCacheGet(string plcVariableName)
        {
            if (string.IsNullOrWhiteSpace(plcVariableName))
                return null;

            return symbolCache[plcVariableName];
        }

        private void SymbolCacheClear()
        {
            symbolCache.Clear();
        }

        /// <summary>
        /// Null symbols and blank names are ignored silently. Dictionary.Add throws on a duplicate
        /// key, but inside GetAdsSymbol the add follows a failed cache check under readerLock.
        /// </summary>
        private void SymbolCacheAdd(string plcVariableName, ITcAdsSymbol5 symbol)
        {
            if (symbolCaching && symbol != null && !string.IsNullOrWhiteSpace(plcVariableName))
            {
                lock (symbolCacheAddLock)
                {
                    symbolCache.Add(plcVariableName, symbol);
                }
            }
        }

        #endregion building symbols cache

        #region finding symbols
        /// <summary>
        /// Unlike GetSymbolInfo, this returns null without any lookup or error event while the ADS
        /// state is not Run.
        /// </summary>
        public ITcAdsSymbol5 FindSymbol(string plcVariableName)
        {
            if (AdsClientState != AdsState.Run || string.IsNullOrWhiteSpace(plcVariableName))
                return null;

            return GetAdsSymbol(plcVariableName);

        }

        /// <summary>
        /// Lookup order is cache, then symbolLoader, then symbolLoaderTc2, then a direct
        /// ReadSymbolInfo call. Only the first source that is not null is asked, so a miss in a
        /// loader does not fall through to the next source. Every symbol found is cached, and the
        /// whole lookup runs under readerLock. Any miss, including a caught exception, raises a
        /// "Symbol not found" error event and returns null.
        /// </summary>
        private ITcAdsSymbol5 GetAdsSymbol(string plcVariableName)
        {
            ITcAdsSymbol5 plcVariable = null;

            lock (readerLock)
            {
                if (IsSymbolCached(plcVariableName))
                {
                    plcVariable = SymbolCacheGet(plcVariableName);
                }
                else
                {
                    if (symbolLoader != null)
                    {
                        ISymbol sbl = null;
                        if (symbolLoader.Symbols.TryGetInstance(plcVariableName, out sbl))
                        {
                            plcVariable = (ITcAdsSymbol5)sbl;
                            SymbolCacheAdd(plcVariableName, plcVariable);
                        }
                    }
                    else if (symbolLoaderTc2 != null)
                    {
                        plcVariable = symbolLoaderTc2.FindSymbol(plcVariableName);
                        if (plcVariable != null) SymbolCacheAdd(plcVariableName, plcVariable);
                    }
                    else
                    {
                        try
                        {
                            ITcAdsSymbol sym = adsClient.ReadSymbolInfo(plcVariableName);
                            plcVariable = (ITcAdsSymbol5)adsClient.ReadSymbolInfo(plcVariableName);
                            if (plcVariable != null) SymbolCacheAdd(plcVariableName, plcVariable);
                        }
                        catch (AdsErrorException e)
                        {
                            plcVariable = null;
                            OnError(new ErrorEventArgs("Method:GetAdsSymbol()", e));
                        }
                        catch (Exception e)
                        {
                            plcVariable = null;
                            OnError(new ErrorEventArgs("Method:GetAdsSymbol()", e));
                        }
                    }
                }

                if (plcVariable == null)
                {
                    OnError(new ErrorEventArgs($"{"GetAdsSymbol()"}: Symbol not found. Plc variable: >>{plcVariableName}<<"));
                }
            }

            return plcVariable;
        }

        /// <summary>
        /// Unlike FindSymbol, this does not check the ADS state before the lookup, so it can reach
        /// the direct ReadSymbolInfo path while the PLC is stopped.
        /// </summary>
        public ITcAdsSymbol5 GetSymbolInfo(string plcVariableName)
        {
            if (string.IsNullOrWhiteSpace(plcVariableName))
                return null;

            return GetAdsSymbol(plcVariableName);
        }

        /// <summary>
        /// True only on port 801 or 851 with ADS state Run; any other port returns false. The
        /// ReadAny, ReadSymbol and WriteAny overloads and the name-based WriteSymbol overloads that
        /// call it then do nothing. Example: ClientPortNo 0 after a failed auto-connect makes them
        /// return null or false.
        /// </summary>
        private bool CheckPlcRunning()
        {
            if (ClientPortNo == 801 || ClientPortNo == 851)
            {
                if (AdsClientState != AdsState.Run)
                    return false;
            }
            else
                return false;

            return true;
        }
        #endregion finding symbols 

        #region ads notification methods

        /// <summary>
        /// The stored counter is updated after the check. The first callback only records the
        /// value. A stored value of 0 skips renewal. Symbols are then looked up anew on any port;
        /// subscriptions are renewed only on port 851.
        /// </summary>
        void OnOnlineChangeCount(Object sender, TcAdsNotificationItem item)
        {
            if (onlineChangeCounter > 0)
            {
                // The loaders are set to null rather than rebuilt. Later GetAdsSymbol calls
                // therefore use the direct ReadSymbolInfo path until a loader is created again.
                lock (readerLock)
                {
                    SymbolCacheClear();
                    symbolLoader = null;
                    symbolLoaderTc2 = null;
                }

                if (ClientPortNo == 851)
                {
                    DisconnectAdsNotifications();
                    ConnectNotifications();
                }
            }

            onlineChangeCounter = Convert.ToInt32(item.NotificationEventArgs.Value);
        }

        /// <summary>
        /// When the item has no DataType, it is taken from the resolved symbol's managed type
        /// before registration. ConnectNotifications runs after a successful add only when the type
        /// was given or found. An item whose symbol cannot be resolved is still handed to the base
        /// class with no DataType.
        /// </summary>
        public override bool AddAdsNotification(TcAdsNotificationItem item)
        {
            ITcAdsSymbol5 symbol = null;
            bool result = false;

            if (item.DataType == null)
            {
                if (!string.IsNullOrWhiteSpace(item.SymbolName))
                    symbol = GetAdsSymbol(item.SymbolName);

                if (symbol != null)
                {
                    item.DataType = symbol.DataType.ManagedType;
                    result = base.OnAddAdsNotification(item);
                    if (result)
                    {
                        ConnectNotifications();
                    }
                }
                else
                {
                    result = base.OnAddAdsNotification(item);
                }
            }
            else
            {
                result = base.OnAddAdsNotification(item);
                if (result)
                {
                    ConnectNotifications();
                }
            }

            return result;
        }

        /// <summary>
        /// Index group, offset, size and managed type come from the resolved symbol. String symbols
        /// pass their size as the single extra int argument, and other types pass an empty array.
        /// With no symbol, the base receives zero group, offset and size and no type, and
        /// ConnectNotifications is not called.
        /// </summary>
        public bool AddAdsNotification(string plcVariableName, TcAdsValueChangedEventHandler handler, int cycleTime, AdsTransMode adsTransMode, object connectionTag)
        {
            ITcAdsSymbol5 symbol = null;
            bool result = false;

            if (!string.IsNullOrWhiteSpace(plcVariableName))
                symbol = GetAdsSymbol(plcVariableName);

            if (symbol != null)
            {
                if (symbol.DataType.ManagedType == typeof(string))
                    result = base.OnAddAdsNotification(plcVariableName, handler, cycleTime, adsTransMode, symbol.IndexGroup, symbol.IndexOffset, symbol.Size, connectionTag, symbol.DataType.ManagedType, new int[] { symbol.Size });
                else
                    result = base.OnAddAdsNotification(plcVariableName, handler, cycleTime, adsTransMode, symbol.IndexGroup, symbol.IndexOffset, symbol.Size, connectionTag, symbol.DataType.ManagedType, new int[] { });

                if (result)
                {
                    ConnectNotifications();
                }
            }
            else // Send it raw without Symbol.....
            {
                result = base.OnAddAdsNotification(plcVariableName, handler, cycleTime, adsTransMode, 0L, 0L, 0, connectionTag, null, new int[] { });
            }

            return result;
        }

        /// <summary>
        /// Skips symbol lookup entirely: the caller's dataType and args go straight to the base
        /// with zero index group, offset and size. A blank name returns false without calling the
        /// base.
        /// </summary>
        public bool AddAdsNotification(string plcVariableName, TcAdsValueChangedEventHandler handler, int cycleTime, AdsTransMode adsTransMode, object connectionTag, Type dataType, params int[] args)
        {
            bool result = false;
            if (!string.IsNullOrWhiteSpace(plcVariableName))
                result = base.OnAddAdsNotification(plcVariableName, handler, cycleTime, adsTransMode, 0L, 0L, 0, connectionTag, dataType, args);

            if (result)
            {
                ConnectNotifications();
            }

            return result;
        }
        #endregion ads notification methods

        #region ads read functions
        /// <summary>
        /// Whatever GetSymbolInfo returns, null for an unknown name included, is passed on to the
        /// base Read. Only the 0 for a blank name comes from here.
        /// </summary>
        public int Read(string plcVariableName, ref AdsStream dataStream)
        {
            if (string.IsNullOrWhiteSpace(plcVariableName))
                return 0;

            return base.Read(GetSymbolInfo(plcVariableName), ref dataStream);
        }

        /// <summary>
        /// Returns null when the PLC check fails, the handle is 0 or negative, or the read throws.
        /// The exception goes to OnError.
        /// </summary>
        public object ReadAny(Int32 plcVariableHandle, Type type)
        {
            object value = null;

            if (!CheckPlcRunning() || plcVariableHandle <= 0)
                return value;

            lock (readerLock)
            {
                try
                {
                    value = adsClient.ReadAny(plcVariableHandle, type);
                }
                catch (Exception e)
                {
                    OnError(new ErrorEventArgs("ReadAny", e));
                }
            }

            return value;
        }

        /// <summary>
        /// GetAdsSymbol takes readerLock again inside this lock. That works because C# lock is
        /// reentrant on the same thread. The value is read by the symbol's index group and offset,
        /// not by a handle.
        /// </summary>
        public object ReadAny(string plcVariableName, Type type)
        {
            object value = null;

            if (!CheckPlcRunning() || string.IsNullOrWhiteSpace(plcVariableName))
                return value;

            lock (readerLock)
            {
                try
                {
                    ITcAdsSymbol5 varInfo = GetAdsSymbol(plcVariableName);
                    if (varInfo != null) value = adsClient.ReadAny(varInfo.IndexGroup, varInfo.IndexOffset, type);
                }
                catch (Exception e)
                {
                    OnError(new ErrorEventArgs("ReadAny", e));
                }
            }

            return value;
        }

        /// <summary>
        /// There is no PLC-running check and no readerLock here. The lookup result, null included,
        /// and max go straight to the base ReadAny.
        /// </summary>
        public object ReadAny(string plcVariableName, Type type, int max)
        {
            if (string.IsNullOrWhiteSpace(plcVariableName))
                return null;

            return base.ReadAny(GetAdsSymbol(plcVariableName), type, max);
        }

        public object ReadSymbol(string plcVariableName)
        {
            if (string.IsNullOrWhiteSpace(plcVariableName))
                return null;

            return ReadSymbol(GetAdsSymbol(plcVariableName));
        }

        public T ReadSymbol<T>(string plcVariableName)
        {
            if (string.IsNullOrWhiteSpace(plcVariableName))
                return default(T);

            return ReadSymbol<T>(GetSymbolInfo(plcVariableName));
        }

        /// <summary>
        /// The resolved symbol comes back through out even when the read returns null. A null
        /// symbol then means an unknown name, and a non-null symbol with a null value means a
        /// failed or skipped read.
        /// </summary>
        public object ReadSymbol(string plcVariableName, out ITcAdsSymbol5 symbol)
        {
            if (string.IsNullOrWhiteSpace(plcVariableName))
            {
                symbol = null;
                return null;
            }

            symbol = GetAdsSymbol(plcVariableName);
            return ReadSymbol(symbol);
        }

        /// <summary>
        /// Reads by name through the client's own symbol handling, bypassing this class's cache.
        /// reloadSymbolInfo is passed on unchanged.
        /// </summary>
        public object ReadSymbol(string plcVariableName, Type type, bool reloadSymbolInfo)
        {
            object value = null;

            if (!CheckPlcRunning() || string.IsNullOrWhiteSpace(plcVariableName))
                return null;

            lock (readerLock)
            {
                try
                {
                    value = adsClient.ReadSymbol(plcVariableName, type, reloadSymbolInfo);
                }
                catch (Exception e)
                {
                    OnError(new ErrorEventArgs("ReadSymbol failed", e));
                }
            }

            return value;
        }

        /// <summary>
        /// Checks only the ADS state, not the port as CheckPlcRunning does. Read errors are raised
        /// with the symbol name and yield null.
        /// </summary>
        protected object OnReadSymbol(ITcAdsSymbol5 symbol)
        {
            object value = null;

            if (AdsClientState != AdsState.Run || symbol == null)
                return value;

            try
            {
                lock (readerLock)
                {
                    value = adsClient.ReadSymbol(symbol);
                }
            }
            catch (Exception e)
            {
                OnError(new ErrorEventArgs($"ReadSymbol {symbol.Name} failed", e));
            }

            return value;
        }

        /// <summary>
        /// The cast unboxes the object read. When OnReadSymbol returns null, a value-type T throws
        /// NullReferenceException and a reference type gives null. A value of another type throws
        /// InvalidCastException, since no conversion is done.
        /// </summary>
        public T ReadSymbol<T>(ITcAdsSymbol5 symbol)
        {
            return (T)OnReadSymbol(symbol);
        }

        public object ReadSymbol(ITcAdsSymbol5 symbol)
        {
            if (symbol == null)
                return null;

            return OnReadSymbol(symbol);
        }


        /// <summary>
        /// Port 851 uses the type-system sum read. Every other port, including 0, uses the
        /// handle-based block read.
        /// </summary>
        public void ReadPlcSumCommando(ref PlcVarData[] data)
        {
            if (ClientPortNo == 851)
                ReadPlcSumCommandoTc3(ref data);
            else
                ReadPlcSumCommandoTc2(ref data);
        }

        /// <summary>
        /// Builds the type-system loader on first use. Names the loader cannot find are not sent
        /// and keep the VariableType and VariableValue they came with. Found entries get their type
        /// id and size filled in, and all found symbols are read in one SumSymbolRead whose results
        /// line up with the symbols collection by index.
        /// </summary>
        public void ReadPlcSumCommandoTc3(ref PlcVarData[] data)
        {
            try
            {
                if (symbolLoader == null) CreateSymbolInfoLoader();

                SymbolCollection symbols = new SymbolCollection();
                for (int i = 0; i < data.Length; i++)
                {
                    ISymbol sbl = null;
                    if (symbolLoader.Symbols.TryGetInstance(data[i].VariableName, out sbl))
                    {
                        data[i].VariableType = (AdsDatatypeId)((TwinCAT.Ads.TypeSystem.DataType)sbl.DataType).DataTypeId;
                        data[i].VariableSize = ((IBitSize)sbl).Size;
                        symbols.Add(sbl);
                    }
                }

                SumSymbolRead read = new SumSymbolRead(adsClient, symbols);
                Object[] results = read.Read();

                // Values are matched by searching the symbols for each requested name, because
                // skipped names shift result indices against data. Example: data A, B, C with B
                // not found gives symbols A, C, so results[1] belongs to data[2].
                for (int i = 0; i < data.Length; i++)
                {
                    if (data[i].VariableType != 0)
                    {
                        for (int j = 0; j < symbols.Count; j++)
                        {
                            // Results are matched case-insensitively on the full instance path. For
                            // example, "MAIN.Speed" matches an instance with path "main.speed".
                            if (string.Equals(data[i].VariableName, symbols[j].InstancePath, StringComparison.OrdinalIgnoreCase))
                            {
                                data[i].VariableValue = results[j];
                                break;
                            }
                        }
                    }
                }
            }
            catch (AdsErrorException ae)
            {
                // AdsErrorException is rethrown as a new exception with the same message and code,
                // so callers see ADS errors, while any other exception is only raised through
                // OnError.
                throw new AdsErrorException(ae.Message, ae.ErrorCode);
            }
            catch (Exception e)
            {
                OnError(new ErrorEventArgs(e));
            }
        }

        /// <summary>
        /// Each resolved entry gets a variable handle and a request entry that reads index group
        /// SymbolValueByHandle at that handle, with the symbol's size as length. Entries for
        /// unresolved names are left unset.
        /// </summary>
        public void ReadPlcSumCommandoTc2(ref PlcVarData[] data)
        {
            try
            {
                ITcAdsSymbol5 symbol;
                var readVariables = new VariableInfo[data.Length];
                for (int i = 0; i < data.Length; i++)
                {
                    symbol = null;
                    symbol = GetAdsSymbol(data[i].VariableName);
                    if (symbol != null)
                    {
                        data[i].VariableType = symbol.DataTypeId;
                        data[i].VariableSize = symbol.Size;
                        readVariables[i].indexGroup = (int)AdsReservedIndexGroups.SymbolValueByHandle;
                        readVariables[i].indexOffset = (int)adsClient.CreateVariableHandle(data[i].VariableName);
                        readVariables[i].length = data[i].VariableSize;
                    }
                }

                AdsStream blockStream;
                try
                {
                    blockStream = BlockRead(readVariables);
                }
                finally
                {
                    // Runs in finally so every created handle is released even when the block read
                    // throws. Entries whose indexGroup is 0 never got a handle and are skipped.
                    for (int i = 0; i < readVariables.Length; i++)
                    {
                        if (readVariables[i].indexGroup != 0) adsClient.DeleteVariableHandle(readVariables[i].indexOffset);
                    }
                }
                // The reply holds one Int32 error code per request entry, in order, then the data
                // of all entries back to back. Example: entries of 4 and 2 bytes give 8 bytes of
                // codes followed by 6 bytes of data. Non-zero codes only go to debug output, and
                // the data is still decoded.
                var rd = new BinaryReader(blockStream, Encoding.UTF8);
                for (int i = 0; i < readVariables.Length; i++)
                {
                    int error = rd.ReadInt32();
                    if (error != 0) Debug.WriteLine(string.Format("Unable to read variable {0} (Error = {1})", i, error));
                }

                // Each case must consume exactly the entry's bytes to keep the following values
                // aligned. Types without a case are skipped by their requested length. Strings are
                // read as VariableSize chars and trimmed of NUL and space padding.
                for (int i = 0; i < data.Length; i++)
                {
                    switch (data[i].VariableType)
                    {
                        case AdsDatatypeId.ADST_BIT: data[i].VariableValue = rd.ReadBoolean(); break;
                        case AdsDatatypeId.ADST_INT16: data[i].VariableValue = rd.ReadInt16(); break;
                        case AdsDatatypeId.ADST_INT32: data[i].VariableValue = rd.ReadInt32(); break;
                        case AdsDatatypeId.ADST_REAL32: data[i].VariableValue = rd.ReadSingle(); break;
                        case AdsDatatypeId.ADST_REAL64: data[i].VariableValue = rd.ReadDouble(); break;
                        case AdsDatatypeId.ADST_STRING: data[i].VariableValue = (new string(rd.ReadChars(data[i].VariableSize))).Trim(new char[] { '\0', ' ' }); break;
                        default: rd.ReadBytes(readVariables[i].length); break;
                    }
                }
            }
            catch (AdsErrorException ae)
            {
                throw new AdsErrorException(ae.Message, ae.ErrorCode);
            }
        }

        /// <summary>
        /// Writes three Int32 values per variable into the request and sizes the reply as 4 bytes
        /// of error code per variable plus all lengths. It sends both with SumCommandRead, passing
        /// the variable count as the index offset. Example: variables of 2, 4 and 8 bytes give a
        /// 36-byte request and a 12 + 14 = 26-byte reply buffer.
        /// </summary>
        private AdsStream BlockRead(VariableInfo[] variables) //ADS BlockRead
        {
            Int32 stream_size0 = variables.Length * 4;
            Int32 buffer_size = variables.Length * 12; //Index Group + Index Offset + Length = 12 bytes

            using (BinaryWriter write_stream = new BinaryWriter(new AdsStream(buffer_size), Encoding.UTF8))
            {
                for (int i = 0; i < variables.Length; i++)
                {
                    write_stream.Write(variables[i].indexGroup);
                    write_stream.Write(variables[i].indexOffset);
                    write_stream.Write(variables[i].length);
                    stream_size0 += variables[i].length;
                }

                AdsStream read_stream = new AdsStream(stream_size0);
                adsClient.ReadWrite((int)AdsReservedIndexGroups.SumCommandRead, variables.Length, read_stream, (AdsStream)write_stream.BaseStream);

                return read_stream;
            }
        }
        #endregion ads read functions

        #region ads write functions
        /// <summary>
        /// Only blank names are rejected here. An unknown name reaches the base Write as a null
        /// symbol.
        /// </summary>
        public bool Write(string plcVariableName, AdsStream dataStream)
        {
            if (string.IsNullOrWhiteSpace(plcVariableName))
                return false;

            return base.Write(GetAdsSymbol(plcVariableName), dataStream);
        }

        /// <summary>
        /// Null values and handles of 0 or below write nothing and return false. A failing write is
        /// logged, raised through OnError and also returns false.
        /// </summary>
        public bool WriteAny(Int32 variableHandle, object value)
        {
            bool result = false;

            if (!CheckPlcRunning() || variableHandle <= 0 || value == null)
                return result;

            lock (writerLock)
            {
                try
                {
                    adsClient.WriteAny(variableHandle, value);
                    result = true;
                }
                catch (Exception e)
                {
                    Log("Method:WriteAny", LogLevel.Error, e);
                    OnError(new ErrorEventArgs("Method:WriteAny", e));
                    result = false;
                }
            }

            return result;
        }

        public bool WriteAny(string plcVariableName, object value)
        {
            if (string.IsNullOrWhiteSpace(plcVariableName))
                return false;

            return base.WriteAny(GetAdsSymbol(plcVariableName), value);
        }

        /// <summary>
        /// Parses the text into the .NET type that matches the symbol's ADS type id and writes it.
        /// Integer types parse with the current culture. Floating types parse with a fresh
        /// NumberFormatInfo whose decimal separator is '.' and group separator is ',', so "3.5"
        /// gives 3.5 and "1,5" gives 15.
        /// </summary>
        private void WritePlcSymbol(ITcAdsSymbol5 symbol, string strValue)
        {
            if (symbol == null || string.IsNullOrEmpty(strValue))
                return;

            NumberFormatInfo numFormat = new NumberFormatInfo() { NumberDecimalSeparator = "." };
            AdsDatatypeId dataTypeId = symbol.DataTypeId;

            // Ids up to ADST_UINT64 go through the numeric switch. An id in that range without a
            // case falls out of the switch to the error event at the end.
            if (dataTypeId <= AdsDatatypeId.ADST_UINT64) // 21
            {
                switch (dataTypeId)
                {
                    case AdsDatatypeId.ADST_INT16: adsClient.WriteSymbol(symbol, Int16.Parse(strValue)); return;
                    case AdsDatatypeId.ADST_INT32: adsClient.WriteSymbol(symbol, Int32.Parse(strValue)); return;
                    case AdsDatatypeId.ADST_REAL32: adsClient.WriteSymbol(symbol, Single.Parse(strValue, numFormat)); return;
                    case AdsDatatypeId.ADST_REAL64: adsClient.WriteSymbol(symbol, Double.Parse(strValue, numFormat)); return;
                    case AdsDatatypeId.ADST_INT8: adsClient.WriteSymbol(symbol, SByte.Parse(strValue)); return;
                    case AdsDatatypeId.ADST_UINT8: adsClient.WriteSymbol(symbol, Byte.Parse(strValue)); return;
                    case AdsDatatypeId.ADST_UINT16: adsClient.WriteSymbol(symbol, UInt16.Parse(strValue)); return;
                    case AdsDatatypeId.ADST_UINT32: adsClient.WriteSymbol(symbol, UInt32.Parse(strValue)); return;
                    case AdsDatatypeId.ADST_INT64: adsClient.WriteSymbol(symbol, Int64.Parse(strValue)); return;
                    case AdsDatatypeId.ADST_UINT64: adsClient.WriteSymbol(symbol, UInt64.Parse(strValue)); return;
                }
            }
            else if (dataTypeId == AdsDatatypeId.ADST_STRING) // 30
            {
                adsClient.WriteSymbol(symbol, strValue);
                return;
            }
            else if (dataTypeId == AdsDatatypeId.ADST_BIT) // 33
            {
                adsClient.WriteSymbol(symbol, Boolean.Parse(strValue));
                return;
            }
            else
            {
                switch (symbol.TypeName)
                {
                    case "DATE":
                    case "DT":
                        Write(symbol, WriteAdsStream(DateTime.Parse(strValue)));
                        return;
                    case "TIME":
                    case "TOD":
                        Write(symbol, WriteAdsStream(TimeSpan.Parse(strValue)));
                        return;
                    default:
                        adsClient.WriteSymbol(symbol, Boolean.Parse(strValue)); // BOOL
                        return;
                }
            }

            // Reached only for a numeric id without a case, since every other branch returns or
            // throws.
            OnError(new ErrorEventArgs($"{"WritePlcSymbol"} {symbol.Name} failed"));
        }

        /// <summary>
        /// Writes through the client's name-based symbol handling under writerLock, bypassing this
        /// class's cache. Any failure is logged, raised with the variable name and returns false.
        /// </summary>
        public bool WriteSymbol(string plcVariableName, object value, Boolean reloadSymbolInfo)
        {
            bool result = false;

            if (string.IsNullOrWhiteSpace(plcVariableName) || !CheckPlcRunning())
                return false;

            lock (writerLock)
            {
                try
                {
                    adsClient.WriteSymbol(plcVariableName, value, reloadSymbolInfo);
                    result = true;
                }
                catch (Exception e)
                {
                    Log("Method:WriteSymbol", LogLevel.Error, e);
                    OnError(new ErrorEventArgs($"{this} WriteSymbol: {e.Message} Plc variable: {plcVariableName}", e));
                    result = false;
                }
            }

            return result;
        }

        /// <summary>
        /// True means no exception was thrown. An unknown symbol or an empty value writes nothing
        /// and returns false.
        /// </summary>
        public bool WriteSymbol(string plcVariableName, string value)
        {
            if (string.IsNullOrWhiteSpace(plcVariableName) || !CheckPlcRunning())
                return false;

            try
            {
                ITcAdsSymbol5 symbol = GetAdsSymbol(plcVariableName);
                if (symbol == null || string.IsNullOrEmpty(value)) return false;
                // Parse failures in WritePlcSymbol end up in the catch below and return false. For
                // example, "300" for a UINT8 symbol throws OverflowException.
                WritePlcSymbol(symbol, value);
                return true;
            }
            catch (Exception e)
            {
                Log("Method:WriteSymbol", LogLevel.Error, e);
                OnError(new ErrorEventArgs($"{this} WriteSymbol: {e.Message} Plc variable: {plcVariableName}", e));
                return false;
            }
        }

        /// <summary>
        /// Floats and doubles are formatted with the invariant culture so they match the '.'
        /// separator WritePlcSymbol parses with. For example, 2.5 becomes "2.5" even under a
        /// culture that writes "2,5". Other values use ToString(), so a null value throws
        /// NullReferenceException here, outside any catch.
        /// </summary>
        public bool WriteSymbol(string plcVariableName, object value)
        {
            if (value is float || value is double)
            {
                return WriteSymbol(plcVariableName, ((IFormattable)value).ToString(null, CultureInfo.InvariantCulture));
            }
            return WriteSymbol(plcVariableName, value.ToString());
        }

        /// <summary>
        /// Both generic name overloads resolve through GetAdsSymbol without a PLC-state check. An
        /// unknown name reaches the symbol overload as null and is reported there.
        /// </summary>
        public bool WriteSymbol<T>(string plcVariableName, object value)
        {
            return WriteSymbol<T>(GetAdsSymbol(plcVariableName), value);
        }

        public bool WriteSymbol<T>(string plcVariableName, T value)
        {
            return WriteSymbol<T>(GetAdsSymbol(plcVariableName), (object)value);
        }

        /// <summary>
        /// For non-BIGTYPE symbols the value is converted to T and written directly, so
        /// WriteSymbol&lt;short&gt;(sym, 5) turns the int 5 into Int16. For BIGTYPE, DATE/DT and
        /// TIME/TOD values are cast rather than converted, so they must already be DateTime or
        /// TimeSpan. Other names, a null type name included, convert to T and go through the base
        /// WriteAny. Conversion or cast failures are logged and return false.
        /// </summary>
        public bool WriteSymbol<T>(ITcAdsSymbol5 symbol, object value)
        {
            bool result = false;

            if (symbol == null)
            {
                OnError(new ErrorEventArgs($"WriteSymbol: Symbol is null!"));
                return false;
            }

            try
            {
                if (symbol.DataTypeId != AdsDatatypeId.ADST_BIGTYPE)
                {
                    adsClient.WriteSymbol(symbol, Convert.ChangeType(value, typeof(T)));
                    result = true;
                }
                else // if an TwinCAT data type is used..)
                {
                    switch (symbol.TypeName)
                    {
                        case null:
                            this.WriteAny(symbol, Convert.ChangeType(value, typeof(T)));
                            result = true;
                            break;
                        case "DATE":
                        case "DT":
                            this.Write(symbol, WriteAdsStream((DateTime)value));
                            result = true;
                            break;
                        case "TIME":
                        case "TOD":
                            this.Write(symbol, WriteAdsStream((TimeSpan)value));
                            result = true;
                            break;
                        default:
                            this.WriteAny(symbol, Convert.ChangeType(value, typeof(T)));
                            result = true;
                            break;
                    }
                }
            }
            catch (Exception e)
            {
                Log("Method:WriteSymbol<T>", LogLevel.Error, e);
                OnError(new ErrorEventArgs($"{this} WriteSymbol: {e.Message} DataType={symbol.DataTypeId} Type={symbol.TypeName} Plc variable: {symbol.Name}", e));
                result = false;
            }

            return result;
        }

        /// <summary>
        /// Both overloads encode the value into a 4-byte AdsStream with
        /// AdsBinaryWriter.WritePlcType. The stream is then passed to Write for DATE/DT and
        /// TIME/TOD symbols.
        /// </summary>
        private AdsStream WriteAdsStream(DateTime value)
        {
            AdsStream ds = new AdsStream(4);
            AdsBinaryWriter bw = new AdsBinaryWriter(ds);
            bw.WritePlcType(value);
            return ds;
        }

        private AdsStream WriteAdsStream(TimeSpan value)
        {
            AdsStream ds = new AdsStream(4);
            AdsBinaryWriter bw = new AdsBinaryWriter(ds);
            bw.WritePlcType(value);
            return ds;
        }
        #endregion ads write functions

        private delegate void AsyncMethod();
    }
}
