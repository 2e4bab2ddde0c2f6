using System;
using TwinCAT.Ads;

namespace HMI.Core.AdsConnectivity
{
    /// <summary>
    /// Eventargs for a PLC symbol version change
    /// </summary>
    public class PlcSymbolVersionChangedEventArgs : EventArgs
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="PlcSymbolVersionChangedEventArgs"/> class.
        /// </summary>
        /// <param name="symbolVersion">The symbol version.</param>
        public PlcSymbolVersionChangedEventArgs(int symbolVersion)
        {
            // Stored as given; any comparison with an earlier version is left to the receiver.
            SymbolVersion = symbolVersion;
        }

        /// <summary>
        /// Read-only to handlers, so every subscriber of one event sees the same version.
        /// </summary>
        public int SymbolVersion { get; private set; }
    }
}
