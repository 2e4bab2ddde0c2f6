namespace HMI.Core.AdsConnectivity
{
    /// <summary>
    /// A wrapper class to provide the basic information
    /// PLC variables as defined within the TwinCAT System Manager
    /// </summary>
    internal struct VariableInfo
    {
        /// <summary>
        /// The index group.
        /// </summary>
        public int indexGroup;

        /// <summary>
        /// The index offset.
        /// </summary>
        public int indexOffset;

        /// <summary>
        /// The length.
        /// </summary>
        public int length;
    }

}
