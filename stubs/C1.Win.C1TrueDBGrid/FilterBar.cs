// Stand-in for ComponentOne C1.Win.C1TrueDBGrid: the filter bar. With FilterBar on, each shown column
// gets a text box in the lower half of its heading; typing sets the column's FilterText, which
// raises FilterChange (the code then filters its data).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1TrueDBGrid
{
    public partial class C1TrueDBGrid
    {
        private readonly Dictionary<DataGridViewColumn, TextBox> filterBoxes = new Dictionary<DataGridViewColumn, TextBox>();
        private bool filterBar;
        private int headerHeightWithoutBar;
        private bool placingFilterBoxes;

        public bool FilterBar
        {
            get { return filterBar; }
            set
            {
                if (filterBar == value) return;
                filterBar = value;
                if (value)
                {
                    headerHeightWithoutBar = ColumnHeadersHeight;
                    ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
                    ColumnHeadersHeight = headerHeightWithoutBar + Font.Height + 8;
                }
                else if (headerHeightWithoutBar > 0) ColumnHeadersHeight = headerHeightWithoutBar;
                PlaceFilterBoxes();
            }
        }

        internal void SyncFilterBox(C1DataColumn col)
        {
            if (col.Col != null && filterBoxes.TryGetValue(col.Col, out var box) && box.Text != col.FilterText)
            {
                placingFilterBoxes = true;
                box.Text = col.FilterText;
                placingFilterBoxes = false;
            }
        }

        /// <summary>Puts a text box under the heading of each shown column (or takes them away).</summary>
        private void PlaceFilterBoxes()
        {
            if (placingFilterBoxes) return;
            placingFilterBoxes = true;
            try
            {
                foreach (var kv in new List<KeyValuePair<DataGridViewColumn, TextBox>>(filterBoxes))
                    if (!filterBar || kv.Key.DataGridView != this) { Controls.Remove(kv.Value); kv.Value.Dispose(); filterBoxes.Remove(kv.Key); }
                if (!filterBar) return;
                int h = Font.Height + 6;
                foreach (DataGridViewColumn c in base.Columns)
                {
                    if (!filterBoxes.TryGetValue(c, out var box))
                    {
                        box = new TextBox { BorderStyle = BorderStyle.FixedSingle, Text = DataColumnOf(c).FilterText };
                        var col = c;
                        box.TextChanged += (s, e) => { if (!placingFilterBoxes) DataColumnOf(col).FilterText = ((TextBox)s).Text; };
                        filterBoxes[c] = box;
                        Controls.Add(box);
                    }
                    var r = c.Visible ? GetCellDisplayRectangle(c.Index, -1, true) : Rectangle.Empty;
                    // Filter boxes are hidden whenever AllowFilter is false, whereas the real grid
                    // shows its filter bar either way and leaves the filtering to FilterChange
                    // handlers.
                    box.Visible = r.Width > 2 && AllowFilter;
                    if (box.Visible) box.Bounds = new Rectangle(r.X + 1, r.Bottom - h - 1, r.Width - 2, h);
                }
            }
            finally { placingFilterBoxes = false; }
        }

        protected override void OnColumnWidthChanged(DataGridViewColumnEventArgs e)
        {
            base.OnColumnWidthChanged(e);
            // ColResize is raised only after the width has already changed, and its Cancel is
            // never read, so a handler cannot undo a resize here; the real grid restores the old
            // width when Cancel is set.
            ColResize?.Invoke(this, new ColResizeEventArgs(e.Column.Index, DisplayColumnOf(e.Column)));
            PlaceFilterBoxes();
        }

        protected override void OnDataBindingComplete(DataGridViewBindingCompleteEventArgs e)
        {
            base.OnDataBindingComplete(e);
            PlaceFilterBoxes();
        }

        protected override void OnColumnStateChanged(DataGridViewColumnStateChangedEventArgs e)
        {
            base.OnColumnStateChanged(e);
            PlaceFilterBoxes();
        }

        protected override void OnColumnRemoved(DataGridViewColumnEventArgs e)
        {
            base.OnColumnRemoved(e);
            PlaceFilterBoxes();
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            PlaceFilterBoxes();
        }

        protected override void OnCellPainting(DataGridViewCellPaintingEventArgs e)
        {
            if (filterBar && e.RowIndex == -1 && e.ColumnIndex >= 0)
                e.CellStyle.Alignment = DataGridViewContentAlignment.TopLeft;
            PaintCell(e);
        }
    }
}
