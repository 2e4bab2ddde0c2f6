/*
 * Names the four edges Left, Top, Right and Bottom, plus None for no edge.
 */
using System.Windows;
using System.Windows.Interop;
using System.Windows.Threading;

namespace HMI.UI.CP
{
    public enum ABEdge
    {
        Left,
        Top,
        Right,
        Bottom,
        None
    }
}
