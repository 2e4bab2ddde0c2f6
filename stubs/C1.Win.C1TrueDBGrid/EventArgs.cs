// Stand-in for ComponentOne C1.Win.C1TrueDBGrid: the event arguments and handlers of the grid.
using System;
using System.Drawing;

namespace C1.Win.C1TrueDBGrid
{
    public class ColEventArgs : EventArgs
    {
        public ColEventArgs(int colIndex, C1DisplayColumn column) { ColIndex = colIndex; Column = column; }
        public int ColIndex { get; }
        public C1DisplayColumn Column { get; }
    }

    public class BeforeColUpdateEventArgs : ColEventArgs
    {
        public BeforeColUpdateEventArgs(int colIndex, C1DisplayColumn column, object oldValue) : base(colIndex, column) { OldValue = oldValue; }
        public object OldValue { get; set; }
        public bool Cancel { get; set; }
    }

    public class BeforeColEditEventArgs : ColEventArgs
    {
        public BeforeColEditEventArgs(int colIndex, C1DisplayColumn column, char keyChar) : base(colIndex, column) { KeyChar = keyChar; }
        public char KeyChar { get; }
        public bool Cancel { get; set; }
    }

    public class ColResizeEventArgs : ColEventArgs
    {
        public ColResizeEventArgs(int colIndex, C1DisplayColumn column) : base(colIndex, column) { }
        public bool Cancel { get; set; }
    }

    public class ColMoveEventArgs : EventArgs
    {
        public ColMoveEventArgs(int colIndex, int position, C1DisplayColumn column) { ColIndex = colIndex; Position = position; Column = column; }
        public int ColIndex { get; }
        public int Position { get; }
        public C1DisplayColumn Column { get; }
        public bool Cancel { get; set; }
    }

    public class RowColChangeEventArgs : EventArgs
    {
        public RowColChangeEventArgs(int lastRow, int lastCol) { LastRow = lastRow; LastCol = lastCol; }
        public int LastRow { get; }
        public int LastCol { get; }
    }

    public class CancelEventArgs : EventArgs
    {
        public bool Cancel { get; set; }
    }

    public class SplitEventArgs : EventArgs
    {
        public SplitEventArgs(int splitIndex) { SplitIndex = splitIndex; }
        public int SplitIndex { get; }
    }

    public class FetchRowStyleEventArgs : EventArgs
    {
        public FetchRowStyleEventArgs(int row, Style cellStyle) { Row = row; CellStyle = cellStyle; }
        public int Row { get; }
        /// <summary>
        /// Split is fixed at 0 in this stub, so every row seems to lie in the first split; the real
        /// grid reports the index of the split that holds the row.
        /// </summary>
        public int Split => 0;
        public Style CellStyle { get; }
    }

    public class FetchCellStyleEventArgs : EventArgs
    {
        public FetchCellStyleEventArgs(int row, int col, C1DisplayColumn column, Style cellStyle, CellStyleFlag condition)
        { Row = row; Col = col; Column = column; CellStyle = cellStyle; Condition = condition; }
        public int Row { get; }
        public int Col { get; }
        /// <summary>
        /// Fixed at 0 here as well, unlike the real grid, which gives the split of the cell.
        /// </summary>
        public int Split => 0;
        public C1DisplayColumn Column { get; }
        public Style CellStyle { get; }
        public CellStyleFlag Condition { get; }
    }

    public class FetchCellTipsEventArgs : EventArgs
    {
        public FetchCellTipsEventArgs(int row, int colIndex, C1DisplayColumn column, string cellTip) { Row = row; ColIndex = colIndex; Column = column; CellTip = cellTip; }
        public int Row { get; }
        public int ColIndex { get; }
        /// <summary>
        /// Always 0 here; the real grid gives the split under the tip.
        /// </summary>
        public int SplitIndex => 0;
        public C1DisplayColumn Column { get; }
        public string CellTip { get; set; }
        public bool FullyDisplayed { get; set; }
        public Style TipStyle { get; } = new Style();
    }

    public class OwnerDrawCellEventArgs : EventArgs
    {
        public OwnerDrawCellEventArgs(int row, int col, C1DisplayColumn column, Graphics graphics, Rectangle cellRect, Style style, string text)
        { Row = row; Col = col; Column = column; Graphics = graphics; CellRect = cellRect; Style = style; Text = text; }
        public int Row { get; }
        public int Col { get; }
        /// <summary>
        /// Always 0 here; the real grid gives the split being drawn.
        /// </summary>
        public int Split => 0;
        public C1DisplayColumn Column { get; }
        public Graphics Graphics { get; }
        public Rectangle CellRect { get; }
        public Style Style { get; }
        public string Text { get; set; }
        public bool Handled { get; set; }
    }

    public class ErrorEventArgs : EventArgs
    {
        public ErrorEventArgs(Exception exception) { Exception = exception; }
        public Exception Exception { get; }
        public bool Handled { get; set; }
        public bool Continue { get; set; }
    }

    public class UnboundColumnFetchEventArgs : EventArgs
    {
        public UnboundColumnFetchEventArgs(int row, int col, C1DataColumn column) { Row = row; Col = col; Column = column; }
        public int Row { get; }
        public int Col { get; }
        public C1DataColumn Column { get; }
        public object Value { get; set; }
    }

    public delegate void ColEventHandler(object sender, ColEventArgs e);
    public delegate void BeforeColUpdateEventHandler(object sender, BeforeColUpdateEventArgs e);
    public delegate void BeforeColEditEventHandler(object sender, BeforeColEditEventArgs e);
    public delegate void ColResizeEventHandler(object sender, ColResizeEventArgs e);
    public delegate void ColMoveEventHandler(object sender, ColMoveEventArgs e);
    public delegate void RowColChangeEventHandler(object sender, RowColChangeEventArgs e);
    public delegate void CancelEventHandler(object sender, CancelEventArgs e);
    public delegate void SplitEventHandler(object sender, SplitEventArgs e);
    public delegate void FetchRowStyleEventHandler(object sender, FetchRowStyleEventArgs e);
    public delegate void FetchCellStyleEventHandler(object sender, FetchCellStyleEventArgs e);
    public delegate void FetchCellTipsEventHandler(object sender, FetchCellTipsEventArgs e);
    public delegate void OwnerDrawCellEventHandler(object sender, OwnerDrawCellEventArgs e);
    public delegate void ErrorEventHandler(object sender, ErrorEventArgs e);
    public delegate void UnboundColumnFetchEventHandler(object sender, UnboundColumnFetchEventArgs e);
}
