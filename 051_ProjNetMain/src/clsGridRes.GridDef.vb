' Applies and refreshes the look and behaviour of the C1TrueDBGrid held in gridMain. refresh
' reloads the grid and every drop-down in dicGridDropDownRes, reapplies the resize lock, then
' raises refreshGridAfterEdit. gridDefInit, gridDefInitSystem and gridDefWidth all read per-column
' widths and heights from the "ColumnLayout" table in lds. Each adds a row for any column it
' cannot find and sets flagSaveLayout so the new layout can be saved. Most steps sit in their own
' Try block and swallow exceptions, so one failing setting does not stop the ones after it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports C1.Win.C1FlexGrid
Imports AxADSOCXLib
Imports ADODB
Imports C1.Win.C1TrueDBGrid
Imports System


Partial Public Class clsGridRes

    ''' <summary>
    ''' The grid this class styles, refreshes and locks; WithEvents lets Handles clauses in the
    ''' class bind to its events.
    ''' </summary>
    Private WithEvents gridMain As C1TrueDBGrid

#Disable Warning BC42105 ' Function does not return a value on all code paths

    ''' <summary>
    ''' Turns user resizing of rows and of every column in split 0 on or off, depending on the
    ''' current user's resize setting.
    ''' </summary>
    Friend Sub lockGrid()
        Dim lock As Boolean
        Try
            ' A currentLockResize of 0 enables resizing and any other value disables it; if
            ' reading the setting throws, lock keeps its default False and resizing ends up
            ' disabled.
            If cUser.currentLockResize = 0 Then lock = True Else lock = False

        Catch ex As Exception

        End Try

        ' Rows and columns get the same setting: with lock True, any row can be resized and every
        ' display column allows sizing.
        Try
            If lock Then
                gridMain.AllowRowSizing = RowSizingEnum.AllRows
            Else
                gridMain.AllowRowSizing = RowSizingEnum.None
            End If

            Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn
            ' Only split 0 is touched; columns in other splits keep their sizing setting.
            For Each col In gridMain.Splits(0).DisplayColumns
                col.AllowSizing = lock
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Always returns 1. Each stage has its own Try, so a failed reload still lets the drop-downs
    ''' refresh, the lock be reapplied and the event be raised.
    ''' </summary>
    Public Function refresh() As Long
        refresh = 1
        Try
            loadGridRes(gridMain, False)
        Catch ex As Exception

        End Try

        ' Only drop-down errors are shown to the user through msgBoxComm; failures in the other
        ' stages are silent.
        Try
            Dim i As Integer

            Dim key As String
            Dim dropDownRes As clsGridDropDownRes
            ' Walks the dictionary by index from 0 to Count - 1, so an empty dictionary skips the
            ' loop.
            For i = 0 To dicGridDropDownRes.Count - 1 Step 1
                key = dicGridDropDownRes.Keys(i)
                ' Entries with an empty key are skipped and not refreshed.
                If key <> "" Then
                    dropDownRes = dicGridDropDownRes.Item(key)
                    dropDownRes.refresh()
                End If


            Next
        Catch ex As Exception
            ' The first exception ends the loop, so drop-downs after the failing one are not
            ' refreshed in this call.
            cLog.msgBoxComm(ex, True)
        End Try

        ' Runs after the reload, so sizing flags set during the reload are overridden by the
        ' user's resize setting.
        Try
            Call lockGrid()
        Catch ex As Exception

        End Try

        ' Raised last, so listeners see the grid after reload, drop-down refresh and locking.
        Try
            RaiseEvent refreshGridAfterEdit()
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' col is the display column's key in split 0; an unknown key throws inside the Try and is
    ''' ignored, leaving visibility unchanged.
    ''' </summary>
    Friend Sub setColumnVisible(col As String, vis As Boolean)

        Try
            gridMain.Splits(0).DisplayColumns(col).Visible = vis

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Forwards a touch-input position as the updateAfterTouchInput event; exceptions thrown by
    ''' handlers are swallowed here.
    ''' </summary>
    Friend Sub callUpdateAfterTouchInput(ByVal row As Integer, ByVal col As Integer)
        Try
            RaiseEvent updateAfterTouchInput(row, col)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Calls getItem first for the grid as a whole, then once for each display column of split 0.
    ''' It always returns 1; the results of getItem are not checked.
    ''' </summary>
    Private Function loadGridRes(grid As C1TrueDBGrid, firstCall As Boolean) As Integer

        loadGridRes = 1


        Try
            Dim succ As Long
            ' The grid-level call has its own Try, so a failure there does not stop the per-column
            ' calls below.
            succ = getItem(grid)
        Catch ex As Exception

        End Try

        Try
            Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn
            ' A failure on one column ends this loop, and the columns after it are not processed.
            For Each col In grid.Splits(0).DisplayColumns
                Dim succ As Long
                succ = getItem(col)
            Next
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Gives a grid its full default look: column sizes from the layout table, alignment by data
    ''' type, selection, highlight and current-cell styles, and caption, heading and filter-bar
    ''' colours. It also sets editing and navigation flags and the default fonts. Each colour
    ''' setting with value 0 falls back to a fixed built-in colour. Returns 1 in all cases; errors
    ''' are reported with resName.
    ''' </summary>
    Private Function gridDefInit(ByVal grid As C1TrueDBGrid) As Long

        gridDefInit = 1
        Dim gradientModeGrid As GradientModeEnum
        Dim flagAutoSize As Boolean

        Dim flagMenuColList = False
        Dim colMoveList As SortedDictionary(Of Integer, clsColMove) = New SortedDictionary(Of Integer, clsColMove)

        Dim flagColMove As Boolean
        Dim flagAllowRowColHeaderSizing As Boolean

        flagColMove = False
        flagAllowRowColHeaderSizing = False
        flagMenuColList = False
        Try

            ' If reading the shared gradient mode throws, BackwardDiagonal is used for the grid,
            ' caption and heading gradients below.
            Try
                gradientModeGrid = modConnBuilder.gradientModeGrid
            Catch ex As Exception
                gradientModeGrid = GradientModeEnum.BackwardDiagonal
            End Try

            Try
                Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn
                ' Width and Height of -1 in the layout table mean "not set" and leave the column
                ' to auto-size. For example, a stored width of 120 sets Width to 120 and skips
                ' AutoSize. A stored -1 lets AutoSize run; an auto width of 25 with MinWidth 40 is
                ' then raised to 40.
                For Each col In grid.Splits(0).DisplayColumns
                    flagAutoSize = True
                    Try
                        Dim width, height As Integer
                        Dim colName As String
                        Dim row As DataRow
                        width = 0
                        ' Columns without a DataField are keyed by their Caption, so two unbound
                        ' columns with the same caption share one layout row.
                        colName = col.DataColumn.DataField
                        If colName = "" Then colName = col.DataColumn.Caption
                        ' Rows.Find searches the table's primary key, so "ColumnLayout" must have
                        ' the column name as its key.
                        row = lds.Tables("ColumnLayout").Rows.Find(colName)
                        ' A new column gets a row with -1 sizes and its current position as
                        ' Ordinal. Setting flagSaveLayout marks the layout as changed so it can be
                        ' stored.
                        If IsNothing(row) Then
                            row = lds.Tables("ColumnLayout").NewRow
                            row("Column") = colName
                            row("Width") = -1
                            row("Height") = -1
                            row("Ordinal") = grid.Splits(0).DisplayColumns.IndexOf(col.DataColumn)
                            lds.Tables("ColumnLayout").Rows.Add(row)
                            flagSaveLayout = True
                        End If
                        ' A row read from the table whose Width or Height cannot be converted to
                        ' Integer throws here; that column is then left to auto-size.
                        If Not IsNothing(row) Then
                            width = row.Item("Width")
                            If width > 0 Then
                                col.Width = width
                                flagAutoSize = False
                            End If
                            height = row.Item("Height")
                            If height > 0 Then col.Height = height
                        End If

                    Catch ex As Exception

                    End Try

                    ' Runs when no positive stored width was applied, including when the layout
                    ' lookup itself failed.
                    If flagAutoSize Then
                        col.AutoSize()
                        ' A MinWidth of 0 means no lower limit, so the auto width is kept as is.
                        If col.MinWidth > 0 Then
                            If col.Width < col.MinWidth Then
                                col.Width = col.MinWidth
                            End If
                        End If
                    End If
                    col.Style.Wrap = getWrapMode()
                    ' Value-type columns such as numbers and dates are right-aligned with an
                    ' ellipsis. Reference-type columns such as strings are left-aligned and
                    ' trimmed by character.
                    If col.DataColumn.DataType.IsValueType Then
                        col.Style.HorizontalAlignment = AlignHorzEnum.Far
                        col.Style.Trimming = StringTrimming.EllipsisCharacter
                    Else
                        col.Style.HorizontalAlignment = AlignHorzEnum.Near
                        col.Style.Trimming = StringTrimming.Character
                    End If
                    col.HeadingStyle.ResetWrapText()
                    col.HeadingStyle.Trimming = StringTrimming.EllipsisCharacter
                    col.HeadingStyle.HorizontalAlignment = AlignHorzEnum.Center
                    ' In inverted and form views, cells and headings of every column are
                    ' justified, overriding the type-based alignment just set.
                    If grid.DataView = DataViewEnum.Inverted Then

                        col.Style.HorizontalAlignment = AlignHorzEnum.Justify
                        col.HeadingStyle.HorizontalAlignment = AlignHorzEnum.Justify

                    Else

                        If grid.DataView = DataViewEnum.Form Then

                            col.Style.HorizontalAlignment = AlignHorzEnum.Justify

                            col.HeadingStyle.HorizontalAlignment = AlignHorzEnum.Justify

                        End If

                    End If
                    col.GroupHeaderStyle.Wrap = TextWrapping.Wrap
                    col.GroupHeaderStyle.HorizontalAlignment = AlignHorzEnum.Center
                    col.GroupHeaderStyle.Trimming = StringTrimming.EllipsisCharacter

                Next
            Catch ex As Exception

            End Try

            ' If gridDirectionAfterEnter cannot be assigned, Enter moves the cursor to the right.
            Try

                grid.DirectionAfterEnter = gridDirectionAfterEnter

            Catch ex As Exception
                grid.DirectionAfterEnter = DirectionAfterEnterEnum.MoveRight
            End Try

            ' Sorting and column selection follow the same flag, so they are on or off together.
            grid.AllowSort = flagAllowColSort
            grid.AllowColSelect = flagAllowColSort ' Deaktiviert
            grid.Splits(0).AllowColSelect = flagAllowColSort ' Deaktiviert

            grid.AllowRowSelect = True
            grid.MultiSelect = MultiSelectEnum.Extended
            grid.SelectedStyle.ForeColor = Color.Black
            ' A nonzero gridSelectedRowColor counts as True here, so this behaves like the "<> 0"
            ' tests below. Color.FromArgb reads the value as a full 32-bit ARGB colour, alpha
            ' included.
            If gridSelectedRowColor Then
                grid.SelectedStyle.BackColor = Color.FromArgb(gridSelectedRowColor)
            Else
                grid.SelectedStyle.BackColor = Color.LightSkyBlue
            End If

            grid.SelectedStyle.GradientMode = GradientModeEnum.None

            grid.HighLightRowStyle.ForeColor = Color.Blue
            ' As with every colour setting in this method, 0 means "not configured" and selects
            ' the fixed default.
            If gridHighlightRowColor <> 0 Then
                grid.HighLightRowStyle.BackColor = Color.FromArgb(gridHighlightRowColor)
            Else
                grid.HighLightRowStyle.BackColor = Color.Cyan
            End If

            grid.HighLightRowStyle.GradientMode = GradientModeEnum.None

            grid.MarqueeStyle = MarqueeEnum.SolidCellBorder
            grid.SelectedStyle.Wrap = getWrapMode()

            ' Style for the cell under the cursor only. It adds a double border on top of the row
            ' highlight and selection styles.
            Dim cStyle As New C1.Win.C1TrueDBGrid.Style
            ' Roter Rahmen
            cStyle.GradientMode = GradientModeEnum.None
            If gridSelectedCellColor Then
                cStyle.BackColor = Color.FromArgb(gridSelectedCellColor)
            Else
                cStyle.BackColor = Color.LightCyan
            End If
            cStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Double
            cStyle.Borders.Color = Color.Red
            cStyle.Wrap = getWrapMode()
            cStyle.Trimming = StringTrimming.EllipsisCharacter
            ' The style is bound to the CurrentCell flag, so it moves with the cursor and applies
            ' to no other cell.
            grid.AddCellStyle(CellStyleFlag.CurrentCell, cStyle)

            ' Called after the per-column wrap settings, so columns are extended with word wrap
            ' already set.
            grid.MultiLineExtendColumns()
            grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
            grid.BorderStyle = BorderStyle.None
            grid.BackColor = MainBackColor

            ' Grid body, caption, split caption and headings all share one gradient mode. Each of
            ' them has its own pair of colours.
            grid.Style.GradientMode = gradientModeGrid
            grid.Style.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.None
            grid.Style.Wrap = getWrapMode()
            grid.Style.BackColor = Color.WhiteSmoke
            grid.Style.BackColor2 = Color.WhiteSmoke
            grid.CaptionStyle.GradientMode = gradientModeGrid
            ' The caption colours are in a separate Try, so a bad colour value leaves the earlier
            ' settings and lets the rest of the method run.
            Try
                If gridCaptionBackColor <> 0 Then
                    grid.CaptionStyle.BackColor = Color.FromArgb(gridCaptionBackColor)
                Else
                    grid.CaptionStyle.BackColor = Color.SteelBlue
                End If
                If gridCaptionBackColor2 <> 0 Then
                    grid.CaptionStyle.BackColor2 = Color.FromArgb(gridCaptionBackColor2)
                Else
                    grid.CaptionStyle.BackColor2 = Color.WhiteSmoke
                End If

            Catch ex As Exception

            End Try

            grid.CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised
            grid.CaptionStyle.HorizontalAlignment = AlignHorzEnum.Center
            grid.CaptionStyle.Trimming = StringTrimming.EllipsisCharacter
            grid.CaptionStyle.Wrap = TextWrapping.WordWrap


            grid.Splits(0).CaptionStyle.GradientMode = gradientModeGrid
            Try
                If gridSplitCaptionBackColor <> 0 Then
                    grid.Splits(0).CaptionStyle.BackColor = Color.FromArgb(gridSplitCaptionBackColor)
                Else
                    grid.Splits(0).CaptionStyle.BackColor = Color.SkyBlue
                End If
                If gridSplitCaptionBackColor2 <> 0 Then
                    grid.Splits(0).CaptionStyle.BackColor2 = Color.FromArgb(gridSplitCaptionBackColor2)
                Else
                    grid.Splits(0).CaptionStyle.BackColor2 = Color.WhiteSmoke
                End If

            Catch ex As Exception

            End Try

            grid.Splits(0).CaptionStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised
            grid.Splits(0).CaptionStyle.HorizontalAlignment = AlignHorzEnum.Center
            grid.Splits(0).CaptionStyle.Trimming = StringTrimming.EllipsisCharacter
            grid.Splits(0).CaptionStyle.Wrap = TextWrapping.WordWrap

            grid.Splits(0).HeadingStyle.GradientMode = gradientModeGrid
            Try
                If gridHeaderBackColor <> 0 Then
                    grid.Splits(0).HeadingStyle.BackColor = Color.FromArgb(gridHeaderBackColor)
                Else
                    grid.Splits(0).HeadingStyle.BackColor = Color.SkyBlue
                End If

                If gridHeaderBackColor2 <> 0 Then
                    grid.Splits(0).HeadingStyle.BackColor2 = Color.FromArgb(gridHeaderBackColor2)
                Else
                    grid.Splits(0).HeadingStyle.BackColor2 = Color.WhiteSmoke
                End If

            Catch ex As Exception

            End Try

            grid.Splits(0).HeadingStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised
            grid.Splits(0).HeadingStyle.HorizontalAlignment = AlignHorzEnum.Center
            grid.Splits(0).HeadingStyle.Wrap = TextWrapping.WordWrap
            grid.Splits(0).HeadingStyle.Trimming = StringTrimming.EllipsisCharacter

            ' The grid-wide heading takes the same colour pair as split 0's heading, so both
            ' levels look the same.
            grid.HeadingStyle.GradientMode = gradientModeGrid
            Try
                If gridHeaderBackColor <> 0 Then
                    grid.HeadingStyle.BackColor = Color.FromArgb(gridHeaderBackColor)
                Else
                    grid.HeadingStyle.BackColor = Color.SkyBlue
                End If

                If gridHeaderBackColor2 <> 0 Then
                    grid.HeadingStyle.BackColor2 = Color.FromArgb(gridHeaderBackColor2)
                Else
                    grid.HeadingStyle.BackColor2 = Color.WhiteSmoke
                End If

            Catch ex As Exception

            End Try

            grid.HeadingStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised
            grid.HeadingStyle.Wrap = TextWrapping.WordWrap
            grid.HeadingStyle.HorizontalAlignment = AlignHorzEnum.Center
            grid.HeadingStyle.Trimming = StringTrimming.EllipsisCharacter

            ' Soll kein Farbverlauf sein, der ist sonst zu leicht
            grid.FilterBarStyle.GradientMode = GradientModeEnum.None
            ' The filter watermark is styled with the same colours as the filter bar, so an empty
            ' filter cell does not stand out.
            grid.FilterWatermarkStyle.GradientMode = GradientModeEnum.None

            ' A single configured colour affects both the filter bar and the watermark.
            If gridFilterBarColor <> 0 Then

                grid.FilterBarStyle.BackColor = Color.FromArgb(gridFilterBarColor)
                grid.FilterWatermarkStyle.BackColor = Color.FromArgb(gridFilterBarColor)

            Else

                grid.FilterBarStyle.BackColor = Color.Yellow
                grid.FilterWatermarkStyle.BackColor = Color.Yellow

            End If

            If gridFilterBarColor2 <> 0 Then

                grid.FilterBarStyle.BackColor2 = Color.FromArgb(gridFilterBarColor2)
                grid.FilterWatermarkStyle.BackColor2 = Color.FromArgb(gridFilterBarColor2)

            Else

                grid.FilterBarStyle.BackColor2 = Color.WhiteSmoke
                grid.FilterWatermarkStyle.BackColor2 = Color.WhiteSmoke

            End If

            ' Grouped rows clip their text instead of wrapping, unlike captions and headings.
            grid.GroupStyle.Wrap = TextWrapping.Clip
            grid.GroupStyle.HorizontalAlignment = AlignHorzEnum.Center
            grid.GroupStyle.Trimming = StringTrimming.EllipsisCharacter
            ' Even rows get a flat light-yellow background, so they alternate with the WhiteSmoke
            ' body style set above.
            grid.EvenRowStyle.GradientMode = GradientModeEnum.None
            grid.EvenRowStyle.BackColor = Color.LightYellow

            ' Cells can be edited, and edits are committed when the grid loses focus. Adding and
            ' deleting rows stay disabled.
            grid.AllowUpdate = True
            grid.AllowUpdateOnBlur = True


            ' flagColMove is set False above and never changed, so column moving is always off
            ' here.
            grid.AllowAddNew = False
            grid.AllowColMove = flagColMove
            grid.Splits(0).AllowColMove = flagColMove
            grid.AllowDelete = False

            ' Tab and arrow keys move between cells, and the cursor does not wrap to the next row
            ' at the end of a row.
            grid.TabAction = TabActionEnum.GridNavigation

            grid.WrapCellPointer = False
            grid.AllowArrows = True

            ' Row sizing is turned on here for every row. A later lockGrid call replaces this with
            ' the user's resize setting.
            grid.Splits(0).AllowRowSizing = RowSizingEnum.AllRows
            grid.AllowRowSizing = RowSizingEnum.AllRows

            ' Font size order: a positive defaultGridFontSize wins. Otherwise the size already in
            ' defFontSize is kept, or taken from the grid's current font when it is 0. For
            ' example, no default, defFontSize 0 and a grid font of 9 give 9; a maxGridFontSize of
            ' 8 then cuts it to 8.
            If defaultGridFontSize > 0 Then
                defFontSize = defaultGridFontSize
            Else
                If defFontSize = 0 Then defFontSize = grid.Style.Font.Size
            End If
            ' A max of 0 or less means no cap.
            If maxGridFontSize > 0 Then
                If defFontSize > maxGridFontSize Then
                    defFontSize = maxGridFontSize
                End If
            End If

            ' Heading font size follows the same rules, using its own default and maximum
            ' settings.
            If defaultGridCapFontSize > 0 Then
                defCapFontSize = defaultGridCapFontSize
            Else
                If defCapFontSize = 0 Then defCapFontSize = grid.HeadingStyle.Font.Size
            End If
            If maxGridCapFontSize > 0 Then
                If defCapFontSize > maxGridCapFontSize Then
                    defCapFontSize = maxGridCapFontSize
                End If
            End If

            ' New fonts keep the grid's current font family and change only the size.
            grid.Style.Font = New Font(grid.Style.Font.Name, defFontSize)
            grid.HeadingStyle.Font = New Font(grid.HeadingStyle.Font.Name, defCapFontSize)


        Catch ex As Exception
            ' Any exception outside the inner Try blocks ends the method, so settings after the
            ' failing line are not applied.
            Call cLog.msgBoxComm(ex, "GridDefInit : " & resName, True)

        End Try

    End Function
    ''' <summary>
    ''' Lighter setup for system grids. It applies the layout-table sizes, auto-sizing, wrap mode
    ''' and justified alignment in inverted and form views. It also sets the gradient mode, turns
    ''' off add, move and delete, and sets fonts. Colours and alignment by data type are not set.
    ''' Always returns 1.
    ''' </summary>
    Private Function gridDefInitSystem(ByVal grid As C1TrueDBGrid) As Long

        gridDefInitSystem = 1

        Dim flagAutoSize As Boolean
        Try

            Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn
            ' Only the layout lookup is in a per-column Try. An exception in the styling below
            ' ends the whole loop and jumps to the error report.
            For Each col In grid.Splits(0).DisplayColumns
                flagAutoSize = True
                Try
                    Dim width, height As Integer

                    Dim colName As String
                    Dim row As DataRow

                    width = 0
                    colName = col.DataColumn.DataField
                    If colName = "" Then colName = col.DataColumn.Caption
                    row = lds.Tables("ColumnLayout").Rows.Find(colName)

                    ' Missing columns are added just as in gridDefInit, with -1 sizes and their
                    ' display position as Ordinal.
                    If IsNothing(row) Then
                        row = lds.Tables("ColumnLayout").NewRow
                        row("Column") = colName
                        row("Width") = -1
                        row("Height") = -1
                        row("Ordinal") = grid.Splits(0).DisplayColumns.IndexOf(col.DataColumn)
                        lds.Tables("ColumnLayout").Rows.Add(row)
                        flagSaveLayout = True
                    End If
                    If Not IsNothing(row) Then

                        width = row.Item("Width")

                        If width > 0 Then
                            col.Width = width
                            flagAutoSize = False
                        End If

                        height = row.Item("Height")

                        If height > 0 Then col.Height = height
                    End If
                Catch ex As Exception

                End Try

                ' Auto-sizing and the MinWidth lower limit work the same as in gridDefInit.
                If flagAutoSize Then
                    col.AutoSize()
                    If col.MinWidth > 0 Then
                        If col.Width < col.MinWidth Then
                            col.Width = col.MinWidth
                        End If
                    End If
                End If

                ' Headings are centred, except in inverted and form views, where cells and
                ' headings are justified.
                col.Style.Wrap = getWrapMode()
                col.HeadingStyle.HorizontalAlignment = AlignHorzEnum.Center

                If grid.DataView = DataViewEnum.Inverted Then

                    col.Style.HorizontalAlignment = AlignHorzEnum.Justify
                    col.HeadingStyle.HorizontalAlignment = AlignHorzEnum.Justify

                Else

                    If grid.DataView = DataViewEnum.Form Then

                        col.Style.HorizontalAlignment = AlignHorzEnum.Justify
                        col.HeadingStyle.HorizontalAlignment = AlignHorzEnum.Justify

                    End If

                End If

            Next

            ' MultiLineExtendColumns runs only after all columns have their wrap mode.
            grid.SelectedStyle.Wrap = getWrapMode()
            grid.MultiLineExtendColumns()

            ' Falls back to BackwardDiagonal if the gradient mode cannot be applied.
            Try
                grid.Style.GradientMode = gradientModeGrid
            Catch ex As Exception
                grid.Style.GradientMode = GradientModeEnum.BackwardDiagonal
            End Try

            grid.AllowAddNew = False
            grid.AllowColMove = False
            grid.AllowDelete = False


            ' Same font size rules as gridDefInit, but no maximum is applied here, so a larger
            ' size from the grid or the default is kept.
            If defaultGridFontSize > 0 Then
                defFontSize = defaultGridFontSize
            Else
                If defFontSize = 0 Then defFontSize = grid.Style.Font.Size
            End If

            If defaultGridCapFontSize > 0 Then
                defCapFontSize = defaultGridCapFontSize
            Else
                If defCapFontSize = 0 Then defCapFontSize = grid.HeadingStyle.Font.Size
            End If

            ' Only the size changes; each style keeps its font family.
            grid.Style.Font = New Font(grid.Style.Font.Name, defFontSize)
            grid.HeadingStyle.Font = New Font(grid.HeadingStyle.Font.Name, defCapFontSize)


        Catch ex As Exception
            Call cLog.msgBoxComm(ex, "GridDefInitSystem : " & resName, True)
        End Try


    End Function

    ''' <summary>
    ''' Applies only the stored widths and heights from the layout table to split 0's columns.
    ''' Nothing is auto-sized. Missing columns get a new row, and an error is reported with resName.
    ''' Always returns 1.
    ''' </summary>
    Private Function gridDefWidth(ByVal grid As C1TrueDBGrid) As Long
        gridDefWidth = 1

        Dim flagAutoSize As Boolean

        Try
            Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn
            For Each col In grid.Splits(0).DisplayColumns
                flagAutoSize = True
                Try
                    Dim width, height As Integer

                    Dim colName As String
                    Dim row As DataRow

                    width = 0
                    colName = col.DataColumn.DataField
                    If colName = "" Then colName = col.DataColumn.Caption
                    ' Keyed the same way as the other methods: DataField, or Caption if it is
                    ' empty.
                    row = lds.Tables("ColumnLayout").Rows.Find(colName)

                    ' Width and Height are applied only when positive; -1 leaves the column's
                    ' current size unchanged.
                    If Not IsNothing(row) Then

                        width = row.Item("Width")

                        If width > 0 Then
                            col.Width = width
                            flagAutoSize = False
                        End If

                        height = row.Item("Height")
                        If height > 0 Then col.Height = height

                    Else
                        ' Unlike the other two methods, the new row gets Ordinal -1 instead of the
                        ' column's position. It still sets flagSaveLayout, so the layout can be
                        ' saved.
                        row = lds.Tables("ColumnLayout").NewRow
                        row("Column") = colName
                        row("Width") = -1
                        row("Height") = -1
                        row("Ordinal") = -1

                        lds.Tables("ColumnLayout").Rows.Add(row)
                        flagSaveLayout = True

                    End If
                Catch ex As Exception

                End Try
            Next

        Catch ex As Exception
            cLog.msgBoxComm(ex, "GridDefWidth : " & resName, True)
        End Try
    End Function


End Class
