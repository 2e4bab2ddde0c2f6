// Stand-in for ComponentOne C1.Win.C1TrueDBGrid.C1TrueDBDropdown: a list grid that a column drops down;
// the chosen row's ValueMember goes into the column, its DisplayMember is shown.
using System;
using System.Collections;
using System.Windows.Forms;

namespace C1.Win.C1TrueDBGrid
{
    /// <summary>The list rows of a dropdown.</summary>
    public class DropdownRowCollection : IEnumerable
    {
        private readonly DataGridViewRowCollection rows;
        internal DropdownRowCollection(DataGridViewRowCollection rows) { this.rows = rows; }
        public int Count => rows.Count;
        public DataGridViewRow this[int index] => rows[index];
        public bool Contains(DataGridViewRow row) => rows.Contains(row);
        public int Add(params object[] values) => rows.Add(values);

        /// <summary>True when a row's first cell shows the text.</summary>
        public bool Contains(string text)
        {
            foreach (DataGridViewRow r in rows)
                if (!r.IsNewRow && r.Cells.Count > 0 && Convert.ToString(r.Cells[0].Value) == text) return true;
            return false;
        }

        public IEnumerator GetEnumerator() => ((IEnumerable)rows).GetEnumerator();
    }

    public class C1TrueDBDropdown : C1TrueDBGrid
    {
        public new DropdownRowCollection Rows => new DropdownRowCollection(base.Rows);

        public C1TrueDBDropdown()
        {
            ReadOnly = true;
            MarqueeStyle = MarqueeEnum.HighlightRow;
            Visible = false;
        }

        public string DisplayMember { get; set; } = "";
        public string ValueMember { get; set; } = "";
        public string ListField { get { return DisplayMember; } set { DisplayMember = value; } }
        public string DataField { get { return ValueMember; } set { ValueMember = value; } }
        public bool ValueTranslate { get; set; }
        public int DropdownWidth { get; set; }
        public C1DisplayColumnCollection DisplayColumns => Splits[0].DisplayColumns;
        public event EventHandler DropDownOpen;
        public event EventHandler DropDownClose;

        private C1TrueDBGrid owner;
        private int ownerRow, ownerCol;

        /// <summary>Shows the list; DropDownOpen is raised first.</summary>
        public void OpenDropDown() { DropDownOpen?.Invoke(this, EventArgs.Empty); Visible = true; BringToFront(); }
        public void CloseDropDown() { Visible = false; owner = null; DropDownClose?.Invoke(this, EventArgs.Empty); }

        private int ColumnOf(string member)
        {
            if (!string.IsNullOrEmpty(member))
                foreach (DataGridViewColumn c in BaseColumns)
                    if (string.Equals(c.DataPropertyName, member, StringComparison.OrdinalIgnoreCase) || string.Equals(c.Name, member, StringComparison.OrdinalIgnoreCase)) return c.Index;
            return BaseColumns.Count > 0 ? 0 : -1;
        }

        /// <summary>The text the list shows for a value (the DisplayMember of the row holding it).</summary>
        internal object Translate(object value)
        {
            int v = ColumnOf(ValueMember), d = ColumnOf(DisplayMember);
            if (v < 0 || d < 0) return value;
            foreach (DataGridViewRow r in base.Rows)
                if (!r.IsNewRow && Equals(Convert.ToString(r.Cells[v].Value), Convert.ToString(value))) return r.Cells[d].Value;
            return value;
        }

        /// <summary>Drops the list down under a cell of the grid that uses it.</summary>
        internal void OpenFor(C1TrueDBGrid grid, int row, int col)
        {
            owner = grid; ownerRow = row; ownerCol = col;
            var host = grid.FindForm() ?? (Control)grid.Parent;
            if (host == null) return;
            if (Parent != host) { Parent?.Controls.Remove(this); host.Controls.Add(this); }
            var cell = grid.GetCellDisplayRectangle(col, row, false);
            var pt = host.PointToClient(grid.PointToScreen(new System.Drawing.Point(cell.Left, cell.Bottom)));
            int width = DropdownWidth > 0 ? DropdownWidth : Math.Max(cell.Width, 150);
            Bounds = new System.Drawing.Rectangle(pt.X, pt.Y, width, Math.Min(200, Math.Max(60, ColumnHeadersHeight + base.Rows.Count * RowTemplate.Height + 4)));
            OpenDropDown();
            Focus();
        }

        /// <summary>Puts the chosen row's value into the grid's cell and closes the list.</summary>
        private void Choose()
        {
            if (owner != null && CurrentCell != null)
            {
                int v = ColumnOf(ValueMember);
                if (v >= 0) owner.SetCellFromDropDown(ownerRow, ownerCol, base.Rows[CurrentCell.RowIndex].Cells[v].Value);
            }
            var grid = owner;
            CloseDropDown();
            grid?.Focus();
        }

        protected override void OnCellDoubleClick(DataGridViewCellEventArgs e)
        {
            base.OnCellDoubleClick(e);
            if (e.RowIndex >= 0) Choose();
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (owner != null && e.KeyCode == Keys.Enter) { Choose(); e.Handled = true; return; }
            if (owner != null && e.KeyCode == Keys.Escape) { var g = owner; CloseDropDown(); g.Focus(); e.Handled = true; return; }
            base.OnKeyDown(e);
        }

        protected override void OnLeave(EventArgs e)
        {
            base.OnLeave(e);
            if (owner != null) CloseDropDown();
        }
    }
}
