/*
 * A mutable holder of double positions for sliding; no setter checks its value, so nothing keeps
 * WindowLeftMin at or below WindowLeftMax.
 */
using System.Windows;

namespace HMI.UI.CP
{
    public class AnimationLocation
    {
        public double TopPosition { get; set; }

        public double SlideOutLeft { get; set; }

        public double SlideInLeft { get; set; }

        public double WindowLeftMin { get; set; }

        public double WindowLeftMax { get; set; }
    }
}
