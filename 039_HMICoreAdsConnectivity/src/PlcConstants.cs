namespace HMI.Core.AdsConnectivity
{
    /// <summary>
    /// Various PLC string constants.
    /// </summary>
    static class PlcConstants
    {

        /// <summary>
        /// Gets the system information ONLINE change count for TWINCAT2 systems.
        /// </summary>
        public const string SystemInfoOnlineChangeCount = ".SystemInfo.onlineChangeCount";

        /// <summary>
        /// Gets the system information ONLINE change count for TWINCAT3 systems.
        /// </summary>
        public const string SystemInfoOnlineChangeCountTC3 = "TwinCAT_SystemInfoVarList._AppInfo.OnlineChangeCnt";
    }
}
