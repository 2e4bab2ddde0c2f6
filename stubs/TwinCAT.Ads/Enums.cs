// Stand-in for the TwinCAT.Ads library: the enumerations the parts use (ADS state, router state,
// error codes, data type ids, transmission mode, reserved index groups).
namespace TwinCAT.Ads
{
    public enum AdsState : short
    {
        Invalid = 0,
        Idle = 1,
        Reset = 2,
        Init = 3,
        Start = 4,
        Run = 5,
        Stop = 6,
        SaveConfig = 7,
        LoadConfig = 8,
        PowerFailure = 9,
        PowerGood = 10,
        Error = 11,
        Shutdown = 12,
        Suspend = 13,
        Resume = 14,
        Config = 15,
        Reconfig = 16
    }

    public enum AmsRouterState
    {
        Stop = 0,
        Start = 1,
        Removed = 2
    }

    /// <summary>
    /// The library also defines cyclic modes; this stub names only None and OnChange.
    /// </summary>
    public enum AdsTransMode
    {
        None = 0,
        OnChange = 4
    }

    public enum AdsErrorCode
    {
        NoError = 0,
        TargetPortNotFound = 6,
        DeviceServiceNotSupported = 0x701,
        DeviceSymbolNotFound = 0x710,
        DeviceNotifyHandleInvalid = 0x714,
        ClientSyncTimeOut = 0x745,
        ClientPortNotOpen = 0x748
    }

    /// <summary>
    /// ADST_WSTRING and ADST_REAL80 of the library are missing here.
    /// </summary>
    public enum AdsDatatypeId
    {
        ADST_VOID = 0,
        ADST_INT16 = 2,
        ADST_INT32 = 3,
        ADST_REAL32 = 4,
        ADST_REAL64 = 5,
        ADST_INT8 = 16,
        ADST_UINT8 = 17,
        ADST_UINT16 = 18,
        ADST_UINT32 = 19,
        ADST_INT64 = 20,
        ADST_UINT64 = 21,
        ADST_STRING = 30,
        ADST_BIT = 33,
        ADST_BIGTYPE = 65
    }

    public enum AdsReservedIndexGroups
    {
        SymbolHandleByName = 0xF003,
        SymbolValueByHandle = 0xF005,
        SumCommandRead = 0xF080
    }
}
