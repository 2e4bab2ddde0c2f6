' Connects the grid's events to the resource tables and to the layout and settings flags of
' clsGridRes. addResourceTable builds or completes the Columns and Grid tables, whose rows getRow
' returns to the handlers, holding per-column rights, font data and other settings. Column resizes
' record visibility rights in those rows. Owner drawing translates cells of language columns, and
' committed edits pass changed texts to res. Handlers set flagSaveLayout and flagSaveSettings,
' which BeforeClose and VisibleChanged act on through saveSettings and saveLayout, and they catch
' and discard their own exceptions.
Imports System.Text
Imports System.Windows.Forms
Imports C1.Win.C1TrueDBGrid
Imports System.Drawing

Imports ADODB
Imports DAO

Imports projTpyParser

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Util
Imports C1.Win.C1FlexGrid.Extended

Imports ProjStyleIcons
Imports System.ComponentModel


Partial Public Class clsGridRes
#Region "Events"


#End Region



#Region "Klassenvariablen"

#End Region

#Region "Klassenfunktionen"


    ''' <summary>
    ''' Ensures ds holds a "Columns" and a "Grid" table with all the attribute columns used here,
    ''' adding only what is missing so an existing table keeps its rows and any extra columns. Each
    ''' block runs in its own Try, so a failure while preparing Columns does not stop Grid from
    ''' being prepared; errors are discarded and the function returns 0 in every case.
    ''' </summary>
    Private Function addResourceTable() As Long

        Dim ta As DataTable
        Dim col As DataColumn
        Dim tab() As DataColumn
        ' A one-element key array, filled with the key column of whichever table is being
        ' prepared; both blocks reuse it.
        tab = New DataColumn(0) {}

        addResourceTable = 0

#Region "Columns"
        Try
            Dim tabName As String
            tabName = "Columns"
            ' Reusing an existing table makes repeated calls harmless; a new table is only added
            ' to ds at the end, after its schema is complete.
            If Not ds.Tables.Contains(tabName) Then
                ta = New DataTable(tabName)
            Else
                ta = ds.Tables.Item(tabName)
            End If

            If Not ta.Columns.Contains("DataField") Then
                col = New DataColumn("DataField")
                ' Attribute mapping makes the value serialize as an XML attribute of the row
                ' element, not a child element, when the DataSet is written as XML.
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("KeyCaption") Then
                col = New DataColumn("KeyCaption")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If
            If Not ta.Columns.Contains("Caption") Then
                col = New DataColumn("Caption")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("BackColor") Then
                col = New DataColumn("BackColor")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("BackColor2") Then
                col = New DataColumn("BackColor2")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("LockedUserRights") Then
                col = New DataColumn("LockedUserRights")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If
            If Not ta.Columns.Contains("VisibleUserRights") Then
                col = New DataColumn("VisibleUserRights")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If
            If Not ta.Columns.Contains("DropDownTable") Then
                col = New DataColumn("DropDownTable")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("LanguageKey") Then
                col = New DataColumn("LanguageKey")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("TabStops") Then
                col = New DataColumn("TabStops")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If
            If Not ta.Columns.Contains("AlignColumn") Then
                col = New DataColumn("AlignColumn")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If


            If Not ta.Columns.Contains("Property") Then
                col = New DataColumn("Property")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If


            ' DataField becomes the primary key only when no key exists yet, which lets rows be
            ' found by data field name and rejects a second row for the same field.
            If ta.PrimaryKey.Count = 0 Then
                col = ta.Columns.Item("DataField")
                tab(0) = col
                ta.PrimaryKey = tab
            End If

            ' Added last, so a new table that failed halfway through its schema never reaches ds.
            If Not ds.Tables.Contains(tabName) Then
                ds.Tables.Add(ta)
            End If

        Catch
        End Try

#End Region

#Region "Grid"
        ' Same pattern for the grid-level table, keyed by grid name instead of data field.
        Try


            Dim tabName As String
            tabName = "Grid"
            If Not ds.Tables.Contains(tabName) Then
                ta = New DataTable(tabName)
            Else
                ta = ds.Tables.Item(tabName)
            End If

            ' Name
            If Not ta.Columns.Contains("Name") Then
                col = New DataColumn("Name")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("KeyCaption") Then
                col = New DataColumn("KeyCaption")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If
            If Not ta.Columns.Contains("Caption") Then
                col = New DataColumn("Caption")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("CaptionBackColor") Then
                col = New DataColumn("CaptionBackColor")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("CaptionBackColor2") Then
                col = New DataColumn("CaptionBackColor2")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("KeySplitCaption") Then
                col = New DataColumn("KeySplitCaption")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("SplitCaption") Then
                col = New DataColumn("SplitCaption")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("SplitCaptionConnectVar") Then
                col = New DataColumn("SplitCaptionConnectVar")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("SplitBackColor") Then
                col = New DataColumn("SplitBackColor")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("SplitBackColor2") Then
                col = New DataColumn("SplitBackColor2")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("HeadBackColor") Then
                col = New DataColumn("HeadBackColor")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("HeadBackColor2") Then
                col = New DataColumn("HeadBackColor2")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If


            If Not ta.Columns.Contains("BackColor") Then
                col = New DataColumn("BackColor")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If


            If Not ta.Columns.Contains("EnabledUserRights") Then
                col = New DataColumn("EnabledUserRights")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If
            If Not ta.Columns.Contains("DataView") Then
                col = New DataColumn("DataView")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("AlternatingRows") Then
                col = New DataColumn("AlternatingRows")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If


            If Not ta.Columns.Contains("Font") Then
                col = New DataColumn("Font")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("Frozen") Then
                col = New DataColumn("Frozen")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("Property") Then
                col = New DataColumn("Property")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            If Not ta.Columns.Contains("LanguageKey") Then
                col = New DataColumn("LanguageKey")
                col.ColumnMapping = MappingType.Attribute
                ta.Columns.Add(col)
            End If

            'primaryKey
            If ta.PrimaryKey.Count = 0 Then
                ' Name is the key, so there is one row per grid name; tab is reused from the
                ' Columns block.
                col = ta.Columns.Item("Name")
                tab(0) = col
                ta.PrimaryKey = tab
            End If

            If Not ds.Tables.Contains(tabName) Then
                ds.Tables.Add(ta)
            End If

        Catch
        End Try
#End Region

    End Function

#End Region

#Region "EventHandler eigene"


    ''' <summary>
    ''' Runs before an edited value is committed. It compares the edited text with the previous
    ''' value to flag a change, and for language columns passes the new text, plus the old one when
    ''' there was one, to res.resStr under the cellText key.
    ''' </summary>
    Private Sub gridMain_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles gridMain.BeforeColUpdate
        Try
            If e Is Nothing Then
                Exit Sub
            End If

            Dim nameCol As String
            Dim result As String
            Dim oldValue As String

            oldValue = ""

            ' If OldValue is Nothing, ToString throws and the outer catch ends the handler, so
            ' neither the change flag nor the resource call happens.
            oldValue = e.OldValue.ToString

            nameCol = ""

            nameCol = e.Column.DataColumn.Text


            ' Only a real text change sets cellValueChanged and raises cellDataChanged; exceptions
            ' from subscribers are swallowed so they do not stop the resource handling below.
            If nameCol <> oldValue Then
                cellValueChanged = True
                Try
                    RaiseEvent cellDataChanged()
                Catch ex As Exception

                End Try
            End If

            ' When handleLangColExtern is set, language columns are left to other code and this
            ' block is skipped.
            If Not handleLangColExtern Then
                ' Columns without a DataField are identified by their caption, the same key rule
                ' OwnerDrawCell and ColResize use.
                Dim keyCol As String = e.Column.DataColumn.DataField
                If keyCol = "" Then
                    keyCol = e.Column.DataColumn.Caption
                End If

                If colLangCol.Contains(keyCol) Then
                    ' Example: editing a language cell from "Start" to "Begin" calls resStr with
                    ' both texts; typing "Begin" into an empty cell calls the two-argument form;
                    ' clearing a cell to "" calls nothing.
                    If nameCol <> "" Then
                        If oldValue <> "" Then
                            If nameCol <> oldValue Then
                                ' überschreibt den alten Eintrag
                                res.resName = subDir
                                result = res.resStr(oldValue, nameCol, clsResourceKeys.cellText)
                            End If

                        Else
                            res.resName = subDir
                            result = res.resStr(nameCol, clsResourceKeys.cellText)
                        End If
                    End If
                End If


            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moving a column only marks the layout as changed; saving happens later in BeforeClose or
    ''' VisibleChanged.
    ''' </summary>
    Private Sub C1TrueDBGrid_ColMove(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColMoveEventArgs) Handles gridMain.ColMove
        Try
            flagSaveLayout = True
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' After a column resize, recalculates the row height in the inverted view and updates the
    ''' column's "VisibleUserRights" entry according to whether the column is now visible.
    ''' </summary>
    Private Sub C1TrueDBGrid_ColResize(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColResizeEventArgs) Handles gridMain.ColResize
        Dim dr As DataRow
        Dim drRow As DataRow
        ' Here res is a local string that hides the class's res object; it first holds the lookup
        ' key, then the stored rights text.
        Dim res As String
        Dim fgd As clsFontGridData

        dr = Nothing
        drRow = Nothing
        res = ""

        Try

            res = e.Column.DataColumn.DataField
            If res = "" Then
                res = e.Column.DataColumn.Caption
            End If

            ' A column keyed "VISIBLE" in any letter case is excluded, as is a column whose lookup
            ' throws; in both cases dr stays Nothing and the rights update below is skipped.
            If res.ToUpper <> "VISIBLE" Then
                dr = getRow("Columns", res, False)


                res = ""
                res = dr.Item("VisibleUserRights").ToString

            Else
                dr = Nothing
                res = ""
            End If
        Catch ex As Exception
            dr = Nothing
            res = ""
        End Try

        Try

            flagSaveLayout = True

            ' In the inverted view fields are shown as rows, so the column height is turned into a
            ' row height.
            If gridMain.DataView = DataViewEnum.Inverted Then


                Dim rowHeight As Integer

                ' Fields starting with "Bezeichnung" divide the height by the caption line count
                ' from the grid's Font entry, or by 2 when none is stored. Example: height 41 with
                ' no count gives CInt(20.5) = 20, because CInt rounds halves to the even value;
                ' with 4 lines a height of 40 gives 10.
                If e.Column.DataColumn.DataField.StartsWith("Bezeichnung") Then
                    drRow = getRow("Grid", grid.Name, False)

                    fgd = New clsFontGridData(drRow.Item("Font"))

                    If fgd.sCapLines = "" Then
                        rowHeight = CInt(e.Column.Height / 2)
                    Else
                        rowHeight = CInt(e.Column.Height / fgd.capLines)
                    End If


                Else
                    rowHeight = e.Column.Height
                End If

                setRowHeight(rowHeight, gridMain)

            End If

            ' A visible column whose rights read "0" or "4096" has them cleared to "", and a
            ' hidden column with no rights gets "0"; any other value is kept. Only these changes
            ' set flagSaveSettings.
            If Not dr Is Nothing Then
                If e.Column.Visible Then
                    Select Case res
                        Case "0"
                            dr.Item("VisibleUserRights") = ""

                            flagSaveSettings = True

                        Case "4096" ' nur admin
                            dr.Item("VisibleUserRights") = ""

                            flagSaveSettings = True
                        Case Else
                            ' nix

                    End Select

                Else
                    If res = "" Then
                        dr.Item("VisibleUserRights") = "0"
                        flagSaveSettings = True

                    End If
                End If

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies the user's new row height to the whole grid through setRowHeight, except in the
    ''' inverted view, where ColResize sets the heights.
    ''' </summary>
    Private Sub C1TrueDBGrid_RowResize(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles gridMain.RowResize

        Try

            flagSaveLayout = True

            Dim g As C1.Win.C1TrueDBGrid.C1TrueDBGrid = CType(sender, C1TrueDBGrid)

            If g.DataView = DataViewEnum.Inverted Then
                Exit Sub
            Else

                Dim rowHeight As Integer
                rowHeight = g.RowHeight

                ' Caps the height so a row leaves 60 pixels beyond the caption. Example: grid
                ' height 400 and caption 20 allow at most 320, so a dragged 350 becomes 320.
                If rowHeight > g.Height - g.CaptionHeight - 60 Then
                    rowHeight = g.Height - g.CaptionHeight - 60
                End If

                setRowHeight(rowHeight, g)

            End If


        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Settings are saved only when flagged, the layout always; separate Try blocks let the layout
    ''' save run even if saving settings fails.
    ''' </summary>
    Private Sub C1TrueDBGrid1_BeforeClose(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles gridMain.BeforeClose
        Try
            If flagSaveSettings Then
                saveSettings()
            End If
        Catch ex As Exception
        End Try

        Try
            saveLayout()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Draws cells itself only for language columns and for columns whose myCellEditor reports tab
    ''' stops; all other cells are left to the grid because e.Handled stays False.
    ''' </summary>
    Private Sub C1TrueDBGrid1_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles gridMain.OwnerDrawCell
        ' This local grid is the sender and hides the class member of the same name.
        Dim grid As C1TrueDBGrid
        Dim flagLanguageCol As Boolean
        Dim flagTabstop As Boolean
        Dim cellEditor As myCellEditor
        Dim bg As Brush
        Dim rect As RectangleF
        Dim img As Image
        Dim td As C1.Win.C1TrueDBGrid.C1DisplayColumn
        Dim s As String
        Dim tabstops() As Single
        Dim sFormat As StringFormat
        flagTabstop = False
        flagLanguageCol = False
        cellEditor = Nothing

        ' Another handler has already drawn this cell.
        If e.Handled Then
            Exit Sub
        End If

        'Und für unsere sonderwünsche
        Try
            grid = CType(sender, C1TrueDBGrid)


            If grid Is Nothing Then
                Exit Sub
            End If

            If Not handleLangColExtern Then
                Dim t As String = e.Column.DataColumn.DataField

                If t = "" Then
                    t = e.Column.DataColumn.Caption
                End If
                flagLanguageCol = colLangCol.Contains(t)
            End If

            Try
                If TabStopOnOff Then
                    ' An editor of another type makes CType throw; the catch leaves flagTabstop
                    ' False so the cell falls back to normal drawing.
                    cellEditor = CType(e.Column.DataColumn.Editor, myCellEditor)
                    If Not cellEditor Is Nothing Then
                        flagTabstop = cellEditor.hasTabs
                    End If
                End If
            Catch ex As Exception
            End Try


            If flagLanguageCol Or flagTabstop Then

                ' A float copy of the cell, so the text area can be narrowed for the button image
                ' without touching e.CellRect.
                rect = New RectangleF(e.CellRect.X, e.CellRect.Y, e.CellRect.Width, e.CellRect.Height)

                'Backcolor des Textes setzen
                bg = New SolidBrush(e.Style.BackColor)
                e.Graphics.FillRectangle(bg, rect)
                bg.Dispose()

                'Der rechteckige Zellbereich wird mit der Brush gefüllt

                If e.Column.Button Then
                    ' an dieser stelle könnte ein Schalter gezeichnet werden

                    If grid.Row = e.Row And grid.Col = e.Col Then
                        ' On the current cell of an unlocked button column, the "ButtonDown" image
                        ' is drawn at the right edge and the text area loses its width. Example: a
                        ' 120-wide cell with a 16-wide image leaves 104 for text.
                        Try
                            If Not e.Column.Locked Then
                                'reduziert die Breite um die aktuelle Größe der Button-Icons
                                img = fRefresh.imgMaschdat16.Images("ButtonDown")
                                rect.Width = rect.Width - img.Width

                                e.Graphics.DrawImage(img, rect.X + rect.Width, rect.Y)

                            End If
                        Catch
                        End Try

                    End If
                End If

                'Den normalen text ermitteln

                td = grid.Splits(0).DisplayColumns(e.Col)
                ' The text comes from the data column at this row; for language columns it is
                ' replaced by the result of res.resStr, while empty text is drawn unchanged.
                s = td.DataColumn.CellText(e.Row)

                If s <> "" And flagLanguageCol Then
                    res.resName = subDir
                    s = res.resStr(s, clsResourceKeys.cellText)
                End If


                bg = New SolidBrush(e.Style.ForeColor)


                ' One tab stop at 100 is the default, used when the column has no tabs or reading
                ' the editor's tab stops fails.
                tabstops = New Single() {100}

                sFormat = New StringFormat

                If flagTabstop Then
                    Try
                        tabstops = cellEditor.clsTabstops.tabstops
                    Catch ex As Exception
                        ReDim tabstops(0)
                        tabstops(0) = 100
                    End Try
                End If

                sFormat.SetTabStops(0, tabstops)


                ' Maps the grid's horizontal alignment to GDI+ alignment; any other value falls
                ' back to Near.
                Select Case e.Style.HorizontalAlignment
                    Case AlignHorzEnum.Center
                        sFormat.Alignment = StringAlignment.Center
                    Case AlignHorzEnum.Far
                        sFormat.Alignment = StringAlignment.Far
                    Case AlignHorzEnum.Near
                        sFormat.Alignment = StringAlignment.Near
                    Case Else
                        sFormat.Alignment = StringAlignment.Near
                End Select

                ' Zeilenumbruch benötigt false
                sFormat.Trimming = e.Style.Trimming
                ' Without wrapping the text stays on one line and may run past the rectangle,
                ' since clipping is turned off as well.
                If e.Style.Wrap = TextWrapping.None Then
                    sFormat.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
                End If

                e.Graphics.DrawString(s, e.Style.Font, bg, rect, sFormat)
                bg.Dispose()
                sFormat.Dispose()

                ' Tells the grid the cell is drawn, so it does not paint its own content over it.
                e.Handled = True

            End If
        Catch ex As Exception
        End Try

    End Sub
#End Region


#Region "EventHandler dotnet"
    ''' <summary>
    ''' Sets the grid caption, translating non-empty text through res with the captionText key
    ''' followed by resName; empty text is assigned directly without a lookup.
    ''' </summary>
    Public Sub setCaption(ByVal text As String)
        Try
            Dim key As String

            key = clsResourceKeys.captionText.Key & resName

            If text <> "" Then
                ' resName is set to subDir before each res.resStr call in this file.
                res.resName = subDir
                text = res.resStr(text, key)
            End If

            gridMain.Caption = text

        Catch exp As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same as the first overload, but the key suffix comes from subResKey, so one grid can use
    ''' several caption keys.
    ''' </summary>
    Public Sub setCaption(ByVal text As String, ByVal subResKey As String)
        Try
            Dim key As String

            key = clsResourceKeys.captionText.Key & subResKey

            If text <> "" Then
                res.resName = subDir
                text = res.resStr(text, key)
            End If

            gridMain.Caption = text

        Catch exp As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sets only the caption of split 0, keyed by captionSplitText followed by resName.
    ''' </summary>
    Public Sub setSplitCaption(ByVal text As String)
        Try
            Dim key As String

            key = clsResourceKeys.captionSplitText.Key & resName

            If text <> "" Then
                res.resName = subDir
                text = res.resStr(text, key)
            End If

            gridMain.Splits(0).Caption = text

        Catch exp As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Split caption variant keyed by subResKey instead of resName.
    ''' </summary>
    Public Sub setSplitCaption(ByVal text As String, ByVal subResKey As String)
        Try
            Dim key As String

            key = clsResourceKeys.captionSplitText.Key & subResKey

            If text <> "" Then
                res.resName = subDir
                text = res.resStr(text, key)
            End If

            gridMain.Splits(0).Caption = text

        Catch exp As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Ctrl plus wheel changes the row height by one per event: a positive delta grows it, any
    ''' other delta shrinks it. Nothing happens while flagMultiTouch is nonzero.
    ''' </summary>
    Private Sub gridMain_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridMain.MouseWheel

        Try
            If flagMultiTouch <> 0 Then
                Exit Sub
            End If

            If (Control.ModifierKeys And Keys.Control) <> 0 Then
                If e.Delta > 0 Then
                    setRowHeight(gridMain.RowHeight + 1, gridMain)

                Else
                    setRowHeight(gridMain.RowHeight - 1, gridMain)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Saves the layout when the grid's visibility changes while frmMain is hidden; with no frmMain
    ''' nothing is saved.
    ''' </summary>
    Private Sub gridMain_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridMain.VisibleChanged
        Try
            If Not frmMain Is Nothing Then
                If Not frmMain.Visible Then
                    Try
                        saveLayout()
                    Catch ex As Exception

                    End Try
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Selects the row under the pointer, lets the user retype the cell through cBuild.textBoxInput
    ''' when flagSysRes is on, and calls deleteSort when the caption or split header is clicked.
    ''' </summary>
    Private Sub gridMain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridMain.MouseDown
        Dim col As Integer
        Dim row As Integer
        Dim obj As Object
        Dim strObj As String
        Dim ret As Boolean
        Dim dataCol As Integer

        Try
            gridMain.CellContaining(e.X, e.Y, row, col)

            If row >= 0 Then
                ' The row is not moved while grid reports an active edit.
                If Not grid.EditActive Then
                    gridMain.Row = row
                End If
            End If

        Catch ex As Exception
        End Try

        If flagSysRes Then
            Try
                If col >= 0 And row >= 0 Then
                    ' Only unlocked, focusable cells without a button are offered for text input.
                    If Not gridMain.Splits(0).DisplayColumns(col).Locked And gridMain.Splits(0).DisplayColumns(col).AllowFocus And Not gridMain.Splits(0).DisplayColumns(col).Button Then

                        ' The display index is converted to a Columns index because the display
                        ' order in split 0 can differ from the data column order after columns are
                        ' moved.
                        dataCol = gridMain.Columns.IndexOf(gridMain.Splits(0).DisplayColumns(col).DataColumn)
                        obj = gridMain.Item(row, dataCol)

                        ' A Nothing cell value throws here and the catch skips the input.
                        strObj = obj.ToString

                        ret = cBuild.textBoxInput(strObj)

                        ' The value is written back and updateAfterTouchInput raised only when
                        ' textBoxInput returns True.
                        If ret Then
                            gridMain.Item(row, dataCol) = strObj

                            RaiseEvent updateAfterTouchInput(row, dataCol)
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End If

        ' sort abschalten
        Try
            ' Clicks on a column header are ignored here; clicks on the caption or split header
            ' call deleteSort.
            Select Case gridMain.PointAt(e.X, e.Y)

                Case PointAtEnum.AtColumnHeader

                Case PointAtEnum.AtCaption

                    deleteSort(gridMain)

                Case PointAtEnum.AtSplitHeader
                    deleteSort(gridMain)

            End Select


        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Locks or unlocks each display column of gridMain's split 0 while keeping AllowFocus, so
    ''' locked cells can still be selected. Unlocking adds a current-cell style with a raised red
    ''' border on light cyan, and locking clears it. Returns 0 in every case.
    ''' </summary>
    Public Function setColumnLocked(ByVal grid As C1TrueDBGrid, ByVal locked As Boolean) As Long

        Dim st As Style

        setColumnLocked = 0

        Try
            Dim dtc As C1DisplayColumn
            For Each dtc In gridMain.Splits(0).DisplayColumns
                dtc.Locked = locked
                dtc.AllowFocus = True
            Next dtc

        Catch ex As Exception

        End Try

        Try
            If locked Then
                ' Hintergrundfarbe lösen
                gridMain.ClearCellStyle(C1.Win.C1TrueDBGrid.CellStyleFlag.CurrentCell)

            Else
                st = New Style
                st.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised
                st.Borders.Color = Color.Red
                st.BackColor = Color.LightCyan

                ' Hintergrundfarbe setzen
                gridMain.AddCellStyle(C1.Win.C1TrueDBGrid.CellStyleFlag.CurrentCell, st)

            End If


        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns True when the current user may not edit the column. A missing row, empty rights text
    ''' or any error gives False.
    ''' </summary>
    Public Function getLockedUserRights(ByVal columnName As String, Optional ByVal noAdminTest As Boolean = True) As Boolean

        getLockedUserRights = False
        Dim res As String

        Try
            Dim dr As DataRow

            dr = Nothing
            Try
                dr = getRow("Columns", columnName, False)

                If dr Is Nothing Then
                    Exit Function
                End If
            Catch ex As Exception
                Exit Function
            End Try

            res = dr.Item("LockedUserRights").ToString

            If res <> "" Then
                ' By default the rights text is a number: 4096 locks, otherwise the column is
                ' locked when none of its bits is set in cUser.currentMember. Example: rights 6
                ' with member 2 gives 6 And 2 = 2, editable, while member 1 gives 0, locked.
                ' Non-numeric text throws and yields False. With noAdminTest False, the text goes
                ' to cUser.getEnabledAccess and its result is negated.
                If noAdminTest Then
                    Dim authority As Long
                    authority = System.Convert.ToInt32(res)
                    If authority = 4096 Then
                        getLockedUserRights = True
                        Exit Function
                    End If

                    authority = authority And cUser.currentMember
                    If authority = 0 Then
                        getLockedUserRights = True
                    End If

                Else
                    ' select
                    getLockedUserRights = Not cUser.getEnabledAccess(res)

                End If

            End If

        Catch ex As Exception
            getLockedUserRights = False
        End Try

    End Function

    ''' <summary>
    ''' Counterpart of getLockedUserRights for visibility: returns False when the column must be
    ''' hidden, and True for a missing row, empty rights or an error, so columns are shown by
    ''' default.
    ''' </summary>
    Public Function getVisibleUserRights(ByVal columnName As String, Optional ByVal noAdminTest As Boolean = True) As Boolean

        getVisibleUserRights = True
        Dim res As String

        Try
            Dim dr As DataRow

            dr = Nothing
            Try
                dr = getRow("Columns", columnName, False)

                If dr Is Nothing Then
                    Exit Function
                End If
            Catch ex As Exception
                Exit Function
            End Try

            res = dr.Item("VisibleUserRights").ToString

            If res <> "" Then
                ' 4096 hides the column; otherwise a zero result of And with cUser.currentMember
                ' hides it. Example: rights 8 and member 12 give 8, visible, while member 4 gives
                ' 0, hidden. With noAdminTest False, cUser.getVisibleAccess decides.
                If noAdminTest Then
                    Dim authority As Long
                    authority = System.Convert.ToInt32(res)
                    If authority = 4096 Then
                        getVisibleUserRights = False
                        Exit Function
                    End If

                    authority = authority And cUser.currentMember
                    If authority = 0 Then
                        getVisibleUserRights = False
                    End If

                Else
                    ' select
                    getVisibleUserRights = cUser.getVisibleAccess(res)

                End If

            End If

        Catch ex As Exception
            getVisibleUserRights = True
        End Try

    End Function


#End Region

End Class
