// Stand-in for System.Windows.Forms.DataVisualization.Charting (MS Chart), which Mono ships with its
// members throwing NotImplementedException. Holds the chart model the callers set (areas, series with
// their points, legends, titles, annotations) and draws the series as simple bars or pie slices.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
    /// <summary>
    /// Keeps the chart model that callers build (areas with axes, series with their points,
    /// legends, titles and annotations) in plain properties, with named collections that look items
    /// up by Name. Painting stacks the titles at the top and splits the remaining height evenly
    /// among the chart areas. Each series of an area is drawn either as pie slices from the first Y
    /// value of its points, or as horizontal bars scaled to the Y axis maximum, or to the largest Y
    /// value when no maximum is set. With a single area, every series is drawn in it, whatever area
    /// the series names.
    /// </summary>
    public enum ChartDashStyle { NotSet, Dash, DashDot, DashDotDot, Dot, Solid }
    public enum ChartColorPalette { None, Bright, Grayscale, Excel, Light, Pastel, EarthTones, SemiTransparent, Berry, Chocolate, Fire, SeaGreen, BrightPastel }
    public enum ChartValueType { Auto, Double, Single, Int32, Int64, UInt32, UInt64, String, DateTime, Date, Time, DateTimeOffset }
    public enum SeriesChartType { Point, FastPoint, Bubble, Line, Spline, StepLine, FastLine, Bar, StackedBar, StackedBar100, Column, StackedColumn, StackedColumn100, Area, SplineArea, StackedArea, StackedArea100, Pie, Doughnut }
    public enum LegendStyle { Column, Row, Table }
    public enum LightStyle { None, Simplistic, Realistic }
    public enum LineAnchorCapStyle { None, Arrow, Diamond, Square, Round }
    [Flags] public enum AreaAlignmentOrientations { None = 0, Vertical = 1, Horizontal = 2, All = 3 }

    /// <summary>A list whose items are also found by their Name.</summary>
    public class NamedCollection<T> : Collection<T> where T : class
    {
        private readonly Func<T, string> name;
        internal NamedCollection(Func<T, string> name) { this.name = name; }
        public T this[string key] => this.FirstOrDefault(i => name(i) == key) ?? throw new ArgumentException("No item named " + key);
        public T FindByName(string key) => this.FirstOrDefault(i => name(i) == key);
    }

    public class Grid { public bool Enabled { get; set; } = true; public Color LineColor { get; set; } = Color.Black; public ChartDashStyle LineDashStyle { get; set; } = ChartDashStyle.Solid; }
    public class TickMark : Grid { }
    public class LabelStyle { public Color ForeColor { get; set; } = Color.Black; }

    public class Axis
    {
        public double Maximum { get; set; } = double.NaN;
        public double Minimum { get; set; } = double.NaN;
        public Grid MajorGrid { get; } = new Grid();
        public TickMark MajorTickMark { get; } = new TickMark();
        public LabelStyle LabelStyle { get; } = new LabelStyle();
    }

    public class ChartArea3DStyle { public bool Enable3D { get; set; } public LightStyle LightStyle { get; set; } public int Rotation { get; set; } }

    public class ChartArea
    {
        public string Name { get; set; } = "";
        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
        public ChartArea3DStyle Area3DStyle { get; } = new ChartArea3DStyle();
        public AreaAlignmentOrientations AlignmentOrientation { get; set; }
        public Color BackColor { get; set; } = Color.Empty;
        public Color BorderColor { get; set; } = Color.Empty;
    }

    public class DataPoint
    {
        public DataPoint() { }
        public DataPoint(double xValue, double yValue) { XValue = xValue; YValues = new[] { yValue }; }
        /// <summary>Y values given as text, separated by commas ("0,0" gives two zeros).</summary>
        public DataPoint(double xValue, string yValues)
        {
            XValue = xValue;
            YValues = yValues.Split(',').Select(s => double.Parse(s.Trim(), Globalization.CultureInfo.InvariantCulture)).ToArray();
        }
        public double XValue { get; set; }
        public double[] YValues { get; set; } = { 0 };
        public Color Color { get; set; } = Color.Empty;
        public Color BorderColor { get; set; } = Color.Empty;
        public string Label { get; set; } = "";
        public string LegendText { get; set; } = "";
        public string ToolTip { get; set; } = "";
        public bool IsValueShownAsLabel { get; set; }
        public void SetValueY(params object[] y) { YValues = y.Select(Convert.ToDouble).ToArray(); }
        public void SetValueXY(object x, params object[] y) { XValue = Convert.ToDouble(x); SetValueY(y); }
    }

    public class DataPointCollection : Collection<DataPoint>
    {
        public int AddY(object y) { Add(new DataPoint(Count + 1, Convert.ToDouble(y))); return Count - 1; }
        public int AddXY(object x, params object[] y) { var p = new DataPoint(); p.SetValueXY(x, y); Add(p); return Count - 1; }
    }

    public class Series
    {
        public string Name { get; set; } = "";
        public string ChartArea { get; set; } = "";
        public string Legend { get; set; } = "";
        public string LegendText { get; set; } = "";
        public bool IsVisibleInLegend { get; set; } = true;
        public SeriesChartType ChartType { get; set; } = SeriesChartType.Column;
        public ChartValueType XValueType { get; set; }
        public int YValuesPerPoint { get; set; } = 1;
        public Color Color { get; set; } = Color.Empty;
        public Color BorderColor { get; set; } = Color.Empty;
        public DataPointCollection Points { get; } = new DataPointCollection();
    }

    public class Legend
    {
        public string Name { get; set; } = "";
        public Color BackColor { get; set; } = Color.Empty;
        public string DockedToChartArea { get; set; } = "";
        public bool IsDockedInsideChartArea { get; set; } = true;
        public LegendStyle LegendStyle { get; set; }
    }

    public class Title
    {
        public string Name { get; set; } = "";
        public string Text { get; set; } = "";
        public Font Font { get; set; }
        public ContentAlignment Alignment { get; set; } = ContentAlignment.TopCenter;
        public string DockedToChartArea { get; set; } = "";
        public bool IsDockedInsideChartArea { get; set; } = true;
    }

    public class Annotation
    {
        public bool IsSizeAlwaysRelative { get; set; } = true;
        public Axis AxisX { get; set; }
        public Axis AxisY { get; set; }
        public double AnchorX { get; set; } = double.NaN;
        public double AnchorY { get; set; } = double.NaN;
        public Color LineColor { get; set; } = Color.Black;
        public double Height { get; set; }
        public double Width { get; set; }
        public int LineWidth { get; set; } = 1;
        public ChartDashStyle LineDashStyle { get; set; }
        internal bool OnTop;
        public void BringToFront() { OnTop = true; }
    }

    public class LineAnnotation : Annotation
    {
        public LineAnchorCapStyle StartCap { get; set; }
        public LineAnchorCapStyle EndCap { get; set; }
    }

    public class BorderSkin { public ChartDashStyle BorderDashStyle { get; set; } public Color PageColor { get; set; } = Color.White; }

    public class Chart : Control, ISupportInitialize
    {
        public Chart()
        {
            ChartAreas = new NamedCollection<ChartArea>(a => a.Name);
            Series = new NamedCollection<Series>(s => s.Name);
            Legends = new NamedCollection<Legend>(l => l.Name);
            Titles = new NamedCollection<Title>(t => t.Name);
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint | ControlStyles.SupportsTransparentBackColor, true);
        }
        public NamedCollection<ChartArea> ChartAreas { get; }
        public NamedCollection<Series> Series { get; }
        public NamedCollection<Legend> Legends { get; }
        public NamedCollection<Title> Titles { get; }
        public List<Annotation> Annotations { get; } = new List<Annotation>();
        public ChartColorPalette Palette { get; set; }
        public BorderSkin BorderSkin { get; } = new BorderSkin();
        public void BeginInit() { }
        public void EndInit() { Invalidate(); }

        /// <summary>
        /// Fixed colours used when neither the point nor the series sets one; the chart's Palette
        /// property plays no part in drawing here, unlike MS Chart.
        /// </summary>
        private static readonly Color[] palette = { Color.SteelBlue, Color.Orange, Color.SeaGreen, Color.IndianRed, Color.MediumPurple };

        /// <summary>Titles on top, then each area as a band holding its series: pies as slices, the others as bars up to the axis maximum.</summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var g = e.Graphics;
            int top = 2;
            foreach (var t in Titles)
            {
                var f = t.Font ?? Font;
                g.DrawString(t.Text, f, Brushes.Black, 2, top);
                top += (int)f.GetHeight(g) + 2;
            }
            var areas = ChartAreas.Count > 0 ? ChartAreas.ToList() : new List<ChartArea> { new ChartArea() };
            int h = Math.Max(1, (Height - top) / areas.Count);
            for (int a = 0; a < areas.Count; a++)
            {
                var rect = new Rectangle(4, top + a * h + 2, Math.Max(1, Width - 8), Math.Max(1, h - 4));
                var list = Series.Where(s => s.ChartArea == areas[a].Name || (areas.Count == 1)).ToList();
                int n = 0;
                foreach (var s in list)
                {
                    // Every other chart type, line and column included, is drawn as horizontal
                    // bars here, unlike MS Chart, which draws each type in its own form; legends,
                    // annotations and 3D style are not drawn at all.
                    if (s.ChartType == SeriesChartType.Pie || s.ChartType == SeriesChartType.Doughnut)
                    {
                        double sum = s.Points.Sum(p => Math.Max(0, p.YValues[0]));
                        float start = 0;
                        int i = 0;
                        foreach (var p in s.Points)
                        {
                            float sweep = sum > 0 ? (float)(Math.Max(0, p.YValues[0]) / sum * 360) : 0;
                            using (var b = new SolidBrush(p.Color.IsEmpty ? palette[i % palette.Length] : p.Color)) g.FillPie(b, rect.X, rect.Y, Math.Min(rect.Width, rect.Height), Math.Min(rect.Width, rect.Height), start, sweep);
                            start += sweep; i++;
                        }
                        continue;
                    }
                    double max = double.IsNaN(areas[a].AxisY.Maximum) ? Math.Max(1, s.Points.Select(p => p.YValues[0]).DefaultIfEmpty(1).Max()) : areas[a].AxisY.Maximum;
                    int count = Math.Max(1, s.Points.Count);
                    int barH = Math.Max(1, rect.Height / (count * Math.Max(1, list.Count)));
                    for (int i = 0; i < s.Points.Count; i++)
                    {
                        var p = s.Points[i];
                        int w = (int)(Math.Max(0, Math.Min(p.YValues[0], max)) / max * rect.Width);
                        var c = !p.Color.IsEmpty ? p.Color : !s.Color.IsEmpty ? s.Color : palette[n % palette.Length];
                        using (var b = new SolidBrush(c)) g.FillRectangle(b, rect.X, rect.Y + (i * list.Count + n) * barH, w, Math.Max(1, barH - 1));
                    }
                    n++;
                }
            }
        }
    }
}
