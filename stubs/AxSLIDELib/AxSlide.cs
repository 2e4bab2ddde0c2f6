// Stands in for AxSLIDELib.AxSlide, the Windows Forms host of the slide viewer ActiveX control
// (slide.ocx), which Mono can't show as an AxHost: a plain Control that reads an AutoCAD slide
// file (.sld, version 2: vectors, offset and common-endpoint vectors, solid fills, colours) and
// draws it scaled into the control. Members are those projNetSlide's ctrlNetSlide and the event
// multicaster of 004_AxSLIDELib call.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace AxSLIDELib
{
    public class AxSlide : Control, ISupportInitialize
    {
        private static readonly Color[] AciColors = { Color.Empty, Color.Red, Color.Yellow, Color.Lime, Color.Cyan, Color.Blue, Color.Magenta };

        private string fileName = "";
        private bool drawBorder = true;
        private Slide slide;

        public AxSlide()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
        }

        public event EventHandler LButtonDown;
        public event EventHandler LButtonDblClk;
        public event EventHandler LButtonUp;
        public event EventHandler RButtonDown;
        public event EventHandler RButtonDblClk;
        public event EventHandler RButtonUp;
        public event EventHandler MButtonDown;
        public event EventHandler MButtonDblClk;
        public event EventHandler MButtonUp;

        /// <summary>
        /// The designer's saved control state; the stand-in keeps it and reads nothing from it.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public AxHost.State OcxState { get; set; }

        /// <summary>
        /// Reads the slide; a file that is missing or not a slide shows nothing.
        /// </summary>
        [DefaultValue("")]
        public string FileName
        {
            get { return fileName; }
            set
            {
                fileName = value ?? "";
                slide = Slide.Load(fileName);
                Invalidate();
            }
        }

        [DefaultValue(true)]
        public bool DrawBorder
        {
            get { return drawBorder; }
            set
            {
                drawBorder = value;
                Invalidate();
            }
        }

        public bool AboutDisplay { get; set; }

        public Color BkColor
        {
            get { return BackColor; }
            set { BackColor = value; }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            g.Clear(BackColor);
            if (slide != null && slide.HighX > 0 && slide.HighY > 0)
            {
                // The slide's aspect ratio is that of the screen it was made on: scale x and y so
                // that the drawing keeps it, centred in the control.
                double w = slide.Aspect > 0 ? slide.Aspect : (double)slide.HighX / slide.HighY;
                double scale = Math.Min(ClientSize.Width / w, ClientSize.Height / 1.0);
                double sx = scale * w / slide.HighX, sy = scale / slide.HighY;
                double ox = (ClientSize.Width - scale * w) / 2, oy = (ClientSize.Height + scale) / 2;
                foreach (Slide.Item item in slide.Items)
                {
                    Color c = item.Color > 0 && item.Color < AciColors.Length ? AciColors[item.Color] : ForeColor;
                    PointF[] pts = new PointF[item.Points.Length];
                    for (int k = 0; k < pts.Length; k++)
                    {
                        pts[k] = new PointF((float)(ox + item.Points[k].X * sx), (float)(oy - item.Points[k].Y * sy));
                    }
                    if (item.Fill)
                    {
                        using (SolidBrush b = new SolidBrush(c))
                        {
                            g.FillPolygon(b, pts);
                        }
                    }
                    else
                    {
                        using (Pen p = new Pen(c))
                        {
                            g.DrawLine(p, pts[0], pts[1]);
                        }
                    }
                }
            }
            if (drawBorder)
            {
                ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.Sunken);
            }
            base.OnPaint(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Raise(e.Button, RaiseOnLButtonDown, RaiseOnRButtonDown, RaiseOnMButtonDown);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            Raise(e.Button, RaiseOnLButtonUp, RaiseOnRButtonUp, RaiseOnMButtonUp);
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            Raise(e.Button, RaiseOnLButtonDblClk, RaiseOnRButtonDblClk, RaiseOnMButtonDblClk);
        }

        private void Raise(MouseButtons button, Action<object, EventArgs> left, Action<object, EventArgs> right, Action<object, EventArgs> middle)
        {
            if (button == MouseButtons.Left)
            {
                left(this, EventArgs.Empty);
            }
            else if (button == MouseButtons.Right)
            {
                right(this, EventArgs.Empty);
            }
            else if (button == MouseButtons.Middle)
            {
                middle(this, EventArgs.Empty);
            }
        }

        public void RaiseOnLButtonDown(object sender, EventArgs e) { LButtonDown?.Invoke(sender, e); }
        public void RaiseOnLButtonDblClk(object sender, EventArgs e) { LButtonDblClk?.Invoke(sender, e); }
        public void RaiseOnLButtonUp(object sender, EventArgs e) { LButtonUp?.Invoke(sender, e); }
        public void RaiseOnRButtonDown(object sender, EventArgs e) { RButtonDown?.Invoke(sender, e); }
        public void RaiseOnRButtonDblClk(object sender, EventArgs e) { RButtonDblClk?.Invoke(sender, e); }
        public void RaiseOnRButtonUp(object sender, EventArgs e) { RButtonUp?.Invoke(sender, e); }
        public void RaiseOnMButtonDown(object sender, EventArgs e) { MButtonDown?.Invoke(sender, e); }
        public void RaiseOnMButtonDblClk(object sender, EventArgs e) { MButtonDblClk?.Invoke(sender, e); }
        public void RaiseOnMButtonUp(object sender, EventArgs e) { MButtonUp?.Invoke(sender, e); }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }

        /// <summary>
        /// The content of a slide file: vectors and filled polygons in slide coordinates (y up).
        /// </summary>
        private class Slide
        {
            public class Item
            {
                public PointF[] Points;
                public bool Fill;
                public int Color;
            }

            public int HighX, HighY;
            public double Aspect;
            public readonly List<Item> Items = new List<Item>();

            public static Slide Load(string path)
            {
                if (path == "" || !File.Exists(path))
                {
                    return null;
                }
                byte[] b = File.ReadAllBytes(path);
                if (b.Length < 31 || System.Text.Encoding.ASCII.GetString(b, 0, 13) != "AutoCAD Slide" || b[18] != 2)
                {
                    return null;
                }
                // The test number 0x1234 tells the byte order of the records.
                bool lsb = b[29] == 0x34;
                Func<int, int> word = i => lsb ? b[i] | (b[i + 1] << 8) : (b[i] << 8) | b[i + 1];
                Func<int, int> sword = i => (short)word(i);
                Slide s = new Slide();
                s.HighX = word(19);
                s.HighY = word(21);
                s.Aspect = BitConverter.ToUInt32(b, 23) / 10000000.0;
                int color = 7, pos = 31;
                PointF last = PointF.Empty;
                List<PointF> fill = null;
                while (pos + 1 < b.Length)
                {
                    int head = word(pos);
                    int hi = head >> 8;
                    sbyte lo = (sbyte)(head & 0xFF);
                    if (hi < 0x80)
                    {
                        // Vector: from x, from y, to x, to y.
                        if (pos + 8 > b.Length) break;
                        PointF from = new PointF(head, word(pos + 2));
                        s.Add(from, new PointF(word(pos + 4), word(pos + 6)), color);
                        last = from;
                        pos += 8;
                    }
                    else if (hi == 0xFB)
                    {
                        // Offset vector: both ends as signed byte offsets from the last point.
                        if (pos + 5 > b.Length) break;
                        PointF from = new PointF(last.X + lo, last.Y + (sbyte)b[pos + 2]);
                        s.Add(from, new PointF(last.X + (sbyte)b[pos + 3], last.Y + (sbyte)b[pos + 4]), color);
                        last = from;
                        pos += 5;
                    }
                    else if (hi == 0xFC)
                    {
                        break;
                    }
                    else if (hi == 0xFD)
                    {
                        // Solid fill: a record with negative y opens and closes a polygon.
                        if (pos + 6 > b.Length) break;
                        int x = word(pos + 2), y = sword(pos + 4);
                        if (y < 0)
                        {
                            if (fill != null && fill.Count > 2)
                            {
                                s.Items.Add(new Item { Points = fill.ToArray(), Fill = true, Color = color });
                                fill = null;
                            }
                            else
                            {
                                fill = new List<PointF>();
                            }
                        }
                        else if (fill != null)
                        {
                            fill.Add(new PointF(x, y));
                        }
                        pos += 6;
                    }
                    else if (hi == 0xFE)
                    {
                        // Common endpoint: from the last point to a byte offset from it.
                        if (pos + 3 > b.Length) break;
                        PointF to = new PointF(last.X + lo, last.Y + (sbyte)b[pos + 2]);
                        s.Add(last, to, color);
                        last = to;
                        pos += 3;
                    }
                    else if (hi == 0xFF)
                    {
                        color = head & 0xFF;
                        pos += 2;
                    }
                    else
                    {
                        break;
                    }
                }
                return s;
            }

            private void Add(PointF from, PointF to, int color)
            {
                Items.Add(new Item { Points = new[] { from, to }, Color = color });
            }
        }
    }
}
