/*
 * Declares the managed form of a COM dispatch-only event interface so .NET code can receive its
 * callbacks. The COM side calls each method through IDispatch::Invoke and picks the method by its
 * DispId, numbered 1 through 38 here, so names and declaration order play no part in routing. Each
 * delegate type in this namespace repeats one method's parameter list, giving handlers a matching
 * managed signature. No method has a managed body, because the runtime supplies the dispatch for
 * each one.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	/// <summary>
	/// ComImport with this Guid binds the declaration to an existing COM interface identity, and a
	/// different Guid would name a different interface. InterfaceIsIDispatch means calls arrive
	/// only through late-bound dispatch, not through a vtable slot.
	/// </summary>
	[ComImport, Guid("40DD8EA2-284B-11D0-A7B0-0020AFF929F4"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface _DAdsOcxEvents
	{
		/// <summary>
		/// InternalCall with MethodCodeType.Runtime leaves the method without managed code.
		/// PreserveSig keeps the signature exactly as declared. Each member below uses this same
		/// attribute pattern and differs only in DispId and parameters.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(1)]
		void AdsWriteConf(int nInvokeId, int nResult);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(2)]
		void AdsWriteControlConf(int nInvokeId, int nResult);

		/// <summary>
		/// The two state values arrive as plain ints. pData is passed by reference, and its length
		/// travels separately in cbLength.
		/// </summary>
		[DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void AdsWriteControlInd(int nInvokeId, int nAdsState, int nDeviceState, int cbLength, ref short pData);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(4)]
		void AdsReadStateInd(int nInvokeId);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(5)]
		void AdsReadStateConf(int nInvokeId, int nResult, int nAdsState, int nDeviceState);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(6)]
		void AdsReadDeviceInfoInd(int nInvokeId);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(7)]
		void AdsReadDeviceInfoConf(int nInvokeId, int nResult, [MarshalAs(UnmanagedType.BStr)] string pName, int nVersion);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(8)]
		void AdsAddDevNotificationInd(int nInvokeId, int nTransMode, int nCycleTime, int nChangeFilter, int nIndexGroup, int nIndexOffset);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(9)]
		void AdsAddDevNotificationConf(int nInvokeId, int nResult, int hNotification);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(10)]
		void AdsDelDevNotificationInd(int nInvokeId, int hDeviceNotification);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(11)]
		void AdsDelDevNotificationConf(int nInvokeId, int nResult);

		/// <summary>
		/// hDeviceNotification is passed together with cbLength and a by-reference short, the same
		/// data shape as the write-control indication.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(12)]
		void AdsDeviceNotificationInd(int nInvokeId, int hDeviceNotification, int cbLength, ref short pNotification);

		/// <summary>
		/// DispIds 13 to 16 share one layout: index group, index offset, cbLength, then data. They
		/// differ only in the data type, which is int, short, double, and finally a BSTR string
		/// passed by value.
		/// </summary>
		[DispId(13), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void AdsWriteLongInd(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref int pData);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(14)]
		void AdsWriteIntegerInd(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref short pData);

		[DispId(15), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void AdsWriteDoubleInd(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref double pData);

		[DispId(16), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void AdsWriteStringInd(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, [MarshalAs(UnmanagedType.BStr)] string pData);

		/// <summary>
		/// DispIds 17 to 20 carry the same index group, offset and length as the write members, but
		/// they have no data parameter.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(17)]
		void AdsReadLongInd(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength);

		[DispId(18), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void AdsReadIntegerInd(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength);

		[DispId(19), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void AdsReadDoubleInd(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength);

		[DispId(20), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void AdsReadStringInd(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength);

		/// <summary>
		/// DispIds 21 to 24 and 28 add nResult and deliver their data by reference, typed int,
		/// short, double or float, or as a BSTR string.
		/// </summary>
		[DispId(21), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void AdsReadLongConf(int nInvokeId, int nResult, int cbLength, ref int pData);

		[DispId(22), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void AdsReadIntegerConf(int nInvokeId, int nResult, int cbLength, ref short pData);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(23)]
		void AdsReadDoubleConf(int nInvokeId, int nResult, int cbLength, ref double pData);

		[DispId(24), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void AdsReadStringConf(int nInvokeId, int nResult, int cbLength, [MarshalAs(UnmanagedType.BStr)] string pData);

		[DispId(25), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void AdsAmsTimeout(int nInvokeId);

		/// <summary>
		/// Apart from DispId 28, no member after DispId 25 takes nInvokeId. The later members start
		/// with index values, a state, a timestamp, or take nothing at all.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(26)]
		void AdsAmsConnectTimeout(int indexGroup, int indexOffset);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(27)]
		void AdsConnectError(int indexGroup, int indexOffset, int errorCode);

		/// <summary>
		/// This read confirmation sits at DispId 28, apart from its siblings at 21 to 24. That
		/// placement works because dispatch goes by number, not by position.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(28)]
		void AdsReadSingleConf(int nInvokeId, int nResult, int cbLength, ref float pData);

		[DispId(29), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void AdsReadConnectUpdate(int nIndexGroup, int nIndexOffset);

		/// <summary>
		/// DispIds 30, 31, 32 and 34 take no arguments, so a handler learns only that the event
		/// fired.
		/// </summary>
		[DispId(30), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void AdsRouterShutdown();

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(31)]
		void AdsRouterStart();

		[DispId(32), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void AdsRouterRemove();

		/// <summary>
		/// nAdsState is typed ADSSTATE here, while the other members that carry a state value pass
		/// it as a plain int.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(33)]
		void AdsServerStateChanged(ADSSTATE nAdsState, int nDeviceState);

		[DispId(34), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void AdsServerSymChanged();

		/// <summary>
		/// dateTime is marshalled from an Automation DATE, and both strings arrive as BSTRs.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(35)]
		void AdsLogNotification(DateTime dateTime, int nMs, int dwMsgCtrl, int nServerPort, [MarshalAs(UnmanagedType.BStr)] string szDeviceName, [MarshalAs(UnmanagedType.BStr)] string szLogMsg);

		/// <summary>
		/// data and hUser are marshalled as VARIANTs, so a handler receives them as object and has
		/// to check their runtime type. hUser is Optional, so the caller may omit it.
		/// </summary>
		[DispId(36), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void AdsReadConnectUpdateEx(DateTime dateTime, int nMs, int hConnect, [MarshalAs(UnmanagedType.Struct)] object data, [MarshalAs(UnmanagedType.Struct), Optional] object hUser);

		/// <summary>
		/// This member has the same parameters as DispId 36, except that data and hUser are passed
		/// by reference. FHidden hides it from type-library browsers.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(37), TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void AdsReadConnectUpdateEx2(DateTime dateTime, int nMs, int hConnect, [MarshalAs(UnmanagedType.Struct)] ref object data, [MarshalAs(UnmanagedType.Struct), Optional] ref object hUser);

		/// <summary>
		/// Its signature is identical to DispId 37, but it is not hidden. The two are told apart
		/// only by their DispIds.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(38)]
		void AdsReadConvertConnectUpdate(DateTime dateTime, int nMs, int hConnect, [MarshalAs(UnmanagedType.Struct)] ref object data, [MarshalAs(UnmanagedType.Struct), Optional] ref object hUser);
	}
}
