// Stand-in for ComponentOne C1.Win.TouchToolKit: C1TouchEventProvider raises pointer, tap and
// manipulation events from the mouse of the controls it is enabled on (one pointer); C1Zoom scales
// its target form.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.TouchToolKit
{
    /// <summary>
    /// Turns the mouse events of each control enabled through SetEnableTouchEvents into pointer,
    /// tap, hold and manipulation events, tracking one press at a time in shared fields that are
    /// set on mouse down and cleared on mouse up or on lost capture. A press starts a manipulation
    /// when ManipulationMode is not None. Moves while pressed report the cumulative translation
    /// from the press point, with scale 1, and a release beyond the system drag size reports
    /// velocity in pixels per millisecond. A release within the drag size becomes a right tap, then
    /// a hold after more than a second when press-and-hold is on, and otherwise a tap. C1Zoom
    /// scales the direct child controls of its target by the ratio of the new factor to the last
    /// applied one, and scales their fonts too unless a handler marks the font zoom handled.
    /// </summary>
    [Flags]
    public enum ManipulationModes { None = 0, TranslateX = 1, TranslateY = 2, Translate = 3, Rotate = 4, Scale = 8, All = 0xFFFF }

    public struct ManipulationDelta
    {
        public PointF Translation { get; set; }
        public float Scale { get; set; }
        public float Rotation { get; set; }
        public float Expansion { get; set; }
    }

    public struct ManipulationVelocities
    {
        public PointF Linear { get; set; }
        public float Angular { get; set; }
        public float Expansion { get; set; }
    }

    public class TouchEventArgs : EventArgs
    {
        public Control TargetControl { get; set; }
        public object OriginalSource { get; set; }
        public Point Position { get; set; }
        public bool Handled { get; set; }
    }

    public class PointerEventArgs : TouchEventArgs
    {
        public int PointerId { get; set; } = 1;
        public MouseButtons Buttons { get; set; }
    }

    public class TappedEventArgs : TouchEventArgs { public int TapCount { get; set; } = 1; }
    public class DoubleTappedEventArgs : TouchEventArgs { }
    public class RightTappedEventArgs : TouchEventArgs { }
    public class HoldingEventArgs : TouchEventArgs { }
    public class ManipulationStartingEventArgs : TouchEventArgs { public ManipulationModes Mode { get; set; } }
    public class ManipulationStartedEventArgs : TouchEventArgs { public int PointerCount { get; set; } = 1; public ManipulationDelta Cumulative { get; set; } }
    public class ManipulationDeltaEventArgs : TouchEventArgs { public ManipulationDelta Delta { get; set; } public ManipulationDelta Cumulative { get; set; } public ManipulationVelocities Velocities { get; set; } public int PointerCount { get; set; } = 1; }
    public class ManipulationInertiaStartingEventArgs : TouchEventArgs { public ManipulationVelocities Velocities { get; set; } public ManipulationDelta Cumulative { get; set; } }
    public class ManipulationCompletedEventArgs : TouchEventArgs { public ManipulationDelta Cumulative { get; set; } public ManipulationVelocities Velocities { get; set; } public int PointerCount { get; set; } = 1; }

    public class ControlFontZoomingEventArgs : EventArgs
    {
        public ControlFontZoomingEventArgs(Control control) { Control = control; }
        public Control Control { get; }
        public bool Handled { get; set; }
        public bool ChildrenHandled { get; set; }
    }

    public delegate void PointerEventHandler(object sender, PointerEventArgs e);
    public delegate void TappedEventHandler(object sender, TappedEventArgs e);
    public delegate void DoubleTappedEventHandler(object sender, DoubleTappedEventArgs e);
    public delegate void RightTappedEventHandler(object sender, RightTappedEventArgs e);
    public delegate void HoldingEventHandler(object sender, HoldingEventArgs e);
    public delegate void ManipulationStartingEventHandler(object sender, ManipulationStartingEventArgs e);
    public delegate void ManipulationStartedEventHandler(object sender, ManipulationStartedEventArgs e);
    public delegate void ManipulationDeltaEventHandler(object sender, ManipulationDeltaEventArgs e);
    public delegate void ManipulationInertiaStartingEventHandler(object sender, ManipulationInertiaStartingEventArgs e);
    public delegate void ManipulationCompletedEventHandler(object sender, ManipulationCompletedEventArgs e);
    public delegate void ControlFontZoomingEventHandler(object sender, ControlFontZoomingEventArgs e);

    public class C1TouchEventProvider : Component
    {
        public const int MaximunTouches = 10;
        private readonly HashSet<Control> enabled = new HashSet<Control>();
        private Point downPos; private DateTime downTime; private bool down;

        public C1TouchEventProvider() { }
        public C1TouchEventProvider(IContainer container) { container?.Add(this); }

        public bool EnablePenFlicks { get; set; }
        public bool EnablePressAndHold { get; set; }
        public ManipulationModes ManipulationMode { get; set; } = ManipulationModes.None;

        public event PointerEventHandler PointerPressed, PointerReleased, PointerMoved, PointerEntered, PointerExited, PointerCanceled, PointerCaptureLost;
        public event TappedEventHandler Tapped;
        public event DoubleTappedEventHandler DoubleTapped;
        public event RightTappedEventHandler RightTapped;
        public event HoldingEventHandler Holding;
        public event ManipulationStartingEventHandler ManipulationStarting;
        public event ManipulationStartedEventHandler ManipulationStarted;
        public event ManipulationDeltaEventHandler ManipulationDelta;
        public event ManipulationInertiaStartingEventHandler ManipulationInertiaStarting;
        public event ManipulationCompletedEventHandler ManipulationCompleted;

        public bool GetEnableTouchEvents(Control c) => enabled.Contains(c);

        /// <summary>Starts or stops raising the touch events from the mouse of <paramref name="c"/>.</summary>
        public void SetEnableTouchEvents(Control c, bool value)
        {
            if (c == null || value == enabled.Contains(c)) return;
            if (value)
            {
                enabled.Add(c);
                c.MouseDown += OnDown; c.MouseUp += OnUp; c.MouseMove += OnMove;
                c.MouseEnter += OnEnter; c.MouseLeave += OnLeave; c.MouseCaptureChanged += OnCaptureLost; c.DoubleClick += OnDoubleClick;
            }
            else
            {
                enabled.Remove(c);
                c.MouseDown -= OnDown; c.MouseUp -= OnUp; c.MouseMove -= OnMove;
                c.MouseEnter -= OnEnter; c.MouseLeave -= OnLeave; c.MouseCaptureChanged -= OnCaptureLost; c.DoubleClick -= OnDoubleClick;
            }
        }

        private static T Args<T>(object sender, Point p) where T : TouchEventArgs, new() => new T { TargetControl = sender as Control, OriginalSource = sender, Position = p };

        private void OnDown(object sender, MouseEventArgs e)
        {
            down = true; downPos = e.Location; downTime = DateTime.Now;
            var a = Args<PointerEventArgs>(sender, e.Location); a.Buttons = e.Button;
            PointerPressed?.Invoke(this, a);
            if (ManipulationMode != ManipulationModes.None)
            {
                ManipulationStarting?.Invoke(this, Args<ManipulationStartingEventArgs>(sender, e.Location));
                ManipulationStarted?.Invoke(this, Args<ManipulationStartedEventArgs>(sender, e.Location));
            }
        }

        private void OnMove(object sender, MouseEventArgs e)
        {
            var a = Args<PointerEventArgs>(sender, e.Location); a.Buttons = e.Button;
            PointerMoved?.Invoke(this, a);
            if (down && ManipulationMode != ManipulationModes.None)
            {
                var d = Args<ManipulationDeltaEventArgs>(sender, e.Location);
                d.Cumulative = Cumulative(e.Location);
                ManipulationDelta?.Invoke(this, d);
            }
        }

        private ManipulationDelta Cumulative(Point p) => new ManipulationDelta { Translation = new PointF(p.X - downPos.X, p.Y - downPos.Y), Scale = 1 };

        private void OnUp(object sender, MouseEventArgs e)
        {
            if (!down) return;
            down = false;
            var a = Args<PointerEventArgs>(sender, e.Location); a.Buttons = e.Button;
            PointerReleased?.Invoke(this, a);
            double ms = Math.Max((DateTime.Now - downTime).TotalMilliseconds, 1);
            bool moved = Math.Abs(e.X - downPos.X) > SystemInformation.DragSize.Width || Math.Abs(e.Y - downPos.Y) > SystemInformation.DragSize.Height;
            if (ManipulationMode != ManipulationModes.None && moved)
            {
                var cum = Cumulative(e.Location);
                var vel = new ManipulationVelocities { Linear = new PointF((float)(cum.Translation.X / ms), (float)(cum.Translation.Y / ms)) };
                var i = Args<ManipulationInertiaStartingEventArgs>(sender, e.Location); i.Velocities = vel; i.Cumulative = cum;
                ManipulationInertiaStarting?.Invoke(this, i);
                var c = Args<ManipulationCompletedEventArgs>(sender, e.Location); c.Velocities = vel; c.Cumulative = cum;
                ManipulationCompleted?.Invoke(this, c);
            }
            if (!moved)
            {
                if (e.Button == MouseButtons.Right) RightTapped?.Invoke(this, Args<RightTappedEventArgs>(sender, e.Location));
                else if (EnablePressAndHold && ms > 1000) Holding?.Invoke(this, Args<HoldingEventArgs>(sender, e.Location));
                else Tapped?.Invoke(this, Args<TappedEventArgs>(sender, e.Location));
            }
        }

        private void OnDoubleClick(object sender, EventArgs e) => DoubleTapped?.Invoke(this, Args<DoubleTappedEventArgs>(sender, ((Control)sender).PointToClient(Cursor.Position)));
        private void OnEnter(object sender, EventArgs e) => PointerEntered?.Invoke(this, Args<PointerEventArgs>(sender, ((Control)sender).PointToClient(Cursor.Position)));
        private void OnLeave(object sender, EventArgs e) => PointerExited?.Invoke(this, Args<PointerEventArgs>(sender, ((Control)sender).PointToClient(Cursor.Position)));
        private void OnCaptureLost(object sender, EventArgs e) { if (down && !((Control)sender).Capture && Control.MouseButtons == MouseButtons.None) { down = false; PointerCaptureLost?.Invoke(this, Args<PointerEventArgs>(sender, downPos)); } }

        protected override void Dispose(bool disposing)
        {
            if (disposing) foreach (var c in new List<Control>(enabled)) SetEnableTouchEvents(c, false);
            base.Dispose(disposing);
        }
    }

    /// <summary>Zooms its target form: a factor above 1 scales the target's controls up.</summary>
    public class C1Zoom : Component
    {
        private Control target;
        private float zoom = 1;
        private float applied = 1;

        public C1Zoom() { }
        public C1Zoom(IContainer container) { container?.Add(this); }

        public bool KeepAspectRatio { get; set; } = true;
        public bool AllowMouseWheelZoom { get; set; }
        public bool IsPanWindowShown { get; private set; }
        public event EventHandler ZoomFactorChanged;
        public event ControlFontZoomingEventHandler ControlFontZooming;

        public Control Target
        {
            get { return target; }
            set { target = value; applied = 1; Apply(); }
        }

        public float ZoomFactor
        {
            get { return zoom; }
            set
            {
                if (value <= 0 || value == zoom) return;
                zoom = value;
                Apply();
                ZoomFactorChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        private void Apply()
        {
            if (target == null || applied == zoom) return;
            float f = zoom / applied;
            foreach (Control c in target.Controls)
            {
                c.Scale(new SizeF(f, f));
                var a = new ControlFontZoomingEventArgs(c);
                ControlFontZooming?.Invoke(this, a);
                if (!a.Handled) c.Font = new Font(c.Font.FontFamily, Math.Max(1f, c.Font.Size * f), c.Font.Style);
            }
            applied = zoom;
        }

        public void ShowPanWindow() { IsPanWindowShown = true; }
        public void ClosePanWindow() { IsPanWindowShown = false; }
    }
}
