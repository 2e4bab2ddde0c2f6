/*
 * Declares a managed face for an ActiveX control registered under the class GUID above, so `new
 * AdsOcxClass()` creates the COM control and every call goes to it through COM rather than through
 * managed code. Each member is extern with InternalCall, so the runtime, not a C# body, dispatches
 * it to the control through the interfaces the class lists. PreserveSig hands the control's raw
 * return value back to the caller instead of turning a failing result into an exception. The
 * members fall into families that share parameter shapes: calls carrying an invoke id, Sync calls
 * by index group and offset, calls by variable handle, Connect/Disconnect pairs, and calls that
 * take VARIANTs. Events come from the source interface named in ComSourceInterfaces, a list that
 * ends with a double null.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	/// <summary>
	/// Klasse AdsOcxClass.
	/// </summary>
	[ComImport, Guid("40DD8EA3-284B-11D0-A7B0-0020AFF929F4"), TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl), ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("ADSOCXLib._DAdsOcxEvents\0\0")]
	public partial class AdsOcxClass : _DAdsOcx, AdsOcx, _DAdsOcxEvents_Event
	{
		/// <summary>
		/// Opens the invoke-id write family, whose members take nInvokeId, nIndexGroup,
		/// nIndexOffset and cbLength as plain ints, followed by the value by reference. cbLength is
		/// passed apart from the 4-byte int, so nothing in this declaration makes the two agree,
		/// and the caller must keep them consistent.
		/// </summary>
		[DispId(0x1d), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsWriteLongReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref int pData);
		/// <summary>
		/// MarshalAs I2 sends pData by reference as a 16-bit integer. A C# short has the same
		/// width, so any value from -32768 to 32767 crosses without conversion.
		/// </summary>
		[DispId(30), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsWriteIntegerReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, [MarshalAs(UnmanagedType.I2)] ref short pData);
		/// <summary>
		/// R8 marshals the double by reference as an 8-byte IEEE value, which matches the managed
		/// double exactly.
		/// </summary>
		[DispId(0x1f), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsWriteDoubleReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, [MarshalAs(UnmanagedType.R8)] ref double pData);
		/// <summary>
		/// Unlike the numeric writes, the string goes by value as a BSTR. The call can therefore
		/// never replace the caller's string reference.
		/// </summary>
		[DispId(0x20), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsWriteStringReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, [MarshalAs(UnmanagedType.BStr)] string pData);
		/// <summary>
		/// The read requests carry no data parameter, only the invoke id, address and length. A
		/// value read this way cannot come back through this call's arguments, and the int return
		/// is the only thing returned.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x21)]
		public virtual extern int AdsReadIntegerReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x22)]
		public virtual extern int AdsReadLongReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength);
		[DispId(0x23), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadDoubleReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength);
		[DispId(0x24), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadStringReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength);
		/// <summary>
		/// Uses the same layout as the write requests, but the second and third ints are nAdsState
		/// and nDeviceState instead of an index group and offset. pData is again a 16-bit value
		/// passed by reference.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x25)]
		public virtual extern int AdsWriteControlReq(int nInvokeId, int nAdsState, int nDeviceState, int cbLength, [MarshalAs(UnmanagedType.I2)] ref short pData);
		/// <summary>
		/// The Res members only pass ints into the control. The caller supplies nResult rather than
		/// receiving it.
		/// </summary>
		[DispId(0x26), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsWriteControlRes(int nInvokeId, int nResult);
		/// <summary>
		/// Takes only nInvokeId. The two state values appear as parameters on AdsReadStateRes, not
		/// here.
		/// </summary>
		[DispId(0x27), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadStateReq(int nInvokeId);
		/// <summary>
		/// The caller passes both state values in as plain ints. Compare AdsSyncReadStateReq, which
		/// receives them through ref parameters.
		/// </summary>
		[DispId(40), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadStateRes(int nInvokeId, int nResult, int nAdsState, int nDeviceState);
		/// <summary>
		/// hNotification is an int, the same type that AdsDelDeviceNotificationReq later takes as
		/// hDeviceNotification.
		/// </summary>
		[DispId(0x29), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsAddDeviceNotificationRes(int nInvokeId, int nResult, int hNotification);
		/// <summary>
		/// Transmission mode, cycle time and change filter are all 32-bit ints here, and no data
		/// buffer is passed with the request.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x2a)]
		public virtual extern int AdsAddDeviceNotificationReq(int nInvokeId, int nTransMode, int nCycleTime, int nChangeFilter, int nIndexGroup, int nIndexOffset);
		[DispId(0x2b), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsDelDeviceNotificationReq(int nInvokeId, int hDeviceNotification);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x2c)]
		public virtual extern int AdsDelDeviceNotificationRes(int nInvokeId, int nResult);
		/// <summary>
		/// The notification payload is declared as one 16-bit value passed by reference.
		/// </summary>
		[DispId(0x2d), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsDeviceNotificationReq(int nInvokeId, int hDeviceNotification, int nResult, [MarshalAs(UnmanagedType.I2)] ref short pNotificationData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x2e)]
		public virtual extern int AdsReadDeviceInfoReq(int nInvokeId);
		/// <summary>
		/// pName is a by-value BSTR and nVersion a plain int, so both only flow into the control.
		/// </summary>
		[DispId(0x2f), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadDeviceInfoRes(int nInvokeId, int nResult, [MarshalAs(UnmanagedType.BStr)] string pName, int nVersion);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x30)]
		public virtual extern int AdsWriteRes(int nInvokeId, int nResult);
		/// <summary>
		/// In the read responses the data flows into the control by reference, with cbLength given
		/// separately from the 4-byte I4 value.
		/// </summary>
		[DispId(0x31), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadLongRes(int nInvokeId, int nResult, int cbLength, [MarshalAs(UnmanagedType.I4)] ref int pData);
		[DispId(50), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadIntegerRes(int nInvokeId, int nResult, int cbLength, [MarshalAs(UnmanagedType.I2)] ref short pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x33)]
		public virtual extern int AdsReadDoubleRes(int nInvokeId, int nResult, int cbLength, ref double pData);
		/// <summary>
		/// The string response is passed by value, so the caller's string reference is not replaced
		/// by this call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x34)]
		public virtual extern int AdsReadStringRes(int nInvokeId, int nResult, int cbLength, [MarshalAs(UnmanagedType.BStr)] string pData);
		/// <summary>
		/// Opens the Sync family, which drops the invoke id and takes indexGroup, indexOffset,
		/// length and the value by reference.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x35)]
		public virtual extern int AdsSyncWriteLongReq(int indexGroup, int indexOffset, int length, ref int pData);
		[DispId(0x36), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsSyncWriteIntegerReq(int indexGroup, int indexOffset, int length, [MarshalAs(UnmanagedType.I2)] ref short pData);
		[DispId(0x37), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsSyncWriteDoubleReq(int indexGroup, int indexOffset, int length, ref double pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x38)]
		public virtual extern int AdsSyncWriteStringReq(int indexGroup, int indexOffset, int length, [MarshalAs(UnmanagedType.BStr)] string pData);
		/// <summary>
		/// For the Sync reads, ref lets the control write into the caller's variable. For example,
		/// after `int x = 0; AdsSyncReadLongReq(g, o, 4, ref x)` any value read is in x, and the
		/// int return comes back separately.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x39)]
		public virtual extern int AdsSyncReadLongReq(int indexGroup, int indexOffset, int length, ref int pData);
		[DispId(0x3a), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsSyncReadIntegerReq(int indexGroup, int indexOffset, int length, [MarshalAs(UnmanagedType.I2)] ref short pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x3b)]
		public virtual extern int AdsSyncReadDoubleReq(int indexGroup, int indexOffset, int length, ref double pData);
		/// <summary>
		/// The first int is named ADSSTATE, but it has the same position and type as nAdsState in
		/// AdsWriteControlReq.
		/// </summary>
		[DispId(0x3c), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsSyncWriteControlReq(int ADSSTATE, int deviceState, int length, [MarshalAs(UnmanagedType.I2)] ref short pData);
		/// <summary>
		/// Both state values are ref ints, so the control writes them into the caller's variables.
		/// They are the only outputs besides the return value.
		/// </summary>
		[
			MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig),
			DispId(0x3d)
		]
		public virtual extern int AdsSyncReadStateReq(ref int pAdsState, ref int pDeviceState);
		/// <summary>
		/// The device name is a by-reference BSTR, so the control can replace the caller's string
		/// with a new one, and pVersion comes back the same way as a 32-bit int.
		/// </summary>
		[
			DispId(0x3e),
			MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)
		]
		public virtual extern int AdsSyncReadDeviceInfoReq([MarshalAs(UnmanagedType.BStr)] ref string pDevName, ref int pVersion);
		/// <summary>
		/// Opens the typed Connect family, which takes nRefreshType and nCycleTime as 16-bit
		/// shorts. A cycle time of 40000 does not fit, and an unchecked cast turns it into 40000 -
		/// 65536 = -25536. The later VARIANT-based Connect members take the cycle time as a full
		/// int.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x3f)]
		public virtual extern int AdsReadLongConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.I4)] ref int pData);
		/// <summary>
		/// Each Disconnect takes only a reference of the same type as the matching Connect's pData,
		/// with no index group, offset or handle.
		/// </summary>
		[DispId(0x40), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadLongDisconnect([MarshalAs(UnmanagedType.I4)] ref int pData);
		[DispId(0x41), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadDoubleConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.R8)] ref double pData);
		[DispId(0x42), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadDoubleDisconnect([MarshalAs(UnmanagedType.R8)] ref double pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x43)]
		public virtual extern int AdsReadIntegerConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.I2)] ref short pData);
		[DispId(0x44), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadIntegerDisconnect([MarshalAs(UnmanagedType.I2)] ref short pData);
		/// <summary>
		/// The read string goes by reference as a BSTR, so the control can hand a new string back
		/// through pData.
		/// </summary>
		[DispId(0x45), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadStringConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.BStr)] ref string pData);
		[DispId(70), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsWriteLongConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.I4)] ref int pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x47)]
		public virtual extern int AdsWriteLongDisconnect([MarshalAs(UnmanagedType.I4)] ref int pData);
		[DispId(0x48), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsWriteDoubleConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.R8)] ref double pData);
		[DispId(0x49), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsWriteDoubleDisconnect([MarshalAs(UnmanagedType.R8)] ref double pData);
		[DispId(0x4a), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsWriteIntegerConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.I2)] ref short pData);
		[DispId(0x4b), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsWriteIntegerDisconnect([MarshalAs(UnmanagedType.I2)] ref short pData);
		/// <summary>
		/// Unlike AdsReadStringConnect, the string goes by value here, so the control cannot pass a
		/// new string back through this parameter.
		/// </summary>
		[DispId(0x4c), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsWriteStringConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.BStr)] string pData);
		/// <summary>
		/// The string Disconnect for writes is also by value, unlike AdsReadStringDisconnect, which
		/// takes it by reference.
		/// </summary>
		[DispId(0x4d), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsWriteStringDisconnect([MarshalAs(UnmanagedType.BStr)] string pData);
		/// <summary>
		/// The read string comes back through a by-reference BSTR, named pString here rather than
		/// pData.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x4e)]
		public virtual extern int AdsSyncReadStringReq(int indexGroup, int indexOffset, int length, [MarshalAs(UnmanagedType.BStr)] ref string pString);
		/// <summary>
		/// Opens the handle family, where one int hVar replaces the index group and offset. It is
		/// the same type that AdsCreateVarHandle fills in.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x4f)]
		public virtual extern int AdsSyncWriteLongVarReq(int hVar, int length, [MarshalAs(UnmanagedType.I4)] ref int pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(80)]
		public virtual extern int AdsSyncWriteIntegerVarReq(int hVar, int length, [MarshalAs(UnmanagedType.I2)] ref short pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x51)]
		public virtual extern int AdsSyncWriteDoubleVarReq(int hVar, int length, [MarshalAs(UnmanagedType.R8)] ref double pData);
		/// <summary>
		/// The string write by handle passes the value by value, so the caller's reference stays
		/// unchanged.
		/// </summary>
		[DispId(0x52), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsSyncWriteStringVarReq(int hVar, int length, [MarshalAs(UnmanagedType.BStr)] string pData);
		[DispId(0x53), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsSyncReadLongVarReq(int hVar, int length, [MarshalAs(UnmanagedType.I4)] ref int pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x54)]
		public virtual extern int AdsSyncReadIntegerVarReq(int hVar, int length, [MarshalAs(UnmanagedType.I2)] ref short pData);
		[DispId(0x55), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsSyncReadDoubleVarReq(int hVar, int length, [MarshalAs(UnmanagedType.R8)] ref double pData);
		/// <summary>
		/// The string read by handle uses a by-reference BSTR, so the result can replace the
		/// caller's string.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x56)]
		public virtual extern int AdsSyncReadStringVarReq(int hVar, int length, [MarshalAs(UnmanagedType.BStr)] ref string pData);
		/// <summary>
		/// varName goes in as a BSTR, and the handle comes out through ref hVar. The handle members
		/// then take that int by value.
		/// </summary>
		[DispId(0x57), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsCreateVarHandle([MarshalAs(UnmanagedType.BStr)] string varName, [MarshalAs(UnmanagedType.I4)] ref int hVar);
		/// <summary>
		/// Takes the handle by value, as the same int that AdsCreateVarHandle wrote.
		/// </summary>
		[DispId(0x58), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsDeleteVarHandle(int hVar);
		/// <summary>
		/// In the name-based Connect family a BSTR variable name replaces the index group and
		/// offset. Refresh type and cycle time are still 16-bit shorts.
		/// </summary>
		[DispId(0x59), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadLongVarConnect([MarshalAs(UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.I4)] ref int pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(90)]
		public virtual extern int AdsReadIntegerVarConnect([MarshalAs(UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.I2)] ref short pData);
		[DispId(0x5b), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadDoubleVarConnect([MarshalAs(UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.R8)] ref double pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x5c)]
		public virtual extern int AdsReadStringVarConnect([MarshalAs(UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.BStr)] ref string pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x5d)]
		public virtual extern int AdsWriteLongVarConnect([MarshalAs(UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.I4)] ref int pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x5e)]
		public virtual extern int AdsWriteIntegerVarConnect([MarshalAs(UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.I2)] ref short pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x5f)]
		public virtual extern int AdsWriteDoubleVarConnect([MarshalAs(UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.R8)] ref double pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x60)]
		public virtual extern int AdsWriteStringVarConnect([MarshalAs(UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.BStr)] string pData);
		/// <summary>
		/// The bool members have no MarshalAs, so default COM interop marshaling applies: a
		/// two-byte VARIANT_BOOL with true as -1, not a four-byte BOOL.
		/// </summary>
		[DispId(0x61), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsSyncReadBoolVarReq(int hVar, int cbLength, ref bool pData);
		[DispId(0x62), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsSyncWriteBoolVarReq(int hVar, int cbLength, ref bool pData);
		[DispId(0x63), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadBoolVarConnect([MarshalAs(UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref bool pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(100)]
		public virtual extern int AdsWriteBoolVarConnect([MarshalAs(UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref bool pData);
		/// <summary>
		/// The float read request, like the other read requests, carries no data parameter.
		/// </summary>
		[DispId(0x65), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadSingleReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength);
		/// <summary>
		/// R4 marshals the float by reference as a 4-byte IEEE value, which matches the managed
		/// float.
		/// </summary>
		[DispId(0x66), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsSyncReadSingleReq(int nIndexGroup, int nIndexOffset, int cbLength, [MarshalAs(UnmanagedType.R4)] ref float pData);
		[DispId(0x67), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsSyncWriteSingleReq(int nIndexGroup, int nIndexOffset, int cbLength, [MarshalAs(UnmanagedType.R4)] ref float pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x68)]
		public virtual extern int AdsWriteSingleConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.R4)] ref float pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x69)]
		public virtual extern int AdsReadSingleConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.R4)] ref float pData);
		/// <summary>
		/// Keeps the invoke-id-first order of AdsWriteLongReq, with the value as a 4-byte float
		/// passed by reference.
		/// </summary>
		[DispId(0x6a), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsWriteSingleReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, [MarshalAs(UnmanagedType.R4)] ref float pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x6b)]
		public virtual extern int AdsReadSingleDisconnect([MarshalAs(UnmanagedType.R4)] ref float pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x6c)]
		public virtual extern int AdsWriteSingleDisconnect([MarshalAs(UnmanagedType.R4)] ref float pData);
		[DispId(0x6d), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsSyncReadSingleVarReq(int hVar, int length, [MarshalAs(UnmanagedType.R4)] ref float pData);
		[DispId(110), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsSyncWriteSingleVarReq(int hVar, int length, [MarshalAs(UnmanagedType.R4)] ref float pData);
		[DispId(0x6f), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsWriteSingleVarConnect([MarshalAs(UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.R4)] ref float pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x70)]
		public virtual extern int AdsReadSingleVarConnect([MarshalAs(UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, [MarshalAs(UnmanagedType.R4)] ref float pData);
		/// <summary>
		/// Takes no parameters and, like the ADS members, returns an int.
		/// </summary>
		[DispId(0x71), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int ShowPropertyPages();
		/// <summary>
		/// The bool Disconnect members take only the ref bool, like the other typed Disconnects.
		/// </summary>
		[DispId(0x72), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadBoolDisconnect(ref bool pData);
		[DispId(0x73), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsWriteBoolDisconnect(ref bool pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x74)]
		public virtual extern int AdsReadBoolConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref bool pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x75)]
		public virtual extern int AdsWriteBoolConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref bool pData);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x76)]
		public virtual extern int AdsReadStringDisconnect([MarshalAs(UnmanagedType.BStr)] ref string pData);
		/// <summary>
		/// AdsAmsConnect and AdsAmsDisconnect take no parameters, so their int return is their only
		/// result.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x77)]
		public virtual extern int AdsAmsConnect();
		[DispId(120), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsAmsDisconnect();
		/// <summary>
		/// UnmanagedType.Struct marshals an object as a VARIANT, so the runtime type of the
		/// caller's value sets the VARIANT type, for example VT_I4 for a boxed int. data is not
		/// ref, so this call cannot replace the caller's object reference.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x79)]
		public virtual extern int AdsSyncReadReq(int nIndexGroup, int nIndexOffset, int cbLength, [MarshalAs(UnmanagedType.Struct)] object data);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x7a)]
		public virtual extern int AdsSyncWriteReq(int nIndexGroup, int nIndexOffset, int cbLength, [MarshalAs(UnmanagedType.Struct)] object data);
		/// <summary>
		/// This member and the next three take the refresh type as the ADSOCXTRANSMODE enum and the
		/// cycle time as a full int, unlike the short pair in the typed Connect members.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x7b)]
		public virtual extern int AdsWriteVarConnect([MarshalAs(UnmanagedType.BStr)] string szAdsVarName, int cbLength, ADSOCXTRANSMODE nRefreshType, int nCycleTime, [MarshalAs(UnmanagedType.Struct)] object var);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x7c)]
		public virtual extern int AdsReadVarConnect([MarshalAs(UnmanagedType.BStr)] string szAdsVarName, int cbLength, ADSOCXTRANSMODE nRefreshType, int nCycleTime, [MarshalAs(UnmanagedType.Struct)] object var);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x7d)]
		public virtual extern int AdsReadConnect(int nIndexGroup, int nIndexOffset, int cbLength, ADSOCXTRANSMODE nRefreshType, int nCycleTime, [MarshalAs(UnmanagedType.Struct)] object var);
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x7e)]
		public virtual extern int AdsWriteConnect(int nIndexGroup, int nIndexOffset, int cbLength, ADSOCXTRANSMODE nRefreshType, int nCycleTime, [MarshalAs(UnmanagedType.Struct)] object var);
		/// <summary>
		/// Exactly four VARIANT arguments follow the format string, because there is no params
		/// array. A C# caller must supply all four on every call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x7f)]
		public virtual extern int AdsLogFmtString(ADSLOGMSGTYPE nMsgType, [MarshalAs(UnmanagedType.BStr)] string strFmt, [MarshalAs(UnmanagedType.Struct)] object arg0, [MarshalAs(UnmanagedType.Struct)] object arg1, [MarshalAs(UnmanagedType.Struct)] object arg2, [MarshalAs(UnmanagedType.Struct)] object arg3);
		/// <summary>
		/// Takes only the VARIANT, the same marshaling as the var argument of AdsReadConnect and
		/// AdsReadVarConnect.
		/// </summary>
		[DispId(0x80), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadDisconnect([MarshalAs(UnmanagedType.Struct)] object var);
		[DispId(0x81), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsWriteDisconnect([MarshalAs(UnmanagedType.Struct)] object var);
		/// <summary>
		/// All three arguments are plain 32-bit ints passed by value, and the int return is the
		/// only result.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(130)]
		public virtual extern int AdsEnableLogNotification(int nBasePort, int nPorts, int dwCtrlMask);
		/// <summary>
		/// The only member here that returns bool. With PreserveSig that value is the method's
		/// result itself.
		/// </summary>
		[DispId(0x83), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern bool AdsAmsPortEnabled();
		/// <summary>
		/// The bool Sync read passes a ref bool that the control can write back, and the int return
		/// comes separately.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x85)]
		public virtual extern int AdsSyncReadBoolReq(int nIndexGroup, int nIndexOffset, int cbLength, ref bool pData);
		[DispId(0x86), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsSyncWriteBoolReq(int nIndexGroup, int nIndexOffset, int cbLength, ref bool pData);
		/// <summary>
		/// Both outputs are ref 32-bit ints written by the control. Nothing is passed in.
		/// </summary>
		[DispId(0x87), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadSymbolInfo([MarshalAs(UnmanagedType.I4)] ref int pSymbolsAvailable, [MarshalAs(UnmanagedType.I4)] ref int pBufSizeNeeded);
		/// <summary>
		/// Every descriptive field is a ref output, and bNext is the only input. No cursor or
		/// handle is passed, so whatever links successive calls lives inside the control instance.
		/// </summary>
		[DispId(0x88), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsEnumSymbols([MarshalAs(UnmanagedType.BStr)] ref string strSymbolName, [MarshalAs(UnmanagedType.I4)] ref int nSymbolType, [MarshalAs(UnmanagedType.I4)] ref int cbSymbolSize, [MarshalAs(UnmanagedType.BStr)] ref string strComment, [MarshalAs(UnmanagedType.I4)] ref int nIndexGroup, [MarshalAs(UnmanagedType.I4)] ref int nIndexOffset, bool bNext);
		/// <summary>
		/// The connection handle comes back through ref phConnect. hUser is an optional VARIANT
		/// placed last, so callers may omit it.
		/// </summary>
		[DispId(0x89), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadVarConnectEx([MarshalAs(UnmanagedType.BStr)] string adsVarName, ADSOCXTRANSMODE nRefreshType, int nCycleTime, [MarshalAs(UnmanagedType.I4)] ref int phConnect, [Optional, MarshalAs(UnmanagedType.Struct)] object hUser);
		/// <summary>
		/// Takes the connection int by value, the same value that phConnect received from
		/// AdsReadVarConnectEx.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x8a)]
		public virtual extern int AdsDisconnectEx(int hConnect);
		/// <summary>
		/// nSymbolType is the ADSDATATYPEID enum marshaled as I4. The control writes a 32-bit
		/// integer, and the caller sees it as that enum even if no named member matches.
		/// </summary>
		[DispId(0x8b), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadSymbolDesc([MarshalAs(UnmanagedType.BStr)] string strSymbolName, [MarshalAs(UnmanagedType.I4)] ref ADSDATATYPEID nSymbolType, [MarshalAs(UnmanagedType.I4)] ref int cbSymbolSize, [MarshalAs(UnmanagedType.BStr)] ref string strComment, [MarshalAs(UnmanagedType.I4)] ref int nIndexGroup, [MarshalAs(UnmanagedType.I4)] ref int nIndexOffset);
		/// <summary>
		/// Has the same parameters as AdsReadVarConnectEx. FHidden only hides it in type-library
		/// browsers and does not stop calls.
		/// </summary>
		[DispId(0x8c), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsReadVarConnectEx2([MarshalAs(UnmanagedType.BStr)] string adsVarName, ADSOCXTRANSMODE nRefreshType, int nCycleTime, [MarshalAs(UnmanagedType.I4)] ref int phConnect, [Optional, MarshalAs(UnmanagedType.Struct)] object hUser);
		/// <summary>
		/// pcbRead and both data VARIANTs are ref, so the control can replace pReadData and the
		/// count, while cbWrite goes by value.
		/// </summary>
		[TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x8d)]
		public virtual extern int AdsSyncReadWriteReq(int nIndexGroup, int nIndexOffset, [MarshalAs(UnmanagedType.I4)] ref int pcbRead, [MarshalAs(UnmanagedType.Struct)] ref object pReadData, int cbWrite, [MarshalAs(UnmanagedType.Struct)] ref object pWriteData);
		/// <summary>
		/// Takes only a bool. Like AdsEnumSymbols, the dynamic-symbol members pass no cursor, so
		/// any position between calls is held by the control.
		/// </summary>
		[DispId(0x8e), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsSetFirstDynSymbol(bool bForceReload);
		/// <summary>
		/// navType is the only input, an enum. All eight descriptive values, including the type,
		/// size, group and offset, come back through ref parameters.
		/// </summary>
		[DispId(0x8f), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern int AdsGetNextDynSymbol(ADSGETDYNSYMBOLTYPE navType, [MarshalAs(UnmanagedType.BStr)] ref string bstrName, [MarshalAs(UnmanagedType.BStr)] ref string bstrFullName, [MarshalAs(UnmanagedType.BStr)] ref string bstrType, [MarshalAs(UnmanagedType.BStr)] ref string bstrComment, [MarshalAs(UnmanagedType.I4)] ref int adsType, [MarshalAs(UnmanagedType.I4)] ref int cbSymbolSize, [MarshalAs(UnmanagedType.I4)] ref int nIndexGroup, [MarshalAs(UnmanagedType.I4)] ref int nIndexOffset);
		/// <summary>
		/// Matches AdsReadVarConnectEx but inserts the usrConvertType VARIANT before the optional
		/// hUser, which stays last so callers can leave it off.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(0x90)]
		public virtual extern int AdsReadVarConvertConnect([MarshalAs(UnmanagedType.BStr)] string adsVarName, ADSOCXTRANSMODE nRefreshType, int nCycleTime, [MarshalAs(UnmanagedType.I4)] ref int phConnect, [MarshalAs(UnmanagedType.Struct)] object usrConvertType, [Optional, MarshalAs(UnmanagedType.Struct)] object hUser);
		/// <summary>
		/// The only void member, with a negative dispatch id. OLE Automation reserves that range
		/// for standard members, while the rest of this class uses positive ids.
		/// </summary>
		[DispId(-552), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
		public virtual extern void AboutBox();
	}
}
