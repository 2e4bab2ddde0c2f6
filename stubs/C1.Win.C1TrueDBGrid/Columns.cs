// Stand-in for ComponentOne C1.Win.C1TrueDBGrid: data columns, display columns and splits,
// each a view on the columns of the DataGridView that the grid is.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1TrueDBGrid
{
    public class ValueItem
    {
        public ValueItem() { }
        public ValueItem(object value, object displayValue) { Value = value; DisplayValue = displayValue; }
        public object Value { get; set; }
        public object DisplayValue { get; set; }
    }

    public class ValueItemCollection : List<ValueItem> { }

    public class ValueItems
    {
        public ValueItemCollection Values { get; } = new ValueItemCollection();
        /// <summary>
        /// Presentation and Validate are only stored here: this stub draws every value item as text
        /// and checks no input against Values, unlike C1TrueDBGrid, which can show value items as a
        /// combo box, check boxes or radio buttons and, with Validate set, rejects entries not in
        /// the list.
        /// </summary>
        public PresentationEnum Presentation { get; set; }
        public bool Translate { get; set; }
        public bool Validate { get; set; }
        public int MaxComboItems { get; set; } = 5;
        public bool AnnotatePicture { get; set; }

        internal object Display(object value)
        {
            if (!Translate) return value;
            foreach (ValueItem v in Values)
                if (Equals(Convert.ToString(v.Value), Convert.ToString(value))) return v.DisplayValue;
            return value;
        }
    }

    public class C1DataColumn
    {
        internal C1TrueDBGrid Grid;
        internal DataGridViewColumn Col;
        private string caption = "", dataField = "", numberFormat = "", filterText = "";

        public C1DataColumn() { }
        public C1DataColumn(string caption, Type dataType) { this.caption = caption; DataType = dataType; dataTypeSet = true; }
        public C1DataColumn(string caption, string dataField, Type dataType) { this.caption = caption; this.dataField = dataField; DataType = dataType; dataTypeSet = true; }
        private readonly bool dataTypeSet;

        internal void Attach(C1TrueDBGrid grid, DataGridViewColumn col)
        {
            Grid = grid; Col = col;
            if (caption != "") col.HeaderText = caption;
            if (dataField != "") col.DataPropertyName = dataField;
            if (numberFormat != "") col.DefaultCellStyle.Format = numberFormat;
            if (string.IsNullOrEmpty(col.Name)) col.Name = dataField != "" ? dataField : caption;
            if (col.ValueType == null && dataTypeSet) col.ValueType = DataType;
        }

        public string Caption { get { return Col != null ? Col.HeaderText : caption; } set { caption = value ?? ""; if (Col != null) Col.HeaderText = caption; } }
        public string DataField { get { return Col != null ? Col.DataPropertyName : dataField; } set { dataField = value ?? ""; if (Col != null) Col.DataPropertyName = dataField; } }
        public string NumberFormat { get { return Col != null ? Col.DefaultCellStyle.Format : numberFormat; } set { numberFormat = value ?? ""; if (Col != null) Col.DefaultCellStyle.Format = numberFormat; } }
        public Type DataType { get; set; } = typeof(string);
        public object DefaultValue { get; set; }
        /// <summary>
        /// The mask is only stored and never applied to editing in this stub, whereas C1TrueDBGrid
        /// uses EditMask as an input mask while a cell is edited.
        /// </summary>
        public string EditMask { get; set; } = "";
        public int DataWidth { get; set; }
        public int Level { get; set; }
        public object Tag { get; set; }
        public ValueItems ValueItems { get; } = new ValueItems();
        public bool ButtonPicture { get; set; }
        public bool FilterDropdown { get; set; }

        /// <summary>Sort direction shown and applied on the grid's column.</summary>
        public SortDirEnum SortDirection
        {
            get
            {
                if (Col == null || Grid.SortedColumn != Col) return SortDirEnum.None;
                return Grid.SortOrder == SortOrder.Descending ? SortDirEnum.Descending : SortDirEnum.Ascending;
            }
            set
            {
                if (Col == null) return;
                if (value == SortDirEnum.None) Col.HeaderCell.SortGlyphDirection = SortOrder.None;
                else if (Grid.DataSource != null || Col.SortMode != DataGridViewColumnSortMode.NotSortable)
                    Grid.Sort(Col, value == SortDirEnum.Descending ? System.ComponentModel.ListSortDirection.Descending : System.ComponentModel.ListSortDirection.Ascending);
            }
        }
        public bool EnableDateTimeEditor { get; set; }
        public C1TrueDBDropdown DropDown { get; set; }
        public Control Editor { get; set; }

        /// <summary>Shows the column's cells again from the data.</summary>
        public void Refetch() => Refresh();

        /// <summary>Text shown in an empty filter cell.</summary>
        public string FilterWatermark { get; set; } = "";

        /// <summary>Filter text of the filter bar; setting it raises the grid's FilterChange.</summary>
        public string FilterText
        {
            get { return filterText; }
            set
            {
                filterText = value ?? "";
                if (Grid == null) return;
                Grid.SyncFilterBox(this);
                Grid.RaiseFilterChange();
            }
        }

        internal int Index => Col?.Index ?? -1;

        /// <summary>Value of this column in the grid's current row; while the cell is edited, the value being typed.</summary>
        public object Value
        {
            get
            {
                if (Grid == null || Grid.Row < 0 || Grid.Row >= Grid.Rows.Count) return null;
                if (Grid.IsCurrentCellInEditMode && Grid.CurrentCell.ColumnIndex == Col.Index) return Grid.CurrentCell.EditedFormattedValue;
                return Grid.Rows[Grid.Row].Cells[Col.Index].Value;
            }
            set { if (Grid != null && Grid.Row >= 0) Grid.Rows[Grid.Row].Cells[Col.Index].Value = value; }
        }

        public string Text
        {
            get { return Grid != null && Grid.Row >= 0 ? CellText(Grid.Row) : ""; }
            set { Value = value; }
        }

        public object CellValue(int row) => Grid.Rows[row].Cells[Col.Index].Value;

        public string CellText(int row)
        {
            object v = ValueItems.Display(CellValue(row));
            if (v == null || v == DBNull.Value) return "";
            if (!string.IsNullOrEmpty(NumberFormat) && v is IFormattable f) return f.ToString(NumberFormat, null);
            return Convert.ToString(v);
        }

        public void Refresh() => Grid?.InvalidateColumn(Col.Index);
    }

    public class C1DataColumnCollection : IEnumerable
    {
        private readonly C1TrueDBGrid grid;
        internal C1DataColumnCollection(C1TrueDBGrid grid) { this.grid = grid; }

        private DataGridViewColumnCollection Base => grid.BaseColumns;

        public int Count => Base.Count;
        public C1DataColumn this[int index] => grid.DataColumnOf(Base[index]);
        public C1DataColumn this[string name] => grid.DataColumnOf(grid.FindColumn(name));

        public int Add(C1DataColumn col)
        {
            var c = new DataGridViewTextBoxColumn();
            int i = Base.Add(c);
            grid.Bind(c, col);
            return i;
        }

        /// <summary>A column stands in the grid once: inserting one that is there moves it.</summary>
        public void Insert(int index, C1DataColumn col)
        {
            if (col.Col != null && col.Col.DataGridView == grid) Base.Remove(col.Col);
            var c = new DataGridViewTextBoxColumn();
            Base.Insert(index, c);
            grid.Bind(c, col);
        }

        public void Remove(C1DataColumn col) { if (col.Col != null) Base.Remove(col.Col); }
        public void RemoveAt(int index) => Base.RemoveAt(index);
        public void Clear() => Base.Clear();
        public int IndexOf(C1DataColumn col) => col.Index;
        public int IndexOf(string name) { foreach (DataGridViewColumn c in Base) if (string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase) || string.Equals(c.DataPropertyName, name, StringComparison.OrdinalIgnoreCase) || string.Equals(c.HeaderText, name, StringComparison.OrdinalIgnoreCase)) return c.Index; return -1; }

        public IEnumerator GetEnumerator()
        {
            var list = new List<C1DataColumn>();
            foreach (DataGridViewColumn c in Base) list.Add(grid.DataColumnOf(c));
            return list.GetEnumerator();
        }
    }

    public class C1DisplayColumn
    {
        internal readonly C1TrueDBGrid Grid;
        internal DataGridViewColumn Col;
        // settings made through this column, given again to the grid's column when binding makes it anew
        private bool? visible, locked, frozen, sizing;
        private int? width, minWidth;

        internal void Rebind(DataGridViewColumn col)
        {
            Col = col;
            if (minWidth.HasValue) col.MinimumWidth = minWidth.Value;
            if (visible.HasValue) col.Visible = visible.Value;
            if (width.HasValue) col.Width = Math.Max(width.Value, col.MinimumWidth);
            if (locked.HasValue) col.ReadOnly = locked.Value;
            if (frozen.HasValue) col.Frozen = frozen.Value;
            if (sizing.HasValue) col.Resizable = sizing.Value ? DataGridViewTriState.True : DataGridViewTriState.False;
        }

        internal C1DisplayColumn(C1TrueDBGrid grid, DataGridViewColumn col)
        {
            Grid = grid; Col = col;
            Style = new Style { Parent = grid.Style };
            HeadingStyle = new Style { Parent = grid.HeadingStyle };
            FooterStyle = new Style { Parent = grid.FooterStyle };
            EditorStyle = new Style { Parent = Style };
        }

        public C1DataColumn DataColumn => Grid.DataColumnOf(Col);
        public string Name => Col.HeaderText;
        public Style Style { get; set; }
        public Style HeadingStyle { get; set; }
        public Style FooterStyle { get; set; }
        public Style EditorStyle { get; set; }
        public bool Visible { get { return Col.Visible; } set { visible = value; if (Col.Visible != value) Col.Visible = value; } }
        public int Width { get { return Col.Width; } set { width = value; Col.Width = Math.Max(value, Col.MinimumWidth); } }
        public int MinWidth { get { return Col.MinimumWidth; } set { minWidth = Math.Max(2, value); Col.MinimumWidth = minWidth.Value; } }
        public bool Locked { get { return Col.ReadOnly; } set { locked = value; Col.ReadOnly = value; } }
        public bool Frozen { get { return Col.Frozen; } set { frozen = value; Col.Frozen = value; } }
        public bool AllowFocus { get; set; } = true;
        public bool AllowSizing { get { return Col.Resizable != DataGridViewTriState.False; } set { sizing = value; Col.Resizable = value ? DataGridViewTriState.True : DataGridViewTriState.False; } }
        public bool Button { get; set; }
        public bool ButtonAlways { get; set; }
        public bool DropDownList { get; set; }
        public bool OwnerDraw { get; set; }
        public bool FetchStyle { get; set; }
        public bool AutoComplete { get; set; }
        public bool ButtonText { get; set; }
        public bool AutoDropDown { get; set; }
        public object Tag { get { return Col.Tag; } set { Col.Tag = value; } }
        /// <summary>
        /// Stored only: this stub never merges cells, unlike C1TrueDBGrid, where a Merge setting
        /// other than None joins adjacent cells of the column that hold equal values.
        /// </summary>
        public ColumnMergeEnum Merge { get; set; }
        public int Height { get; set; }
        public int HeaderDivider { get; set; }
        public GridLines ColumnDivider { get; } = new GridLines();
        public Style GroupHeaderStyle { get; set; } = new Style("GroupHeader");
        public Style GroupFooterStyle { get; set; } = new Style("GroupFooter");
        public bool FilterButton { get; set; }
        public int DisplayIndex { get { return Col.DisplayIndex; } set { Col.DisplayIndex = value; } }

        /// <summary>Fits the column width to its heading and cells (through the grid: Mono's GetPreferredWidth gives only the minimum width).</summary>
        public void AutoSize() => Col.DataGridView.AutoResizeColumn(Col.Index, DataGridViewAutoSizeColumnMode.AllCells);
    }

    public class C1DisplayColumnCollection : IEnumerable
    {
        private readonly C1TrueDBGrid grid;
        internal C1DisplayColumnCollection(C1TrueDBGrid grid) { this.grid = grid; }

        public int Count => grid.BaseColumns.Count;
        public C1DisplayColumn this[int index] => grid.DisplayColumnOf(grid.BaseColumns[index]);
        public C1DisplayColumn this[string name] => grid.DisplayColumnOf(grid.FindColumn(name));
        public C1DisplayColumn this[C1DataColumn col] => grid.DisplayColumnOf(col.Col);

        public int IndexOf(C1DisplayColumn col) => col.Col.Index;
        public int IndexOf(C1DataColumn col) => col.Col.Index;

        /// <summary>Takes the column out of the display order (the column stays, at the end).</summary>
        public void RemoveAt(int index)
        {
            var c = grid.BaseColumns[index];
            c.DisplayIndex = grid.BaseColumns.Count - 1;
        }

        /// <summary>Shows the column at display position <paramref name="index"/>.</summary>
        public void Insert(int index, C1DisplayColumn col) => col.Col.DisplayIndex = Math.Min(index, grid.BaseColumns.Count - 1);

        public IEnumerator GetEnumerator()
        {
            var list = new List<C1DisplayColumn>();
            foreach (DataGridViewColumn c in grid.BaseColumns) list.Add(grid.DisplayColumnOf(c));
            return list.GetEnumerator();
        }
    }

    /// <summary>A row of a split, as the grid shows it.</summary>
    public class ViewRow
    {
        private readonly DataGridViewRow row;
        internal ViewRow(DataGridViewRow row) { this.row = row; }
        public int Height { get { return row.Height; } set { if (value > 0) row.Height = value; } }
        /// <summary>
        /// Always DataRow in this stub, even though C1TrueDBGrid also reports other row types, such
        /// as group headers and footers, when the grid groups its rows.
        /// </summary>
        public RowTypeEnum RowType => RowTypeEnum.DataRow;
        public void AutoSize() => row.DataGridView.AutoResizeRow(row.Index, DataGridViewAutoSizeRowMode.AllCells);
    }

    public class ViewRowCollection
    {
        private readonly C1TrueDBGrid grid;
        internal ViewRowCollection(C1TrueDBGrid grid) { this.grid = grid; }
        public int Count => grid.Rows.Count;
        public ViewRow this[int index] => new ViewRow(grid.Rows[index]);
    }

    public class GridSplit
    {
        private readonly C1TrueDBGrid grid;
        internal GridSplit(C1TrueDBGrid grid) { this.grid = grid; DisplayColumns = new C1DisplayColumnCollection(grid); }

        public C1DisplayColumnCollection DisplayColumns { get; }
        /// <summary>
        /// The caption is kept but never drawn in this stub, whereas C1TrueDBGrid shows a split's
        /// Caption in a bar above that split.
        /// </summary>
        public string Caption { get; set; } = "";
        public ViewRowCollection Rows => new ViewRowCollection(grid);
        public Style Style { get { return grid.Style; } set { grid.Style = value; } }
        public Style HeadingStyle { get { return grid.HeadingStyle; } set { grid.HeadingStyle = value; } }
        public Style CaptionStyle { get { return grid.CaptionStyle; } set { grid.CaptionStyle = value; } }
        public Style FilterWatermarkStyle => grid.FilterWatermarkStyle;
        public int CaptionHeight { get; set; }
        public bool AllowRowSelect { get; set; } = true;
        public bool AllowColSelect { get; set; } = true;
        public bool AllowColMove { get { return grid.AllowColMove; } set { grid.AllowColMove = value; } }
        public bool AllowVerticalSizing { get; set; } = true;
        public bool AllowHorizontalSizing { get; set; } = true;
        public int RecordSelectorWidth { get { return grid.RecordSelectorWidth; } set { grid.RecordSelectorWidth = value; } }
        public int FirstRow { get { return grid.FirstRow; } set { grid.FirstRow = value; } }
        /// <summary>Setting it True puts the input focus into the grid (its filter bar in the original).</summary>
        public bool FilterActive { get { return grid.FilterActive; } set { if (value) grid.Focus(); } }
        public Style EvenRowStyle => grid.EvenRowStyle;
        public Style OddRowStyle => grid.OddRowStyle;
        public Style SelectedStyle => grid.SelectedStyle;
        public Style HighLightRowStyle => grid.HighLightRowStyle;
        public Style FooterStyle => grid.FooterStyle;
        public Style InactiveStyle => grid.InactiveStyle;
        public Style RecordSelectorStyle => grid.RecordSelectorStyle;
        public Style FilterBarStyle { get; } = new Style();
        public Style EditorStyle { get; } = new Style();
        public MarqueeEnum MarqueeStyle { get { return grid.MarqueeStyle; } set { grid.MarqueeStyle = value; } }
        public bool RecordSelectors { get { return grid.RecordSelectors; } set { grid.RecordSelectors = value; } }
        public bool FilterBar { get { return grid.FilterBar; } set { grid.FilterBar = value; } }
        public RowSizingEnum AllowRowSizing { get { return grid.AllowRowSizing; } set { grid.AllowRowSizing = value; } }
        public bool AlternatingRowStyle { get { return grid.AlternatingRows; } set { grid.AlternatingRows = value; } }
        public int ColumnCaptionHeight { get { return grid.ColumnHeadersHeight; } set { grid.ColumnHeadersHeight = Math.Max(4, value); } }
        public bool ExtendRightColumn { get; set; }
        public bool FetchRowStyles { get { return grid.FetchRowStyles; } set { grid.FetchRowStyles = value; } }
        public bool Locked { get; set; }
        public bool AllowFocus { get; set; } = true;
        public int SplitSize { get; set; }
        public int HorizontalScrollGroup { get; set; }
        public int VerticalScrollGroup { get; set; }
        public int FirstVisibleRow { get; set; }
    }

    public class SplitCollection : IEnumerable
    {
        private readonly List<GridSplit> splits = new List<GridSplit>();
        internal SplitCollection(C1TrueDBGrid grid) { splits.Add(new GridSplit(grid)); }
        public int Count => splits.Count;
        public GridSplit this[int index] => splits[index];
        /// <summary>
        /// The row argument is ignored and the list always holds the single split made for the
        /// grid, so any col other than 0 throws; C1TrueDBGrid instead addresses a matrix of splits
        /// by row and column.
        /// </summary>
        public GridSplit this[int row, int col] => splits[col];
        public IEnumerator GetEnumerator() => splits.GetEnumerator();
    }
}
