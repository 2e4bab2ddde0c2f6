/*
 * Holds the remote polling timer's base interval and upper limit in milliseconds, and one PLC
 * variable path.
 */
namespace HMI.Core.AdsConnectivity
{
    static class Constants
    {
        public const int TimerRemoteControlInterval = 3000;
        public const int TimerRemoteTimeoutMax = 20000;
    }

    static class PlcConstants
    {
        public const string SystemInfoOnlineChangeCount = ".SystemInfo.onlineChangeCount";
    }
}
