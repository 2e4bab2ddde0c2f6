#pragma warning disable CS1591

namespace ADSOCXLib
{
    using System.Runtime.InteropServices;
    
    
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4112)))]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(((short)(2)))]
    [System.Runtime.InteropServices.GuidAttribute("40DD8EA1-284B-11D0-A7B0-0020AFF929F4")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public partial interface _DAdsOcx
    {
        /// <summary>
        /// Starts an asynchronous write of one int at nIndexGroup and nIndexOffset. DispId 29 is
        /// the only key IDispatch uses to find this member, so it must match the control's own
        /// number; any other value would run a different method without error. PreserveSig keeps
        /// the declared int as the value handed back. The same two MethodImpl flags appear on every
        /// member below.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(29)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteLongReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref int pData);
        
        /// <summary>
        /// Same shape as AdsWriteLongReq, but the data is a short: 2 bytes against an int's 4.
        /// cbLength is a separate argument, so nothing in the signature ties it to the type of
        /// pData, and the caller has to keep the two consistent.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(30)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteIntegerReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref short pData);
        
        /// <summary>
        /// Double form of the asynchronous write. A double takes 8 bytes, twice an int, so a length
        /// value copied from the int version would not match a single double.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(31)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteDoubleReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref double pData);
        
        /// <summary>
        /// String form of the asynchronous write. Unlike the numeric writes, pData is a BSTR passed
        /// by value, so nothing the control does to it can flow back into the caller's string.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(32)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteStringReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string pData);
        
        /// <summary>
        /// Asynchronous read of a short with no data parameter at all. The read value therefore
        /// cannot come back through this call; its int return is the only output, and nInvokeId is
        /// the value a later call can use to refer to this request.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(33)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadIntegerReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength);
        
        /// <summary>
        /// Int read request in the same form as AdsReadIntegerReq: the read value is not returned
        /// here, only the int, and the request is identified by the caller-chosen nInvokeId.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(34)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadLongReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength);
        
        /// <summary>
        /// Double read request. Like the other asynchronous reads it has no ref or out parameter,
        /// so the value cannot come back through this call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(35)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadDoubleReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength);
        
        /// <summary>
        /// String read request. It returns no string; only the int result reaches the caller here.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(36)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadStringReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength);
        
        /// <summary>
        /// Asynchronous control write. It takes nAdsState and nDeviceState, a length, and extra
        /// data as a short passed by ref. AdsSyncWriteControlReq below has the same parameters
        /// minus nInvokeId.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(37)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteControlReq(int nInvokeId, int nAdsState, int nDeviceState, int cbLength, ref short pData);
        
        /// <summary>
        /// Response half for control writes: only the invoke id and an nResult code travel, with no
        /// data.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(38)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteControlRes(int nInvokeId, int nResult);
        
        /// <summary>
        /// Takes nothing but nInvokeId, so the request returns no state values itself. The two
        /// state values appear as plain inputs on AdsReadStateRes instead.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(39)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadStateReq(int nInvokeId);
        
        /// <summary>
        /// Carries the result code and both state values by value. Since none of them is ref, this
        /// call only hands values to the control and gets back nothing but the int.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(40)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadStateRes(int nInvokeId, int nResult, int nAdsState, int nDeviceState);
        
        /// <summary>
        /// Response carrying hNotification by value. The same kind of handle is what
        /// AdsDelDeviceNotificationReq and AdsDeviceNotificationReq take as hDeviceNotification.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(41)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsAddDeviceNotificationRes(int nInvokeId, int nResult, int hNotification);
        
        /// <summary>
        /// Takes transmission mode, cycle time and change filter as plain ints, whereas the typed
        /// Connect methods squeeze mode and cycle time into shorts. No handle comes back through
        /// the parameters, only the int.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(42)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsAddDeviceNotificationReq(int nInvokeId, int nTransMode, int nCycleTime, int nChangeFilter, int nIndexGroup, int nIndexOffset);
        
        /// <summary>
        /// Removal request that names the notification only by hDeviceNotification. A handle value
        /// that was never handed out has no other parameter to fall back on.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(43)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsDelDeviceNotificationReq(int nInvokeId, int hDeviceNotification);
        
        /// <summary>
        /// Response for a removal: the invoke id and nResult only, with no handle repeated.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(44)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsDelDeviceNotificationRes(int nInvokeId, int nResult);
        
        /// <summary>
        /// Carries the notification handle, a result code, and the notification data as a short
        /// passed by ref. The data is the only parameter whose changes could reach the caller.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(45)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsDeviceNotificationReq(int nInvokeId, int hDeviceNotification, int nResult, ref short pNotificationData);
        
        /// <summary>
        /// Asynchronous device-info request. It has only nInvokeId, so name and version are not
        /// returned by this call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(46)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadDeviceInfoReq(int nInvokeId);
        
        /// <summary>
        /// pName is a BSTR by value and nVersion a plain int, so this call gives name and version
        /// to the control. In AdsSyncReadDeviceInfoReq, by contrast, both are ref and come back to
        /// the caller.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(47)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadDeviceInfoRes(int nInvokeId, int nResult, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string pName, int nVersion);
        
        /// <summary>
        /// One response shape for every typed write request above. It carries no type-specific
        /// data, only the id and nResult.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(48)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteRes(int nInvokeId, int nResult);
        
        /// <summary>
        /// Read response for an int. Here pData is by ref and paired with nResult and cbLength, so
        /// the data travels with the outcome code in one call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(49)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadLongRes(int nInvokeId, int nResult, int cbLength, ref int pData);
        
        /// <summary>
        /// Short version of the read response. The ref short gives the control a 2-byte slot,
        /// against the 4 bytes of the int version.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(50)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadIntegerRes(int nInvokeId, int nResult, int cbLength, ref short pData);
        
        /// <summary>
        /// Double version of the read response, an 8-byte slot passed by ref.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(51)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadDoubleRes(int nInvokeId, int nResult, int cbLength, ref double pData);
        
        /// <summary>
        /// String version of the read response. pData is a BSTR by value here, not ref, so unlike
        /// the numeric Res members nothing written to it returns to the caller.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(52)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadStringRes(int nInvokeId, int nResult, int cbLength, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string pData);
        
        /// <summary>
        /// Synchronous write of an int addressed by indexGroup and indexOffset. There is no invoke
        /// id, so the call's own int return is the outcome, with no later response to wait for.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(53)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncWriteLongReq(int indexGroup, int indexOffset, int length, ref int pData);
        
        /// <summary>
        /// Synchronous write of a short. The ref parameter means any change the control makes to
        /// the value is copied back into the caller's variable after the call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(54)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncWriteIntegerReq(int indexGroup, int indexOffset, int length, ref short pData);
        
        /// <summary>
        /// Synchronous write of a double, otherwise identical to the int and short forms.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(55)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncWriteDoubleReq(int indexGroup, int indexOffset, int length, ref double pData);
        
        /// <summary>
        /// Synchronous string write. The BSTR goes by value, so the caller's string is left as it
        /// was.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(56)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncWriteStringReq(int indexGroup, int indexOffset, int length, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string pData);
        
        /// <summary>
        /// Synchronous int read. pData is by ref, so the value read lands in the caller's variable
        /// once the call returns; an int variable needs a length matching its 4 bytes.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(57)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncReadLongReq(int indexGroup, int indexOffset, int length, ref int pData);
        
        /// <summary>
        /// Synchronous short read into a ref short. A short covers -32768 to 32767, so the data it
        /// receives is limited to that range.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(58)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncReadIntegerReq(int indexGroup, int indexOffset, int length, ref short pData);
        
        /// <summary>
        /// Synchronous double read into a ref double.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(59)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncReadDoubleReq(int indexGroup, int indexOffset, int length, ref double pData);
        
        /// <summary>
        /// Synchronous control write. Both state values and the extra short data go in together,
        /// and the int return is the only result.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(60)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncWriteControlReq(int ADSSTATE, int deviceState, int length, ref short pData);
        
        /// <summary>
        /// Both state values are ref, so after the call the caller's two ints hold what the control
        /// wrote.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(61)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncReadStateReq(ref int pAdsState, ref int pDeviceState);
        
        /// <summary>
        /// pDevName and pVersion are passed by ref, so the name and the version written by the
        /// control come back to the caller.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(62)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncReadDeviceInfoReq([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string pDevName, ref int pVersion);
        
        /// <summary>
        /// Opens a read link to an address, with refresh type and cycle time given as shorts. The
        /// cycle time cannot exceed 32767: a cast such as (short)40000 wraps to -25536 (40000 -
        /// 65536). pData is the caller's variable that the link refers to.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(63)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadLongConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref int pData);
        
        /// <summary>
        /// Ends a read link. Its only parameter is the data reference, so that reference is what
        /// identifies which link to close, and it has to be the same variable passed to the Connect
        /// call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(64)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadLongDisconnect(ref int pData);
        
        /// <summary>
        /// Double form of the read link, with the same short limits on refresh type and cycle time
        /// as the int form.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(65)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadDoubleConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref double pData);
        
        /// <summary>
        /// Ends a double read link, identified only by the ref double passed in.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(66)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadDoubleDisconnect(ref double pData);
        
        /// <summary>
        /// Short form of the read link. pData is a ref short, so a length value taken from the int
        /// or double forms would not fit its 2 bytes.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(67)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadIntegerConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref short pData);
        
        /// <summary>
        /// Closes a short read link by its data reference.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(68)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadIntegerDisconnect(ref short pData);
        
        /// <summary>
        /// String form of the read link. pData is a ref BSTR here, so the control can hand back a
        /// different string into the caller's variable.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(69)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadStringConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string pData);
        
        /// <summary>
        /// Opens a write link for an int, in the same shape as the read link: address, length,
        /// short refresh type, short cycle time and the data reference.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(70)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteLongConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref int pData);
        
        /// <summary>
        /// Closes an int write link. Only the ref int is passed, so it must be the variable used
        /// when the link was opened.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(71)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteLongDisconnect(ref int pData);
        
        /// <summary>
        /// Double write link, the same shape as the int version.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(72)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteDoubleConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref double pData);
        
        /// <summary>
        /// Closes a double write link by its data reference.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(73)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteDoubleDisconnect(ref double pData);
        
        /// <summary>
        /// Short write link; the value range of pData is -32768 to 32767.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(74)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteIntegerConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref short pData);
        
        /// <summary>
        /// Closes a short write link by its data reference.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(75)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteIntegerDisconnect(ref short pData);
        
        /// <summary>
        /// String write link. pData is a BSTR by value here, unlike the ref BSTR in
        /// AdsReadStringConnect, so the caller's string is not updated through this parameter.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(76)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteStringConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string pData);
        
        /// <summary>
        /// Closes a string write link, again with the BSTR by value. Since no reference is passed,
        /// only the string's content can single out the link.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(77)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteStringDisconnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string pData);

        /// <summary>
        /// Synchronous string read by address. pString is a ref BSTR, so the caller's variable is
        /// replaced with the string the control returns.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(78)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncReadStringReq(int indexGroup, int indexOffset, int length, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string pString);
        
        /// <summary>
        /// Synchronous int write through a variable handle instead of an address. hVar has to come
        /// from AdsCreateVarHandle first and stays valid until passed to AdsDeleteVarHandle.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(79)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncWriteLongVarReq(int hVar, int length, ref int pData);
        
        /// <summary>
        /// Short write through a handle, in the same order: create the handle, use it, then delete
        /// it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(80)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncWriteIntegerVarReq(int hVar, int length, ref short pData);
        
        /// <summary>
        /// Double write through a handle; length and data type are again set apart.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(81)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncWriteDoubleVarReq(int hVar, int length, ref double pData);
        
        /// <summary>
        /// String write through a handle, with the BSTR by value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(82)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncWriteStringVarReq(int hVar, int length, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string pData);
        
        /// <summary>
        /// Int read through a handle. The value arrives in the caller's ref int after the call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(83)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncReadLongVarReq(int hVar, int length, ref int pData);
       
        /// <summary>
        /// Short read through a handle into a ref short.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(84)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncReadIntegerVarReq(int hVar, int length, ref short pData);
       
        /// <summary>
        /// Double read through a handle into a ref double.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(85)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncReadDoubleVarReq(int hVar, int length, ref double pData);
       
        /// <summary>
        /// String read through a handle. The ref BSTR lets the control replace the caller's string.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(86)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncReadStringVarReq(int hVar, int length, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string pData);
        
        /// <summary>
        /// Turns a variable name into a handle. hVar is ref, so the handle value is written into
        /// the caller's int, and that value is what every Var method and AdsDeleteVarHandle
        /// expects.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(87)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsCreateVarHandle([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string varName, ref int hVar);
        
        /// <summary>
        /// Releases a handle from AdsCreateVarHandle. After this call, passing the same hVar to a
        /// Var method uses a handle that has been given up.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(88)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsDeleteVarHandle(int hVar);
        
        /// <summary>
        /// Read link by variable name rather than by address or handle, so no handle from
        /// AdsCreateVarHandle is needed. Refresh type and cycle time are still shorts, capped at
        /// 32767.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(89)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadLongVarConnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref int pData);
        
        /// <summary>
        /// Short read link by name, otherwise the same as the int form.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(90)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadIntegerVarConnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref short pData);
        
        /// <summary>
        /// Double read link by name.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(91)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadDoubleVarConnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref double pData);
        
        /// <summary>
        /// String read link by name. Both the name and the data are BSTRs, but only pData is ref
        /// and can come back changed.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(92)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadStringVarConnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string pData);
        
        /// <summary>
        /// Int write link by name, matching the read link's parameters.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(93)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteLongVarConnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref int pData);
        
        /// <summary>
        /// Short write link by name.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(94)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteIntegerVarConnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref short pData);
        
        /// <summary>
        /// Double write link by name.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(95)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteDoubleVarConnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref double pData);
        
        /// <summary>
        /// String write link by name. Both BSTRs go by value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(96)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteStringVarConnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string pData);
        
        /// <summary>
        /// Bool read through a handle. In COM interop a bool crosses as VARIANT_BOOL by default,
        /// where true is -1 rather than 1, and the ref lets the value read reach the caller.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(97)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncReadBoolVarReq(int hVar, int cbLength, ref bool pData);
        
        /// <summary>
        /// Bool write through a handle. It takes the same ref bool shape as the read.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(98)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncWriteBoolVarReq(int hVar, int cbLength, ref bool pData);
        
        /// <summary>
        /// Bool read link by name, with refresh type and cycle time as shorts like the other typed
        /// links.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(99)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadBoolVarConnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref bool pData);
        
        /// <summary>
        /// Bool write link by name.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(100)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteBoolVarConnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref bool pData);
        
        /// <summary>
        /// Asynchronous read of a float, with no data parameter. Like the other asynchronous reads,
        /// the value is not returned by this call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(101)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadSingleReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength);
        
        /// <summary>
        /// Synchronous float read by address. A float is 4 bytes, the same size as an int, but
        /// holds a different type of value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(102)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncReadSingleReq(int nIndexGroup, int nIndexOffset, int cbLength, ref float pData);
        
        /// <summary>
        /// Synchronous float write by address.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(103)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncWriteSingleReq(int nIndexGroup, int nIndexOffset, int cbLength, ref float pData);
        
        /// <summary>
        /// Float write link by address, with the usual short refresh type and cycle time.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(104)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteSingleConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref float pData);
        
        /// <summary>
        /// Float read link by address; its pData is the variable that AdsReadSingleDisconnect must
        /// later receive.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(105)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadSingleConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref float pData);
        
        /// <summary>
        /// Asynchronous float write. It keeps the nInvokeId-first order of the other asynchronous
        /// writes.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(106)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteSingleReq(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref float pData);
        
        /// <summary>
        /// Closes a float read link by its ref float.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(107)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadSingleDisconnect(ref float pData);
        
        /// <summary>
        /// Closes a float write link by its ref float.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(108)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteSingleDisconnect(ref float pData);
        
        /// <summary>
        /// Float read through a handle from AdsCreateVarHandle.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(109)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncReadSingleVarReq(int hVar, int length, ref float pData);
        
        /// <summary>
        /// Float write through a handle.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(110)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncWriteSingleVarReq(int hVar, int length, ref float pData);
        
        /// <summary>
        /// Float write link by name.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(111)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteSingleVarConnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref float pData);
        
        /// <summary>
        /// Float read link by name.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(112)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadSingleVarConnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string adsVarName, int cbLength, short nRefreshType, short nCycleTime, ref float pData);
        
        /// <summary>
        /// Takes no arguments, so it acts only on the control's own state, and its int is the only
        /// result.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(113)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int ShowPropertyPages();
        
        /// <summary>
        /// Closes a bool read link by its ref bool. AdsReadBoolConnect and AdsReadBoolVarConnect
        /// both take a ref bool pData, so this is how such a link is closed.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(114)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadBoolDisconnect(ref bool pData);
        
        /// <summary>
        /// Closes a bool write link by its ref bool.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(115)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteBoolDisconnect(ref bool pData);
        
        /// <summary>
        /// Bool read link by address, using short refresh type and cycle time.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(116)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadBoolConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref bool pData);
        
        /// <summary>
        /// Bool write link by address.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(117)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteBoolConnect(int nIndexGroup, int nIndexOffset, int cbLength, short nRefreshType, short nCycleTime, ref bool pData);
        
        /// <summary>
        /// Closes a string read link. The ref BSTR mirrors the ref BSTR given to
        /// AdsReadStringConnect.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(118)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadStringDisconnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string pData);
        
        /// <summary>
        /// Takes no parameters, so any connection it sets up is kept inside the control rather than
        /// returned to the caller.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(119)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsAmsConnect();
        
        /// <summary>
        /// Parameterless counterpart of AdsAmsConnect.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(120)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsAmsDisconnect();
        
        /// <summary>
        /// Generic synchronous read with data as a VARIANT by value. Because it is not ref, the
        /// call cannot put a different object in the caller's variable.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(121)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncReadReq(int nIndexGroup, int nIndexOffset, int cbLength, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object data);
        
        /// <summary>
        /// Generic synchronous write; the data goes as a VARIANT by value, so its type is whatever
        /// the VARIANT carries.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(122)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncWriteReq(int nIndexGroup, int nIndexOffset, int cbLength, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object data);
        
        /// <summary>
        /// Generic write link by name. The refresh type is the ADSOCXTRANSMODE enum and the cycle
        /// time a full int, so cycle times up to 2147483647 fit here but not in the short-typed
        /// Connect members.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(123)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteVarConnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szAdsVarName, int cbLength, ADSOCXTRANSMODE nRefreshType, int nCycleTime, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object var);
        
        /// <summary>
        /// Generic read link by name, with the same enum and int cycle time as AdsWriteVarConnect.
        /// The VARIANT goes by value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(124)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadVarConnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string szAdsVarName, int cbLength, ADSOCXTRANSMODE nRefreshType, int nCycleTime, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object var);
        
        /// <summary>
        /// Generic read link by address, with enum refresh type and int cycle time.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(125)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadConnect(int nIndexGroup, int nIndexOffset, int cbLength, ADSOCXTRANSMODE nRefreshType, int nCycleTime, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object var);
        
        /// <summary>
        /// Generic write link by address, parallel to AdsReadConnect.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(126)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteConnect(int nIndexGroup, int nIndexOffset, int cbLength, ADSOCXTRANSMODE nRefreshType, int nCycleTime, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object var);
        
        /// <summary>
        /// Passes a message type, a format string and exactly four VARIANT arguments. None is
        /// marked optional, so all four must be supplied even when the format uses fewer.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(127)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsLogFmtString(ADSLOGMSGTYPE nMsgType, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string strFmt, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object arg0, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object arg1, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object arg2, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object arg3);
        
        /// <summary>
        /// Closes a generic read link. The VARIANT goes by value, which is the only thing available
        /// to identify the link.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(128)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadDisconnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object var);
        
        /// <summary>
        /// Closes a generic write link, again given only a VARIANT by value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(129)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsWriteDisconnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object var);

        /// <summary>
        /// All three arguments are plain ints by value, and the int return is the only feedback.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(130)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsEnableLogNotification(int nBasePort, int nPorts, int dwCtrlMask);

        /// <summary>
        /// Unlike all the others, the only member returning bool rather than int. It takes no
        /// parameters and so reports on the control's current state.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(131)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        bool AdsAmsPortEnabled();
        
        /// <summary>
        /// Synchronous bool read by address. The ref bool, marshaled as VARIANT_BOOL, receives the
        /// value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(133)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncReadBoolReq(int nIndexGroup, int nIndexOffset, int cbLength, ref bool pData);
        
        /// <summary>
        /// Synchronous bool write by address.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(134)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncWriteBoolReq(int nIndexGroup, int nIndexOffset, int cbLength, ref bool pData);
        
        /// <summary>
        /// Both parameters are ref, so the count of symbols and the buffer size come back in the
        /// caller's ints after the call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(135)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadSymbolInfo(ref int pSymbolsAvailable, ref int pBufSizeNeeded);
        
        /// <summary>
        /// Walks symbols one call at a time. Every output (name, type, size, comment, group,
        /// offset) is ref, and bNext is the only input, so repeated calls rely on the control
        /// remembering its position between them.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(136)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsEnumSymbols([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string strSymbolName, ref int nSymbolType, ref int cbSymbolSize, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string strComment, ref int nIndexGroup, ref int nIndexOffset, bool bNext);
        
        /// <summary>
        /// Read link by name that hands back a connection handle through phConnect. That handle is
        /// what AdsDisconnectEx takes. hUser is an optional VARIANT, so C# callers may leave it
        /// out.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(137)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadVarConnectEx([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string adsVarName, ADSOCXTRANSMODE nRefreshType, int nCycleTime,  ref int phConnect, [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object hUser);
        
        /// <summary>
        /// Closes a link by the phConnect value from the Ex or Convert connect members. A plain int
        /// by value, so a handle that was never returned has nothing else to match.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(138)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsDisconnectEx(int hConnect);
        
        /// <summary>
        /// Looks up one symbol by name. Its outputs are all ref, and the type comes back as
        /// ADSDATATYPEID, where AdsEnumSymbols uses a plain int for the same slot.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(139)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadSymbolDesc([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string strSymbolName,  ref ADSDATATYPEID nSymbolType, ref int cbSymbolSize, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string strComment, ref int nIndexGroup, ref int nIndexOffset);
        
        /// <summary>
        /// Same parameters as AdsReadVarConnectEx. TypeLibFuncAttribute 64 is FHidden, so type
        /// browsers do not list it, but it can still be called by DispId 140.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(140)]
        [System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadVarConnectEx2([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string adsVarName, ADSOCXTRANSMODE nRefreshType, int nCycleTime, ref int phConnect, [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object hUser);
        
        /// <summary>
        /// Combined read and write in one call. pcbRead and pReadData are ref, so both the read
        /// size and the read data can come back; cbWrite is by value, and pWriteData is also ref.
        /// Hidden in type browsers by flag 64, like AdsReadVarConnectEx2.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(141)]
        [System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSyncReadWriteReq(int nIndexGroup, int nIndexOffset, ref int pcbRead, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object pReadData, int cbWrite,  [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object pWriteData);
        
        /// <summary>
        /// Takes only the bForceReload flag and returns just the int. Whatever starting point it
        /// sets up must stay inside the control for the following AdsGetNextDynSymbol calls.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(142)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsSetFirstDynSymbol(bool bForceReload);
        
        /// <summary>
        /// Returns one symbol per call through eight ref outputs. navType, by value, is the only
        /// input that picks which symbol comes next.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(143)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsGetNextDynSymbol(ADSGETDYNSYMBOLTYPE navType, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string bstrName, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string bstrFullName, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string bstrType, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string bstrComment,  ref int adsType, ref int cbSymbolSize, ref int nIndexGroup,  ref int nIndexOffset);
        
        /// <summary>
        /// Like AdsReadVarConnectEx, but with an extra usrConvertType VARIANT before the optional
        /// hUser. phConnect comes back by ref and closes through AdsDisconnectEx.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(144)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        int AdsReadVarConvertConnect([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] string adsVarName, ADSOCXTRANSMODE nRefreshType, int nCycleTime,  ref int phConnect, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object usrConvertType, [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)] object hUser);
        
        /// <summary>
        /// DispId -552 is the standard DISPID_ABOUTBOX. It is the only member here returning void,
        /// so no status value reaches the caller.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(-552)]
        [System.Runtime.CompilerServices.MethodImplAttribute((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig))]
        void AboutBox();
    }
}
