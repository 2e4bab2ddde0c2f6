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

        /// <summary>Shows the list; DropDownOpen is raised first.</summary>
        public void OpenDropDown() { DropDownOpen?.Invoke(this, EventArgs.Empty); Visible = true; BringToFront(); }
        public void CloseDropDown() { Visible = false; DropDownClose?.Invoke(this, EventArgs.Empty); }
    }
}
