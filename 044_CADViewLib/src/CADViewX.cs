// Stands in for the CADViewX ActiveX control of the CAD viewer, which there is no COM for here:
// the class that CreateObject("CADViewLib.CADViewX") makes (projNetSlide, ProjNetMain) and that
// the AxCADViewX stand-in shows. It reads the DXF entities LINE, CIRCLE, ARC, LWPOLYLINE and
// POLYLINE/VERTEX of the ENTITIES section in ASCII DXF; other files (DWG ...) are not read.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;

namespace CADViewLib
{
    /// <summary>
    /// ComVisible and the ProgId make the class creatable by that ProgId once registered for COM;
    /// it holds at most one drawing at a time, replaced on each FileName set and dropped by
    /// CloseFile.
    /// </summary>
    [ComVisible(true), ProgId("CADViewLib.CADViewX")]
    public class CADViewX
    {
        private string fileName = "";
        /// <summary>
        /// Null whenever no readable DXF is loaded; Draw and ConvertCADToJPEG check for that before
        /// using it.
        /// </summary>
        private DxfDrawing drawing;

        /// <summary>
        /// Loads the drawing; a file that can't be read (missing, DWG ...) leaves no drawing.
        /// </summary>
        public string FileName
        {
            get { return fileName; }
            set
            {
                // Load runs before the name is stored, so a failed load still records the name
                // while the drawing becomes null; setting null stores an empty name.
                drawing = DxfDrawing.Load(value);
                fileName = value ?? "";
            }
        }

        public DXFImage DXFImage
        {
            // Returns the DxfDrawing itself, so turns made through this property change what Draw
            // and ConvertCADToJPEG render next; it is null when no drawing is loaded.
            get { return drawing; }
        }

        /// <summary>
        /// Loads FileName first, replacing any drawing already open, and returns false without
        /// writing a file when the load fails or Width is not positive.
        /// </summary>
        public bool ConvertCADToJPEG(string FileName, string JPEGFileName, int Width)
        {
            this.FileName = FileName;
            if (drawing == null || Width <= 0)
            {
                return false;
            }
            RectangleF box = drawing.Bounds();
            // Height keeps the drawing's aspect: Width 400 and a 200 by 100 box give round(400 *
            // 100 / 200) = 200; a box of zero width, such as a vertical line, gives a square
            // image.
            int height = box.Width > 0 ? Math.Max(1, (int)Math.Round(Width * box.Height / box.Width)) : Width;
            using (Bitmap bmp = new Bitmap(Width, height))
            {
                using (Graphics g = Graphics.FromImage(bmp))
                {
                    Draw(g, new Rectangle(0, 0, Width, height), Color.White, Color.Black);
                }
                bmp.Save(JPEGFileName, ImageFormat.Jpeg);
            }
            return true;
        }

        public void CloseFile()
        {
            drawing = null;
            fileName = "";
        }

        /// <summary>
        /// Draws the loaded drawing fitted into rect on the given background.
        /// </summary>
        public void Draw(Graphics g, Rectangle rect, Color back, Color fore)
        {
            using (SolidBrush b = new SolidBrush(back))
            {
                g.FillRectangle(b, rect);
            }
            if (drawing != null)
            {
                drawing.Draw(g, rect, back, fore);
            }
        }
    }

    /// <summary>
    /// A DXF drawing as polylines, turned by Rotate about the X, Y or Z axis and seen from +Z.
    /// </summary>
    public class DxfDrawing : DXFImage
    {
        private readonly List<double[][]> paths = new List<double[][]>();
        /// <summary>
        /// The accumulated turn as a 3 by 3 matrix, starting as the identity, so a fresh drawing is
        /// seen flat from +Z.
        /// </summary>
        private double[,] turn = { { 1, 0, 0 }, { 0, 1, 0 }, { 0, 0, 1 } };

        public static DxfDrawing Load(string path)
        {
            // Only the extension decides the format, so DXF content under another extension is
            // refused.
            if (string.IsNullOrEmpty(path) || !File.Exists(path) || !string.Equals(Path.GetExtension(path), ".dxf", StringComparison.OrdinalIgnoreCase))
            {
                return null;
            }
            string[] lines = File.ReadAllLines(path);
            List<KeyValuePair<int, string>> pairs = new List<KeyValuePair<int, string>>();
            // Lines are taken two at a time as group code and value; a trailing odd line is
            // dropped, and a code line that isn't an integer rejects the whole file.
            for (int i = 0; i + 1 < lines.Length; i += 2)
            {
                int code;
                if (!int.TryParse(lines[i].Trim(), out code))
                {
                    return null;
                }
                pairs.Add(new KeyValuePair<int, string>(code, lines[i + 1].Trim()));
            }
            DxfDrawing d = new DxfDrawing();
            bool inEntities = false;
            for (int i = 0; i < pairs.Count; i++)
            {
                // A section starts with a group 2 pair just after a SECTION value; the flag stays
                // as set until the next such pair names another section.
                if (pairs[i].Key == 2 && i > 0 && pairs[i - 1].Value == "SECTION")
                {
                    inEntities = pairs[i].Value == "ENTITIES";
                }
                if (!inEntities || pairs[i].Key != 0)
                {
                    continue;
                }
                int end = i + 1;
                while (end < pairs.Count && pairs[end].Key != 0)
                {
                    end++;
                }
                List<KeyValuePair<int, string>> ent = pairs.GetRange(i + 1, end - i - 1);
                // Entity types other than the five handled, ENDSEC among them, match no case and
                // are skipped.
                switch (pairs[i].Value)
                {
                    case "LINE":
                        d.paths.Add(new[] { new[] { Num(ent, 10), Num(ent, 20) }, new[] { Num(ent, 11), Num(ent, 21) } });
                        break;
                    case "CIRCLE":
                        d.paths.Add(Arc(Num(ent, 10), Num(ent, 20), Num(ent, 40), 0, 360));
                        break;
                    case "ARC":
                        double a0 = Num(ent, 50), a1 = Num(ent, 51);
                        // An ARC runs anticlockwise from angle 50 to angle 51, so an end below the
                        // start is lifted by 360: 350 to 10 becomes 350 to 370, passing through 0.
                        d.paths.Add(Arc(Num(ent, 10), Num(ent, 20), Num(ent, 40), a0, a1 < a0 ? a1 + 360 : a1));
                        break;
                    case "LWPOLYLINE":
                        // Bit 1 of flag 70 marks a closed polyline, which adds a segment from the
                        // last vertex back to the first.
                        d.AddPolyline(ent, ((int)Num(ent, 70) & 1) == 1);
                        break;
                    case "POLYLINE":
                        // The vertices follow as VERTEX entities up to SEQEND.
                        List<KeyValuePair<int, string>> verts = new List<KeyValuePair<int, string>>();
                        // j starts at the first VERTEX, so the POLYLINE's own 10 and 20 are left
                        // out; the walk stops at the first group 0 pair that isn't VERTEX,
                        // normally SEQEND.
                        int j = end;
                        while (j < pairs.Count && !(pairs[j].Key == 0 && pairs[j].Value != "VERTEX"))
                        {
                            if (pairs[j].Key == 10 || pairs[j].Key == 20 || pairs[j].Key == 42)
                            {
                                verts.Add(pairs[j]);
                            }
                            j++;
                        }
                        d.AddPolyline(verts, ((int)Num(ent, 70) & 1) == 1);
                        // Moving i to just before that pair keeps the outer loop from visiting the
                        // VERTEX entities again; the SEQEND pair then matches no case.
                        i = j - 1;
                        break;
                }
            }
            return d;
        }

        /// <summary>
        /// Returns the first value with the given code, or 0 when the code is absent, so a missing
        /// coordinate or radius reads as 0.
        /// </summary>
        private static double Num(List<KeyValuePair<int, string>> ent, int code)
        {
            foreach (KeyValuePair<int, string> p in ent)
            {
                if (p.Key == code)
                {
                    return double.Parse(p.Value, CultureInfo.InvariantCulture);
                }
            }
            return 0;
        }

        private static double[][] Arc(double cx, double cy, double r, double fromDeg, double toDeg)
        {
            // One segment per 5 degrees, at least two: a full circle gives 72 segments and 73
            // points, the last equal to the first, and a 30 to 60 degree arc gives 6.
            int n = Math.Max(2, (int)Math.Ceiling((toDeg - fromDeg) / 5));
            double[][] pts = new double[n + 1][];
            for (int k = 0; k <= n; k++)
            {
                double a = (fromDeg + (toDeg - fromDeg) * k / n) * Math.PI / 180;
                pts[k] = new[] { cx + r * Math.Cos(a), cy + r * Math.Sin(a) };
            }
            return pts;
        }

        /// <summary>
        /// Vertices from 10/20 pairs; a bulge (42) after a vertex bends the segment to the next
        /// vertex into an arc (bulge = tan of a quarter of the included angle).
        /// </summary>
        private void AddPolyline(List<KeyValuePair<int, string>> ent, bool closed)
        {
            List<double[]> v = new List<double[]>();
            List<double> bulge = new List<double>();
            foreach (KeyValuePair<int, string> p in ent)
            {
                double val = double.Parse(p.Value, CultureInfo.InvariantCulture);
                if (p.Key == 10)
                {
                    v.Add(new[] { val, 0 });
                    bulge.Add(0);
                }
                else if (p.Key == 20 && v.Count > 0)
                {
                    v[v.Count - 1][1] = val;
                }
                else if (p.Key == 42 && v.Count > 0)
                {
                    bulge[v.Count - 1] = val;
                }
            }
            if (v.Count == 0)
            {
                return;
            }
            List<double[]> pts = new List<double[]>();
            // An open polyline of n vertices has n - 1 segments and a closed one n, the last
            // wrapping back to vertex 0 through the modulo.
            int segs = closed ? v.Count : v.Count - 1;
            pts.Add(v[0]);
            for (int k = 0; k < segs; k++)
            {
                double[] p0 = v[k], p1 = v[(k + 1) % v.Count];
                if (bulge[k] != 0)
                {
                    // Worked case: from (0,0) to (2,0) with bulge 1, theta is 180 degrees, chord
                    // 2, r = 1 and h = 0, so the centre is the midpoint (1,0); a0 is 180 and the
                    // arc runs to 360, passing (1,-1).
                    double theta = 4 * Math.Atan(bulge[k]);
                    double dx = p1[0] - p0[0], dy = p1[1] - p0[1];
                    double chord = Math.Sqrt(dx * dx + dy * dy);
                    double r = chord / (2 * Math.Sin(theta / 2));
                    double mx = (p0[0] + p1[0]) / 2, my = (p0[1] + p1[1]) / 2;
                    double h = r * Math.Cos(theta / 2);
                    double cx = mx - h * dy / chord, cy = my + h * dx / chord;
                    double a0 = Math.Atan2(p0[1] - cy, p0[0] - cx) * 180 / Math.PI;
                    // The first arc point equals p0, already in pts, so copying starts at index 1.
                    double[][] arc = Arc(cx, cy, Math.Abs(r), a0, a0 + theta * 180 / Math.PI);
                    for (int m = 1; m < arc.Length; m++)
                    {
                        pts.Add(arc[m]);
                    }
                }
                else
                {
                    pts.Add(p1);
                }
            }
            paths.Add(pts.ToArray());
        }

        /// <summary>
        /// Turns the drawing by Angle degrees about Axis (0 = X, 1 = Y, 2 = Z).
        /// </summary>
        public void Rotate(TxAxes Axis, double Angle)
        {
            double a = Angle * Math.PI / 180, c = Math.Cos(a), s = Math.Sin(a);
            double[,] r;
            switch (Axis)
            {
                case TxAxes.axisX:
                    r = new double[,] { { 1, 0, 0 }, { 0, c, -s }, { 0, s, c } };
                    break;
                case TxAxes.axisY:
                    r = new double[,] { { c, 0, s }, { 0, 1, 0 }, { -s, 0, c } };
                    break;
                default:
                    r = new double[,] { { c, -s, 0 }, { s, c, 0 }, { 0, 0, 1 } };
                    break;
            }
            // t = r times turn, so the new turn acts after all earlier ones, about the fixed axes
            // rather than the turned ones; turns only add up, and loading a file starts again from
            // the identity.
            double[,] t = new double[3, 3];
            for (int i = 0; i < 3; i++)
            {
                for (int j = 0; j < 3; j++)
                {
                    for (int k = 0; k < 3; k++)
                    {
                        t[i, j] += r[i, k] * turn[k, j];
                    }
                }
            }
            turn = t;
        }

        private PointF View(double[] p)
        {
            // Only the upper-left 2 by 2 part of turn is used, since points have z = 0 and the
            // turned z is dropped: after Rotate(axisX, 90) the second row is 0, 0, -1, so every Y
            // becomes 0 and the drawing flattens to a line.
            return new PointF((float)(turn[0, 0] * p[0] + turn[0, 1] * p[1]), (float)(turn[1, 0] * p[0] + turn[1, 1] * p[1]));
        }

        /// <summary>
        /// The extents of the turned drawing.
        /// </summary>
        public RectangleF Bounds()
        {
            float x0 = float.MaxValue, y0 = float.MaxValue, x1 = float.MinValue, y1 = float.MinValue;
            foreach (double[][] path in paths)
            {
                foreach (double[] p in path)
                {
                    PointF q = View(p);
                    x0 = Math.Min(x0, q.X);
                    y0 = Math.Min(y0, q.Y);
                    x1 = Math.Max(x1, q.X);
                    y1 = Math.Max(y1, q.Y);
                }
            }
            // Starting from the extreme float values, a drawing with no points leaves x0 above x1
            // and yields RectangleF.Empty.
            return x0 > x1 ? RectangleF.Empty : RectangleF.FromLTRB(x0, y0, x1, y1);
        }

        /// <summary>
        /// Draws the turned drawing centred in rect, scaled to fit with a small margin, Y upwards.
        /// </summary>
        public void Draw(Graphics g, Rectangle rect, Color back, Color fore)
        {
            if (paths.Count == 0)
            {
                return;
            }
            RectangleF box = Bounds();
            // The margin is 5 percent of the shorter side: a 400 by 200 rectangle gets 10, and the
            // drawing is fitted into 380 by 180 using the smaller scale so it keeps its aspect.
            float margin = 0.05f * Math.Min(rect.Width, rect.Height);
            float sx = box.Width > 0 ? (rect.Width - 2 * margin) / box.Width : float.MaxValue;
            float sy = box.Height > 0 ? (rect.Height - 2 * margin) / box.Height : float.MaxValue;
            float scale = Math.Min(sx, sy);
            // A zero extent on one axis leaves the other to set the scale; when both are zero, as
            // for a single point, the scale falls back to 1.
            if (scale == float.MaxValue || scale <= 0)
            {
                scale = 1;
            }
            float ox = rect.Left + rect.Width / 2f - (box.Left + box.Width / 2f) * scale;
            // The plus here pairs with the minus below: Y is flipped so it grows upwards, and the
            // box centre lands on the rectangle's centre.
            float oy = rect.Top + rect.Height / 2f + (box.Top + box.Height / 2f) * scale;
            using (Pen pen = new Pen(fore))
            {
                foreach (double[][] path in paths)
                {
                    PointF[] pts = new PointF[path.Length];
                    for (int k = 0; k < path.Length; k++)
                    {
                        PointF q = View(path[k]);
                        pts[k] = new PointF(ox + q.X * scale, oy - q.Y * scale);
                    }
                    g.DrawLines(pen, pts);
                }
            }
        }
    }
}
