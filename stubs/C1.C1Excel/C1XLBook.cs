// Stand-in for ComponentOne C1.C1Excel: a workbook of sheets of cells held in memory, loaded from and
// saved to a real Excel workbook through EPPlus (Office Open XML, whatever the file's extension).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using OfficeOpenXml;

namespace C1.C1Excel
{
    public class XLCell
    {
        public object Value { get; set; }
    }

    public class XLSheet
    {
        internal readonly SortedDictionary<long, XLCell> cells = new SortedDictionary<long, XLCell>();
        public XLSheet(string name) { Name = name; }
        public string Name { get; set; }

        private static long Key(int row, int col) => ((long)row << 20) | (uint)col;

        /// <summary>The cell at a zero-based row and column (made when first asked for).</summary>
        public XLCell this[int row, int col]
        {
            get
            {
                if (row < 0 || col < 0) throw new ArgumentOutOfRangeException();
                var k = Key(row, col);
                if (!cells.TryGetValue(k, out var c)) cells[k] = c = new XLCell();
                return c;
            }
        }

        public XLCell GetCell(int row, int col) => cells.TryGetValue(Key(row, col), out var c) ? c : null;

        public int RowCount { get { int n = 0; foreach (var k in cells.Keys) n = Math.Max(n, (int)(k >> 20) + 1); return n; } }
        public int ColumnCount { get { int n = 0; foreach (var k in cells.Keys) n = Math.Max(n, (int)(k & 0xFFFFF) + 1); return n; } }

        /// <summary>A copy of the sheet with copies of its cells.</summary>
        public XLSheet Clone()
        {
            var s = new XLSheet(Name);
            foreach (var kv in cells) s.cells[kv.Key] = new XLCell { Value = kv.Value.Value };
            return s;
        }

        internal IEnumerable<KeyValuePair<(int row, int col), XLCell>> Cells()
        {
            foreach (var kv in cells) yield return new KeyValuePair<(int, int), XLCell>(((int)(kv.Key >> 20), (int)(kv.Key & 0xFFFFF)), kv.Value);
        }
    }

    public class XLSheetCollection : IEnumerable
    {
        private readonly List<XLSheet> sheets = new List<XLSheet>();
        public int Count => sheets.Count;
        public XLSheet this[int index] => sheets[index];
        public XLSheet this[string name] => sheets.Find(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
        public XLSheet Add(XLSheet sheet) { sheets.Add(sheet); return sheet; }
        public XLSheet Add(string name) => Add(new XLSheet(name));
        public XLSheet Add() => Add("Sheet" + (sheets.Count + 1));
        public void Insert(int index, XLSheet sheet) => sheets.Insert(index, sheet);
        public void Remove(XLSheet sheet) => sheets.Remove(sheet);
        public void RemoveAt(int index) => sheets.RemoveAt(index);
        public void Clear() => sheets.Clear();
        public IEnumerator GetEnumerator() => sheets.GetEnumerator();
    }

    public class C1XLBook : Component
    {
        public C1XLBook() { Sheets.Add("Sheet1"); }
        public C1XLBook(IContainer container) : this() { container?.Add(this); }

        public XLSheetCollection Sheets { get; } = new XLSheetCollection();

        /// <summary>Back to a book with one empty sheet.</summary>
        public void Clear() { Sheets.Clear(); Sheets.Add("Sheet1"); }

        /// <summary>Reads every sheet of the workbook file.</summary>
        public void Load(string fileName)
        {
            Sheets.Clear();
            // EPPlus reads only Office Open XML, so a binary .xls workbook can't be loaded by this
            // stub, while C1XLBook reads that format as well.
            using (var package = new ExcelPackage(new FileInfo(fileName)))
            {
                foreach (var ws in package.Workbook.Worksheets)
                {
                    var sheet = Sheets.Add(ws.Name);
                    if (ws.Dimension == null) continue;
                    for (int r = ws.Dimension.Start.Row; r <= ws.Dimension.End.Row; r++)
                        for (int c = ws.Dimension.Start.Column; c <= ws.Dimension.End.Column; c++)
                        {
                            var v = ws.Cells[r, c].Value;
                            if (v != null) sheet[r - 1, c - 1].Value = v;
                        }
                }
            }
            if (Sheets.Count == 0) Sheets.Add("Sheet1");
        }

        /// <summary>Writes the book as a workbook; images in cells become pictures at their cell.</summary>
        public void Save(string fileName)
        {
            // The stub always writes an Office Open XML workbook, even to a name ending in .xls,
            // whereas C1XLBook chooses the file format from the extension and writes the older
            // binary format for .xls.
            using (var package = new ExcelPackage())
            {
                var names = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
                int pictures = 0;
                foreach (XLSheet sheet in Sheets)
                {
                    string name = string.IsNullOrEmpty(sheet.Name) ? "Sheet" : sheet.Name;
                    if (name.Length > 31) name = name.Substring(0, 31);
                    string unique = name; int n = 1;
                    while (!names.Add(unique)) unique = name.Substring(0, Math.Min(name.Length, 28)) + "_" + (++n);
                    var ws = package.Workbook.Worksheets.Add(unique);
                    foreach (var kv in sheet.Cells())
                    {
                        var v = kv.Value.Value;
                        if (v is Image img)
                        {
                            using (var bmp = new Bitmap(img))
                            {
                                // a picture without a resolution (0 dpi on Mono) would size to no end
                                if (bmp.HorizontalResolution <= 0 || bmp.VerticalResolution <= 0) bmp.SetResolution(96, 96);
                                var pic = ws.Drawings.AddPicture("Picture" + (++pictures), bmp);
                                pic.SetPosition(kv.Key.row, 0, kv.Key.col, 0);
                            }
                        }
                        else if (v != null && v != DBNull.Value) ws.Cells[kv.Key.row + 1, kv.Key.col + 1].Value = v;
                    }
                }
                if (File.Exists(fileName)) File.Delete(fileName);
                package.SaveAs(new FileInfo(fileName));
            }
        }
    }
}
