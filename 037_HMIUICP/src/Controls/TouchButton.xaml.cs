/*
 * A Button subclass that uses a theme style keyed to its own type, loads its XAML in the instance
 * constructor, and builds a transparent white rounded overlay in InitControl.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Animation;

namespace HMI.UI.CP.Controls
{
    /// <summary>
    /// Interaction logic for TouchButton.xaml
    /// </summary>
    public partial class TouchButton : Button
    {
        /// <summary>
        /// Stays null until InitControl assigns it.
        /// </summary>
        Border mouseDownBorder;

        public TouchButton()
        {
            InitializeComponent();
        }

        static TouchButton()
        {
            // Without this override, WPF would apply the base Button style instead.
            DefaultStyleKeyProperty.OverrideMetadata(typeof(TouchButton),
                    new FrameworkPropertyMetadata(typeof(TouchButton)));
        }

        private void InitControl()
        {
            mouseDownBorder = new Border()
            {
                CornerRadius = new CornerRadius(3),
                Background = Brushes.White,
                Opacity = 0,
                SnapsToDevicePixels = true,
            };
        }
    }
}
