/*
 * Wraps a TwinCAT ADS client so the HMI can read, write and watch PLC variables by name, by
 * resolved symbol, by variable handle or by raw index group and offset. Name lookups go through a
 * symbol loader and a name-keyed cache. Both are rebuilt when the connection is made, when the PLC
 * enters Run, and when the watched online change count notifies. Change notifications live in a
 * list: they are registered with ADS only in Run and are dropped on Stop, except the online change
 * entry. Decoded values are handed to each item's handler. Reads and writes are serialized by
 * separate locks. Most failures are reported through OnError and end in null, 0 or false instead
 * of an exception.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using TwinCAT.Ads;

namespace HMI.Core.AdsConnectivity
{

	/// <summary>
	/// PLC-facing client built on TcAdsConnection, whose adsClient, AdsClientState, Log and OnError
	/// it uses throughout.
	/// </summary>
	public class TcAdsPlcClient : TcAdsConnection {

		/// <summary>
		/// Serializes symbol lookups and every read path; Monitor is reentrant, so a read holding
		/// it can still call GetAdsSymbol, which takes it again.
		/// </summary>
		private object readerLock;
		/// <summary>
		/// Serializes the raw write paths; it is separate from readerLock, so a read and a write
		/// can run at the same moment.
		/// </summary>
		private object writerLock;
		/// <summary>
		/// Taken only around adding to symbolCache; clearing the cache does not take it.
		/// </summary>
		private object symbolCacheAddLock;
		/// <summary>
		/// Guards plcNotificationList while items are added and while the connect and disconnect
		/// passes iterate it.
		/// </summary>
		private object plcNotificationListLock;

		/// <summary>
		/// Loader that resolves variable names to symbols; replaced by CreateSymbolInfoLoader and
		/// used by GetAdsSymbol and ReadPlcBlock.
		/// </summary>
		private TcAdsSymbolInfoLoader symbolLoader;

		/// <summary>
		/// When false, IsSymbolCached never reports a hit and SymbolCacheAdd stores nothing, so
		/// every lookup goes to the loader.
		/// </summary>
		private bool symbolCaching;

		/// <summary>
		/// Keyed by the variable name exactly as the caller passed it, using the default
		/// case-sensitive comparer, so "MAIN.x" and "main.x" are cached separately.
		/// </summary>
		private Dictionary<string, ITcAdsSymbol> symbolCache;
		/// <summary>
		/// Every requested notification, registered or not; an item whose NotificationHandle is 0
		/// is not registered with ADS.
		/// </summary>
		private List<TcAdsNotificationItem> plcNotificationList;

		/// <summary>
		/// One 5000-byte buffer shared by every device notification; each registration points ADS
		/// at offset 0 of this stream.
		/// </summary>
		private AdsStream adsStreamPlcConnect;
		/// <summary>
		/// Handle of the notification being dispatched, stored so the parameterless
		/// FindPlcNotification predicate can compare against it.
		/// </summary>
		private int notificationHandle;
		/// <summary>
		/// Reader over adsStreamPlcConnect; it is created in OnConnect, so notifications decode
		/// only after a connect.
		/// </summary>
		private AdsBinaryReader binReadPlcConnect;

		/// <summary>
		/// Turning caching off also empties the cache, so stale symbols cannot be served once
		/// caching is turned back on.
		/// </summary>
		public bool SymbolCaching {
			get { return symbolCaching; }
			set {
				symbolCaching = value;
				if (!symbolCaching) {
					SymbolCacheClear();
				}
			}
		}

		/// <summary>
		/// Create System Client Instance. NetID and Port are null
		/// NetID of the remote target is equal to local host NetID
		/// ADS Port is equal to 0
		/// </summary>
		public TcAdsPlcClient() : base()
		{
			// Every constructor ends in CreateObjects, so the locks, cache, notification list and
			// shared stream exist before any connect or state callback uses them.
			CreateObjects();
		}
		/// <summary>
		/// Create System Client Instance. Port is null
		/// ADS Port is equal to 0
		/// </summary>
		/// <param name="netID"></param>
		public TcAdsPlcClient(string netID)
			: base(netID)
		{
			CreateObjects();
		}

		/// <summary>
		/// Create System Client Instance. NetId is null
		/// NetID of the remote target is equal to local host NetID
		/// </summary>
		/// <param name="adsPortNo"></param>
		public TcAdsPlcClient(int adsPortNo)
			: base(adsPortNo)
		{
			CreateObjects();
		}

		/// <summary>
		/// Create System Client instance
		/// </summary>
		/// <param name="netID"></param>
		/// <param name="adsPortNo"></param>
		public TcAdsPlcClient(string netID, int adsPortNo)
			: base(netID, adsPortNo)
		{
			CreateObjects();
		}
		/// <summary>
		/// Create System Client instance
		/// </summary>
		/// <param name="netID"></param>
		/// <param name="adsPortNo"></param>
		public TcAdsPlcClient(AmsNetId netID, int adsPortNo)
			: base(netID, adsPortNo)
		{
			CreateObjects();
		}

		/// <summary>
		/// Assigning SymbolCaching = true works before symbolCache is created, because the setter
		/// clears the cache only when caching is turned off.
		/// </summary>
		private void CreateObjects() {
			this.readerLock = new object();
			this.writerLock = new object();
			this.symbolCacheAddLock = new object();
			this.plcNotificationListLock = new object();

			this.SymbolCaching = true;
			this.symbolCache = new Dictionary<string, ITcAdsSymbol>();
			// Fixed 5000-byte capacity for the notification buffer that every registration targets
			// at offset 0.
			this.adsStreamPlcConnect = new AdsStream(5000);
			this.plcNotificationList = new List<TcAdsNotificationItem>();		
		}

		/// <summary>
		/// Destructor
		/// </summary>
		~TcAdsPlcClient() {
			// Remove notification they exists
			adsClient.AdsNotification -= OnAdsNotification;	
		}

		/// <summary>
		/// Check AdsState. Create object if state equal RUN 
		/// </summary>
		/// <param name="state"></param>
		/// <returns></returns>
		protected override bool OnAdsStateChanged(AdsState state) {

			// Decides on the client's current AdsClientState rather than the state argument.
			// Entering Run rebuilds the loader, which also clears the cache and re-registers
			// notifications.
			if (this.AdsClientState == AdsState.Run) {
				CreateSymbolInfoLoader();
			}

			// Close Notification
			if (this.AdsClientState == AdsState.Stop) {
				// On Stop every notification except the online change entry is dropped and reset,
				// so the next Run registers them afresh.
				this.DisconnectPlcNotifications();
			}

			
			// The base class still gets the state change and supplies the return value.
			return base.OnAdsStateChanged(state);
		}

		/// <summary>
		/// AdsClient connect
		/// </summary>
		/// <returns></returns>
		protected override bool OnConnect() {

			// The reader must exist before notifications can arrive, because OnAdsNotification
			// decodes through it.
			this.binReadPlcConnect = new AdsBinaryReader(adsStreamPlcConnect);
			this.CreateSymbolInfoLoader();

            // Removing any earlier online change entry first keeps exactly one in the list across
            // repeated connects. A new delegate made from the same method on the same instance
            // compares equal in DeletePlcDeviceNotification.
            this.DeletePlcDeviceNotification(PlcConstants.SystemInfoOnlineChangeCount, OnOnlineChangeCount);
			// Watches the online change count with OnChange transmission and a 400 cycle time; its
			// handler reloads the symbols.
			this.AddPlcDeviceNotification(new TcAdsNotificationItem(PlcConstants.SystemInfoOnlineChangeCount, OnOnlineChangeCount, 400, AdsTransMode.OnChange, null));

			// Unsubscribing before subscribing keeps OnAdsNotification attached once, so a
			// reconnect does not dispatch each notification twice.
			this.adsClient.AdsNotification -= OnAdsNotification;
			this.adsClient.AdsNotification += OnAdsNotification;

			return base.OnConnect();
		}

        /// <summary>
        /// When the online change count notifies, the loader is rebuilt, the cache is emptied and
        /// every other notification is dropped and registered again against freshly resolved
        /// symbols.
        /// </summary>
        private void OnOnlineChangeCount(object sender, TcAdsNotificationItem item)
        {
            CreateSymbolInfoLoader();
        }

		/// <summary>
		/// True only when the client state is Run; most read and write paths return their failure
		/// value early when it is false.
		/// </summary>
		private bool CheckPlcRunning() {
			if (this.AdsClientState != AdsState.Run) {
				return false;
			}
			return true;
		}

		/// <summary>
		/// Order matters: the cache is cleared before the new loader exists, so no symbol from the
		/// old loader is reused. Notifications are then dropped and registered again, and the
		/// registration pass acts only in Run. Any failure is logged and reported, not thrown.
		/// </summary>
		private void CreateSymbolInfoLoader()
        {
			try {
				this.SymbolCacheClear();
				this.symbolLoader = this.adsClient.CreateSymbolInfoLoader();

				OnDisConnectPlcObjects();
				OnConnectPlcObjects();
			} catch (Exception e ) {
                Log("Method:CreateSymbolInfoLoader", HMI.Core.Interfaces.LogLevel.Error, e);
				OnError(new HMI.Core.Events.ErrorEventArgs("Method:CreateSymbolInfoLoader", e));
			}
		}


		/// <summary>
		/// The stored entry is a new item built from this one's fields, not the passed instance.
		/// Registration happens right away only if the PLC is in Run; otherwise the entry waits for
		/// the next Run or online change.
		/// </summary>
		public bool AddPlcDeviceNotification(TcAdsNotificationItem item) {
			bool isSuccess = AddNotificationItem(item.Name, item.TransMode, item.CycleTime, item.ValueChangedEvent, item.ConnectionTag);
			if (isSuccess) {
				this.ConnectPlcNotifications();
			}
			return isSuccess;
		}

		/// <summary>
		/// Same as the item overload, but built from loose arguments. Duplicates are not detected,
		/// so adding the same name twice adds two entries.
		/// </summary>
		public bool AddPlcDeviceNotification(string plcVariableName, TcPlcValueChangedEventHandler handler, int cycleTime, AdsTransMode adsTransMode, object connectionTag)
        {
			bool isSuccess = AddNotificationItem(plcVariableName, adsTransMode, cycleTime, handler, connectionTag);
			if (isSuccess) {
				this.ConnectPlcNotifications();
			}
			return isSuccess;
        }

		/// <summary>
		/// Returns true whenever it returns at all; the new item is registered later by the connect
		/// pass if its handle is still 0.
		/// </summary>
		private bool AddNotificationItem(string plcVariableName, AdsTransMode adsTransMode, int cycleTime, TcPlcValueChangedEventHandler handler, object connectionTag) {
			TcAdsNotificationItem item = new TcAdsNotificationItem(plcVariableName, handler, cycleTime, adsTransMode, connectionTag);
			lock (plcNotificationListLock) {
				this.plcNotificationList.Add(item);
			}
			return true;
		}

		/// <summary>
		/// Dispatches an ADS notification. UserData carries the handler that was passed to
		/// AddDeviceNotification. The list entry is found by handle, the value is decoded at
		/// e.Offset of the shared stream, and the handler gets this client and the item. Any
		/// exception, including a failed cast, is reported rather than thrown.
		/// </summary>
		private void OnAdsNotification(object sender, AdsNotificationEventArgs e)
        {
			try {
				TcPlcValueChangedEventHandler handler = (TcPlcValueChangedEventHandler)e.UserData;
				if (handler != null) {
					// Must be set before Find runs, because FindPlcNotification reads this field.
					this.notificationHandle = e.NotificationHandle;
					this.binReadPlcConnect.BaseStream.Position = e.Offset;

					// Matches by ADS handle, so an entry that was dropped or never registered
					// (handle 0) is not found, and the callback is skipped.
					TcAdsNotificationItem plcVar = this.plcNotificationList.Find(this.FindPlcNotification);
					if (plcVar != null) {
						plcVar.NotificationEventArgs = e;
						// Decodes by the entry's resolved symbol; the result is left on the item
						// for the handler to read.
						plcVar.PlcObject = ReadData(plcVar.Symbol, this.binReadPlcConnect);
						handler(this, plcVar);
					}
				}
			} catch (Exception ex) {
				OnError(new HMI.Core.Events.ErrorEventArgs("OnAdsNotification", ex));
			}
		}

		/// <summary>
		/// Predicate for List.Find that compares each entry with the handle stored by
		/// OnAdsNotification.
		/// </summary>
		private bool FindPlcNotification(TcAdsNotificationItem plcVar) {
			return this.notificationHandle == plcVar.NotificationHandle;
		}


		/// <summary>
		/// Public entry to the registration pass; it does nothing unless the PLC is in Run.
		/// </summary>
		public void ConnectPlcNotifications() {
			OnConnectPlcObjects();
		}

		/// <summary>
		/// Connect all Notification
		/// </summary>
		private void OnConnectPlcObjects() {

			// Outside Run nothing is registered and entries keep handle 0 until a later pass.
			if (this.AdsClientState == AdsState.Run) {
				lock (plcNotificationListLock) {
					// Only entries with handle 0 are processed, so already registered
					// notifications are not registered twice by repeated calls.
					foreach (TcAdsNotificationItem plcVar in plcNotificationList.Where(plcVar => plcVar.NotificationHandle == 0)) {
						//get symbol for plc variable
						plcVar.Symbol = GetAdsSymbol(plcVar.Name);
						// A name the loader cannot resolve leaves the handle at 0; GetAdsSymbol
						// has already reported it, and the next pass tries again.
						if (plcVar.Symbol != null) {
							try {
								// Registers the symbol's full Size at offset 0 of the shared
								// stream, with the entry's transmission mode and cycle time and a
								// max delay of 0. The handler is passed as user data so
								// OnAdsNotification can recover it.
								plcVar.NotificationHandle = this.adsClient.AddDeviceNotification(plcVar.Symbol.IndexGroup, plcVar.Symbol.IndexOffset, this.adsStreamPlcConnect, 0, plcVar.Symbol.Size, plcVar.TransMode, plcVar.CycleTime, 0, plcVar.ValueChangedEvent);
							} catch (AdsErrorException recipeAdsErrorException) {
								// ADS errors are reported and the entry keeps handle 0, so the
								// rest of the list is still processed.
								OnError(new HMI.Core.Events.ErrorEventArgs("OnConnectPlcObjects", recipeAdsErrorException));
							} catch (Exception adsEx) {
								OnError(new HMI.Core.Events.ErrorEventArgs("OnConnectPlcObjects", adsEx));
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Public entry to the drop pass, also called when the PLC goes to Stop.
		/// </summary>
		public void DisconnectPlcNotifications() {
			OnDisConnectPlcObjects();
			
		}

		/// <summary>
		/// Drops every registration except the online change entry, which must keep running so a
		/// later online change can trigger a reload. Handle and symbol are reset so the next
		/// connect pass resolves and registers each entry again; entries stay in the list.
		/// </summary>
		private void OnDisConnectPlcObjects() {
			lock (plcNotificationListLock) {
				foreach (TcAdsNotificationItem plcVar in plcNotificationList.Where(plcVar => plcVar.Name != PlcConstants.SystemInfoOnlineChangeCount)) {
					// A handle of 0 is skipped inside DeleteDeviceNotification, so entries that
					// never registered pass through harmlessly.
					this.DeleteDeviceNotification(plcVar.NotificationHandle);
					plcVar.NotificationHandle = 0;
					plcVar.Symbol = null;
				}
			}
		}

		/// <summary>
		/// Handle 0 means not registered and is ignored. ADS errors are reported; other exceptions
		/// leave this method.
		/// </summary>
		private void DeleteDeviceNotification(int deviceNotificationHandle) {
			if (deviceNotificationHandle != 0 && adsClient != null) {
				try {
					adsClient.DeleteDeviceNotification(deviceNotificationHandle);
				} catch (AdsErrorException e) {
					OnError(new HMI.Core.Events.ErrorEventArgs("DeleteDeviceNotification", e));
				}
			}
		}

		/// <summary>
		/// Delete Notification
		/// </summary>
		/// <param name="plcVariableName"></param>
		/// <param name="plcVariableHandler"></param>
		/// <returns></returns>
		public bool DeletePlcDeviceNotification(string plcVariableName, TcPlcValueChangedEventHandler plcVariableHandler) {
			// Removes the first entry whose name and handler both match, after dropping its ADS
			// registration. Returning straight after removal stops the loop from continuing over
			// the changed list. No match returns false, and an exception reports the variable name
			// and returns false.
			bool isDeleted = false;
			try {
				foreach (TcAdsNotificationItem plcVariable in plcNotificationList) {
					if (plcVariable.Name == plcVariableName && plcVariable.ValueChangedEvent == plcVariableHandler) {
						DeleteDeviceNotification(plcVariable.NotificationHandle);
						return RemoveNotificationItem(plcVariable);
					}
				}
			} catch (Exception e) {
				isDeleted = false;
				OnError(new HMI.Core.Events.ErrorEventArgs(string.Format("Unable to disconnect Plc variable: >>{0}<< {1}", plcVariableName, e.Message), e));
			}
			return isDeleted;
		}

		/// <summary>
		/// Matches by the item's name and handler, not by instance, so a copy with equal fields
		/// removes the stored entry.
		/// </summary>
		public bool DeletePlcDeviceNotification(TcAdsNotificationItem item)
		{
			return this.DeletePlcDeviceNotification(item.Name, item.ValueChangedEvent);
		}

		/// <summary>
		/// Reports whether the entry was in the list.
		/// </summary>
		private bool RemoveNotificationItem(TcAdsNotificationItem item) {
			return this.plcNotificationList.Remove(item);
		}

		/// <summary>
		/// Blank names are never treated as cached, and nothing is a hit while caching is off.
		/// </summary>
		private bool IsSymbolCached(string plcVariableName) {
			if (string.IsNullOrWhiteSpace(plcVariableName)) return false;
			return this.symbolCaching && this.symbolCache.ContainsKey(plcVariableName);
		}

		/// <summary>
		/// The indexer throws for a missing key, so callers check IsSymbolCached first while
		/// holding readerLock.
		/// </summary>
		private ITcAdsSymbol SymbolCacheGet(string plcVariableName) {
			if (string.IsNullOrWhiteSpace(plcVariableName)) return null;
			return this.symbolCache[plcVariableName];
		}

		private void SymbolCacheClear() {
			symbolCache.Clear();
		}

		/// <summary>
		/// Null symbols are not cached, so an unknown name goes back to the loader on every lookup.
		/// Dictionary.Add throws on a duplicate key; GetAdsSymbol adds only after a cache miss
		/// under readerLock.
		/// </summary>
		private void SymbolCacheAdd(string plcVariableName, ITcAdsSymbol symbol) {
			
			if (symbolCaching && symbol != null && !string.IsNullOrWhiteSpace(plcVariableName)) {
				lock (symbolCacheAddLock) {
					this.symbolCache.Add(plcVariableName, symbol);
				}
			}
		}

		/// <summary>
		/// Liefert ein Symbol der übergebenen Variable 
		/// </summary>
		/// <param name="plcVariableName">Name der Variable</param>
		/// <returns>Symbol</returns>
		/// <example> 
		///	<code>
		/// AdsClient.FindSymbol("MAIN.DemoNode"); 
		/// </code>
		/// </example>
		public ITcAdsSymbol FindSymbol(string plcVariableName) {
			// Returns null without touching the loader when the PLC is not in Run or the name is
			// blank.
			if (AdsClientState != AdsState.Run || string.IsNullOrWhiteSpace(plcVariableName)) {
				return null;
			}
			return GetAdsSymbol(plcVariableName);
		}

		/// <summary>
		/// Liefert ein Symbol der übergebenen Variable 
		/// </summary>
		/// <param name="plcVariableName">Name der Variable</param>
		/// <returns>Symbol</returns>
		private ITcAdsSymbol GetAdsSymbol(string plcVariableName) {
			// Returns the cached symbol or asks the loader and caches a non-null answer. A null
			// result is reported through OnError but still returned, so callers must handle null.
			ITcAdsSymbol adsSymbol;
			// Holding readerLock makes the cache check and the following add one step for
			// concurrent callers.
			lock (readerLock) {
				if (IsSymbolCached(plcVariableName)) { //symbol is on our cache
					adsSymbol = this.SymbolCacheGet(plcVariableName);
				} else {
					adsSymbol = symbolLoader.FindSymbol(plcVariableName);
					SymbolCacheAdd(plcVariableName, adsSymbol);
				}
				if (adsSymbol == null) {
					OnError(new HMI.Core.Events.ErrorEventArgs(string.Format("{0}: Symbol not found. Plc variable: >>{1}<<", "GetAdsSymbol()", plcVariableName)));
				}
			}
			return adsSymbol;
		}

		/// <summary>
		/// Blank-name guard in front of GetAdsSymbol, used by the Read and ReadSymbol paths.
		/// </summary>
		private ITcAdsSymbol GetSymbolInfo(string plcVariableName) {
			if (string.IsNullOrWhiteSpace(plcVariableName)) return null;
			return GetAdsSymbol(plcVariableName);
		}

		public T ReadStruct<T>(string plcVariableName) {
			return (T)ReadStruct(plcVariableName, typeof(T));
		}

		/// <summary>
		/// Resolves the name first; an unknown name returns null without reading.
		/// </summary>
		public object ReadStruct(string plcVariableName, Type type) {
			ITcAdsSymbol symbol = GetAdsSymbol(plcVariableName);
			if (symbol == null) return null;
			return ReadStruct(symbol, type);
		}

		/// <summary>
		/// Reads the symbol's raw bytes, decodes them with ReadData, pins the result and lets
		/// Marshal.PtrToStructure build type from that memory. For a datatype outside ReadData's
		/// list whose type name is not DATE, DT, TIME or TOD, the decoded object is a byte[] of
		/// Size bytes. Its pinned address is the first element, so the bytes are laid out straight
		/// into the structure.
		/// </summary>
		public object ReadStruct(ITcAdsSymbol symbol, Type type)
        {
			AdsStream dataStream = new AdsStream(symbol.Size);
			AdsBinaryReader binReader = new AdsBinaryReader(dataStream);
			object result = null;
			//Pin ReturnType
			System.Runtime.InteropServices.GCHandle dataHandle = new System.Runtime.InteropServices.GCHandle();
			try {
				Read(symbol, ref dataStream);

				dataHandle = System.Runtime.InteropServices.GCHandle.Alloc(ReadData(symbol, binReader), System.Runtime.InteropServices.GCHandleType.Pinned);
				result = System.Runtime.InteropServices.Marshal.PtrToStructure(dataHandle.AddrOfPinnedObject(), type);
			}
			catch (Exception e) {
				OnError(new HMI.Core.Events.ErrorEventArgs("Error reading struct", e));
			}
			finally {
				// Freeing in finally keeps the pinned handle from leaking when marshalling throws.
				if (dataHandle.IsAllocated) dataHandle.Free();
			}
			return result;
        }

		/// <summary>
		/// Blank names give 0; otherwise the name is resolved through the cache before reading.
		/// </summary>
		public int Read(string plcVariableName, ref AdsStream dataStream) {
			if (string.IsNullOrWhiteSpace(plcVariableName)) return 0;
			return Read(GetSymbolInfo(plcVariableName), ref dataStream);
		}

		/// <summary>
		/// A null symbol, as from an unknown name, gives 0 without an ADS call.
		/// </summary>
		public int Read(ITcAdsSymbol symbol, ref AdsStream dataStream) {
			if (symbol == null) return 0;
			return Read(symbol.IndexGroup, symbol.IndexOffset, ref dataStream);
		}

		/// <summary>
		/// Returns the byte count from adsClient.Read. It returns 0 when not in Run, when the index
		/// group or offset is not positive (so an offset of 0 is refused), or when the read fails
		/// and is reported.
		/// </summary>
		public int Read(long indexGroup, long indexOffset, ref AdsStream dataStream) {
			
			int returnCode = 0;

			if (!CheckPlcRunning()) return returnCode;
			
			if (indexGroup <= 0 || indexOffset <= 0) return returnCode;
			
			// The ADS read runs under readerLock so reads do not overlap.
			lock (readerLock) {
				try {
					returnCode = adsClient.Read(indexGroup, indexOffset, dataStream);
				} catch (AdsErrorException adsEx) {
					OnError(new HMI.Core.Events.ErrorEventArgs("Read", adsEx));
					returnCode = 0;
				} catch (Exception ex) {
					OnError(new HMI.Core.Events.ErrorEventArgs("Read", ex));
					returnCode = 0;
				}
			}

			return returnCode;
		}

		/// <summary>
		/// Read plc variable
		/// </summary>
		/// <param name="indexGroup"></param>
		/// <param name="indexOffset"></param>
		/// <param name="dataStream"></param>
		/// <param name="offset"></param>
		/// <param name="length"></param>
		/// <returns></returns>
		public int Read(long indexGroup, long indexOffset, ref AdsStream dataStream, int offset, int length) {
			// Same gates and error handling as the overload above, but fills only length bytes
			// starting at offset in the stream.
			int returnCode = 0;
			if (!CheckPlcRunning()) return returnCode;

			if (indexGroup <= 0 || indexOffset <= 0) return returnCode;

			lock (readerLock) {
				try {
					returnCode = adsClient.Read(indexGroup, indexOffset, dataStream, offset, length);
				} catch (AdsErrorException adsEx) {
					OnError(new HMI.Core.Events.ErrorEventArgs("Read", adsEx));
					returnCode = 0;
				} catch (Exception ex) {
					OnError(new HMI.Core.Events.ErrorEventArgs("Read", ex));
					returnCode = 0;
				}
			}
			return returnCode;
		}


		/// <summary>
		/// Reads by an existing variable handle; handles of 0 or below give null.
		/// </summary>
		public object ReadAny(int plcVariableHandle, Type type) {
			object dataValue = null;
			if (!CheckPlcRunning()) return dataValue;

			if (plcVariableHandle <= 0) return dataValue;

			lock (readerLock) {
				try {
					dataValue = adsClient.ReadAny(plcVariableHandle, type);
				} catch (Exception e) {
					OnError(new HMI.Core.Events.ErrorEventArgs("ReadAny", e));
				}
			}
			return dataValue;
		}

		/// <summary>
		/// A name the loader cannot resolve leaves symInfo null; the resulting exception is caught
		/// and reported, and null is returned.
		/// </summary>
		public object ReadAny(string plcVariableName, Type type) {
			object dataValue = null;
			if (!CheckPlcRunning() || string.IsNullOrWhiteSpace(plcVariableName)) return dataValue;
			
			lock (readerLock) {
				try {
					ITcAdsSymbol symInfo = GetAdsSymbol(plcVariableName);
					dataValue = adsClient.ReadAny(symInfo.IndexGroup, symInfo.IndexOffset, type);
				} catch (Exception e) {
					OnError(new HMI.Core.Events.ErrorEventArgs("ReadAny", e));
					}
				}
			return dataValue;
		}

		/// <summary>
		/// Resolves the name, then reads with a size argument.
		/// </summary>
		public object ReadAny(string plcVariableName, Type type, int max) {
			if (string.IsNullOrWhiteSpace(plcVariableName)) return null;
			return ReadAny(GetAdsSymbol(plcVariableName), type, max);
		}

		public object ReadAny(ITcAdsSymbol symbol, Type type, int max) {
			if (symbol == null) return null;
			return ReadAny(symbol.IndexGroup, symbol.IndexOffset, type, max);
		}

		/// <summary>
		/// max is sent as the one-element args array ADS ReadAny takes, which gives a string's
		/// length or an array's element count.
		/// </summary>
		public object ReadAny(long indexGroup, long indexOffset, Type type, int max) {
			object dataValue = null;
			if (!CheckPlcRunning()) return dataValue;
			
			if (indexGroup <= 0 || indexOffset <= 0) return dataValue;
			
			lock (readerLock) {
				try {
					dataValue = adsClient.ReadAny(indexGroup, indexOffset, type, new int[] { max });
				} catch (Exception e) {
					OnError(new HMI.Core.Events.ErrorEventArgs(string.Format("ReadAny IndexGroup:{0} IndexOffset{1} failed", indexGroup, indexOffset), e));
				}
			}
			return dataValue;
		}

		/// <summary>
		/// Resolves through the cache and reads without a target type, so arrays come back with
		/// object elements.
		/// </summary>
		public object ReadSymbol(string plcVariableName) {
			if (string.IsNullOrWhiteSpace(plcVariableName)) return null;
			return ReadSymbol(GetAdsSymbol(plcVariableName), null);
		}

		/// <summary>
		/// The target type matters for arrays: T = short[] makes ReadArray build an Int16 array.
		/// </summary>
		public T ReadSymbol<T>(string plcVariableName) {
			if (string.IsNullOrWhiteSpace(plcVariableName)) return default(T);
			return this.ReadSymbol<T>(this.GetSymbolInfo(plcVariableName));
		}

		public T ReadSymbol<T>(ITcAdsSymbol symbol) {
			return (T)ReadSymbol(symbol, typeof(T));
		}

		public object ReadSymbol(ITcAdsSymbol symbol) {
			if (symbol == null) return null;
			return ReadSymbol(symbol, null);
		}

		/// <summary>
		/// The symbol is resolved before reading so the out parameter is filled even when the read
		/// later fails.
		/// </summary>
		public object ReadSymbol(string plcVariableName, out ITcAdsSymbol symbol) {
			if (string.IsNullOrWhiteSpace(plcVariableName)) {
				symbol = null;
				return null;
			}
			symbol = this.GetAdsSymbol(plcVariableName);//symbol call is important, out variable must be filled
			return ReadSymbol(symbol);
		}

		/// <summary>
		/// Chooses a decoding path. ADST_BIGTYPE arrays go to ReadArray, DATE/DT and TIME/TOD are
		/// decoded from raw bytes, and any other big type gives null. Other arrays go to ReadArray,
		/// and plain scalars go to adsClient.ReadSymbol. Failures are reported and give null.
		/// </summary>
		private object ReadSymbol(ITcAdsSymbol symbol, Type typeToBuild) {
			object dataValue = null;
			if (!CheckPlcRunning() || (symbol == null)) return dataValue;
			try {
				// Null when the symbol is not a TcAdsSymbolInfo; the array decoders then fail and
				// the error is reported.
				TcAdsSymbolInfo symInfo = symbol as TcAdsSymbolInfo;
				if (symbol.Datatype == AdsDatatypeId.ADST_BIGTYPE) { //time/date
					var dataStream = new AdsStream(symbol.Size);
					if (symbol.Type.StartsWith("ARRAY")) {
						return ReadArray(symbol, typeToBuild, symInfo);
					} else {
						// Reads by name, which resolves the symbol again through the cache.
						Read(symbol.Name, ref dataStream);
						switch (symbol.Type) {
							case "DATE":
							case "DT":
								return new AdsBinaryReader(dataStream).ReadPlcDATE();
							case "TIME":
							case "TOD":
								return new AdsBinaryReader(dataStream).ReadPlcTIME();
							// Other big types, such as structures, come back null here; ReadStruct
							// decodes raw structure bytes.
							default: 
						    	return null;
						}
					}
				}
				if (symbol.Type.StartsWith("ARRAY")) {
					dataValue = ReadArray(symbol, typeToBuild, symInfo);
				} else {
					// Scalar reads share readerLock with the raw reads.
					lock (readerLock) {
						dataValue = adsClient.ReadSymbol(symbol);
					}
				}
			} catch (Exception ex) {
				OnError(new HMI.Core.Events.ErrorEventArgs(string.Format("ReadSymbol {0} failed", symbol.Name), ex));
			}
			return dataValue;
		}

		/// <summary>
		/// adsClient resolves the name itself, so this path bypasses symbolCache and can reload
		/// symbol info on request.
		/// </summary>
		public object ReadSymbol(string plcVariableName, Type type, bool reloadSymbolInfo) {
			object dataValue = null;
			if (!CheckPlcRunning() || string.IsNullOrWhiteSpace(plcVariableName)) return null;
			lock (readerLock) {
				try {
					dataValue = adsClient.ReadSymbol(plcVariableName, type, reloadSymbolInfo);
				} catch (Exception e) {
					OnError(new HMI.Core.Events.ErrorEventArgs("ReadSymbol failed", e));
				}
			}
			return dataValue;
		}

		/// <summary>
		/// Element type comes from the requested array type with its brackets removed; with no
		/// requested type the array is built with object elements.
		/// </summary>
		private object ReadArray(ITcAdsSymbol symbol, Type T, TcAdsSymbolInfo symInfo) {
			if (symbol == null) return null;

			AdsStream dataStream = new AdsStream(symbol.Size);
			BinaryReader binReader = new BinaryReader(dataStream);

			// Re-resolves by name through the cache to fill a stream of the symbol's Size.
			Read(symbol.Name, ref dataStream);

			return ReadData(binReader, T != null ? GetBaseType(T) : typeof(object), symInfo);
		}

		/// <summary>
		/// Decodes one value from the reader's current position by ADS datatype. Used for
		/// notifications and ReadStruct. For arrays the element count is derived from Size:
		/// ARRAY[0..9] OF DINT has Size 40, and 40/4 gives 10 Int32 values. Byte, bool and sbyte
		/// arrays take one byte per element.
		/// </summary>
		private object ReadData(ITcAdsSymbol symbol, AdsBinaryReader binReader) {
			if (!symbol.Type.StartsWith("ARRAY")) {
				switch (symbol.Datatype) {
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
						// PLC strings are read over the symbol's full byte size.
						return binReader.ReadPlcString(symbol.Size);
					case AdsDatatypeId.ADST_BIT:
						return binReader.ReadBoolean();
					default:
						switch (symbol.Type) {
							case "DATE":
							case "DT":
								// Wraps the same underlying stream, so the date is read from where
								// the reader stands.
								return new AdsBinaryReader(binReader.BaseStream as AdsStream).ReadPlcDATE();
							case "TIME":
							case "TOD":
								return new AdsBinaryReader(binReader.BaseStream as AdsStream).ReadPlcTIME();
							default:
						    	// Any other type, such as a structure, is returned as Size raw
						    	// bytes.
						    	return binReader.ReadBytes(symbol.Size);
						}
				}
			} else {
				switch (symbol.Datatype) {
					case AdsDatatypeId.ADST_INT16:
						// Two bytes per INT: Size 20 gives 10 elements.
						Int16[] shortArray = new Int16[symbol.Size/2];

						for (uint i = 0; i < symbol.Size/2; i++) {
							shortArray[i] = binReader.ReadInt16();
						}
						return shortArray;
					case AdsDatatypeId.ADST_INT32:
						Int32[] intArray = new Int32[symbol.Size/4];
						for (uint i = 0; i < symbol.Size/4; i++) {
							intArray[i] = binReader.ReadInt32();
						}
						return intArray;
					case AdsDatatypeId.ADST_REAL32:
						Single[] floatArray = new Single[symbol.Size/4];
						for (uint i = 0; i < symbol.Size/4; i++) {
							floatArray[i] = binReader.ReadSingle();
						}
						return floatArray;
					case AdsDatatypeId.ADST_REAL64:
						double[] doubleArray = new double[symbol.Size/8];
						for (uint i = 0; i < symbol.Size/8; i++) {
							doubleArray[i] = binReader.ReadDouble();
						}
						return doubleArray;
					case AdsDatatypeId.ADST_INT8:
						sbyte[] sbyteArray = new sbyte[symbol.Size];
						for (uint i = 0; i < (symbol.Size); i++) {
							sbyteArray[i] = binReader.ReadSByte();
						}
						return sbyteArray;
					case AdsDatatypeId.ADST_UINT8:
						byte[] byteArray = new byte[symbol.Size];
						for (uint i = 0; i < symbol.Size; i++) {
							byteArray[i] = binReader.ReadByte();
						}
						return byteArray;
					case AdsDatatypeId.ADST_UINT16:
						ushort[] ushortArray = new ushort[symbol.Size/2];
						for (uint i = 0; i < symbol.Size/2; i++) {
							ushortArray[i] = binReader.ReadUInt16();
						}
						return ushortArray;
					case AdsDatatypeId.ADST_UINT32:
						uint[] uintArray = new uint[symbol.Size/4];
						for (uint i = 0; i < symbol.Size/4; i++) {
							uintArray[i] = binReader.ReadUInt32();
						}
						return uintArray;
					case AdsDatatypeId.ADST_INT64:
						long[] longArray = new long[symbol.Size/8];
						for (uint i = 0; i < symbol.Size/8; i++) {
							longArray[i] = binReader.ReadInt64();
						}
						return longArray;
					case AdsDatatypeId.ADST_UINT64:
						ulong[] ulongArray = new ulong[symbol.Size/8];
						for (uint i = 0; i < symbol.Size/8; i++) {
							ulongArray[i] = binReader.ReadUInt64();
						}
						return ulongArray;
					case AdsDatatypeId.ADST_STRING:
						// Reads 255 characters into one string, independent of Size.
						return new String(binReader.ReadChars(255));
					case AdsDatatypeId.ADST_BIT:
						bool[] boolArray = new bool[symbol.Size];
						for (uint i = 0; i < (symbol.Size); i++) {
							boolArray[i] = binReader.ReadBoolean();
						}
						return boolArray;
					case AdsDatatypeId.ADST_BIGTYPE:
						// Big-type arrays are returned as raw bytes.
						return binReader.ReadBytes(symbol.Size);
					default:
						return null;
				}
			}
		}

		/// <summary>
		/// Builds an array of typ with one slot per sub-symbol and decodes each element by that
		/// sub-symbol's own datatype, in order. An unsupported element datatype is reported, its
		/// slot stays at its default, and the reader does not advance, so the next element reads
		/// from the same position.
		/// </summary>
		private object ReadData(BinaryReader binReader, Type typ, TcAdsSymbolInfo symInfo) {
			Array arrayData = Array.CreateInstance(typ, symInfo.SubSymbolCount);

			int index = 0;
			foreach (TcAdsSymbolInfo subSymbol in symInfo.SubSymbols) {
				AdsDatatypeId dataType = subSymbol.Datatype;
				switch (dataType) {
					case AdsDatatypeId.ADST_INT16:
						arrayData.SetValue(binReader.ReadInt16(), index);
						break;
					case AdsDatatypeId.ADST_INT32:
						arrayData.SetValue(binReader.ReadInt32(), index);
						break;
					case AdsDatatypeId.ADST_REAL32:
						arrayData.SetValue(binReader.ReadSingle(), index);
						break;
					case AdsDatatypeId.ADST_REAL64:
						arrayData.SetValue(binReader.ReadDouble(), index);
						break;
					case AdsDatatypeId.ADST_INT8:
						arrayData.SetValue(binReader.ReadSByte(), index);
						break;
					case AdsDatatypeId.ADST_UINT8:
						arrayData.SetValue(binReader.ReadByte(), index);
						break;
					case AdsDatatypeId.ADST_UINT16:
						arrayData.SetValue(binReader.ReadUInt16(), index);
						break;
					case AdsDatatypeId.ADST_UINT32:
						arrayData.SetValue(binReader.ReadUInt32(), index);
						break;
					case AdsDatatypeId.ADST_INT64:
						arrayData.SetValue(binReader.ReadInt64(), index);
						break;
					case AdsDatatypeId.ADST_UINT64:
						arrayData.SetValue(binReader.ReadUInt64(), index);
						break;
					case AdsDatatypeId.ADST_STRING:
						// String elements read the sub-symbol's Size in characters, then are
						// converted to the element type.
						arrayData.SetValue(Convert.ChangeType(new String(binReader.ReadChars(subSymbol.Size)), typ), index);
						break;
					case AdsDatatypeId.ADST_BIT:
						arrayData.SetValue(binReader.ReadBoolean(), index);
						break;
					default:
						OnError(new HMI.Core.Events.ErrorEventArgs("Not a supported Datatype"));
						break;
				}
				index++;
			}
			return arrayData;
		}

		/// <summary>
		/// Strips array brackets from the full name, so "System.Int16[]" becomes "System.Int16".
		/// Type.GetType without an assembly name finds core library types and types in this
		/// assembly; other types give null.
		/// </summary>
		private Type GetBaseType(Type T) {
			return Type.GetType(T.FullName.Replace("[", string.Empty).Replace("]", string.Empty));
		}

		/// <summary>
		/// ReadPlcBlock
		/// </summary>
		/// <param name="data"></param>
		public void ReadPlcBlock(ref PlcVarData[] data) {
			// Sum read of several variables in one ADS round trip. Each name is resolved through
			// the loader, bypassing the cache, and gets a variable handle, read through index
			// group 0xF005. The response holds one Int32 error per variable, then the values in
			// order, and these are written back into data. The handles are deleted afterwards.
			try {
				// Without a loader the method returns and leaves data unchanged.
				if (symbolLoader == null) return;
				TcAdsSymbolInfo[] symobol = new TcAdsSymbolInfo[data.Length];
				var pVar = new VariableInfo[data.Length];

				for (int i = 0; i < data.Length; i++) {
					symobol[i] = symbolLoader.FindSymbol(data[i].VariableName);
					// An unresolved name leaves its VariableInfo at default values, and its
					// VariableType stays whatever the caller set.
					if (symobol[i] != null) {
						data[i].VariableType = symobol[i].Datatype;
						data[i].VariableSize = symobol[i].Size;
						pVar[i].indexGroup = 0xF005;
						pVar[i].indexOffset = adsClient.CreateVariableHandle(data[i].VariableName);
						pVar[i].length = data[i].VariableSize;
					}
				}

				BinaryReader myBinaryReader = new BinaryReader(BlockRead(pVar), Encoding.UTF8);

				for (int i = 0; i < pVar.Length; i++) {
						// Per-variable error codes go only to debug output; decoding of the values
						// continues.
						int adsError = myBinaryReader.ReadInt32();
						if (adsError != 0)System.Diagnostics.Debug.WriteLine(string.Format("Unable to read variable {0} (Error = {1})" ,i ,adsError));
				}
				for (int i = 0; i < data.Length; i++) {
					switch (data[i].VariableType) {
						case AdsDatatypeId.ADST_BIT:
							data[i].VariableValue = myBinaryReader.ReadBoolean();
							break;
						case AdsDatatypeId.ADST_INT16:
							data[i].VariableValue = myBinaryReader.ReadInt16();
							break;
						case AdsDatatypeId.ADST_INT32:
							data[i].VariableValue = myBinaryReader.ReadInt32();
							break;
						case AdsDatatypeId.ADST_REAL32:
							data[i].VariableValue = myBinaryReader.ReadSingle();
							break;
						case AdsDatatypeId.ADST_REAL64:
							data[i].VariableValue = myBinaryReader.ReadDouble();
							break;
						case AdsDatatypeId.ADST_STRING:
							// Reads VariableSize characters as UTF-8 and trims trailing NUL
							// padding and spaces from both ends.
							data[i].VariableValue = (new String(myBinaryReader.ReadChars(data[i].VariableSize))).Trim(new[] {'\0', ' '});
							break;
						case AdsDatatypeId.ADST_INT8:
							data[i].VariableValue = myBinaryReader.ReadSByte();
							break;
						case AdsDatatypeId.ADST_UINT8:
							data[i].VariableValue = myBinaryReader.ReadByte();
							break;
						case AdsDatatypeId.ADST_UINT16:
							data[i].VariableValue = myBinaryReader.ReadUInt16();
							break;
						case AdsDatatypeId.ADST_UINT32:
							data[i].VariableValue = myBinaryReader.ReadUInt32();
							break;
						case AdsDatatypeId.ADST_INT64:
							data[i].VariableValue = myBinaryReader.ReadInt64();
							break;
						case AdsDatatypeId.ADST_UINT64:
							data[i].VariableValue = myBinaryReader.ReadUInt64();
							break;
					}
				}
				for (int i = 0; i < pVar.Length; i++) {
					// Only handles that were created, so not 0, are released.
					if (pVar[i].indexOffset != 0) adsClient.DeleteVariableHandle((int)pVar[i].indexOffset);
				}
			} catch (AdsErrorException adsEx) {
				// ADS errors are thrown again as a new exception with the same message and code;
				// other exceptions pass through unchanged.
				throw new AdsErrorException(adsEx.Message, adsEx.ErrorCode);
			}
		}

		/// <summary>
		/// Builds the sum read request of group, offset and length per variable, 12 bytes each. The
		/// reply holds 4 bytes of error per variable plus all data lengths. Two variables of 2 and
		/// 4 bytes give a 24-byte request and a 8 + 6 = 14 byte reply.
		/// </summary>
		private AdsStream BlockRead(VariableInfo[] variables) {

			int returnLength = variables.Length * 4;
			int requestSize = variables.Length * 12;

			using (BinaryWriter requestWrite = new BinaryWriter(new AdsStream(requestSize), Encoding.UTF8)) {
				for (int i = 0; i < variables.Length; i++)
				{
					requestWrite.Write(variables[i].indexGroup);
					requestWrite.Write(variables[i].indexOffset);
					requestWrite.Write(variables[i].length);
					returnLength += variables[i].length;
				}
				// The reply stream is sized only after the loop has added every length; 0xF080 is
				// the ADS sum read, with the variable count as its index offset.
				AdsStream resultData = new AdsStream(returnLength);
				//SumReadWrite
				adsClient.ReadWrite(0xF080, variables.Length, resultData, (AdsStream)requestWrite.BaseStream);
				return resultData;
			}
		}


		/// <summary>
		/// Blank names give false; unknown names give false through the null-symbol overload.
		/// </summary>
		public bool Write(string plcVariableName, AdsStream dataStream) { 
			
			if (string.IsNullOrWhiteSpace(plcVariableName)) return false;
			return Write(GetAdsSymbol(plcVariableName), dataStream);
		}

		public bool Write(ITcAdsSymbol symbol, AdsStream dataStream) {
			if (symbol == null) return false;
			return Write(symbol.IndexGroup, symbol.IndexOffset, dataStream);
		}

		/// <summary>
		/// Write from internal PLC Datastream (Speed Option)
		/// </summary>
		/// <param name="indexGroup"></param>
		/// <param name="indexOffset"></param>
		/// <param name="dataStream"></param>
		/// <returns></returns>
		public bool Write(long indexGroup, long indexOffset, AdsStream dataStream) {
			// Same gates as Read: false outside Run or for a non-positive group or offset. True
			// means adsClient.Write did not throw.
			bool isSuccess = false;
			if (!CheckPlcRunning()) return isSuccess;

			if (indexGroup <= 0 || indexOffset <= 0) return isSuccess;

			// Writes are serialized separately from reads.
			lock (writerLock) {
				try {
					adsClient.Write(indexGroup, indexOffset, dataStream);
					isSuccess = true;
				} catch (Exception e) {
        			Log("Method:Write", HMI.Core.Interfaces.LogLevel.Error, e);
					OnError(new HMI.Core.Events.ErrorEventArgs("Method:Write", e));
					isSuccess = false;
				}
			}
			return isSuccess;
		}

		/// <summary>
		/// Encodes a DateTime in PLC format into a 4-byte stream for DATE and DT symbols.
		/// </summary>
		private AdsStream WriteAdsStream(DateTime value) {
			AdsStream dataStream = new AdsStream(4);
			AdsBinaryWriter binWriter = new AdsBinaryWriter(dataStream);
			binWriter.WritePlcType(value);

			return dataStream;
		}

		/// <summary>
		/// Encodes a TimeSpan in PLC format into a 4-byte stream for TIME and TOD symbols.
		/// </summary>
		private AdsStream WriteAdsStream(TimeSpan value) {
			AdsStream dataStream = new AdsStream(4);
			AdsBinaryWriter binWriter = new AdsBinaryWriter(dataStream);
			binWriter.WritePlcType(value);

			return dataStream;
		}

		/// <summary>
		/// Writes by an existing variable handle; outside Run, a handle of 0 or below, or a null
		/// value gives false without an ADS call.
		/// </summary>
		public bool WriteAny(int variableHandle, object value) {
			bool isSuccess = false;

			if (!CheckPlcRunning()) return isSuccess;
			if (variableHandle <= 0) return isSuccess;
			if (value == null) return isSuccess;

			lock (writerLock) {
				try {
					adsClient.WriteAny(variableHandle, value);
					isSuccess = true;
				} catch (Exception e) {
	          		Log("Method:WriteAny", HMI.Core.Interfaces.LogLevel.Error, e);
					OnError(new HMI.Core.Events.ErrorEventArgs("Method:WriteAny", e));
					isSuccess = false;
				}
			}
			return isSuccess;
		}

		public bool WriteAny(string plcVariableName, object value) { 
			if (string.IsNullOrWhiteSpace(plcVariableName)) return false;
			return WriteAny(GetAdsSymbol(plcVariableName), value);
		}

		/// <summary>
		/// Strings take the length-bounded overload with their character count, so "abc" is written
		/// with max 3. A null value raises an exception here that is reported and gives false.
		/// </summary>
		public bool WriteAny(ITcAdsSymbol symbol, object value) {
			bool isSuccess = false;
			if (symbol == null) return false;

			try {
				if (value.GetType().Equals(typeof(string))) {
					return WriteAny(symbol.IndexGroup, symbol.IndexOffset, value, value.ToString().Length);
				}
				isSuccess = WriteAny(symbol.IndexGroup, symbol.IndexOffset, value);
			} catch (Exception e) {
		        Log("Method:WriteAny", HMI.Core.Interfaces.LogLevel.Error, e);
				OnError(new HMI.Core.Events.ErrorEventArgs("Method:WriteAny", e));
				isSuccess = false;
			}
			return isSuccess;
		}

		/// <summary>
		/// Writes an object whose ADS layout is taken from its .NET type; failures are logged,
		/// reported and give false.
		/// </summary>
		public bool WriteAny(long indexGroup, long indexOffset, object value) {
			bool isSuccess = false;
			if (!CheckPlcRunning()) return isSuccess;

			if (indexGroup <= 0 || indexOffset <= 0) return isSuccess;

			lock (writerLock) {
				try {
					adsClient.WriteAny(indexGroup, indexOffset, value);
					isSuccess = true;
				} catch (Exception e) {
					Log("Method:WriteAny", HMI.Core.Interfaces.LogLevel.Error, e);
					OnError(new HMI.Core.Events.ErrorEventArgs("Method:WriteAny", e));
					isSuccess = false;
				}
			}
			return isSuccess;
		}

		/// <summary>
		/// max is sent as the one-element args array, used for a string's length or an array's
		/// element count.
		/// </summary>
		public bool WriteAny(long indexGroup, long indexOffset, object value, int max) {
			bool isSuccess = false;
			if (!CheckPlcRunning()) return isSuccess;

			if (indexGroup <= 0 || indexOffset <= 0) return isSuccess;

			lock (writerLock) {
				try {
					adsClient.WriteAny(indexGroup, indexOffset, value, new int[] { max });
					isSuccess = true;
				} catch (Exception e) {
			        Log("Method:WriteAny", HMI.Core.Interfaces.LogLevel.Error, e);
					OnError(new HMI.Core.Events.ErrorEventArgs("Method:WriteAny", e));
					isSuccess = false;
				}
			}
			return isSuccess;
		}

		/// <summary>
		/// Parses text according to the symbol's datatype and writes it. REAL32 and REAL64 always
		/// use "." as decimal separator, so "3.5" is 3.5 in any culture; the integer types parse
		/// with the current culture. Big types are chosen by type name. Parse failures are thrown
		/// to the caller, and this method takes no lock.
		/// </summary>
		private void WritePlcSymbol(ITcAdsSymbol symbol, string strValue) {
			if (symbol == null || string.IsNullOrEmpty(strValue)) return;
			var numberFormat = new System.Globalization.NumberFormatInfo() { NumberDecimalSeparator = "." };

			switch (symbol.Datatype) {
				case AdsDatatypeId.ADST_INT16:
					adsClient.WriteSymbol(symbol, Int16.Parse(strValue));
					break;
				case AdsDatatypeId.ADST_INT32:
					adsClient.WriteSymbol(symbol, Int32.Parse(strValue));
					break;
				case AdsDatatypeId.ADST_REAL32:
					adsClient.WriteSymbol(symbol, Single.Parse(strValue, numberFormat));
					break;
				case AdsDatatypeId.ADST_REAL64:
					adsClient.WriteSymbol(symbol, Double.Parse(strValue, numberFormat));
					break;
				case AdsDatatypeId.ADST_INT8:
					adsClient.WriteSymbol(symbol, SByte.Parse(strValue));
					break;
				case AdsDatatypeId.ADST_UINT8:
					adsClient.WriteSymbol(symbol, Byte.Parse(strValue));
					break;
				case AdsDatatypeId.ADST_UINT16:
					adsClient.WriteSymbol(symbol, UInt16.Parse(strValue));
					break;
				case AdsDatatypeId.ADST_UINT32:
					adsClient.WriteSymbol(symbol, UInt32.Parse(strValue));
					break;
				case AdsDatatypeId.ADST_INT64:
					adsClient.WriteSymbol(symbol, Int64.Parse(strValue));
					break;
				case AdsDatatypeId.ADST_UINT64:
					adsClient.WriteSymbol(symbol, UInt64.Parse(strValue));
					break;
				case AdsDatatypeId.ADST_STRING:
					adsClient.WriteSymbol(symbol, strValue);
					break;
				case AdsDatatypeId.ADST_BIT:
					adsClient.WriteSymbol(symbol, bool.Parse(strValue));
					break;
				default:
					// Datatypes past ADST_UINT64 are handled by type name; smaller unlisted ones
					// are reported as failed.
					if (symbol.Datatype > AdsDatatypeId.ADST_UINT64) {
						switch (symbol.Type) {
							case "DATE":
							case "DT":
								Write(symbol, WriteAdsStream(DateTime.Parse(strValue)));
								break;
							case "TIME":
							case "TOD":
								Write(symbol, WriteAdsStream(TimeSpan.Parse(strValue)));
								break;
							default:
								// Any other type name is written as a parsed boolean.
								adsClient.WriteSymbol(symbol, bool.Parse(strValue));
								break;
						}
					} else {
						OnError(new HMI.Core.Events.ErrorEventArgs(string.Format("WritePlcSymbol {0} failed", symbol.Name)));
					}
					break;
			}
		}

		/// <summary>
		/// adsClient resolves the name itself, bypassing symbolCache; true means the write did not
		/// throw.
		/// </summary>
		public bool WriteSymbol(string plcVariableName, object value, bool reloadSymbolInfo) {
			bool isSuccess = false;
			if (string.IsNullOrWhiteSpace(plcVariableName) || !CheckPlcRunning()) return false;
			lock (writerLock) {
				try {
					adsClient.WriteSymbol(plcVariableName, value, reloadSymbolInfo);
					isSuccess = true;
				} catch (Exception e) {
	          		Log("Method:WriteSymbol", HMI.Core.Interfaces.LogLevel.Error, e);
					OnError(new HMI.Core.Events.ErrorEventArgs(string.Format("{0} WriteSymbol: {2} Plc variable: {1}", this, plcVariableName, e.Message), e));
					isSuccess = false;
				}
			}
			return isSuccess;
		}

		/// <summary>
		/// Resolves through the cache and writes parsed text; an empty value or an unknown name
		/// gives false, and parse or write errors are logged, reported and give false.
		/// </summary>
		public bool WriteSymbol(string plcVariableName, string value) {
			if (string.IsNullOrWhiteSpace(plcVariableName) || !CheckPlcRunning()) return false;
			try {
				ITcAdsSymbol symbol = GetAdsSymbol(plcVariableName);
				if (symbol == null || string.IsNullOrEmpty(value)) return false;
				WritePlcSymbol(symbol, value);
				return true;
			} catch (Exception e) {
		        Log("Method:WriteSymbol", HMI.Core.Interfaces.LogLevel.Error, e);
				OnError(new HMI.Core.Events.ErrorEventArgs(string.Format("{0} WriteSymbol: {2} Plc variable: {1}", this, plcVariableName, e.Message), e));
				return false;
			}
		}

		/// <summary>
		/// float and double are formatted with the invariant culture so their "." separator matches
		/// WritePlcSymbol's parsing; 2.5 becomes "2.5" even where the current culture writes "2,5".
		/// Other values use ToString in the current culture.
		/// </summary>
		public bool WriteSymbol(string plcVariableName, object value) {
			if (value is float || value is double) {
				return WriteSymbol(plcVariableName, ((IFormattable)value).ToString(null, System.Globalization.CultureInfo.InvariantCulture));
			}
			return WriteSymbol(plcVariableName, value.ToString());
		}

		/// <summary>
		/// Resolves the name through the cache; an unknown name reaches the symbol overload as null
		/// and is reported there.
		/// </summary>
		public bool WriteSymbol<T>(string plcVariableName, object value) {
			return WriteSymbol<T>(GetAdsSymbol(plcVariableName), value);
		}

		/// <summary>
		/// Picked over the object overload when the value is already typed as T; both end in the
		/// symbol overload.
		/// </summary>
		public bool WriteSymbol<T>(string plcVariableName, T value) {
			return WriteSymbol<T>(GetAdsSymbol(plcVariableName), value);
		}

		/// <summary>
		/// Does not check CheckPlcRunning. Plain datatypes are converted to T and written. Big
		/// types are chosen by type name: DATE/DT need a DateTime value, TIME/TOD need a TimeSpan,
		/// and any other name or a null name goes through WriteAny. True here means no exception
		/// reached this method.
		/// </summary>
		public bool WriteSymbol<T>(ITcAdsSymbol symbol, object value) {
			bool isSuccess = false;

			if (symbol == null) {
				OnError(new HMI.Core.Events.ErrorEventArgs("WriteSymbol: Symbol is null!"));
				return false;
			}

			try {
				if (symbol.Datatype != AdsDatatypeId.ADST_BIGTYPE) {
					// Convert.ChangeType does the narrowing: an int 5 with T = short becomes
					// (short)5, while 70000 throws OverflowException, which is reported and gives
					// false.
					adsClient.WriteSymbol(symbol, Convert.ChangeType(value, typeof (T)));
					isSuccess = true;
				} else {//fix for handling of DATE, TIME and DT, TOD
					switch (symbol.Type) {
						// A null type name matches this case and is written through WriteAny like
						// the default.
						case null:
							this.WriteAny(symbol, Convert.ChangeType(value, typeof (T)));
							isSuccess = true;
							break;
						case "DATE":
						case "DT":
							// The unboxing cast throws for any value that is not a DateTime; the
							// exception is reported and gives false.
							Write(symbol, WriteAdsStream((DateTime) value));
							isSuccess = true;
							break;
						case "TIME":
						case "TOD":
							Write(symbol, WriteAdsStream((TimeSpan) value));
							isSuccess = true;
							break;
						default:
							this.WriteAny(symbol, Convert.ChangeType(value, typeof (T)));
							isSuccess = true;
							break;
					}
				}
			} catch (Exception e) {
	       		Log("Method:WriteSymbol<T>", HMI.Core.Interfaces.LogLevel.Error, e);
			          		OnError(new HMI.Core.Events.ErrorEventArgs(String.Format("{0} WriteSymbol: {4} DataType={2} Type={3} Plc variable: {1}",
															  this, symbol.Name, symbol.Datatype, symbol.Type, e.Message), e));

				isSuccess = false;
			}
			return isSuccess;
		}

	}
}
