// Stand-in for ComponentOne C1.Win.C1TrueDBGrid: PrintInfo and PreviewInfo, the print settings of a grid.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;

namespace C1.Win.C1TrueDBGrid
{
    public class PreviewInfo
    {
        public Point Location { get; set; }
        public Size Size { get; set; }
        public double ZoomFactor { get; set; } = 100;
        public string Caption { get; set; } = "";
        public bool AllowSizing { get; set; } = true;
    }

    public class PrintInfo
    {
        public enum MeasurementDeviceEnum { Screen, Printer, CurrentPrinter, Display, PrinterDevice, PrinterMeasurement }
        public enum WrapTextEnum { Wrap, NoWrap, LikeCell }
        public enum RowHeightEnum { LikeGrid, StretchToFit, StretchToMax }
        public enum PageBreaksEnum { ClipInArea, FitIntoArea, OnSplit, OnColumn }
        public enum FillEmptyEnum { None, ExtendAll, ExtendLast }
        public enum GridLinesEnum { None, All, Horizontal, Vertical }

        public PageSettings PageSettings { get; set; } = new PageSettings();
        public MeasurementDeviceEnum MeasurementDevice { get; set; }
        public string MeasurementPrinterName { get; set; }
        public WrapTextEnum WrapText { get; set; }
        public RowHeightEnum VarRowHeight { get; set; }
        public PageBreaksEnum PageBreak { get; set; }
        public FillEmptyEnum FillAreaWidth { get; set; }
        public GridLinesEnum PrintGridLines { get; set; }
        public string PageHeader { get; set; } = "";
        public string PageFooter { get; set; } = "";
        public int PageHeaderHeight { get; set; }
        public int PageFooterHeight { get; set; }
        public bool RepeatColumnHeaders { get; set; }
        public bool ShowOptionsDialog { get; set; }
        public bool ShowProgressForm { get; set; }
        public bool ShowSelection { get; set; }
        public bool UseGridColors { get; set; }
        public bool PrintHorizontalSplits { get; set; }
        public double MaxRowHeight { get; set; }
        public bool OwnerDrawPageHeader { get; set; }
        public bool OwnerDrawPageFooter { get; set; }
        public Style PageHeaderStyle { get; } = new Style();
        public Style PageFooterStyle { get; } = new Style();
        public PreviewInfo PreviewInfo { get; } = new PreviewInfo();
        public bool RowCanSplit { get; set; }
        public string ProgressCaption { get; set; } = "";
        public GridLinesEnum GridLines { get; set; } = GridLinesEnum.All;

        internal C1TrueDBGrid Grid;

        /// <summary>Prints the grid on the default printer.</summary>
        public void Print()
        {
            // Prints straight away: ShowOptionsDialog, ShowProgressForm, PageBreak, WrapText and
            // VarRowHeight are never read, while the real grid honours them.
            using (var doc = MakeDocument()) doc.Print();
        }

        /// <summary>Shows the grid's print in a preview dialog.</summary>
        public void PrintPreview()
        {
            // This uses the standard PrintPreviewDialog, and only PreviewInfo.Caption is read; the
            // real grid opens its own preview window at the PreviewInfo location, size and zoom.
            using (var doc = MakeDocument())
            using (var dlg = new PrintPreviewDialog { Document = doc, Text = PreviewInfo.Caption })
                dlg.ShowDialog(Grid);
        }

        /// <summary>A PrintDocument drawing the page header, the visible columns' headings and the rows.</summary>
        public PrintDocument MakeDocument()
        {
            var doc = new PrintDocument();
            if (PageSettings != null) doc.DefaultPageSettings = PageSettings;
            int row = 0, page = 0;
            doc.BeginPrint += (s, e) => { row = 0; page = 0; };
            doc.PrintPage += (s, e) =>
            {
                page++;
                var cols = new List<DataGridViewColumn>();
                foreach (DataGridViewColumn c in Grid.BaseColumns) if (c.Visible) cols.Add(c);
                cols.Sort((a, b) => a.DisplayIndex.CompareTo(b.DisplayIndex));
                var area = e.MarginBounds;
                float y = area.Top;
                var font = Grid.Style.Font ?? Grid.Font;
                var headFont = PageHeaderStyle.Font ?? font;
                if (PageHeader != "") { e.Graphics.DrawString(Expand(PageHeader, page), headFont, Brushes.Black, area.Left, y); y += headFont.GetHeight(e.Graphics) + 4; }
                int total = 0; foreach (var c in cols) total += c.Width;
                float scale = total > area.Width ? (float)area.Width / total : 1f;
                float lineH = font.GetHeight(e.Graphics) + 4;
                if (page == 1 || RepeatColumnHeaders)
                {
                    float x = area.Left;
                    foreach (var c in cols) { e.Graphics.DrawString(c.HeaderText, Grid.HeadingStyle.Font ?? font, Brushes.Black, new RectangleF(x, y, c.Width * scale, lineH)); x += c.Width * scale; }
                    y += lineH;
                    e.Graphics.DrawLine(Pens.Black, area.Left, y, area.Left + total * scale, y);
                }
                float bottom = area.Bottom - (PageFooter != "" ? lineH : 0);
                while (row < Grid.Rows.Count && y + lineH <= bottom)
                {
                    if (!Grid.Rows[row].IsNewRow)
                    {
                        float x = area.Left;
                        foreach (var c in cols)
                        {
                            var rect = new RectangleF(x, y, c.Width * scale, lineH);
                            e.Graphics.DrawString(Grid.DataColumnOf(c).CellText(row), font, Brushes.Black, rect);
                            if (GridLines != GridLinesEnum.None) e.Graphics.DrawRectangle(Pens.LightGray, rect.X, rect.Y, rect.Width, rect.Height);
                            x += c.Width * scale;
                        }
                        y += lineH;
                    }
                    row++;
                }
                if (PageFooter != "") e.Graphics.DrawString(Expand(PageFooter, page), PageFooterStyle.Font ?? font, Brushes.Black, area.Left, area.Bottom - lineH);
                e.HasMorePages = row < Grid.Rows.Count;
            };
            return doc;
        }

        /// <summary>
        /// Only \p and \t are replaced, and \t becomes a plain tab character; the real grid also
        /// fills \P with the page count and uses \t to split the text into left, centre and right
        /// parts.
        /// </summary>
        private static string Expand(string text, int page) => text.Replace("\\p", page.ToString()).Replace("\\t", "\t");
    }
}
