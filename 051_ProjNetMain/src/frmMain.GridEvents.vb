' Handles the events of grid1 and chooses what to do from the region of the active connection in
' modConnBuilder.aktClsConn. For SPSHand, row style, drawing, bit setting and input go to cHand.
' For Maschdat and Maschkonst, cells show mapped dropdown text and keystrokes are filtered by the
' row's VarType. Enter or a click on the Visible column commits through updateGrids, which writes
' the value back and can trigger an automatic download. The rebind overloads choose which
' connection the form shows, or build a default layout when there is no region; most handlers here
' swallow their exceptions.
Imports C1.Win.C1TrueDBGrid
Imports System.Drawing.Drawing2D
Imports ProjTpyParser

Imports ProjCh.WinRegistry

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form


#Region " Structure and Members "



#End Region

    '----------------------------------------------------------- EVENT HANDLING ----------------------------------------------------------------------------

#Region " Event handling "

#Region "   ....... Event Init "

#End Region

#End Region

#Region "Grid"
    ''' <summary>
    ''' Row styling is applied only in the SPSHand region, where cHand decides the style; other
    ''' regions keep the grid's own styles.
    ''' </summary>
    Private Sub grid1_FetchRowStyle(sender As Object, e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles grid1.FetchRowStyle
        Try
            If modConnBuilder.aktClsConn IsNot Nothing Then
                If modConnBuilder.aktClsConn.region = clsConnBuilder.enumRegion.SPSHand Then
                    cHand.setRowStyle(e)
                End If
            End If
        Catch ex As Exception
            ' If styling fails, the back colour is reset so the row falls back to the default look
            ' instead of keeping a partly applied style.
            e.CellStyle.ResetBackColor()
        End Try
    End Sub
    ''' <summary>
    ''' Paints the display text that a Dictionary(Of String, String) maps the cell's raw text to, in
    ''' place of the raw text. For example, a cell holding "1" with a dictionary entry "1" -&gt;
    ''' "On" is drawn as "On", after a resource lookup. Cells that are not handled here are left to
    ''' the grid's default drawing.
    ''' </summary>
    Private Sub showDropDownText(e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs)
        Try
            Dim column As C1DisplayColumn
            Try
                ' Only tables with a DropDown column carry mappings. If this check itself throws,
                ' the exception is swallowed and the method goes on.
                If modConnBuilder.aktClsConn.DbDataSet.Tables(modConnBuilder.aktClsConn.DBtable).Columns.Contains("DropDown") Then

                Else
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
            Try
                Dim colDropD As Object = Nothing
                ' Where the dictionary comes from depends on updateType. For Value and Wert it is
                ' the DropDown cell of the same row, and only the Value or Wert column is mapped.
                ' For Table it is a Collection in row 0 of the DropDown column, keyed by column
                ' data field, and Bezeichnung is never mapped.
                Select Case modConnBuilder.aktClsConn.updateType
                    Case clsConn.enumUpdateType.Value
                        ' DropDown Column from Value
                        If e.Column.DataColumn.DataField <> "Value" Then Exit Sub
                        column = grid1.Splits(0).DisplayColumns("DropDown")
                        colDropD = column.DataColumn.CellValue(e.Row)
                    Case clsConn.enumUpdateType.Wert
                        ' DropDown Column from Wert
                        If e.Column.DataColumn.DataField <> "Wert" Then Exit Sub
                        column = grid1.Splits(0).DisplayColumns("DropDown")
                        colDropD = column.DataColumn.CellValue(e.Row)
                    Case clsConn.enumUpdateType.Table
                        ' DropDown Data from Column DropDown in First row
                        Try
                            If e.Column.DataColumn.DataField = "Bezeichnung" Then Exit Sub
                            column = grid1.Splits(0).DisplayColumns(e.Col)
                            ' Row 0's DropDown cell holds one Collection for the whole table. A
                            ' missing key or a failed cast lands in the catch below, leaving
                            ' colDropD Nothing so the cell draws normally.
                            Dim cDrop As Collection = grid1.Columns("DropDown").CellValue(0)
                            If cDrop.Contains(grid1.Columns(e.Col).DataField) Then
                                colDropD = cDrop(grid1.Columns(e.Col).DataField)
                            End If
                        Catch ex As Exception
                            colDropD = Nothing
                        End Try
                End Select
                Try
                    If colDropD IsNot Nothing Then
                        If Not IsDBNull(colDropD) Then
                            ' The value must be a Dictionary(Of String, String). Any other type
                            ' throws here, the exception is caught further out, and the cell keeps
                            ' its default drawing.
                            Dim dict As Dictionary(Of String, String) = colDropD
                            Try
                                If dict IsNot Nothing Then
                                    Try
                                        If e.Text <> "" Then
                                            If dict.ContainsKey(e.Text) Then
                                                ' Mapped text is drawn on every cell except the
                                                ' current row's cell when its column shows a button,
                                                ' so the grid's own button rendering stays intact
                                                ' there.
                                                If grid1.Row <> e.Row Or (grid1.Row = e.Row And e.Column.Button = False) Then
                                                    Dim textBrush As Brush
                                                    Dim strF As New StringFormat
                                                    Dim s As String = dict(e.Text)
                                                    ' The text rectangle is 2 pixels narrower than the
                                                    ' cell, so right-aligned text does not touch the
                                                    ' right border.
                                                    Dim r As New RectangleF(e.CellRect.X, e.CellRect.Y, e.CellRect.Width - 2, e.CellRect.Height)
                                                    ' The background is filled with the style's gradient
                                                    ' first, because setting e.Handled below leaves all
                                                    ' painting of this cell to this method.
                                                    Dim lbb As New Drawing2D.LinearGradientBrush(e.CellRect, e.Style.BackColor, e.Style.BackColor2, e.Style.GradientMode)
                                                    e.Graphics.FillRectangle(lbb, e.CellRect)
                                                    lbb.Dispose()

                                                    If (e.Row = grid1.Row And e.Column.Button = True) Then
                                                    End If
                                                    textBrush = New SolidBrush(e.Style.ForeColor)
                                                    ' Text is right-aligned and anchored to the top of
                                                    ' the cell.
                                                    strF.Alignment = StringAlignment.Far
                                                    strF.LineAlignment = StringAlignment.Near
                                                    Try
                                                        ' The resource set is switched to "System" before
                                                        ' the lookup. If the lookup throws, s keeps the
                                                        ' dictionary value.
                                                        res.resName = "System"
                                                        s = res.resStr(s, clsResourceKeys.cellText)
                                                    Catch ex As Exception
                                                    End Try
                                                    e.Graphics.DrawString(s, e.Style.Font, textBrush, r, strF)
                                                    textBrush.Dispose()
                                                    strF.Dispose()
                                                    e.Handled = True

                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try

                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Chooses a drawing routine by region: SPSHand drawing is done by cHand, Maschdat and
    ''' Maschkonst use the dropdown text painter, and any other region gets default drawing.
    ''' </summary>
    Private Sub grid1_OwnerDrawCell(sender As Object, e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles grid1.OwnerDrawCell
        Try
            If modConnBuilder.aktClsConn IsNot Nothing Then
                Select Case modConnBuilder.aktClsConn.region
                    Case clsConnBuilder.enumRegion.SPSHand
                        cHand.OwnerDraw(sender, e)
                    Case clsConnBuilder.enumRegion.Maschdat
                        showDropDownText(e)
                    Case clsConnBuilder.enumRegion.Maschkonst
                        showDropDownText(e)
                End Select
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Has two independent parts. For SPSHand, Enter sets the bit of the current row when
    ''' manualSetBitRule &gt; 1, and grid1_KeyUp releases it with clearBit. For Maschkonst and
    ''' Maschdat, keystrokes that do not fit the row's VarType are suppressed.
    ''' </summary>
    Private Sub grid1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles grid1.KeyDown
        Try
            If modConnBuilder.aktClsConn Is Nothing Then Exit Sub
            If modConnBuilder.aktClsConn.region = clsConnBuilder.enumRegion.SPSHand Then
                Dim grid As C1TrueDBGrid = DirectCast(sender, C1TrueDBGrid)
                If e.KeyCode = Keys.Enter Then
                    If manualSetBitRule > 1 Then
                        cHand.setBit(grid.Row)
                        e.Handled = True
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
        Try
            If modConnBuilder.aktClsConn.region = clsConnBuilder.enumRegion.Maschkonst Or _
                modConnBuilder.aktClsConn.region = clsConnBuilder.enumRegion.Maschdat Then

                Try
                    Dim flagValue As Boolean = False
                    Dim flagText As Boolean = False
                    Dim flagNumber As Boolean = False
                    Dim flagOthers As Boolean = False

                    ' Sorts the key into groups. flagOthers marks decimal separators, flagValue
                    ' marks any digit, flagNumber marks only 0 and 1 on either key row, and
                    ' flagText marks letters, space and OEM punctuation. Keys in none of these
                    ' groups, such as Backspace, Delete or the arrows, are never suppressed.
                    Select Case e.KeyCode
                        Case Keys.Oemcomma
                            flagOthers = True
                        Case Keys.OemPeriod
                            flagOthers = True
                        Case Keys.Decimal
                            flagOthers = True

                        Case Keys.D0 To Keys.D1
                            flagValue = True
                            flagNumber = True
                        Case Keys.D2 To Keys.D9
                            flagValue = True
                        Case Keys.NumPad0 To Keys.NumPad1
                            flagValue = True
                            flagNumber = True
                        Case Keys.NumPad2 To Keys.NumPad9
                            flagValue = True

                        Case Keys.A To Keys.Z : flagText = True
                        Case Keys.Space : flagText = True
                        Case Keys.OemSemicolon : flagText = True
                        Case Keys.OemQuestion : flagText = True
                        Case Keys.Oemtilde : flagText = True
                        Case Keys.OemOpenBrackets : flagText = True
                        Case Keys.OemPipe : flagText = True
                        Case Keys.OemCloseBrackets : flagText = True
                        Case Keys.OemQuotes : flagText = True
                        Case Keys.Oem8 : flagText = True
                        Case Keys.OemBackslash : flagText = True
                        Case Keys.OemBackslash : flagText = True
                        Case Keys.OemCloseBrackets : flagText = True
                        Case Keys.OemOpenBrackets : flagText = True
                        Case Keys.OemPipe : flagText = True
                        Case Keys.OemQuestion : flagText = True
                        Case Keys.OemQuotes : flagText = True
                        Case Keys.OemSemicolon : flagText = True
                        Case Keys.Oemtilde : flagText = True


                    End Select


                    ' Filtering applies only to the Value and Wert update types; for Table and any
                    ' other type the keys pass unchanged.
                    Select Case modConnBuilder.aktClsConn.updateType
                        Case clsConn.enumUpdateType.Value
                        Case clsConn.enumUpdateType.Wert
                        Case clsConn.enumUpdateType.Table
                            Exit Try
                        Case Else
                            Exit Try
                    End Select
                    ' The VarType cell of the current row sets which filtering rule is used.
                    Dim varType = grid1.Columns("VarType").Value.ToString
                    Dim s As String = grid1.Columns(grid1.Col).Text
                    Select Case varType.ToUpper
                        ' For a BOOLEAN row, 0 or 1 first clears an unlocked cell, so the typed
                        ' digit replaces the old value; every other digit, letter or separator is
                        ' suppressed. For example, with "1" in the cell, pressing 0 leaves "0" and
                        ' pressing 5 does nothing.
                        Case "BOOLEAN"
                            If flagNumber Then
                                If grid1.Columns(grid1.Col).Text <> "" Then
                                    If Not grid1.Splits(0).DisplayColumns(grid1.Col).Locked Then
                                        grid1.Columns(grid1.Col).Text = ""
                                    End If
                                End If
                            Else
                                If flagValue Or flagText Or flagOthers Then
                                    e.SuppressKeyPress = True
                                    e.Handled = True
                                End If
                            End If
                        ' For a SINGLE or DOUBLE row, a second separator is blocked unless the
                        ' text holds an operator (+, -, * or /). So "3.5" followed by a period is
                        ' suppressed, but "3.5*2" followed by a period is allowed. Letters are
                        ' always suppressed here.
                        Case "SINGLE", "DOUBLE"
                            If flagOthers Then
                                If s.Contains(".") Then
                                    If Not s.Contains("+") And Not s.Contains("-") And Not s.Contains("*") And Not s.Contains("/") Then
                                        e.SuppressKeyPress = True
                                        e.Handled = True
                                    End If
                                Else
                                    ' When the text has no "." yet, a comma or numpad decimal key
                                    ' is swallowed and turned into ".", and only an unlocked
                                    ' column gets the "." key. A period key passes through
                                    ' unchanged. For example, "3" followed by a comma gives "3.".
                                    If e.KeyCode = Keys.Oemcomma Or e.KeyCode = Keys.Decimal Then
                                        If Not grid1.Splits(0).DisplayColumns(grid1.Col).Locked Then

                                            ' SendKeys queues a "." keystroke to the focused
                                            ' control, which then arrives as a normal period key.
                                            SendKeys.Send(".")
                                        End If
                                        e.SuppressKeyPress = True
                                        e.Handled = True
                                    End If
                                End If

                            Else
                                If flagText Then
                                    e.SuppressKeyPress = True
                                    e.Handled = True
                                End If

                            End If


                        ' For an integer row, decimal separators and letters are suppressed and
                        ' only digits and unflagged keys pass.
                        Case "BYTE", "SBYTE", "INT16", "UINT16", "INT32", "UINT32", "INT64", "UINT64"
                            If flagOthers Then
                                e.SuppressKeyPress = True
                                e.Handled = True
                            Else
                                If flagText Then
                                    e.SuppressKeyPress = True
                                    e.Handled = True
                                End If
                            End If

                        ' STRING, TIME and unknown types are not filtered.
                        Case "STRING"

                        Case "TIME"
                        Case Else

                    End Select


                Catch ex As Exception
                End Try

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' For SPSHand, any key release calls cHand.clearBit, which releases a bit held since KeyDown.
    ''' Separately, Enter in any region commits the edit through updateGrids, which decides by
    ''' region whether anything is written.
    ''' </summary>
    Private Sub grid1_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles grid1.KeyUp
        Try
            If modConnBuilder.aktClsConn Is Nothing Then Exit Sub
            If modConnBuilder.aktClsConn.region = clsConnBuilder.enumRegion.SPSHand Then
                If e.KeyCode = Keys.Enter Then
                End If
                cHand.clearBit()
            End If

        Catch ex As Exception

        End Try
        Try
            If e.KeyCode = Keys.Enter Then
                updateGrids(gridEditRow, grid1.Col, modConnBuilder.aktClsConn)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns 0 when the value was written and 1 otherwise. Maschdat and Maschkonst go straight to
    ''' the write stage. SPSHand continues only when the connection has a primary key column and the
    ''' clicked column is Visible, whose cell is toggled first. Every other region, column or
    ''' missing key returns 1 with nothing written.
    ''' </summary>
    Private Function updateGrids(row As Integer, col As Integer, c As clsConn) As Long
        Dim V As String = ""
        Dim K As String = ""
        Dim T As String = ""
        Dim C2 As String = ""
        updateGrids = 1
        Try
            Select Case c.region
                Case clsConnBuilder.enumRegion.Maschdat
                Case clsConnBuilder.enumRegion.Maschkonst
                Case clsConnBuilder.enumRegion.SPSHand
                    If c.colPrimaryKey >= 0 Then
                        C2 = grid1.Columns(col).DataField.ToString.ToUpper
                        Select Case C2
                            Case "VISIBLE"
                                Dim visi As Boolean = False
                                ' Flips the Visible cell, for example True becomes False. The
                                ' write stage below then stores the new value.
                                visi = CBool(grid1(row, "Visible"))
                                grid1(row, "Visible") = Not visi
                            Case Else
                                Exit Function
                        End Select
                    Else
                        Exit Function
                    End If
                Case Else
                    Exit Function
            End Select
        Catch ex As Exception
        End Try
        Try
            ' For any view type other than MDB, updateGrid performs the write, the result is 0,
            ' and no automatic download follows.
            If modConnBuilder.aktClsConn.viewType <> clsConn.enumViewType.MDB Then
                updateGrid(row, col)
                updateGrids = 0
                Exit Function
            End If
            ' On the MDB path, the key value K, the key field T, the new value V and the target
            ' field C2 are read before the grid commits its edit.
            If c.PrimaryKey <> "" Then
                K = grid1(row, c.PrimaryKey).ToString
                T = grid1.Columns(c.PrimaryKey).DataField.ToString
                V = grid1(row, col).ToString
                C2 = grid1.Columns(col).DataField.ToString
                ' flagUpdate is raised on the connection before the grid's pending edit is
                ' committed.
                c.flagUpdate = True
                Try
                    ' Update and UpdateData push the cell's pending edit to the bound data.
                    ' Failures are ignored and the database write is still attempted.
                    grid1.Update()
                    grid1.UpdateData()
                Catch e As Exception
                End Try
                ' Writes only when key, key field and target field are all non-empty and the
                ' target is not the key column itself. For example, T="ID", K="17", C2="Value"
                ' updates Value with the where clause "ID=17". If updateAccess fails, rebind
                ' reloads the grid from the source and the result stays 1.
                If K <> "" And T <> "" And C2 <> "" And C2.ToUpper <> T.ToUpper Then
                    If updateAccess(c.DbConn, c.DBtable, T & "=" & K, C2, grid1(row, col).ToString) Then
                        updateGrids = 0
                    Else
                        Me.rebind()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            ' A nonzero result means the MDB write failed or was skipped, so updateGrid is tried
            ' as a fallback. Only a direct success leads to the automatic download of the
            ' connection's data row, and only when flagAutodownload is set.
            If updateGrids Then
                updateGrid(row, col)
                updateGrids = 0
            Else
                Try
                    If flagAutodownload Then

                        cWriteMaschdat.writeMaschdat(cConnData.getConnDataRow(c))
                    End If
                Catch ex As Exception
                End Try
            End If


        Catch ex As Exception

        End Try
        Try
            ' Repaints the grid so that owner-drawn and styled cells show the new values.
            grid1.Refresh()
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Only left clicks in the SPSHand region are handled here. Clicks outside any cell give a
    ''' negative column or row and are ignored. Several of the checks below can apply to the same
    ''' click, because each column test runs on its own.
    ''' </summary>
    Private Sub grid1_MouseDown(sender As Object, e As MouseEventArgs) Handles grid1.MouseDown
        Try
            If modConnBuilder.aktClsConn Is Nothing Then Exit Sub
            If Not e.Button = MouseButtons.Left Then Exit Sub
            If modConnBuilder.aktClsConn.region = clsConnBuilder.enumRegion.SPSHand Then
                Dim grid As C1TrueDBGrid = DirectCast(sender, C1TrueDBGrid)
                Dim col As Integer = grid.ColContaining(e.X)
                Dim row As Integer = grid.RowContaining(e.Y)
                If col < 0 Then Exit Sub
                If row < 0 Then Exit Sub
                Select Case grid.Columns(col).DataField.ToUpper
                    Case "VISIBLE"
                        ' A click on the Visible column toggles and writes it through updateGrids.
                        updateGrids(row, col, modConnBuilder.aktClsConn)

                End Select
                ' A click on the function column sets the row's bit when manualSetBitRule > 1.
                ' grid1_MouseUp releases it with clearBit.
                If col = aktClsConn.colFunktion Then
                    If manualSetBitRule > 1 Then
                        cHand.setBit(row)
                    End If
                End If
                ' A click on the Rastend column toggles it only when manualSetBitRule > 1 and edit
                ' mode (mnuEditOnOff) is checked. The row is refetched on every such click so that
                ' its style is redrawn.
                If col = modConnBuilder.aktClsConn.colRastend Then
                    If manualSetBitRule > 1 Then
                        If mnuEditOnOff.Checked Then
                            cHand.toggleRastend(row)
                        End If
                    End If
                    grid.RefetchRow(row)
                End If
                If col = modConnBuilder.aktClsConn.colInput Then
                    cHand.getInput(row)
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' cHand.clearBit runs before the row check, so a held bit is released even when the mouse
    ''' comes up outside any cell. The row is then refetched to redraw it.
    ''' </summary>
    Private Sub grid1_MouseUp(sender As Object, e As MouseEventArgs) Handles grid1.MouseUp
        Try
            If modConnBuilder.aktClsConn Is Nothing Then Exit Sub
            If modConnBuilder.aktClsConn.region = clsConnBuilder.enumRegion.SPSHand Then
                Dim grid As C1TrueDBGrid = DirectCast(sender, C1TrueDBGrid)
                Dim col As Integer = grid.ColContaining(e.X)
                Dim row As Integer = grid.RowContaining(e.Y)
                cHand.clearBit()
                If row < 0 Then Exit Sub
                grid.RefetchRow(row)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Tells cHand the new current row whenever the selection moves in the SPSHand region.
    ''' </summary>
    Private Sub grid1_RowColChange(sender As Object, e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles grid1.RowColChange
        Try
            If modConnBuilder.aktClsConn Is Nothing Then Exit Sub
            If modConnBuilder.aktClsConn.region = clsConnBuilder.enumRegion.SPSHand Then
                cHand.rowChange(grid1.Row)
            End If

        Catch ex As Exception

        End Try

    End Sub


#End Region
    ''' <summary>
    ''' Rebinds to the active connection's id. With no active connection it uses the first region's
    ''' id, or 1 when there is no region at all. The result is always 0.
    ''' </summary>
    Public Overridable Function rebind() As Integer
        rebind = 0

        Try
            If modConnBuilder.aktClsConn Is Nothing Then
                Dim oRegion As clsConn = getFirstRegion()
                If oRegion Is Nothing Then
                    Me.rebind(1)
                Else
                    Me.rebind(oRegion.id)
                End If

            Else
                Me.rebind(modConnBuilder.aktClsConn.id)
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' With no regions, this closes any previous clsFormRes and builds the "Default" layout. It
    ''' hides the region menus, shows the optional menus according to their flags, and hides the
    ''' grid. Otherwise it rebinds to the first connection in colData whose region matches.
    ''' </summary>
    Public Overridable Function rebind(region As clsConnBuilder.enumRegion) As Integer
        rebind = 0
        Try

            Dim oRegion As clsConn = getFirstRegion()
            If oRegion Is Nothing Then
                If cFormRes IsNot Nothing Then
                    cFormRes.close()
                    cFormRes = Nothing
                End If
                initFlex()
                ' blockSplit is raised only while the clsFormRes is being constructed.
                blockSplit = True
                cFormRes = New clsFormRes(Me, "Default", "System", Me.Panel1, Nothing, False, Nothing, "frmMain", False, 0)
                blockSplit = False
                ' A nonzero stored distance restores the splitter; zero leaves it where the layout
                ' put it.
                If splitMainDist Then Me.SplitMain.SplitterDistance = splitMainDist
                mnuMaschdat.Visible = False
                mnuMaschkonst.Visible = False
                mnuSPSError.Visible = False
                mnuWatch.Visible = False
                mnuSPSHand.Visible = False

                mnuAchshand.Visible = flagMnuAchsHand
                mnuNCIKanal.Visible = flagMnuNCIKanal
                mnuAnlagenstatus.Visible = flagMnuAnlagenstatus
                mnuTeileverfolgung.Visible = flagMnuTeileverfolgung
                mnuCNC.Visible = flagMnuCNC
                aktFrmResName = "frmMain"
                Me.grid1.Visible = False
                Exit Function
            End If

            ' Find Connection from Region
            oRegion = Nothing
            ' Only the first matching connection is used when several share a region.
            For Each e As clsConn In colData
                If e.region = region Then
                    oRegion = e
                    Exit For
                End If
            Next
            If oRegion Is Nothing Then
                cLog.msgBoxComm("Region " & region.ToString & " not found !", True)
            Else
                rebind(oRegion.id)
                ' With mnuVisibleOnOff checked, grid visibility is left as the rebind by id set
                ' it. Otherwise the grid is shown, and a non-empty visibleRights value requires
                ' cUser.getVisibleAccess to grant access first.
                If mnuVisibleOnOff.Checked Then Exit Try
                If oRegion IsNot Nothing Then
                    If oRegion.visibleRights <> "" Then
                        If cUser.getVisibleAccess(oRegion.visibleRights) Then
                            Me.grid1.Visible = True
                        End If
                    Else
                        Me.grid1.Visible = True
                    End If
                End If
            End If

        Catch ex As Exception
            ' Unlike most handlers in this file, this one reports failures in a message box
            ' instead of swallowing them.
            cLog.msgBoxComm(ex, True)
        End Try
    End Function


End Class
