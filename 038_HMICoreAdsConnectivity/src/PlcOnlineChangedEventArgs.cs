using System;
using TwinCAT.Ads;

namespace HMI.Core.AdsConnectivity
{
    /// <summary>
    /// Eventargs for a PLC online change
    /// </summary>
    public class PlcOnlineChangedEventArgs : EventArgs
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="PlcOnlineChangedEventArgs"/> class.
        /// </summary>
        /// <param name="onlineChangeCount">The online change count.</param>
        public PlcOnlineChangedEventArgs(int onlineChangeCount)
        {
            // Stored as given, with no check for zero or negative counts.
            OnlineChangeCount = onlineChangeCount;
        }

        /// <summary>
        /// Read-only to handlers, so every subscriber of one event sees the same count.
        /// </summary>
        public int OnlineChangeCount { get; private set; }
    }
}
