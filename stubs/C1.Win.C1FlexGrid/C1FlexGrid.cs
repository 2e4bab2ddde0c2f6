// Stand-in for ComponentOne C1.Win.C1FlexGrid.C1FlexGrid: a DataGridView holding the flex grid's rows
// and columns. Row 0 is the fixed heading row (the DataGridView's column headers) when Rows.Fixed > 0,
// fixed columns are frozen read-only columns; node rows form an outline tree that collapses and expands.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
    public class CellBorder
    {
        public BorderStyleEnum Style { get; set; }
        public BorderDirEnum Direction { get; set; }
        public Color Color { get; set; } = Color.Gray;
        public int Width { get; set; } = 1;
    }

    public class CellStyle
    {
        internal CellStyle(string name) { Name = name; }
        public string Name { get; }
        public Color BackColor { get; set; } = Color.Empty;
        public Color ForeColor { get; set; } = Color.Empty;
        public Font Font { get; set; }
        public TextAlignEnum TextAlign { get; set; } = TextAlignEnum.GeneralCenter;
        public ImageAlignEnum ImageAlign { get; set; }
        public bool WordWrap { get; set; }
        public TextEffectEnum TextEffect { get; set; }
        public TextDirectionEnum TextDirection { get; set; }
        public CellBorder Border { get; } = new CellBorder();
        public Type DataType { get; set; }
        public string Format { get; set; } = "";
        public Padding Margins { get; set; }
        public string EditMask { get; set; } = "";
        public IDictionary DataMap { get; set; }
        public object UserData { get; set; }
        public StringTrimming Trimming { get; set; } = StringTrimming.None;

        /// <summary>
        /// Only BackColor, ForeColor, Font, TextAlign and WordWrap are copied here, unlike
        /// C1FlexGrid, which merges every element the other style defines.
        /// </summary>
        public void MergeWith(CellStyle s)
        {
            if (s.BackColor != Color.Empty) BackColor = s.BackColor;
            if (s.ForeColor != Color.Empty) ForeColor = s.ForeColor;
            if (s.Font != null) Font = s.Font;
            TextAlign = s.TextAlign; WordWrap = s.WordWrap;
        }

        internal void ApplyTo(DataGridViewCellStyle cs)
        {
            if (BackColor != Color.Empty) cs.BackColor = BackColor;
            if (ForeColor != Color.Empty) cs.ForeColor = ForeColor;
            if (Font != null) cs.Font = Font;
            if (!string.IsNullOrEmpty(Format)) cs.Format = Format;
            if (WordWrap) cs.WrapMode = DataGridViewTriState.True;
            // The General alignments, the default GeneralCenter included, map to NotSet and leave
            // the DataGridView's alignment, unlike C1FlexGrid, which right-aligns numbers and
            // left-aligns text for General.
            var a = ToAlignment(TextAlign);
            if (a != DataGridViewContentAlignment.NotSet) cs.Alignment = a;
        }

        internal static DataGridViewContentAlignment ToAlignment(TextAlignEnum t)
        {
            switch (t)
            {
                case TextAlignEnum.LeftTop: return DataGridViewContentAlignment.TopLeft;
                case TextAlignEnum.LeftCenter: return DataGridViewContentAlignment.MiddleLeft;
                case TextAlignEnum.LeftBottom: return DataGridViewContentAlignment.BottomLeft;
                case TextAlignEnum.CenterTop: return DataGridViewContentAlignment.TopCenter;
                case TextAlignEnum.CenterCenter: return DataGridViewContentAlignment.MiddleCenter;
                case TextAlignEnum.CenterBottom: return DataGridViewContentAlignment.BottomCenter;
                case TextAlignEnum.RightTop: return DataGridViewContentAlignment.TopRight;
                case TextAlignEnum.RightCenter: return DataGridViewContentAlignment.MiddleRight;
                case TextAlignEnum.RightBottom: return DataGridViewContentAlignment.BottomRight;
                default: return DataGridViewContentAlignment.NotSet;
            }
        }
    }

    public class CellStyleCollection : IEnumerable
    {
        private readonly Dictionary<string, CellStyle> styles = new Dictionary<string, CellStyle>(StringComparer.OrdinalIgnoreCase);
        internal CellStyleCollection()
        {
            foreach (var n in new[] { "Normal", "Fixed", "Highlight", "Focus", "Editor", "Search", "Frozen", "NewRow", "EmptyArea", "Alternate", "SelectedColumnHeader", "SelectedRowHeader" }) Add(n);
            for (int i = 0; i <= 5; i++) Add("Subtotal" + i);
            Add("GrandTotal");
        }
        public CellStyle this[string name] => styles.TryGetValue(name, out var s) ? s : null;
        public CellStyle Add(string name) { if (!styles.TryGetValue(name, out var s)) styles[name] = s = new CellStyle(name); return s; }
        public CellStyle Add(string name, CellStyle basedOn) { var s = Add(name); s.MergeWith(basedOn); return s; }
        public bool Contains(string name) => styles.ContainsKey(name);
        public void Remove(string name) => styles.Remove(name);
        public int Count => styles.Count;
        public CellStyle Normal => this["Normal"];
        public CellStyle Fixed => this["Fixed"];
        public CellStyle Highlight => this["Highlight"];
        public CellStyle Focus => this["Focus"];
        public CellStyle Alternate => this["Alternate"];
        public CellStyle EmptyArea => this["EmptyArea"];
        public CellStyle Frozen => this["Frozen"];
        public IEnumerator GetEnumerator() => styles.Values.GetEnumerator();
    }

    public struct CellRange
    {
        internal C1FlexGrid Grid;
        public int r1, c1, r2, c2;
        public int TopRow => Math.Min(r1, r2);
        public int BottomRow => Math.Max(r1, r2);
        public int LeftCol => Math.Min(c1, c2);
        public int RightCol => Math.Max(c1, c2);
        public object Data { get { return Grid[r1, c1]; } set { for (int r = TopRow; r <= BottomRow; r++) for (int c = LeftCol; c <= RightCol; c++) Grid[r, c] = value; } }
        /// <summary>
        /// Gives only the text of the first cell (r1, c1), unlike C1FlexGrid, whose Clip holds the
        /// whole range with tabs between cells and line breaks between rows.
        /// </summary>
        public string Clip => Convert.ToString(Data);
        public CellStyle Style { get { return Grid.GetCellStyle(r1, c1); } set { for (int r = TopRow; r <= BottomRow; r++) for (int c = LeftCol; c <= RightCol; c++) Grid.SetCellStyle(r, c, value); } }
        public Image Image { get { return Grid.GetCellImage(r1, c1); } set { for (int r = TopRow; r <= BottomRow; r++) for (int c = LeftCol; c <= RightCol; c++) Grid.SetCellImage(r, c, value); } }
        public object UserData { get { return Grid.GetUserData(r1, c1); } set { for (int r = TopRow; r <= BottomRow; r++) for (int c = LeftCol; c <= RightCol; c++) Grid.SetUserData(r, c, value); } }
        public bool IsValid => Grid != null && r1 >= 0 && c1 >= 0;
    }

    public class HitTestInfo
    {
        internal HitTestInfo(int row, int col, HitTestTypeEnum type, Point pt) { Row = row; Column = col; Type = type; Point = pt; X = pt.X; Y = pt.Y; }
        public int Row { get; }
        public int Column { get; }
        public int Col => Column;
        public HitTestTypeEnum Type { get; }
        public Point Point { get; }
        public int X { get; }
        public int Y { get; }
    }

    public class RowColEventArgs : EventArgs
    {
        public RowColEventArgs(int row, int col) { Row = row; Col = col; }
        public int Row { get; }
        public int Col { get; }
        public bool Cancel { get; set; }
    }

    public class ValidateEditEventArgs : RowColEventArgs
    {
        public ValidateEditEventArgs(int row, int col, object oldValue) : base(row, col) { }
    }

    public delegate void RowColEventHandler(object sender, RowColEventArgs e);
    public delegate void ValidateEditEventHandler(object sender, ValidateEditEventArgs e);

    /// <summary>The grid's outline tree: the column that shows it and its look.</summary>
    public class GridTree
    {
        private readonly C1FlexGrid grid;
        internal GridTree(C1FlexGrid grid) { this.grid = grid; }
        public int Column { get; set; } = -1;
        public TreeStyleFlags Style { get; set; } = TreeStyleFlags.Complete;
        public int Indent { get; set; } = 16;
        public Color LineColor { get; set; } = Color.Gray;
        public DashStyleHolder LineStyle { get; set; }
        public Image NodeImageCollapsed { get; set; }
        public Image NodeImageExpanded { get; set; }

        /// <summary>Collapses every node at level >= <paramref name="level"/> and expands those above.</summary>
        public void Show(int level)
        {
            for (int r = grid.Rows.Fixed; r < grid.Rows.Count; r++)
            {
                var row = grid.Rows[r];
                if (row.IsNode) row.Node.SetCollapsed(row.Node.Level >= level, false);
            }
            grid.UpdateVisibility();
        }
    }

    public class DashStyleHolder { }

    public class Node
    {
        internal readonly Row row;
        internal Node(Row row) { this.row = row; }
        public Row Row => row;
        public int Level { get { return row.level; } set { row.level = value; row.Grid?.Invalidate(); } }
        public bool Collapsed { get { return row.collapsed; } set { SetCollapsed(value, true); } }
        public bool Expanded { get { return !Collapsed; } set { Collapsed = !value; } }
        public object Data { get { return row.Grid[row.Index, Math.Max(row.Grid.Tree.Column, 0)]; } set { row.Grid[row.Index, Math.Max(row.Grid.Tree.Column, 0)] = value; } }
        public object Key { get { return row.UserData; } set { row.UserData = value; } }
        public Image Image { get; set; }

        internal void SetCollapsed(bool value, bool update)
        {
            row.collapsed = value;
            if (update) row.Grid?.UpdateVisibility();
        }

        public Node Parent
        {
            get
            {
                for (int r = row.Index - 1; r >= row.Grid.Rows.Fixed; r--)
                { var x = row.Grid.Rows[r]; if (x.IsNode && x.level < Level) return x.Node; }
                return null;
            }
        }

        /// <summary>Count of direct child nodes.</summary>
        public int Children
        {
            get
            {
                int n = 0;
                for (int r = row.Index + 1; r < row.Grid.Rows.Count; r++)
                { var x = row.Grid.Rows[r]; if (x.IsNode && x.level <= Level) break; if (x.IsNode && x.level == Level + 1) n++; }
                return n;
            }
        }

        public Node GetNode(NodeTypeEnum type)
        {
            // Only Parent, FirstChild and NextSibling are handled, and every other node type gives
            // null here, unlike C1FlexGrid, which also finds the root, last child and the other
            // siblings.
            switch (type)
            {
                case NodeTypeEnum.Parent: return Parent;
                case NodeTypeEnum.FirstChild:
                    if (row.Index + 1 < row.Grid.Rows.Count) { var x = row.Grid.Rows[row.Index + 1]; if (x.IsNode && x.level > Level) return x.Node; }
                    return null;
                case NodeTypeEnum.NextSibling:
                    for (int r = row.Index + 1; r < row.Grid.Rows.Count; r++)
                    { var x = row.Grid.Rows[r]; if (x.IsNode && x.level < Level) return null; if (x.IsNode && x.level == Level) return x.Node; }
                    return null;
                default: return null;
            }
        }

        public void EnsureVisible() { for (var p = Parent; p != null; p = p.Parent) p.SetCollapsed(false, false); row.Grid.UpdateVisibility(); }
        public void Select() { EnsureVisible(); row.Grid.Row = row.Index; }
        /// <summary>
        /// Removes only this node's own row and leaves its child rows in the grid, unlike
        /// C1FlexGrid, which removes the node together with its children.
        /// </summary>
        public void RemoveNode() => row.Grid.Rows.Remove(row.Index);
    }

    /// <summary>What rows and columns share.</summary>
    public abstract class RowCol
    {
        private int index;
        public virtual int Index { get { return index; } internal set { index = value; } }
        public abstract bool Visible { get; set; }
        public abstract object UserData { get; set; }
        public abstract CellStyle Style { get; set; }
        public abstract bool AllowEditing { get; set; }
    }

    public class NodeCollection : IEnumerable
    {
        private readonly List<Node> nodes;
        internal NodeCollection(List<Node> nodes) { this.nodes = nodes; }
        public int Count => nodes.Count;
        public Node this[int index] => nodes[index];
        public IEnumerator GetEnumerator() => nodes.GetEnumerator();
    }

    public class Row : RowCol
    {
        internal C1FlexGrid Grid;
        internal DataGridViewRow Base;   // null for the fixed heading row
        internal int level = -1;
        internal bool collapsed;
        private bool visible = true;
        private Node node;
        internal object userData;
        internal CellStyle style;
        internal readonly Dictionary<int, CellStyle> cellStyles = new Dictionary<int, CellStyle>();
        internal readonly Dictionary<int, Image> cellImages = new Dictionary<int, Image>();
        internal readonly Dictionary<int, object> cellUserData = new Dictionary<int, object>();

        public bool IsNode { get { return level >= 0; } set { if (value && level < 0) level = 0; else if (!value) level = -1; } }
        public Node Node => IsNode ? (node ?? (node = new Node(this))) : null;
        public override object UserData { get { return userData; } set { userData = value; } }
        public override CellStyle Style { get { return style; } set { style = value; Grid?.Invalidate(); } }
        public CellStyle StyleNew => style ?? (style = new CellStyle("Row" + Index));
        public override bool AllowEditing { get { return Base == null || !Base.ReadOnly; } set { if (Base != null) Base.ReadOnly = !value; } }
        public int Height { get { return Base?.Height ?? Grid.ColumnHeadersHeight; } set { if (value > 0) { if (Base != null) Base.Height = value; else Grid.ColumnHeadersHeight = value; } } }
        public int HeightDisplay { get { return Height; } set { Height = value; } }
        public override bool Visible { get { return visible; } set { visible = value; Grid?.UpdateVisibility(); } }
        internal bool VisibleFlag => visible;
        public bool IsVisible => Base == null ? Grid.ColumnHeadersVisible : Base.Visible;
        public bool IsCollapsed
        {
            get { for (var p = ParentNode(); p != null; p = p.Parent) if (p.Collapsed) return true; return false; }
        }
        public object DataSource { get; internal set; }
        public string Caption { get { return Convert.ToString(this[0]); } set { this[0] = value; } }
        public object this[int col] { get { return Grid[Index, col]; } set { Grid[Index, col] = value; } }
        public object this[string col] { get { return Grid[Index, Grid.Cols[col].Index]; } set { Grid[Index, Grid.Cols[col].Index] = value; } }

        private Node ParentNode()
        {
            int lvl = IsNode ? level : int.MaxValue;
            for (int r = Index - 1; r >= Grid.Rows.Fixed; r--)
            { var x = Grid.Rows[r]; if (x.IsNode && x.level < lvl) return x.Node; }
            return null;
        }
    }

    public class RowCollection : IEnumerable
    {
        private readonly C1FlexGrid grid;
        internal readonly List<Row> rows = new List<Row>();
        private int fixedRows;
        internal RowCollection(C1FlexGrid grid) { this.grid = grid; Fixed = 1; }

        public int Count
        {
            get { return rows.Count; }
            set
            {
                value = Math.Max(value, fixedRows);
                while (rows.Count > value) Remove(rows.Count - 1);
                while (rows.Count < value) Add();
            }
        }

        /// <summary>Count of fixed rows: the first is shown as the DataGridView's column headers.</summary>
        public int Fixed
        {
            get { return fixedRows; }
            set
            {
                if (value == fixedRows) return;
                fixedRows = value;
                if (rows.Count == 0 || rows[0].Base != null)
                {
                    if (value > 0 && (rows.Count == 0 || rows[0].Base != null)) rows.Insert(0, new Row { Grid = grid });
                }
                if (value == 0 && rows.Count > 0 && rows[0].Base == null) rows.RemoveAt(0);
                grid.ColumnHeadersVisible = value > 0;
                Renumber();
            }
        }

        /// <summary>
        /// Stored but never applied, so no rows freeze in this stub, unlike C1FlexGrid, which keeps
        /// that many rows below the fixed ones from scrolling.
        /// </summary>
        public int Frozen { get; set; }
        /// <summary>
        /// Sets the DataGridView's RowTemplate height, which only rows added afterwards take,
        /// unlike C1FlexGrid, which changes the default height of the rows already in the grid.
        /// </summary>
        public int DefaultSize { get { return grid.RowTemplate.Height; } set { if (value > 0) grid.RowTemplate.Height = value; } }
        public int MinSize { get; set; }
        public int MaxSize { get; set; }
        public Row this[int index] => rows[index];

        internal void Renumber() { for (int i = 0; i < rows.Count; i++) rows[i].Index = i; }

        public Row Add()
        {
            grid.EnsureColumns();
            var b = new DataGridViewRow(); b.CreateCells(grid);
            grid.BaseRows.Add(b);
            var r = new Row { Grid = grid, Base = b, Index = rows.Count };
            rows.Add(r);
            return r;
        }

        public Row Insert(int index)
        {
            if (index >= rows.Count) return Add();
            grid.EnsureColumns();
            int baseIndex = rows[index].Base?.Index ?? 0;
            var b = new DataGridViewRow(); b.CreateCells(grid);
            grid.BaseRows.Insert(baseIndex, b);
            var r = new Row { Grid = grid, Base = b };
            rows.Insert(index, r);
            Renumber();
            return r;
        }

        public Node InsertNode(int index, int level)
        {
            var r = Insert(index);
            r.IsNode = true; r.level = level;
            return r.Node;
        }

        public Node AddNode(int level)
        {
            var r = Add();
            r.IsNode = true; r.level = level;
            return r.Node;
        }

        public void Remove(int index)
        {
            var r = rows[index];
            if (r.Base == null) return;
            grid.BaseRows.Remove(r.Base);
            rows.RemoveAt(index);
            Renumber();
        }

        public void RemoveRange(int index, int count) { for (int i = 0; i < count; i++) Remove(index); }

        internal void ClearData() { while (rows.Count > fixedRows) Remove(rows.Count - 1); }

        public IEnumerator GetEnumerator() => rows.GetEnumerator();
    }

    public class Column : RowCol
    {
        internal C1FlexGrid Grid;
        internal DataGridViewColumn Base;
        public override int Index => Base.Index;
        /// <summary>The index, or -1 for a column that is no longer in the grid.</summary>
        public int SafeIndex => Base.DataGridView == null ? -1 : Base.Index;
        public string Name { get { return Base.Name; } set { Base.Name = value; } }
        public string Caption { get { return Base.HeaderText; } set { Base.HeaderText = value; } }
        public int Width { get { return Base.Width; } set { if (value >= 0) Base.Width = Math.Max(value, Base.MinimumWidth); } }
        public int WidthDisplay { get { return Width; } set { Width = value; } }
        public override bool Visible { get { return Base.Visible; } set { Base.Visible = value; } }
        public bool IsVisible => Base.Visible;
        public override bool AllowEditing { get { return !Base.ReadOnly; } set { Base.ReadOnly = !value; } }
        public bool AllowSorting { get { return Base.SortMode != DataGridViewColumnSortMode.NotSortable; } set { Base.SortMode = value ? DataGridViewColumnSortMode.Automatic : DataGridViewColumnSortMode.NotSortable; } }
        public bool AllowResizing { get { return Base.Resizable != DataGridViewTriState.False; } set { Base.Resizable = value ? DataGridViewTriState.True : DataGridViewTriState.False; } }
        /// <summary>
        /// Plain flags with no effect here, unlike C1FlexGrid, which merges equal cells and lets
        /// the user drag columns when they are set.
        /// </summary>
        public bool AllowMerging { get; set; }
        public bool AllowDragging { get; set; }
        public Type DataType { get { return Base.ValueType; } set { Base.ValueType = value; } }
        public string Format { get { return Base.DefaultCellStyle.Format; } set { Base.DefaultCellStyle.Format = value; } }
        public string EditMask { get; set; } = "";
        public TextAlignEnum TextAlign { get { return StyleNew.TextAlign; } set { StyleNew.TextAlign = value; } }
        public override CellStyle Style { get; set; }
        public CellStyle StyleNew => Style ?? (Style = new CellStyle("Col" + Index));
        public override object UserData { get; set; }
        public int Left => Grid.GetColumnDisplayRectangle(Index, false).Left;
        public int Right => Grid.GetColumnDisplayRectangle(Index, false).Right;
        public IDictionary DataMap { get; set; }
        public object this[int row] { get { return Grid[row, Index]; } set { Grid[row, Index] = value; } }
    }

    public class ColumnCollection : IEnumerable
    {
        private readonly C1FlexGrid grid;
        private readonly Dictionary<DataGridViewColumn, Column> map = new Dictionary<DataGridViewColumn, Column>();
        internal ColumnCollection(C1FlexGrid grid) { this.grid = grid; }

        public int Count
        {
            get { return grid.BaseColumns.Count; }
            set
            {
                value = Math.Max(0, value);
                while (grid.BaseColumns.Count > value) grid.BaseColumns.RemoveAt(grid.BaseColumns.Count - 1);
                while (grid.BaseColumns.Count < value) Add();
            }
        }

        private int fixedCols = 1;
        /// <summary>Count of fixed columns: frozen, read-only and drawn in the fixed style.</summary>
        public int Fixed
        {
            get { return fixedCols; }
            set { fixedCols = value; grid.ApplyFixedCols(); }
        }

        /// <summary>
        /// Stored but never applied, so no extra columns freeze in this stub, unlike C1FlexGrid,
        /// which keeps that many columns after the fixed ones from scrolling.
        /// </summary>
        public int Frozen { get; set; }
        public int DefaultSize { get; set; } = 100;
        public int MinSize { get; set; }
        public int MaxSize { get; set; }

        public Column this[int index] => Of(grid.BaseColumns[index]);
        public Column this[string name]
        {
            get
            {
                foreach (DataGridViewColumn c in grid.BaseColumns) if (string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)) return Of(c);
                foreach (DataGridViewColumn c in grid.BaseColumns) if (string.Equals(c.HeaderText, name, StringComparison.OrdinalIgnoreCase)) return Of(c);
                return null;
            }
        }

        internal Column Of(DataGridViewColumn c)
        {
            if (!map.TryGetValue(c, out var col)) map[c] = col = new Column { Grid = grid, Base = c };
            return col;
        }

        public Column Add()
        {
            var c = new DataGridViewTextBoxColumn { SortMode = DataGridViewColumnSortMode.NotSortable, Width = DefaultSize, HeaderText = "" };
            grid.BaseColumns.Add(c);
            grid.ApplyFixedCols();
            return Of(c);
        }

        public Column Insert(int index)
        {
            var c = new DataGridViewTextBoxColumn { SortMode = DataGridViewColumnSortMode.NotSortable, Width = DefaultSize, HeaderText = "" };
            grid.BaseColumns.Insert(index, c);
            grid.ApplyFixedCols();
            return Of(c);
        }

        public void Remove(int index) => grid.BaseColumns.RemoveAt(index);
        public bool Contains(string name) => this[name] != null;
        public int IndexOf(string name) => this[name]?.Index ?? -1;

        public IEnumerator GetEnumerator()
        {
            var l = new List<Column>();
            foreach (DataGridViewColumn c in grid.BaseColumns) l.Add(Of(c));
            return l.GetEnumerator();
        }
    }
}
