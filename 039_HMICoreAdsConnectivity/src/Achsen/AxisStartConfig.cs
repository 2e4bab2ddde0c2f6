namespace HMI.Core.AdsConnectivity.Achsen
{
    /// <summary>
    /// Structure for Axis parameter
    /// </summary>
    internal struct AxisStartConfig
    {
        /// <summary>
        /// Type of driving start
        /// </summary>
        public uint StartType;

        /// <summary>
        /// Target position of driving
        /// </summary>
        public double EndPos;

        /// <summary>
        /// parameter for velocity
        /// </summary>
        public double Velocity;
    }

}
