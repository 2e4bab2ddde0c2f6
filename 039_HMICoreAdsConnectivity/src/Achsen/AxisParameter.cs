namespace HMI.Core.AdsConnectivity.Achsen
{
    /// <summary>
    /// Holds the limits and manual velocities of an axis.
    /// </summary>
    public class AxisParameter
    {
        /// <summary>
        /// Gets or sets the axis maximum position.
        /// </summary>
        public double AxisMaxPos { get; set; }

        /// <summary>
        /// Gets or sets the axis minimum position.
        /// </summary>
        public double AxisMinPos { get; set; }

        /// <summary>
        /// Gets or sets the man velo slow.
        /// </summary>
        public double ManVeloSlow { get; set; }

        /// <summary>
        /// Gets or sets the man velo fast.
        /// </summary>
        public double ManVeloFast { get; set; }
    }

}
