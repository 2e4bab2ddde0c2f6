' Handles the main grid's error, focus, selection, row-style, key and edit events, owner-draws
' cells with text looked up through the resource object, and reads or seeds caption texts in the
' "Grid" and "Columns" settings tables. The caption getters store a default caption when the
' stored one is empty and set flagSaveSettings, which the LostFocus handler checks before saving
' settings; the layout is saved on every focus loss. reloadRestStr rewrites stored captions from
' German resource lookups and saves once, only if something changed. A nested TextBox subclass
' acts as a cell editor that keeps tab characters, applies Win32 tab stops through SendMessage
' and, in touch mode, routes cell input through cBuild.textBoxInput when it is entered.
Imports System.Windows.Forms
Imports C1.Win.C1TrueDBGrid
Imports ProjNetMain.modDeclare
Imports C1.C1Report
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient

Partial Public Class clsGridRes

#Region "Fields"
#End Region

    ''' <summary>
    ''' Logs the grid error, takes the grid out of edit mode and reloads the row, then marks the
    ''' error as handled. Each step has its own Try, so a failure in logging still lets the cleanup
    ''' and the Handled flags run.
    ''' </summary>
    Private Sub gridMain_Error(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ErrorEventArgs) Handles gridMain.Error
        Dim gridEx As Exception = e.Exception
        Try
            Dim msg As String = ""
            msg = "Grid Error :"
            ' Kept in an inner Try so the "Grid Error :" prefix is still logged if reading the
            ' message fails.
            Try
                msg &= gridEx.Message
            Catch ex As Exception
            End Try
            cLog.msgBoxComm(gridEx, msg, True)
        Catch ex As Exception
        End Try
        Try
            ' Ending edit mode and refetching the row drops the rejected edit, so the cell shows
            ' the row's data again.
            gridMain.EditActive = False
            gridMain.RefetchRow()
            gridMain.ResetText()
        Catch ex As Exception
        End Try
        Try
            ' Handled plus Continue tell the grid the error was dealt with here, so it goes on
            ' working after the message.
            e.Handled = True
            e.Continue = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws the background for the grid's gradient mode, a drop-down image on the current button
    ''' cell, and then resVal, translated when resKey is set. If the column has no row in the
    ''' "Columns" table, or anything throws before the end, e.Handled stays False and the grid draws
    ''' the cell itself.
    ''' </summary>
    Public Sub OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs, ByVal resKey As String, ByVal resVal As String)
        Dim grid As C1TrueDBGrid
        Dim row As DataRow
        Dim isNew As Boolean
        Dim fillBrush As Brush
        Dim img As Image
        Dim rect As RectangleF
        Dim fieldName As String = ""
        Try
            fieldName = e.Column.DataColumn.DataField
            ' Columns with an empty DataField fall back to their caption as the key into the
            ' "Columns" table.
            If fieldName = "" Then fieldName = e.Column.DataColumn.Caption
            row = getRow("Columns", fieldName, isNew)
            If row Is Nothing Then Exit Sub
            grid = CType(sender, C1TrueDBGrid)
            If grid Is Nothing Then Exit Sub
            rect = New RectangleF(e.CellRect.X, e.CellRect.Y, e.CellRect.Width, e.CellRect.Height)
            Select Case grid.Style.GradientMode
                Case GradientModeEnum.None
                    fillBrush = New SolidBrush(e.Style.BackColor)
                Case GradientModeEnum.Vertical
                    fillBrush = New System.Drawing.Drawing2D.LinearGradientBrush(rect, e.Style.BackColor, e.Style.BackColor2, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                Case GradientModeEnum.Horizontal
                    fillBrush = New System.Drawing.Drawing2D.LinearGradientBrush(rect, e.Style.BackColor, e.Style.BackColor2, System.Drawing.Drawing2D.LinearGradientMode.Horizontal)
                Case GradientModeEnum.BackwardDiagonal
                    fillBrush = New System.Drawing.Drawing2D.LinearGradientBrush(rect, e.Style.BackColor, e.Style.BackColor2, System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal)
                Case GradientModeEnum.ForwardDiagonal
                    fillBrush = New System.Drawing.Drawing2D.LinearGradientBrush(rect, e.Style.BackColor, e.Style.BackColor2, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
                Case Else
                    ' A gradient from BackColor to the same BackColor gives a flat fill for any
                    ' mode not listed above.
                    fillBrush = New System.Drawing.Drawing2D.LinearGradientBrush(rect, e.Style.BackColor, e.Style.BackColor, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            End Select
            e.Graphics.FillRectangle(fillBrush, rect)
            ' The brush is disposed at once because fillBrush is reused for the text colour
            ' further down.
            fillBrush.Dispose()
            Dim dispCol As C1DisplayColumn
            Dim sf As StringFormat
            ' The image is drawn only on the current cell (grid.Row and grid.Col match the cell)
            ' of a button column that is not locked. The text rectangle shrinks by the image
            ' width: a cell 100 px wide with a 16 px image leaves 84 px for text, and the image is
            ' drawn at X+84.
            If e.Column.Button AndAlso (grid.Row = e.Row And grid.Col = e.Col) Then
                Try
                    If Not e.Column.Locked Then
                        img = fRefresh.imgMaschdat16.Images("ButtonDown")
                        rect.Width = rect.Width - img.Width
                        e.Graphics.DrawImage(img, rect.X + rect.Width, rect.Y)
                    End If
                Catch ex As Exception
                End Try
            End If
            dispCol = grid.Splits(0).DisplayColumns(e.Col)
            ' Cells of the "ErrorList" resource are drawn as given. resName is set to subDir
            ' before each lookup because res is shared with the other caption methods.
            If resName <> "ErrorList" AndAlso resKey <> "" Then
                res.resName = subDir
                resVal = res.resStr(resVal, resKey)
            End If
            sf = New StringFormat()
            Select Case dispCol.Style.HorizontalAlignment
                Case AlignHorzEnum.Center
                    sf.Alignment = StringAlignment.Center
                Case AlignHorzEnum.Far
                    sf.Alignment = StringAlignment.Far
                Case AlignHorzEnum.Near
                    sf.Alignment = StringAlignment.Near
                Case Else
                    sf.Alignment = StringAlignment.Near
            End Select
            Try
                sf.Trimming = e.Style.Trimming
                ' NoWrap is paired with NoClip, so a long single-line text is not cut at the cell
                ' rectangle.
                If e.Style.Wrap = TextWrapping.NoWrap Then sf.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
            Catch ex As Exception
            End Try
            fillBrush = New SolidBrush(e.Style.ForeColor)
            e.Graphics.DrawString(resVal, dispCol.Style.Font, fillBrush, rect, sf)
            fillBrush.Dispose()
            sf.Dispose()
            ' Tells the grid the cell is fully painted, so it skips its own drawing.
            e.Handled = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs a German lookup for the caption and split caption of each "Grid" row and the caption of
    ''' each "Columns" row. Each field has its own Try, so one bad row or missing column skips only
    ''' that field.
    ''' </summary>
    Friend Sub reloadRestStr()
        Dim changed As Boolean
        Dim row As DataRow
        Dim keyCaption As String, caption As String, newCaption As String
        Dim keySplitCaption As String, splitCaption As String, newSplitCaption As String
        Try
            changed = False
            For Each row In ds.Tables("Grid").Rows
                Try
                    keyCaption = row("KeyCaption").ToString
                    caption = row("Caption").ToString
                    If caption <> "" Then
                        res.resName = subDir
                        newCaption = res.getLanguageResStr(caption, keyCaption, "German")
                        ' A value is replaced only by a non-empty, different result. For example,
                        ' caption "Name" with lookup "Bezeichnung" is stored, while an empty or
                        ' identical result leaves the row untouched.
                        If newCaption <> caption AndAlso newCaption <> "" Then
                            row("Caption") = newCaption
                            changed = True
                        End If
                    End If
                Catch ex As Exception
                End Try
                Try
                    keySplitCaption = row("KeySplitCaption").ToString
                    splitCaption = row("SplitCaption").ToString
                    If splitCaption <> "" Then
                        res.resName = subDir
                        newSplitCaption = res.getLanguageResStr(splitCaption, keySplitCaption, "German")
                        If newSplitCaption <> splitCaption AndAlso newSplitCaption <> "" Then
                            row("SplitCaption") = newSplitCaption
                            changed = True
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
            ' Column rows hold only Caption and KeyCaption here; split captions apply to "Grid"
            ' rows only.
            For Each colRow As DataRow In ds.Tables("Columns").Rows
                Try
                    Dim colKeyCaption As String = colRow("KeyCaption").ToString
                    Dim colCaption As String = colRow("Caption").ToString
                    If colCaption <> "" Then
                        res.resName = subDir
                        Dim newColCaption As String = res.getLanguageResStr(colCaption, colKeyCaption, "German")
                        If newColCaption <> colCaption AndAlso newColCaption <> "" Then
                            colRow("Caption") = newColCaption
                            changed = True
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
            ' Save runs once after both tables, and only when at least one value changed.
            If changed Then Save()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads the grid's caption from the "Grid" row keyed by gridMain.Name and resolves it through
    ''' res.resStr. When the stored caption is empty, defText is written into the row and added as a
    ''' resource under KeyCaption, and flagSaveSettings is set so the next focus loss saves
    ''' settings. If anything throws, defText is returned.
    ''' </summary>
    Public Function GetCaptionText(ByVal defText As String) As String
        Dim result As String = defText
        Try
            Dim tableName As String = "Grid"
            Dim keyName As String = gridMain.Name
            Dim row As DataRow
            Dim caption As String, keyCaption As String
            Dim isNew As Boolean = False
            row = getRow(tableName, keyName, isNew)
            caption = row("Caption").ToString
            keyCaption = row("KeyCaption").ToString
            If caption = "" Then
                row("Caption") = defText
                res.resName = subDir
                res.addResourceVal(defText, keyCaption, False)
                flagSaveSettings = True
            End If
            res.resName = subDir
            result = res.resStr(caption, keyCaption)
        Catch ex As Exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Same flow as GetCaptionText, keyed by dataField in the "Columns" table. It returns defText
    ''' on any exception, including a missing row.
    ''' </summary>
    Public Function GetColCaptionText(ByVal dataField As String, ByVal defText As String) As String
        Dim result As String = defText
        Try
            Dim tableName As String = "Columns"
            Dim keyName As String = dataField
            Dim row As DataRow
            Dim caption As String, keyCaption As String
            Dim isNew As Boolean = False
            row = getRow(tableName, keyName, isNew)
            caption = row("Caption").ToString
            keyCaption = row("KeyCaption").ToString
            If caption = "" Then
                row("Caption") = defText
                res.resName = subDir
                res.addResourceVal(defText, keyCaption, False)
                flagSaveSettings = True
            End If
            res.resName = subDir
            result = res.resStr(caption, keyCaption)
        Catch ex As Exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Same flow as GetCaptionText, using the SplitCaption and KeySplitCaption fields of the grid's
    ''' "Grid" row.
    ''' </summary>
    Public Function GetSplitCaptionText(ByVal defText As String) As String
        Dim result As String = defText
        Try
            Dim tableName As String = "Grid"
            Dim keyName As String = gridMain.Name
            Dim row As DataRow
            Dim splitCaption As String, keySplitCaption As String
            Dim isNew As Boolean = False
            row = getRow(tableName, keyName, isNew)
            splitCaption = row("SplitCaption").ToString
            keySplitCaption = row("KeySplitCaption").ToString
            If splitCaption = "" Then
                row("SplitCaption") = defText
                res.resName = subDir
                res.addResourceVal(defText, keySplitCaption, False)
                flagSaveSettings = True
            End If
            res.resName = subDir
            result = res.resStr(splitCaption, keySplitCaption)
        Catch ex As Exception
        End Try
        Return result
    End Function

    Public Sub deleteSort(ByVal grid As C1TrueDBGrid)
        Try
            ' Sets SortDirection to None on each data column of the given grid, so no column keeps
            ' a sort marker.
            For Each col As C1DataColumn In grid.Columns
                col.SortDirection = SortDirEnum.None
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub gridMain_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridMain.LostFocus
        Try
            ' Settings are written only when a caption getter flagged a change; the layout is
            ' saved on each focus loss.
            If flagSaveSettings Then saveSettings()
            saveLayout()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub gridMain_SelChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles gridMain.SelChange
        Try
            ' A disabled grid is not repainted; otherwise the refresh redraws the cells so the
            ' selection styling follows the new selection.
            If Not gridMain.Enabled Then Exit Sub
            gridMain.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub gridMain_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles gridMain.FetchRowStyle
        Try
            If Not gridMain.Enabled Then Exit Sub
            ' Rows found in SelectedRows get the grid's SelectedStyle colours. OwnerDrawCell then
            ' paints with these colours through e.Style.
            If gridMain.SelectedRows.Count = 0 Then Exit Sub
            Dim selIndex As Integer = gridMain.SelectedRows.IndexOf(e.Row)
            If selIndex = -1 Then Exit Sub
            e.CellStyle.BackColor = gridMain.SelectedStyle.BackColor
            e.CellStyle.BackColor2 = gridMain.SelectedStyle.BackColor2
            e.CellStyle.ForeColor = gridMain.SelectedStyle.ForeColor
        Catch ex As Exception
        End Try
    End Sub

    Private Sub gridMain_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles gridMain.KeyDown
        Try
            ' F2 alone is swallowed; with Alt or Control held it passes through.
            If e.KeyCode = Keys.F2 AndAlso (Not e.Alt And Not e.Control) Then e.SuppressKeyPress = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub gridMain_BeforeColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColEditEventArgs) Handles gridMain.BeforeColEdit
        Try
            ' While the filter bar is active, the edit position is reset to -1/-1 with empty text,
            ' so filter edits are not tracked as cell edits.
            If gridMain.FilterActive Then
                editCol = -1
                editRow = -1
                editText = ""
            Else
                editCol = e.ColIndex
                editRow = gridMain.Row
                ' Cleared first so editText stays empty if reading the column text throws.
                editText = ""
                editText = e.Column.DataColumn.Text
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Auto-sizes each row of the first split but never lets a row go below grid.RowHeight. For
    ''' example, with RowHeight 20, a row that auto-sizes to 14 is set back to 20, and one that
    ''' sizes to 35 keeps 35.
    ''' </summary>
    Private Sub resizeRows(ByVal grid As C1TrueDBGrid)
        Try
            If grid.Splits(0).Rows.Count > 0 Then
                ' Individual row sizing must be allowed for per-row heights to take effect.
                grid.AllowRowSizing = RowSizingEnum.IndividualRows
                For i As Integer = 0 To grid.Splits(0).Rows.Count - 1
                    grid.Splits(0).Rows(i).AutoSize()
                    If grid.Splits(0).Rows(i).Height < grid.RowHeight Then grid.Splits(0).Rows(i).Height = grid.RowHeight
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

#Region "euro classes"
    ''' <summary>
    ''' Holds two integer positions and the display column they refer to.
    ''' </summary>
    Private Class clsColMove
        Public quelle As Integer
        Public ziel As Integer
        Public colData As C1.Win.C1TrueDBGrid.C1DisplayColumn
    End Class

    Partial Private Class myCellEditor
        Inherits TextBox
        Private style As Style = Nothing 'hält evtl. vom Grid angeforderte Style
        Private myHasTabs As Boolean = False
        ''' <summary>
        ''' Default tab stop set built from "10". Its textTabstops array is what setTabStops sends
        ''' to the edit control.
        ''' </summary>
        Private cTab As New clsTabStop("10")
        Friend defValue As Object = Nothing 'hiervon wird beim Leeren eines Fields der Wert gezogen
        Private cRes As clsGridRes = Nothing
        ''' <summary>
        ''' Set only by Escape in KeyDown and reset on every key press.
        ''' </summary>
        Private escape As Boolean = False

        Private Sub init()
            Try
                ' Multiline plus AcceptsTab let the Tab key and tab characters stay in the box;
                ' EM_SETTABSTOPS acts on multiline edit controls.
                AcceptsTab = True
                Multiline = True
                BorderStyle = BorderStyle.None
                BackColor = Color.Beige
                ForeColor = Color.Black
            Catch ex As Exception
            End Try
        End Sub
        Public Sub New()
            MyBase.New()
            Try
                init()
            Catch ex As Exception

            End Try
        End Sub
        Public Sub New(ByVal contextMenu As ContextMenuStrip)
            MyBase.New()
            Try
                init()
                ContextMenuStrip = contextMenu
                ' Applies the default tab stops without setting hasTabs, unlike the constructors
                ' that take a clsTabStop.
                setTabStops(cTab.textTabstops)
            Catch ex As Exception
            End Try
        End Sub
        Public Sub New(ByVal contextMenu As ContextMenuStrip, ByVal fontFamilyName As String, ByVal fontsize As Single)
            MyBase.New()
            Try
                init()
                Font = New Font(fontFamilyName, fontsize)
                ContextMenuStrip = contextMenu
                setTabStops(cTab.textTabstops)
            Catch ex As Exception
            End Try
        End Sub
        Public Sub New(ByVal contextMenu As ContextMenuStrip, ByVal style As Style)
            MyBase.New()
            Try
                init()
                ' The font is rebuilt from family name and size only, so the style font's bold or
                ' italic setting is not carried over.
                Font = New Font(style.Font.FontFamily.Name, style.Font.Size)
                ContextMenuStrip = contextMenu
                setTabStops(cTab.textTabstops)
                ' Only Far alignment maps to right-aligned text; Center and Near both become left.
                If style.HorizontalAlignment = AlignHorzEnum.Far Then
                    TextAlign = HorizontalAlignment.Right
                Else
                    TextAlign = HorizontalAlignment.Left
                End If
            Catch ex As Exception
            End Try
        End Sub
        Public Sub New(ByVal contextMenu As ContextMenuStrip, ByVal style As Style, ByVal cTabs As clsTabStop)
            MyBase.New()
            Try
                init()
                Font = New Font(style.Font.FontFamily.Name, style.Font.Size)
                ContextMenuStrip = contextMenu
                ' Passing Nothing keeps the default tab stop set, but hasTabs is still set to
                ' True.
                If cTabs IsNot Nothing Then cTab = cTabs
                setTabStops(cTab.textTabstops)
                hasTabs = True
                If style.HorizontalAlignment = AlignHorzEnum.Far Then
                    TextAlign = HorizontalAlignment.Right
                Else
                    TextAlign = HorizontalAlignment.Left
                End If
            Catch ex As Exception
            End Try
        End Sub
        Public Sub New(ByVal contextMenu As ContextMenuStrip, ByVal style As Style, ByVal cTabs As clsTabStop, ByVal cGridRes As clsGridRes)
            MyBase.New()
            Try
                init()
                Font = New Font(style.Font.FontFamily.Name, style.Font.Size)
                ContextMenuStrip = contextMenu
                If cTabs IsNot Nothing Then cTab = cTabs
                ' cRes is needed by the Enter handler, which reads cRes.gridMain; without it that
                ' handler's work fails and its exception is swallowed.
                cRes = cGridRes
                setTabStops(cTab.textTabstops)
                hasTabs = True
                If style.HorizontalAlignment = AlignHorzEnum.Far Then
                    TextAlign = HorizontalAlignment.Right
                Else
                    TextAlign = HorizontalAlignment.Left
                End If
            Catch ex As Exception
            End Try
        End Sub
        Public Property clsTabstops() As clsTabStop
            Get
                Return cTab
            End Get
            Set(ByVal value As clsTabStop)
                ' Assigning a new set applies its tab stops to the control at once and marks the
                ' editor as having tabs.
                cTab = value
                hasTabs = True
                setTabStops(cTab.textTabstops)
            End Set
        End Property
        Public Property GridRes() As clsGridRes
            Get
                Return cRes
            End Get
            Set(ByVal value As clsGridRes)
                cRes = value
            End Set
        End Property


        Public Property gStyle() As Style
            Get
                Return style
            End Get
            Set(ByVal value As Style)
                ' Only the text alignment follows the new style; the font is left as it is, and
                ' Nothing throws here.
                style = value
                If value.HorizontalAlignment = AlignHorzEnum.Far Then
                    TextAlign = HorizontalAlignment.Right
                Else
                    TextAlign = HorizontalAlignment.Left
                End If
            End Set
        End Property
        Public Property hasTabs() As Boolean
            Get
                Return myHasTabs
            End Get
            Set(ByVal value As Boolean)
                myHasTabs = value
            End Set
        End Property

        Private Sub myCellEditor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
            Try
                ' In touch-only mode, entering the editor opens cBuild.textBoxInput for the
                ' current cell, except in button columns. When that call returns True, the value
                ' left in cellText is written to the grid and the editor, edit mode ends, and
                ' cRes.callUpdateAfterTouchInput gets the row and data-column index.
                If flagOnlyTouch Then
                    Dim grid = cRes.gridMain
                    Dim row As Integer = grid.Row
                    Dim col As Integer = grid.Col
                    If grid.Splits(0).DisplayColumns(col).Button Then Exit Sub
                    ' The display-column index is turned into an index in grid.Columns, because
                    ' display order and data-column order can differ.
                    Dim dataCol As Integer = grid.Columns.IndexOf(grid.Splits(0).DisplayColumns(col).DataColumn)
                    Dim cellText As String = grid.Item(row, dataCol).ToString
                    If cBuild.textBoxInput(cellText) Then
                        grid.Item(row, dataCol) = cellText
                        Me.Text = cellText
                        grid.EditActive = False
                        cRes.callUpdateAfterTouchInput(row, dataCol)
                    End If
                Else
                    If flagMultiTouch > 0 Then
                        Dim grid = cRes.gridMain
                        Dim row As Integer = grid.Row
                        Dim col As Integer = grid.Col
                        If grid.Splits(0).DisplayColumns(col).Button Then
                            If grid.Columns(col).DropDown IsNot Nothing Then
                                Dim dropDown = grid.Columns(col).DropDown
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Sub myTextEditor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            escape = False
            Try
                Select Case e.KeyCode
                    Case Keys.Tab
                        ' A Tab key inserts a literal tab at the caret instead of moving focus.
                        ' SuppressKeyPress stops the key from being handled a second time.
                        e.SuppressKeyPress = True
                        Paste(ControlChars.Tab)
                    Case Keys.Escape
                        escape = True
                End Select
            Catch ex As Exception
            End Try
        End Sub

        Private Sub setTabStops(ByVal tabStops() As Int32)
            ' EM_SETTABSTOPS is the Win32 edit-control message that sets tab stop positions.
            Const EM_SETTABSTOPS As Int32 = &HCB
            ' Obtain the column count and use it in the SendMessage.
            Dim cTabs& = UBound(tabStops) - LBound(tabStops) + 1
            ' The count comes from the array bounds: an array with bounds 0..2 gives 3. It is sent
            ' together with the first element of the array.
            SendMessage(Me.Handle, EM_SETTABSTOPS, CInt(cTabs), tabStops(LBound(tabStops)))
        End Sub

    End Class


#End Region

End Class
