/*
 * Declares the .NET side of an ActiveX control for COM interop: AdsOcx joins the dispatch
 * interface _DAdsOcx with the event interface _DAdsOcxEvents_Event, beside AdsOcxClass and an
 * event provider. Because AdsOcx carries CoClass(typeof(AdsOcxClass)), C# code can write new
 * AdsOcx() and gets an AdsOcxClass. Property calls go by the DispId on each member, so the
 * interface and the class carry the same numbers. Event handlers pass from the interface through
 * the provider's explicit accessors to its add_ and remove_ methods. The provider's finalizer
 * later detaches what is left through Release, under a lock on the provider.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Threading;

namespace ADSOCXLib
{
	/// <summary>
	/// The coclass interface of the ADS control: the dispatch interface and its events in one type.
	/// </summary>
	[ComImport, Guid("40DD8EA1-284B-11D0-A7B0-0020AFF929F4"), CoClass(typeof(AdsOcxClass))]
	public interface AdsOcx : _DAdsOcx, _DAdsOcxEvents_Event
	{
	}

	/// <summary>
	/// The .NET event form of _DAdsOcxEvents; _DAdsOcxEvents_EventProvider connects each event to
	/// the control's connection point.
	/// </summary>
	[ComVisible(false), ComEventInterface(typeof(_DAdsOcxEvents), typeof(_DAdsOcxEvents_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface _DAdsOcxEvents_Event
	{
		/// <summary>
		/// The provider implements each of these events explicitly, so renaming one here or
		/// changing its delegate type breaks the provider unless both change together.
		/// </summary>
		event _DAdsOcxEvents_AdsWriteConfEventHandler AdsWriteConf;
		event _DAdsOcxEvents_AdsWriteControlConfEventHandler AdsWriteControlConf;
		event _DAdsOcxEvents_AdsWriteControlIndEventHandler AdsWriteControlInd;
		event _DAdsOcxEvents_AdsReadStateIndEventHandler AdsReadStateInd;
		event _DAdsOcxEvents_AdsReadStateConfEventHandler AdsReadStateConf;
		event _DAdsOcxEvents_AdsReadDeviceInfoIndEventHandler AdsReadDeviceInfoInd;
		event _DAdsOcxEvents_AdsReadDeviceInfoConfEventHandler AdsReadDeviceInfoConf;
		event _DAdsOcxEvents_AdsAddDevNotificationIndEventHandler AdsAddDevNotificationInd;
		event _DAdsOcxEvents_AdsAddDevNotificationConfEventHandler AdsAddDevNotificationConf;
		event _DAdsOcxEvents_AdsDelDevNotificationIndEventHandler AdsDelDevNotificationInd;
		event _DAdsOcxEvents_AdsDelDevNotificationConfEventHandler AdsDelDevNotificationConf;
		event _DAdsOcxEvents_AdsDeviceNotificationIndEventHandler AdsDeviceNotificationInd;
		event _DAdsOcxEvents_AdsWriteLongIndEventHandler AdsWriteLongInd;
		event _DAdsOcxEvents_AdsWriteIntegerIndEventHandler AdsWriteIntegerInd;
		event _DAdsOcxEvents_AdsWriteDoubleIndEventHandler AdsWriteDoubleInd;
		event _DAdsOcxEvents_AdsWriteStringIndEventHandler AdsWriteStringInd;
		event _DAdsOcxEvents_AdsReadLongIndEventHandler AdsReadLongInd;
		event _DAdsOcxEvents_AdsReadIntegerIndEventHandler AdsReadIntegerInd;
		event _DAdsOcxEvents_AdsReadDoubleIndEventHandler AdsReadDoubleInd;
		event _DAdsOcxEvents_AdsReadStringIndEventHandler AdsReadStringInd;
		event _DAdsOcxEvents_AdsReadLongConfEventHandler AdsReadLongConf;
		event _DAdsOcxEvents_AdsReadIntegerConfEventHandler AdsReadIntegerConf;
		event _DAdsOcxEvents_AdsReadDoubleConfEventHandler AdsReadDoubleConf;
		event _DAdsOcxEvents_AdsReadStringConfEventHandler AdsReadStringConf;
		event _DAdsOcxEvents_AdsAmsTimeoutEventHandler AdsAmsTimeout;
		event _DAdsOcxEvents_AdsAmsConnectTimeoutEventHandler AdsAmsConnectTimeout;
		event _DAdsOcxEvents_AdsConnectErrorEventHandler AdsConnectError;
		event _DAdsOcxEvents_AdsReadSingleConfEventHandler AdsReadSingleConf;
		event _DAdsOcxEvents_AdsReadConnectUpdateEventHandler AdsReadConnectUpdate;
		event _DAdsOcxEvents_AdsRouterShutdownEventHandler AdsRouterShutdown;
		event _DAdsOcxEvents_AdsRouterStartEventHandler AdsRouterStart;
		event _DAdsOcxEvents_AdsRouterRemoveEventHandler AdsRouterRemove;
		event _DAdsOcxEvents_AdsServerStateChangedEventHandler AdsServerStateChanged;
		event _DAdsOcxEvents_AdsServerSymChangedEventHandler AdsServerSymChanged;
		event _DAdsOcxEvents_AdsLogNotificationEventHandler AdsLogNotification;
		event _DAdsOcxEvents_AdsReadConnectUpdateExEventHandler AdsReadConnectUpdateEx;
		event _DAdsOcxEvents_AdsReadConnectUpdateEx2EventHandler AdsReadConnectUpdateEx2;
		event _DAdsOcxEvents_AdsReadConvertConnectUpdateEventHandler AdsReadConvertConnectUpdate;
	}

	/// <summary>
	/// The properties of the dispatch interface (the methods are in _DAdsOcx.Methods.cs).
	/// </summary>
	public partial interface _DAdsOcx
	{
		/// <summary>
		/// Every property has both accessors: a get goes out as a property get and a set as a
		/// property put under the same DispId. DispIds 1 to 28 run without gaps.
		/// </summary>
		[DispId(1)]
		short AdsClientVersion { get; set; }
		[DispId(2)]
		short AdsClientRevision { get; set; }
		[DispId(3)]
		short AdsClientBuild { get; set; }
		[DispId(4)]
		string AdsClientType { get; set; }
		[DispId(5)]
		short AdsClientDeviceState { get; set; }
		[DispId(6)]
		string AdsClientAdsState { get; set; }
		[DispId(7)]
		short AdsClientDeviceControl { get; set; }
		[DispId(8)]
		string AdsClientAdsControl { get; set; }
		[DispId(9)]
		bool AdsServerWatchDogEnable { get; set; }
		[DispId(10)]
		int AdsServerRefreshTimerInterval { get; set; }
		[DispId(11)]
		string AdsServerAdsControl { get; set; }
		[DispId(12)]
		string AdsServerAdsState { get; set; }
		[DispId(13)]
		short AdsServerRevision { get; set; }
		[DispId(14)]
		short AdsServerVersion { get; set; }
		[DispId(15)]
		string AdsServerType { get; set; }
		[DispId(16)]
		short AdsServerDeviceControl { get; set; }
		[DispId(17)]
		short AdsServerDeviceState { get; set; }
		[DispId(18)]
		int AdsAmsCommTimeout { get; set; }
		[DispId(19)]
		string AdsServerLastMessage { get; set; }
		[DispId(20)]
		int AdsServerLastMessageNo { get; set; }
		[DispId(21)]
		int AdsServerLastMessageSubNo { get; set; }
		[DispId(22)]
		string AdsAmsClientNetId { get; set; }
		[DispId(23)]
		string AdsAmsServerNetId { get; set; }
		[DispId(24)]
		bool AdsAmsConnected { get; set; }
		[DispId(25)]
		int AdsAmsClientPort { get; set; }
		[DispId(26)]
		int AdsAmsServerPort { get; set; }
		[DispId(27)]
		short AdsServerBuild { get; set; }
		[DispId(28)]
		bool AdsAmsSaveClientPort { get; set; }
		/// <summary>
		/// 132 and 145 sit among the method numbers: _DAdsOcx.Methods.cs goes from
		/// AdsAmsPortEnabled (131) straight to AdsSyncReadBoolReq (133), and its highest DispId is
		/// 144, so no method may take either value.
		/// </summary>
		[DispId(132)]
		bool EnableErrorHandling { get; set; }
		[DispId(145)]
		bool EnablePointerSymbols { get; set; }
	}

	public partial class AdsOcxClass
	{
		/// <summary>
		/// These mirror the _DAdsOcx properties one for one, with the same names, types and
		/// DispIds. They are extern and have no managed body, so editing one side alone leaves the
		/// two out of step.
		/// </summary>
		[DispId(1)]
		public virtual extern short AdsClientVersion { get; set; }
		[DispId(2)]
		public virtual extern short AdsClientRevision { get; set; }
		[DispId(3)]
		public virtual extern short AdsClientBuild { get; set; }
		[DispId(4)]
		public virtual extern string AdsClientType { get; set; }
		[DispId(5)]
		public virtual extern short AdsClientDeviceState { get; set; }
		[DispId(6)]
		public virtual extern string AdsClientAdsState { get; set; }
		[DispId(7)]
		public virtual extern short AdsClientDeviceControl { get; set; }
		[DispId(8)]
		public virtual extern string AdsClientAdsControl { get; set; }
		[DispId(9)]
		public virtual extern bool AdsServerWatchDogEnable { get; set; }
		[DispId(10)]
		public virtual extern int AdsServerRefreshTimerInterval { get; set; }
		[DispId(11)]
		public virtual extern string AdsServerAdsControl { get; set; }
		[DispId(12)]
		public virtual extern string AdsServerAdsState { get; set; }
		[DispId(13)]
		public virtual extern short AdsServerRevision { get; set; }
		[DispId(14)]
		public virtual extern short AdsServerVersion { get; set; }
		[DispId(15)]
		public virtual extern string AdsServerType { get; set; }
		[DispId(16)]
		public virtual extern short AdsServerDeviceControl { get; set; }
		[DispId(17)]
		public virtual extern short AdsServerDeviceState { get; set; }
		[DispId(18)]
		public virtual extern int AdsAmsCommTimeout { get; set; }
		[DispId(19)]
		public virtual extern string AdsServerLastMessage { get; set; }
		[DispId(20)]
		public virtual extern int AdsServerLastMessageNo { get; set; }
		[DispId(21)]
		public virtual extern int AdsServerLastMessageSubNo { get; set; }
		[DispId(22)]
		public virtual extern string AdsAmsClientNetId { get; set; }
		[DispId(23)]
		public virtual extern string AdsAmsServerNetId { get; set; }
		[DispId(24)]
		public virtual extern bool AdsAmsConnected { get; set; }
		[DispId(25)]
		public virtual extern int AdsAmsClientPort { get; set; }
		[DispId(26)]
		public virtual extern int AdsAmsServerPort { get; set; }
		[DispId(27)]
		public virtual extern short AdsServerBuild { get; set; }
		[DispId(28)]
		public virtual extern bool AdsAmsSaveClientPort { get; set; }
		/// <summary>
		/// EnableErrorHandling and EnablePointerSymbols keep the out-of-sequence DispIds 132 and
		/// 145 on the class side as well.
		/// </summary>
		[DispId(132)]
		public virtual extern bool EnableErrorHandling { get; set; }
		[DispId(145)]
		public virtual extern bool EnablePointerSymbols { get; set; }

		/// <summary>
		/// The events repeat those of _DAdsOcxEvents_Event in the same order with the same delegate
		/// types. Being extern, they have no backing field, so the class keeps no handler list of
		/// its own.
		/// </summary>
		public virtual extern event _DAdsOcxEvents_AdsWriteConfEventHandler AdsWriteConf;
		public virtual extern event _DAdsOcxEvents_AdsWriteControlConfEventHandler AdsWriteControlConf;
		public virtual extern event _DAdsOcxEvents_AdsWriteControlIndEventHandler AdsWriteControlInd;
		public virtual extern event _DAdsOcxEvents_AdsReadStateIndEventHandler AdsReadStateInd;
		public virtual extern event _DAdsOcxEvents_AdsReadStateConfEventHandler AdsReadStateConf;
		public virtual extern event _DAdsOcxEvents_AdsReadDeviceInfoIndEventHandler AdsReadDeviceInfoInd;
		public virtual extern event _DAdsOcxEvents_AdsReadDeviceInfoConfEventHandler AdsReadDeviceInfoConf;
		public virtual extern event _DAdsOcxEvents_AdsAddDevNotificationIndEventHandler AdsAddDevNotificationInd;
		public virtual extern event _DAdsOcxEvents_AdsAddDevNotificationConfEventHandler AdsAddDevNotificationConf;
		public virtual extern event _DAdsOcxEvents_AdsDelDevNotificationIndEventHandler AdsDelDevNotificationInd;
		public virtual extern event _DAdsOcxEvents_AdsDelDevNotificationConfEventHandler AdsDelDevNotificationConf;
		public virtual extern event _DAdsOcxEvents_AdsDeviceNotificationIndEventHandler AdsDeviceNotificationInd;
		public virtual extern event _DAdsOcxEvents_AdsWriteLongIndEventHandler AdsWriteLongInd;
		public virtual extern event _DAdsOcxEvents_AdsWriteIntegerIndEventHandler AdsWriteIntegerInd;
		public virtual extern event _DAdsOcxEvents_AdsWriteDoubleIndEventHandler AdsWriteDoubleInd;
		public virtual extern event _DAdsOcxEvents_AdsWriteStringIndEventHandler AdsWriteStringInd;
		public virtual extern event _DAdsOcxEvents_AdsReadLongIndEventHandler AdsReadLongInd;
		public virtual extern event _DAdsOcxEvents_AdsReadIntegerIndEventHandler AdsReadIntegerInd;
		public virtual extern event _DAdsOcxEvents_AdsReadDoubleIndEventHandler AdsReadDoubleInd;
		public virtual extern event _DAdsOcxEvents_AdsReadStringIndEventHandler AdsReadStringInd;
		public virtual extern event _DAdsOcxEvents_AdsReadLongConfEventHandler AdsReadLongConf;
		public virtual extern event _DAdsOcxEvents_AdsReadIntegerConfEventHandler AdsReadIntegerConf;
		public virtual extern event _DAdsOcxEvents_AdsReadDoubleConfEventHandler AdsReadDoubleConf;
		public virtual extern event _DAdsOcxEvents_AdsReadStringConfEventHandler AdsReadStringConf;
		public virtual extern event _DAdsOcxEvents_AdsAmsTimeoutEventHandler AdsAmsTimeout;
		public virtual extern event _DAdsOcxEvents_AdsAmsConnectTimeoutEventHandler AdsAmsConnectTimeout;
		public virtual extern event _DAdsOcxEvents_AdsConnectErrorEventHandler AdsConnectError;
		public virtual extern event _DAdsOcxEvents_AdsReadSingleConfEventHandler AdsReadSingleConf;
		public virtual extern event _DAdsOcxEvents_AdsReadConnectUpdateEventHandler AdsReadConnectUpdate;
		public virtual extern event _DAdsOcxEvents_AdsRouterShutdownEventHandler AdsRouterShutdown;
		public virtual extern event _DAdsOcxEvents_AdsRouterStartEventHandler AdsRouterStart;
		public virtual extern event _DAdsOcxEvents_AdsRouterRemoveEventHandler AdsRouterRemove;
		public virtual extern event _DAdsOcxEvents_AdsServerStateChangedEventHandler AdsServerStateChanged;
		public virtual extern event _DAdsOcxEvents_AdsServerSymChangedEventHandler AdsServerSymChanged;
		public virtual extern event _DAdsOcxEvents_AdsLogNotificationEventHandler AdsLogNotification;
		public virtual extern event _DAdsOcxEvents_AdsReadConnectUpdateExEventHandler AdsReadConnectUpdateEx;
		public virtual extern event _DAdsOcxEvents_AdsReadConnectUpdateEx2EventHandler AdsReadConnectUpdateEx2;
		public virtual extern event _DAdsOcxEvents_AdsReadConvertConnectUpdateEventHandler AdsReadConvertConnectUpdate;
	}

	internal sealed partial class _DAdsOcxEvents_EventProvider
	{
		/// <summary>
		/// Each accessor only forwards the delegate to the provider's add_ or remove_ method for
		/// the same event, so all subscription bookkeeping lives in those methods. As explicit
		/// implementations, these events can be reached only through a _DAdsOcxEvents_Event
		/// reference, such as an AdsOcx object.
		/// </summary>
		event _DAdsOcxEvents_AdsWriteConfEventHandler _DAdsOcxEvents_Event.AdsWriteConf { add { add_AdsWriteConf(value); } remove { remove_AdsWriteConf(value); } }
		event _DAdsOcxEvents_AdsWriteControlConfEventHandler _DAdsOcxEvents_Event.AdsWriteControlConf { add { add_AdsWriteControlConf(value); } remove { remove_AdsWriteControlConf(value); } }
		event _DAdsOcxEvents_AdsWriteControlIndEventHandler _DAdsOcxEvents_Event.AdsWriteControlInd { add { add_AdsWriteControlInd(value); } remove { remove_AdsWriteControlInd(value); } }
		event _DAdsOcxEvents_AdsReadStateIndEventHandler _DAdsOcxEvents_Event.AdsReadStateInd { add { add_AdsReadStateInd(value); } remove { remove_AdsReadStateInd(value); } }
		event _DAdsOcxEvents_AdsReadStateConfEventHandler _DAdsOcxEvents_Event.AdsReadStateConf { add { add_AdsReadStateConf(value); } remove { remove_AdsReadStateConf(value); } }
		event _DAdsOcxEvents_AdsReadDeviceInfoIndEventHandler _DAdsOcxEvents_Event.AdsReadDeviceInfoInd { add { add_AdsReadDeviceInfoInd(value); } remove { remove_AdsReadDeviceInfoInd(value); } }
		event _DAdsOcxEvents_AdsReadDeviceInfoConfEventHandler _DAdsOcxEvents_Event.AdsReadDeviceInfoConf { add { add_AdsReadDeviceInfoConf(value); } remove { remove_AdsReadDeviceInfoConf(value); } }
		event _DAdsOcxEvents_AdsAddDevNotificationIndEventHandler _DAdsOcxEvents_Event.AdsAddDevNotificationInd { add { add_AdsAddDevNotificationInd(value); } remove { remove_AdsAddDevNotificationInd(value); } }
		event _DAdsOcxEvents_AdsAddDevNotificationConfEventHandler _DAdsOcxEvents_Event.AdsAddDevNotificationConf { add { add_AdsAddDevNotificationConf(value); } remove { remove_AdsAddDevNotificationConf(value); } }
		event _DAdsOcxEvents_AdsDelDevNotificationIndEventHandler _DAdsOcxEvents_Event.AdsDelDevNotificationInd { add { add_AdsDelDevNotificationInd(value); } remove { remove_AdsDelDevNotificationInd(value); } }
		event _DAdsOcxEvents_AdsDelDevNotificationConfEventHandler _DAdsOcxEvents_Event.AdsDelDevNotificationConf { add { add_AdsDelDevNotificationConf(value); } remove { remove_AdsDelDevNotificationConf(value); } }
		event _DAdsOcxEvents_AdsDeviceNotificationIndEventHandler _DAdsOcxEvents_Event.AdsDeviceNotificationInd { add { add_AdsDeviceNotificationInd(value); } remove { remove_AdsDeviceNotificationInd(value); } }
		event _DAdsOcxEvents_AdsWriteLongIndEventHandler _DAdsOcxEvents_Event.AdsWriteLongInd { add { add_AdsWriteLongInd(value); } remove { remove_AdsWriteLongInd(value); } }
		event _DAdsOcxEvents_AdsWriteIntegerIndEventHandler _DAdsOcxEvents_Event.AdsWriteIntegerInd { add { add_AdsWriteIntegerInd(value); } remove { remove_AdsWriteIntegerInd(value); } }
		event _DAdsOcxEvents_AdsWriteDoubleIndEventHandler _DAdsOcxEvents_Event.AdsWriteDoubleInd { add { add_AdsWriteDoubleInd(value); } remove { remove_AdsWriteDoubleInd(value); } }
		event _DAdsOcxEvents_AdsWriteStringIndEventHandler _DAdsOcxEvents_Event.AdsWriteStringInd { add { add_AdsWriteStringInd(value); } remove { remove_AdsWriteStringInd(value); } }
		event _DAdsOcxEvents_AdsReadLongIndEventHandler _DAdsOcxEvents_Event.AdsReadLongInd { add { add_AdsReadLongInd(value); } remove { remove_AdsReadLongInd(value); } }
		event _DAdsOcxEvents_AdsReadIntegerIndEventHandler _DAdsOcxEvents_Event.AdsReadIntegerInd { add { add_AdsReadIntegerInd(value); } remove { remove_AdsReadIntegerInd(value); } }
		event _DAdsOcxEvents_AdsReadDoubleIndEventHandler _DAdsOcxEvents_Event.AdsReadDoubleInd { add { add_AdsReadDoubleInd(value); } remove { remove_AdsReadDoubleInd(value); } }
		event _DAdsOcxEvents_AdsReadStringIndEventHandler _DAdsOcxEvents_Event.AdsReadStringInd { add { add_AdsReadStringInd(value); } remove { remove_AdsReadStringInd(value); } }
		event _DAdsOcxEvents_AdsReadLongConfEventHandler _DAdsOcxEvents_Event.AdsReadLongConf { add { add_AdsReadLongConf(value); } remove { remove_AdsReadLongConf(value); } }
		event _DAdsOcxEvents_AdsReadIntegerConfEventHandler _DAdsOcxEvents_Event.AdsReadIntegerConf { add { add_AdsReadIntegerConf(value); } remove { remove_AdsReadIntegerConf(value); } }
		event _DAdsOcxEvents_AdsReadDoubleConfEventHandler _DAdsOcxEvents_Event.AdsReadDoubleConf { add { add_AdsReadDoubleConf(value); } remove { remove_AdsReadDoubleConf(value); } }
		event _DAdsOcxEvents_AdsReadStringConfEventHandler _DAdsOcxEvents_Event.AdsReadStringConf { add { add_AdsReadStringConf(value); } remove { remove_AdsReadStringConf(value); } }
		event _DAdsOcxEvents_AdsAmsTimeoutEventHandler _DAdsOcxEvents_Event.AdsAmsTimeout { add { add_AdsAmsTimeout(value); } remove { remove_AdsAmsTimeout(value); } }
		event _DAdsOcxEvents_AdsAmsConnectTimeoutEventHandler _DAdsOcxEvents_Event.AdsAmsConnectTimeout { add { add_AdsAmsConnectTimeout(value); } remove { remove_AdsAmsConnectTimeout(value); } }
		event _DAdsOcxEvents_AdsConnectErrorEventHandler _DAdsOcxEvents_Event.AdsConnectError { add { add_AdsConnectError(value); } remove { remove_AdsConnectError(value); } }
		event _DAdsOcxEvents_AdsReadSingleConfEventHandler _DAdsOcxEvents_Event.AdsReadSingleConf { add { add_AdsReadSingleConf(value); } remove { remove_AdsReadSingleConf(value); } }
		event _DAdsOcxEvents_AdsReadConnectUpdateEventHandler _DAdsOcxEvents_Event.AdsReadConnectUpdate { add { add_AdsReadConnectUpdate(value); } remove { remove_AdsReadConnectUpdate(value); } }
		event _DAdsOcxEvents_AdsRouterShutdownEventHandler _DAdsOcxEvents_Event.AdsRouterShutdown { add { add_AdsRouterShutdown(value); } remove { remove_AdsRouterShutdown(value); } }
		event _DAdsOcxEvents_AdsRouterStartEventHandler _DAdsOcxEvents_Event.AdsRouterStart { add { add_AdsRouterStart(value); } remove { remove_AdsRouterStart(value); } }
		event _DAdsOcxEvents_AdsRouterRemoveEventHandler _DAdsOcxEvents_Event.AdsRouterRemove { add { add_AdsRouterRemove(value); } remove { remove_AdsRouterRemove(value); } }
		event _DAdsOcxEvents_AdsServerStateChangedEventHandler _DAdsOcxEvents_Event.AdsServerStateChanged { add { add_AdsServerStateChanged(value); } remove { remove_AdsServerStateChanged(value); } }
		event _DAdsOcxEvents_AdsServerSymChangedEventHandler _DAdsOcxEvents_Event.AdsServerSymChanged { add { add_AdsServerSymChanged(value); } remove { remove_AdsServerSymChanged(value); } }
		event _DAdsOcxEvents_AdsLogNotificationEventHandler _DAdsOcxEvents_Event.AdsLogNotification { add { add_AdsLogNotification(value); } remove { remove_AdsLogNotification(value); } }
		event _DAdsOcxEvents_AdsReadConnectUpdateExEventHandler _DAdsOcxEvents_Event.AdsReadConnectUpdateEx { add { add_AdsReadConnectUpdateEx(value); } remove { remove_AdsReadConnectUpdateEx(value); } }
		event _DAdsOcxEvents_AdsReadConnectUpdateEx2EventHandler _DAdsOcxEvents_Event.AdsReadConnectUpdateEx2 { add { add_AdsReadConnectUpdateEx2(value); } remove { remove_AdsReadConnectUpdateEx2(value); } }
		/// <summary>
		/// Adding an event to _DAdsOcxEvents_Event means adding an accessor pair here too, because
		/// the provider implements each interface event explicitly.
		/// </summary>
		event _DAdsOcxEvents_AdsReadConvertConnectUpdateEventHandler _DAdsOcxEvents_Event.AdsReadConvertConnectUpdate { add { add_AdsReadConvertConnectUpdate(value); } remove { remove_AdsReadConvertConnectUpdate(value); } }
		/// <summary>
		/// Runs on the finalizer thread at a time the program does not control. Release catches
		/// every exception, so a COM failure here does not become an unhandled exception in a
		/// finalizer, which would end the process.
		/// </summary>
		~_DAdsOcxEvents_EventProvider()
		{
			// If the connection point has already been dropped, this call only takes the lock,
			// finds the field null and returns.
			Release();
		}

		/// <summary>
		/// Unadvises every helper still connected and drops the connection point, as the last
		/// remove does.
		/// </summary>
		private void Release()
		{
			// Monitor.Enter sets this only once the lock is held, so the finally block exits the
			// monitor only when this call really entered it, even if an exception comes during
			// Enter.
			bool lockTaken = false;
			try
			{
				// Locks on the provider instance itself, so any other code that locks on the same
				// object waits while the sinks are detached.
				Monitor.Enter(this, ref lockTaken);
				// Null means nothing is connected or Release has already run, and then the method
				// does nothing more.
				if (m_ConnectionPoint != null)
				{
					// Each helper stores in m_dwCookie the cookie the connection point identifies
					// that sink by, and Unadvise needs it to detach exactly that sink.
					foreach (_DAdsOcxEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
					{
						// If Unadvise throws, control jumps to the empty catch. The remaining
						// helpers are skipped, the connection point is not released, and both
						// fields keep their values.
						m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					}
					// Decrements the runtime callable wrapper's count, after which the wrapper may
					// no longer be usable. This is why every Unadvise call comes first.
					Marshal.ReleaseComObject(m_ConnectionPoint);
					// The null check above reads these fields, so a later Release, from the
					// finalizer or elsewhere, returns without touching the released wrapper.
					m_ConnectionPoint = null;
					m_aEventSinkHelpers = null;
				}
			}
			catch (Exception)
			{
			}
			finally
			{
				// Pairs with lockTaken, because Monitor.Exit without the lock held throws
				// SynchronizationLockException.
				if (lockTaken)
				{
					Monitor.Exit(this);
				}
			}
		}
	}

	/// <summary>
	/// None of these enums declares a named value, so each is just a typed int: control values pass
	/// through by cast, and ToString prints the number. ADSOCXTRANSMODE types the refresh mode of
	/// the VARIANT-based and Ex connect calls.
	/// </summary>
	public enum ADSOCXTRANSMODE
	{
	}

	/// <summary>
	/// Message type argument of AdsLogFmtString.
	/// </summary>
	public enum ADSLOGMSGTYPE
	{
	}

	/// <summary>
	/// AdsReadSymbolDesc writes this type back by ref. With no named values, compare the results
	/// against ints by cast.
	/// </summary>
	public enum ADSDATATYPEID
	{
	}

	/// <summary>
	/// Direction argument of AdsGetNextDynSymbol.
	/// </summary>
	public enum ADSGETDYNSYMBOLTYPE
	{
	}

	/// <summary>
	/// Shares its name with a parameter of AdsSyncWriteControlReq, but that parameter is typed int,
	/// so a value of this enum must be cast to pass there.
	/// </summary>
	public enum ADSSTATE
	{
	}
}
