namespace HMI.Core.AdsConnectivity
{
    /// <summary>
    /// Constants for remotecontrol
    /// </summary>
    static class Constants
    {
        /// <summary>
        /// Gets the timer interval for the remote control timer.
        /// </summary>
        public const int TimerRemoteControlInterval = 3000;

        /// <summary>
        /// Gets the timer window for the remote control timer.
        /// </summary>
        public const int TimerRemoteTimeoutMax = 20000;

    }

}
