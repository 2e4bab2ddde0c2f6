// Stand-in for ComponentOne C1.Win.C1Chart: a chart control that draws its header, footer, axes,
// grid lines, value labels and data series (lines, or filled areas) plainly with GDI+; prints
// through System.Drawing.Printing and saves its picture as an image file.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.Windows.Forms;

namespace C1.Win.C1Chart
{
    public enum Chart2DTypeEnum { XYPlot, Area, Bar, Pie, Step }
    public enum LinePatternEnum { Solid, Dash, Dot, DashDot, DashDotDot, None }
    public enum FitTypeEnum { Line, Spline, Beziers }
    public enum CoordinateFocusEnum { XCoord, YCoord, XandYCoord }
    public enum AnnotationMethodEnum { Values, ValueLabels, Mixed }
    public enum FormatEnum { NumericGeneral, NumericManual, NumericCurrency, NumericPercentage, NumericScientific, DateGeneral, DateShort, DateManual }
    public enum CompassEnum { North, South, East, West }
    public enum BorderStyleEnum { None, Solid, Dashed, Dotted, Raised, Inset, Groove, Ridge, Double }
    public enum ValueLabelAppearanceEnum { Default, ArrowMarker, TriangleMarker, Marker }

    public class Border
    {
        public BorderStyleEnum BorderStyle { get; set; }
        public Color Color { get; set; } = Color.Black;
        public int Thickness { get; set; } = 1;
    }

    public class Style
    {
        public Color BackColor { get; set; } = Color.Empty;
        public Color ForeColor { get; set; } = Color.Black;
        public Font Font { get; set; }
        public Border Border { get; } = new Border();
    }

    public class Title
    {
        internal Title(bool visible) { Visible = visible; }
        public string Text { get; set; } = "";
        public bool Visible { get; set; }
        public Style Style { get; } = new Style();
    }

    public class ChartLine
    {
        public Color Color { get; set; } = Color.Black;
        public int Thickness { get; set; } = 1;
        public LinePatternEnum Pattern { get; set; }
    }

    public class ChartSymbolStyle
    {
        public int Size { get; set; } = 5;
        public Color Color { get; set; } = Color.Black;
    }

    public class ChartFillStyle
    {
        public Color Color1 { get; set; } = Color.Empty;
        public Color Color2 { get; set; } = Color.Empty;
        public int OutlineThickness { get; set; }
        public Color OutlineColor { get; set; } = Color.Empty;
    }

    public class GridLine : ChartLine
    {
        public bool Visible { get; set; }
        public bool AutoSpace { get; set; } = true;
        public double Spacing { get; set; }
    }

    public class ValueLabel
    {
        public double NumericValue { get; set; }
        public DateTime DateTimeValue { get; set; }
        public string Text { get; set; } = "";
        public bool GridLine { get; set; }
        public ValueLabelAppearanceEnum Appearance { get; set; }
        public bool Moveable { get; set; }
        public Color Color { get; set; } = Color.Black;
    }

    public class ValueLabelsCollection : List<ValueLabel>
    {
        public ValueLabel AddNewLabel() { var v = new ValueLabel(); Add(v); return v; }
    }

    public class ScaleMenuItemsCollection : List<KeyValuePair<double, string>>
    {
        public void Add(double scale, string text) => Add(new KeyValuePair<double, string>(scale, text));
    }

    /// <summary>The axis' scroll bar: Scale is the part of the data range shown (1 = all).</summary>
    public class AxisScrollBar
    {
        private readonly C1Chart chart;
        private double scale = 1;
        internal AxisScrollBar(C1Chart chart) { this.chart = chart; }
        public bool Visible { get; set; }
        public double Scale { get { return scale; } set { scale = Math.Max(0.0001, Math.Min(1, value)); chart.Invalidate(); } }
        public double Value { get; set; }
        public ScaleMenuItemsCollection ScaleMenuItems { get; } = new ScaleMenuItemsCollection();
    }

    public class Axis
    {
        internal Axis(C1Chart chart) { ScrollBar = new AxisScrollBar(chart); }
        public int Thickness { get; set; } = 1;
        public double Min { get; set; }
        public double Max { get; set; }
        public bool AutoMin { get; set; } = true;
        public bool AutoMax { get; set; } = true;
        public bool AutoMajor { get; set; } = true;
        public bool AutoMinor { get; set; } = true;
        public bool AutoOrigin { get; set; } = true;
        public double UnitMajor { get; set; }
        public double UnitMinor { get; set; }
        public Color ForeColor { get; set; } = Color.Black;
        public FormatEnum AnnoFormat { get; set; }
        public string AnnoFormatString { get; set; } = "";
        public AnnotationMethodEnum AnnoMethod { get; set; }
        public bool AnnoVerticalText { get; set; }
        public bool VerticalText { get; set; }
        public string Text { get; set; } = "";
        public bool Visible { get; set; } = true;
        public CompassEnum Compass { get; set; }
        public GridLine GridMajor { get; } = new GridLine();
        public GridLine GridMinor { get; } = new GridLine();
        public ValueLabelsCollection ValueLabels { get; } = new ValueLabelsCollection();
        public AxisScrollBar ScrollBar { get; }

        internal string Format(double v, bool dates)
        {
            if (dates)
            {
                var d = DateTime.FromOADate(v);
                return AnnoFormatString != "" && AnnoFormat == FormatEnum.DateManual || AnnoFormatString != "" && (int)AnnoFormat == 7 ? d.ToString(AnnoFormatString) : d.ToString("g");
            }
            // Only AnnoFormatString shapes numbers here, and NumericCurrency, NumericPercentage or
            // NumericScientific alone leave the plain "G" format, unlike C1Chart, which formats
            // values as currency, percent or scientific by AnnoFormat.
            return AnnoFormatString != "" ? v.ToString(AnnoFormatString) : v.ToString("G");
        }
    }

    public class PlotArea
    {
        public bool Boxed { get; set; }
        public Color BackColor { get; set; } = Color.Empty;
    }

    public class Area
    {
        internal Area(C1Chart chart) { AxisX = new Axis(chart); AxisY = new Axis(chart); AxisY2 = new Axis(chart) { Visible = false }; }
        public Axis AxisX { get; }
        public Axis AxisY { get; }
        public Axis AxisY2 { get; }
        public Style Style { get; } = new Style();
        public PlotArea PlotArea { get; } = new PlotArea();
    }

    /// <summary>A data array of a series (X or Y values).</summary>
    public class ChartDataArray
    {
        private readonly ChartDataSeries series;
        internal double[] Values = new double[0];
        internal ChartDataArray(ChartDataSeries series) { this.series = series; }
        public Type DataType { get; set; } = typeof(double);
        public int Length => Values.Length;
        public object this[int index]
        {
            get { return DataType == typeof(DateTime) ? (object)DateTime.FromOADate(Values[index]) : Values[index]; }
            set { Values[index] = ToDouble(value); }
        }

        internal static double ToDouble(object v) => v is DateTime d ? d.ToOADate() : v == null || v == DBNull.Value ? double.NaN : Convert.ToDouble(v);

        /// <summary>Takes the values of an array (numbers or dates).</summary>
        public void CopyDataIn(object data)
        {
            var list = new List<double>();
            if (data is IEnumerable e) foreach (var v in e) list.Add(ToDouble(v));
            Values = list.ToArray();
            series.Group?.Chart?.Invalidate();
        }

        public object CopyDataOut() => CopyDataOut(DataType);
        public object CopyDataOut(Type type)
        {
            var a = Array.CreateInstance(type, Values.Length);
            for (int i = 0; i < Values.Length; i++) a.SetValue(type == typeof(DateTime) ? (object)DateTime.FromOADate(Values[i]) : Convert.ChangeType(Values[i], type), i);
            return a;
        }
    }

    public class ChartDataSeries
    {
        internal ChartDataSeries(ChartGroup group) { Group = group; X = new ChartDataArray(this); Y = new ChartDataArray(this); }
        public ChartGroup Group { get; }
        public ChartDataArray X { get; }
        public ChartDataArray Y { get; }
        public ChartLine LineStyle { get; } = new ChartLine();
        public ChartSymbolStyle SymbolStyle { get; } = new ChartSymbolStyle();
        public ChartFillStyle FillStyle { get; } = new ChartFillStyle();
        public FitTypeEnum FitType { get; set; }
        public string Label { get; set; } = "";
        public bool Display { get; set; } = true;
        public int Length => Math.Min(X.Length, Y.Length);
    }

    public class ChartDataSeriesCollection : IEnumerable
    {
        private readonly ChartGroup group;
        internal readonly List<ChartDataSeries> list = new List<ChartDataSeries>();
        internal ChartDataSeriesCollection(ChartGroup group) { this.group = group; }
        public int Count => list.Count;
        public ChartDataSeries this[int index] => list[index];
        public ChartDataSeries AddNewSeries() { var s = new ChartDataSeries(group); list.Add(s); group.Chart?.Invalidate(); return s; }
        public void RemoveAll() { list.Clear(); group.Chart?.Invalidate(); }
        public void Remove(ChartDataSeries s) { list.Remove(s); group.Chart?.Invalidate(); }
        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class ChartData
    {
        internal ChartData(ChartGroup group) { SeriesList = new ChartDataSeriesCollection(group); }
        public ChartDataSeriesCollection SeriesList { get; }
    }

    public class ChartGroup
    {
        internal ChartGroup(C1Chart chart) { Chart = chart; ChartData = new ChartData(this); }
        internal C1Chart Chart { get; }
        public Chart2DTypeEnum ChartType { get; set; } = Chart2DTypeEnum.XYPlot;
        public bool Visible { get; set; } = true;
        public ChartData ChartData { get; }

        /// <summary>The series and point nearest to a client point; distance in pixels. Returns False
        /// when there is no point.</summary>
        public bool CoordToDataIndex(int x, int y, CoordinateFocusEnum focus, ref int series, ref int point, ref int distance)
        {
            series = -1; point = -1; distance = int.MaxValue;
            for (int s = 0; s < ChartData.SeriesList.Count; s++)
            {
                var ser = ChartData.SeriesList[s];
                for (int i = 0; i < ser.Length; i++)
                {
                    var p = Chart.DataToClient(ser.X.Values[i], ser.Y.Values[i]);
                    if (p.X == int.MinValue) continue;
                    int d = focus == CoordinateFocusEnum.XCoord ? Math.Abs(p.X - x) : focus == CoordinateFocusEnum.YCoord ? Math.Abs(p.Y - y)
                        : (int)Math.Sqrt((double)(p.X - x) * (p.X - x) + (double)(p.Y - y) * (p.Y - y));
                    if (d < distance) { distance = d; series = s; point = i; }
                }
            }
            return series >= 0;
        }
    }

    public class ChartGroupsCollection : IEnumerable
    {
        private readonly List<ChartGroup> groups = new List<ChartGroup>();
        internal ChartGroupsCollection(C1Chart chart) { groups.Add(new ChartGroup(chart)); groups.Add(new ChartGroup(chart) { Visible = false }); }
        public ChartGroup this[int index] => groups[index];
        public ChartGroup Group0 => groups[0];
        public ChartGroup Group1 => groups[1];
        public int Count => groups.Count;
        public IEnumerator GetEnumerator() => groups.GetEnumerator();
    }

    public class C1Chart : Control, ISupportInitialize
    {
        private Rectangle plot;
        private double xMin, xMax, yMin, yMax;

        public C1Chart()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            BackColor = Color.White;
            InitChart();
        }

        private void InitChart()
        {
            Header = new Title(true);
            Footer = new Title(false);
            ChartArea = new Area(this);
            ChartGroups = new ChartGroupsCollection(this);
            Style = new Style();
        }

        /// <summary>Designer layout; accepted.</summary>
        public string PropBag { get; set; } = "";
        public bool AutoScroll { get; set; }
        public Title Header { get; private set; }
        public Title Footer { get; private set; }
        public Area ChartArea { get; private set; }
        public ChartGroupsCollection ChartGroups { get; private set; }
        public Style Style { get; private set; }

        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>Back to an empty chart.</summary>
        public void Reset() { InitChart(); Invalidate(); }

        internal Point DataToClient(double x, double y)
        {
            if (double.IsNaN(x) || double.IsNaN(y) || plot.Width <= 0 || xMax <= xMin || yMax <= yMin) return new Point(int.MinValue, int.MinValue);
            return new Point(plot.Left + (int)((x - xMin) / (xMax - xMin) * plot.Width), plot.Bottom - (int)((y - yMin) / (yMax - yMin) * plot.Height));
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Draw(e.Graphics, ClientRectangle);
        }

        private static bool IsDate(Type t) => t == typeof(DateTime);

        /// <summary>Draws the whole chart into a rectangle.</summary>
        public void Draw(Graphics g, Rectangle bounds)
        {
            var back = Style.BackColor != Color.Empty ? Style.BackColor : BackColor;
            using (var b = new SolidBrush(back)) g.FillRectangle(b, bounds);
            int top = bounds.Top + 4, bottom = bounds.Bottom - 4;
            top = DrawTitle(g, Header, bounds, top, true);
            bottom = DrawTitle(g, Footer, bounds, bottom, false);

            var series = new List<ChartDataSeries>();
            foreach (ChartGroup grp in ChartGroups) if (grp.Visible) foreach (ChartDataSeries s in grp.ChartData.SeriesList) if (s.Display) series.Add(s);
            bool dates = series.Count > 0 && IsDate(series[0].X.DataType);
            xMin = double.MaxValue; xMax = double.MinValue; yMin = double.MaxValue; yMax = double.MinValue;
            foreach (var s in series)
                for (int i = 0; i < s.Length; i++)
                {
                    double x = s.X.Values[i], y = s.Y.Values[i];
                    if (double.IsNaN(x) || double.IsNaN(y)) continue;
                    xMin = Math.Min(xMin, x); xMax = Math.Max(xMax, x); yMin = Math.Min(yMin, y); yMax = Math.Max(yMax, y);
                }
            if (xMin > xMax) { xMin = 0; xMax = 1; yMin = 0; yMax = 1; }
            var ax = ChartArea.AxisX; var ay = ChartArea.AxisY;
            if (!ax.AutoMin) xMin = ax.Min; if (!ax.AutoMax) xMax = ax.Max;
            if (!ay.AutoMin) yMin = ay.Min; if (!ay.AutoMax) yMax = ay.Max;
            if (ay.AutoMin && yMin > 0) yMin = 0;
            if (xMax <= xMin) xMax = xMin + 1;
            if (yMax <= yMin) yMax = yMin + 1;
            double span = (xMax - xMin) * ax.ScrollBar.Scale;
            xMin = xMin + (xMax - xMin - span) * Math.Max(0, Math.Min(1, ax.ScrollBar.Value));
            xMax = xMin + span;

            var font = Font;
            var left = bounds.Left + 60; var right = bounds.Right - 12;
            plot = Rectangle.FromLTRB(left, top + 6, Math.Max(left + 1, right), Math.Max(top + 7, bottom - 40));
            var areaBack = ChartArea.Style.BackColor;
            if (areaBack != Color.Empty) using (var b = new SolidBrush(areaBack)) g.FillRectangle(b, plot);

            // grid lines and annotations
            for (int k = 0; k <= 5; k++)
            {
                // The axes are always split into five equal steps here, and UnitMajor, UnitMinor,
                // the Auto flags and GridMinor are ignored, unlike C1Chart, which places major and
                // minor ticks and grid lines by those settings.
                double yv = yMin + (yMax - yMin) * k / 5, xv = xMin + (xMax - xMin) * k / 5;
                int py = plot.Bottom - plot.Height * k / 5, px = plot.Left + plot.Width * k / 5;
                if (ay.GridMajor.Visible) using (var p = Pen(ay.GridMajor)) g.DrawLine(p, plot.Left, py, plot.Right, py);
                if (ax.GridMajor.Visible) using (var p = Pen(ax.GridMajor)) g.DrawLine(p, px, plot.Top, px, plot.Bottom);
                // Annotations are always numbers or dates from Format, and AnnoMethod, axis titles
                // in Text and AxisY2 are never drawn here, unlike C1Chart, which shows value label
                // text under the ValueLabels method, draws axis titles and draws a visible Y2
                // axis.
                using (var br = new SolidBrush(ay.ForeColor)) g.DrawString(ay.Format(yv, false), font, br, bounds.Left + 2, py - font.Height / 2);
                using (var br = new SolidBrush(ax.ForeColor)) g.DrawString(ax.Format(xv, dates), font, br, px - 20, plot.Bottom + 4);
            }
            // Only Y-axis value labels are drawn, and only as grid lines without their text or
            // Appearance marker, unlike C1Chart, which shows the label text and markers on either
            // axis.
            foreach (var vl in ay.ValueLabels)
            {
                int py = DataToClient(xMin, vl.NumericValue).Y;
                if (py < plot.Top || py > plot.Bottom) continue;
                using (var p = new Pen(vl.Color, 2)) if (vl.GridLine) g.DrawLine(p, plot.Left, py, plot.Right, py);
            }

            var clip = g.Clip; g.SetClip(plot);
            foreach (var s in series)
            {
                var pts = new List<Point>();
                for (int i = 0; i < s.Length; i++) { var p = DataToClient(s.X.Values[i], s.Y.Values[i]); if (p.X != int.MinValue) pts.Add(p); }
                if (pts.Count == 0) continue;
                if (s.Group.ChartType == Chart2DTypeEnum.Area && pts.Count > 1)
                {
                    var poly = new List<Point>(pts) { new Point(pts[pts.Count - 1].X, plot.Bottom), new Point(pts[0].X, plot.Bottom) };
                    var fill = s.FillStyle.Color1 != Color.Empty ? s.FillStyle.Color1 : s.LineStyle.Color;
                    using (var b = new SolidBrush(fill)) g.FillPolygon(b, poly.ToArray());
                    if (s.FillStyle.OutlineThickness > 0 && s.FillStyle.OutlineColor != Color.Empty)
                        using (var p = new Pen(s.FillStyle.OutlineColor, s.FillStyle.OutlineThickness)) g.DrawLines(p, pts.ToArray());
                }
                else if (s.Group.ChartType == Chart2DTypeEnum.Bar)
                {
                    int w = Math.Max(2, plot.Width / Math.Max(1, pts.Count) - 2);
                    using (var b = new SolidBrush(s.LineStyle.Color)) foreach (var p in pts) g.FillRectangle(b, p.X - w / 2, p.Y, w, plot.Bottom - p.Y);
                }
                else
                {
                    // Every type other than Area and Bar reaches this branch, Pie and Step
                    // included, and FitType is ignored, so points are always joined by straight
                    // segments with round symbols, unlike C1Chart, which draws pies, steps and
                    // spline or Bezier fits.
                    if (pts.Count > 1 && s.LineStyle.Thickness > 0) using (var p = Pen(s.LineStyle)) g.DrawLines(p, pts.ToArray());
                    if (s.SymbolStyle.Size > 0) using (var b = new SolidBrush(s.SymbolStyle.Color)) foreach (var p in pts) g.FillEllipse(b, p.X - s.SymbolStyle.Size / 2, p.Y - s.SymbolStyle.Size / 2, s.SymbolStyle.Size, s.SymbolStyle.Size);
                }
            }
            g.Clip = clip;
            if (ChartArea.PlotArea.Boxed) g.DrawRectangle(Pens.Black, plot);
            else
            {
                g.DrawLine(Pens.Black, plot.Left, plot.Bottom, plot.Right, plot.Bottom);
                g.DrawLine(Pens.Black, plot.Left, plot.Top, plot.Left, plot.Bottom);
            }
        }

        private static Pen Pen(ChartLine l)
        {
            // DashDotDot and None both give a solid line here, unlike C1Chart, which draws
            // dash-dot-dot and draws no line for None.
            var p = new Pen(l.Color, Math.Max(1, l.Thickness));
            if (l.Pattern == LinePatternEnum.Dash) p.DashStyle = DashStyle.Dash;
            else if (l.Pattern == LinePatternEnum.Dot) p.DashStyle = DashStyle.Dot;
            else if (l.Pattern == LinePatternEnum.DashDot) p.DashStyle = DashStyle.DashDot;
            return p;
        }

        private int DrawTitle(Graphics g, Title t, Rectangle bounds, int y, bool atTop)
        {
            if (!t.Visible || string.IsNullOrEmpty(t.Text)) return y;
            var font = t.Style.Font ?? Font;
            var size = g.MeasureString(t.Text, font, bounds.Width);
            var r = new RectangleF(bounds.Left + (bounds.Width - size.Width) / 2, atTop ? y : y - size.Height, size.Width, size.Height);
            if (t.Style.BackColor != Color.Empty) using (var b = new SolidBrush(t.Style.BackColor)) g.FillRectangle(b, r);
            if (t.Style.Border.BorderStyle != BorderStyleEnum.None) using (var p = new Pen(t.Style.Border.Color, t.Style.Border.Thickness)) g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height);
            using (var b = new SolidBrush(t.Style.ForeColor)) g.DrawString(t.Text, font, b, r);
            return atTop ? (int)(y + size.Height + 4) : (int)(y - size.Height - 4);
        }

        /// <summary>The chart as a picture of its current size.</summary>
        public Image GetImage()
        {
            var bmp = new Bitmap(Math.Max(1, Width), Math.Max(1, Height));
            using (var g = Graphics.FromImage(bmp)) Draw(g, new Rectangle(0, 0, bmp.Width, bmp.Height));
            return bmp;
        }

        /// <summary>Saves the chart's picture; where the format has no encoder here (EMF), as PNG.</summary>
        public void SaveImage(string fileName, ImageFormat format)
        {
            using (var img = GetImage())
            {
                try { img.Save(fileName, format); }
                catch (Exception) { img.Save(fileName, ImageFormat.Png); }
            }
        }

        /// <summary>Prints the chart on one page of the default printer.</summary>
        public void PrintChart()
        {
            using (var doc = new PrintDocument())
            {
                doc.PrintPage += (s, e) => { Draw(e.Graphics, e.MarginBounds); e.HasMorePages = false; };
                doc.Print();
            }
        }

        protected override void OnMouseWheel(MouseEventArgs e) { base.OnMouseWheel(e); Invalidate(); }
    }
}
