using System;

namespace HMI.Core.AdsConnectivity.Achsen
{
    /// <summary>
    /// A custom eventargs used when axis values change
    /// </summary>
    public class AxisValuesChangedEventArgs : System.EventArgs
    {
        /// <summary>
        /// Gets the axis identifier.
        /// </summary>
        public int AxisID { get; private set; }

        /// <summary>
        /// Gets the actual position of the axis.
        /// </summary>
        public double ActPosition { get; private set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="AxisValuesChangedEventArgs"/> class.
        /// </summary>
        /// <param name="axisid">The axis identifier.</param>
        /// <param name="position">The position.</param>
        public AxisValuesChangedEventArgs(int axisid, double position)
        { 
            // Both values are set only here, since the setters are private, so one handler cannot
            // change the axis or position that later subscribers of the same event receive.
            AxisID = axisid;
            // The position is passed through as given, with no rounding or range check against the
            // axis limits.
            ActPosition = position;
        }
    }

}
