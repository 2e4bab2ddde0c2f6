using System;
using TwinCAT.Ads;


namespace HMI.Core.AdsConnectivity
{
    /// <summary>
    /// Eventargs for TcPlcStateChanged
    /// </summary>
    public class TcAdsStateChangedEventArgs : EventArgs
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="TcAdsStateChangedEventArgs"/> class.
        /// </summary>
        /// <param name="state">The PLC state.</param>
        public TcAdsStateChangedEventArgs(AdsState state)
        {
            // The state is fixed at construction; handlers only read it.
            AdsState = state;
        }

        /// <summary>
        /// PLC State
        /// </summary>
        public AdsState AdsState { get; private set; }

    }
}
