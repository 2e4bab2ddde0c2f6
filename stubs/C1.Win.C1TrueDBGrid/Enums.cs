// Stand-in for ComponentOne C1.Win.C1TrueDBGrid: the enumerations the parts name.
namespace C1.Win.C1TrueDBGrid
{
    public enum AlignHorzEnum { General, Near, Center, Far, Justify }
    public enum AlignVertEnum { Top, Center, Bottom }
    public enum BorderTypeEnum { None, Flat, Raised, Inset, Groove, Fillet, Double, Simple, RaisedBevel, InsetBevel, SolidBorder, NoBorders = None }
    public enum VisualStyle { Custom, System, Office2007Blue, Office2007Silver, Office2007Black, Office2010Blue, Office2010Silver, Office2010Black }
    public enum GradientModeEnum { None, Horizontal, Vertical, ForwardDiagonal, BackwardDiagonal, Radial, HorizontalCenter, VerticalCenter, DiagonalBackward }
    public enum MarqueeEnum { DottedCellBorder, SolidCellBorder, HighlightCell, HighlightRow, HighlightRowRaiseCell, NoMarquee, FloatingEditor, DottedRowBorder }
    public enum MultiSelectEnum { None, Simple, Extended }
    public enum DataViewEnum { Normal, Inverted, Form, GroupBy, MultipleLines, Hierarchical }
    public enum FlatModeEnum { Standard, Flat, Popup, System }
    public enum ForeGroundPicturePositionEnum { Near, Far, LeftOfText, RightOfText, TopOfText, BottomOfText, PictureOnly, TopLeft }
    public enum TextWrapping { Inherit, None, NoWrap, Wrap, WordWrap, Character, VerticalRowFit, Normal, WrapChar, Clip }
    public enum RowSizingEnum { None, AllRows, IndividualRows }
    public enum CellTipEnum { NoCellTips, Anchored, Floating }
    public enum LineStyleEnum { None, Single, Double, Raised, Inset }
    public enum ExposeCellModeEnum { ScrollOnSelect, ScrollOnEdit, ScrollNever }
    public enum BackgroundPictureDrawModeEnum { Centered, Stretch, Tile, CenterAlignedPreserveAspect }
    [System.Flags]
    public enum CellStyleFlag { NormalCell = 0, CurrentCell = 1, MarqueeRow = 2, UpdatedCell = 4, SelectedRow = 8, AllCells = 15 }
    public enum DirectionAfterEnterEnum { MoveNone, MoveRight, MoveDown }
    public enum ColumnMergeEnum { None, Free, Restricted }
    public enum RowTypeEnum { DataRow, CaptionRow, FooterRow, GroupRow }
    public enum TabActionEnum { ControlNavigation, ColumnNavigation, GridNavigation }
    public enum PointAtEnum { AtNone, AtCaption, AtSplitHeader, AtSplitSizeBox, AtRowSelect, AtRowSize, AtColumnHeader, AtColumnFooter, AtColumnSize, AtDataArea, AtGroupArea, AtGroupHeader, AtFilterBar }
    public enum SortDirEnum { None, Ascending, Descending }
    public enum PresentationEnum { Normal, CheckBox, ComboBox, SortedComboBox, RadioButton }
}
