#region Using Directives
using System;
using System.ServiceProcess;
using TwinCAT.Ads;
#endregion

namespace HMI.Core.AdsConnectivity
{
    /// <summary>
    /// Data container for plc variable
    /// </summary>
    public class PlcVarData
    {
        #region Fields        
        /// <summary>
        /// Variable name
        /// </summary>
        public string VariableName;
        
        /// <summary>
        /// Variable type
        /// </summary>
        public AdsDatatypeId VariableType;

        /// <summary>
        /// Variable size
        /// </summary>
        public int VariableSize;
        
        /// <summary>
        /// Variable value
        /// </summary>
        public object VariableValue;
        #endregion
    }
    #region Event Classes
    /// <summary>
    /// Argumet class for ads state changed event
    /// </summary>
    public class TcAdsStateChangedEventArgs : EventArgs
    {
        #region Constructor
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="state">Plc state</param>
        public TcAdsStateChangedEventArgs(AdsState state)
        {
            // State is fixed at construction; the private setter keeps handlers from changing it.
            AdsState = state;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Plc state property
        /// </summary>
        public AdsState AdsState { get; private set; }
        #endregion
    }

    /// <summary>
    /// Argumet class for plc online changed event
    /// </summary>
    public class PlcOnlineChangedEventArgs : EventArgs
    {
        #region Constructor
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="onlineChangeCount">Plc online change count</param>
        public PlcOnlineChangedEventArgs(int onlineChangeCount)
        {
            // Carries the count value as given; handlers can compare it with an earlier count to
            // detect a new online change.
            OnlineChangeCount = onlineChangeCount;
        }
        #endregion
        #region Properties
        /// <summary>
        /// Online change count property
        /// </summary>
        public int OnlineChangeCount { get; private set; }
        #endregion
    }

    /// <summary>
    /// Argumet class for symbol version changed event
    /// </summary>
    public class PlcSymbolVersionChangedEventArgs : EventArgs
    {
        #region Constructor
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="symbolVersion">Plc symbol version</param>
        public PlcSymbolVersionChangedEventArgs(int symbolVersion)
        {
            // The version is stored as received; the private setter makes the event data read-only
            // for every subscriber.
            SymbolVersion = symbolVersion;
        }
        #endregion
        #region Properties
        /// <summary>
        /// Symbol version property
        /// </summary>
        public int SymbolVersion { get; private set; }
        #endregion
    }
    #endregion
}
