' Drives a grid for manual PLC operation. setRowStyle and setBorder run while the grid fetches row
' and cell styles; they fill per-row parallel arrays with captions, PLC variable names and values
' read through cAds, then turn them into cell text, borders and icons. setBit, getInput and
' clearBit write operator actions back to the PLC. In the dom view each grid row names its own
' variables (PlcVarName, a Cls object). Otherwise one connection variable (plcVar) is addressed by
' a bit offset taken from the primary-key column. init must bind the connection and set redraw, so
' that the next setRowStyle calls readPLCValues(True) and sizes every array to rowCount before the
' other handlers index them; rowChange reports the selected row to the PLC until close resets it.
Imports projStyleIcons
Imports projStyleIcons.StyleIcons
Imports C1.Win.C1TrueDBGrid

Friend Class clsSPSHand
    ''' <summary>
    ''' Set True by init. setRowStyle then calls readPLCValues(True), which resizes and clears the
    ''' arrays and sets this back to False, so the rebuild happens once per init.
    ''' </summary>
    Dim redraw As Boolean
    ''' <summary>
    ''' Connection settings supplied by init. It is Nothing until then, so calls made earlier end in
    ''' the swallowed exceptions of the surrounding Try blocks.
    ''' </summary>
    Dim aktClsConn As clsConn
    ''' <summary>
    ''' Reset to False by init and set True by setRowStyle as soon as any dom row defines inp1 or
    ''' inp2.
    ''' </summary>
    Dim visInput As Boolean
    ''' <summary>
    ''' Per-row flag meaning the captions and variable names for that entry are cached. In the dom
    ''' view it is indexed by grid row, otherwise by the ID or primary-key value. readPLCValues
    ''' clears it, which forces a re-parse.
    ''' </summary>
    Dim refreshed(0) As Boolean
    ''' <summary>
    ''' Used outside the dom view: bits read from plcVar starting at offset 0, indexed by the
    ''' primary-key value. setCellStyle paints a True entry DarkRed.
    ''' </summary>
    Dim plcBool(0) As Boolean
    ''' <summary>
    ''' In the dom view, the state read from each row's cls.plcStatus. Otherwise, bits read from the
    ''' connection's plcStatus, or the same array as plcBool when no status variable is set. It
    ''' drives border, colours and the LICHTEIN icon.
    ''' </summary>
    Dim plcBoolStatus(0) As Boolean 'Boolean Status
    ''' <summary>
    ''' These six arrays hold the two outputs per dom row, parsed from cls.outp1/outp2 as
    ''' "variable#label": the variable, the label shown in the Funktion cell and the last value
    ''' successfully read.
    ''' </summary>
    Dim plcStatus1(0) As String 'Wert Status1
    Dim plcStatusTxt1(0) As String 'Text Status1
    Dim plcVarStatus1(0) As String 'Var Status1
    Dim plcStatus2(0) As String 'Wert Status2
    Dim plcStatusTxt2(0) As String 'Text Status2
    Dim plcVarStatus2(0) As String 'Var Status2
    ''' <summary>
    ''' The input arrays follow the same pattern from cls.inp1/inp2. getInput passes them to
    ''' frmInput and writes the entered text to the plcVarInput variables.
    ''' </summary>
    Dim plcInput1(0) As String
    Dim plcVarInput1(0) As String
    Dim plcInputTxt1(0) As String
    Dim plcVarInput2(0) As String
    Dim plcInput2(0) As String
    Dim plcInputTxt2(0) As String
    ''' <summary>
    ''' Cached translated caption and Bereich text per entry, filled by setRowStyle and written into
    ''' the grid by setBorder.
    ''' </summary>
    Dim fktTxt(0) As String
    Dim berTxt(0) As String
    ''' <summary>
    ''' Queue of what setBit switched on for rows whose first rastend character is not R or 1:
    ''' variable names in the dom view, Int32 bit offsets otherwise. clearBit drains it by writing
    ''' False for each entry.
    ''' </summary>
    Dim colID As Collection
    Dim grid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    ''' <summary>
    ''' PLC variable names last written by rowChange, kept so they can be reset when the selection
    ''' moves to another table or is cleared; "" means nothing is pending.
    ''' </summary>
    Dim lastTab As String
    Dim lastRow As String

    ''' <summary>
    ''' Grid row last passed to setBit, or -1. setBorder draws it with a black border, and clearBit
    ''' refetches it and resets it to -1.
    ''' </summary>
    Dim currActive As Integer = -1


    ''' <summary>
    ''' Registers setBit with res as a user function under "SPS-Hand". It starts with an empty
    ''' queue, no selection and no connection, so init has to follow before the grid handlers do
    ''' anything useful.
    ''' </summary>
    Public Sub New(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        res.addUserFkt("SPS-Hand", "setBit", projStyleIcons.StyleIcons.DefIconNames.File)
        grid1 = grid
        colID = New Collection
        lastTab = ""
        lastRow = ""
        currActive = -1
        aktClsConn = Nothing
    End Sub
    ''' <summary>
    ''' Binds the connection and sets redraw, so the arrays are rebuilt on the next row-style fetch.
    ''' It also forgets any active row.
    ''' </summary>
    Public Sub init(ByVal cls As clsConn)
        Try
            aktClsConn = cls
            redraw = True
            visInput = False
            currActive = -1
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Empties the queue without writing False for its entries, so clearBit has to run first if
    ''' switched-on outputs must be reset. rowChange(-1) then resets the selection variables in the
    ''' PLC.
    ''' </summary>
    Public Sub [close]()
        Try
            colID.Clear()
        Catch ex1 As Exception
        End Try
        Try
            rowChange(-1)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Operates one grid row and always returns 0. The dom view first checks LockedRights through
    ''' cUser and then uses the row's PlcVarName; otherwise it uses the connection's plcVar with the
    ''' row's primary-key value as bit offset. Rows whose rastend value starts with R or 1 are
    ''' inverted in place; other rows are written True and queued for clearBit.
    ''' </summary>
    Public Function setBit(ByVal row As Integer) As Int64
        setBit = 0
        Dim varName As String = ""
        Dim plcRes As Int64
        Try
            ' Set before any check, so a locked or failing row still gets the black border until
            ' clearBit.
            currActive = row
            If aktClsConn.viewType = clsConn.enumViewType.dom Then
                varName = grid1.Item(row, "PlcVarName").ToString
                Try
                    ' An empty LockedRights value skips the rights check. When access is denied,
                    ' GoTo endOut also skips the row refresh.
                    If grid1.Item(row, "LockedRights").ToString <> "" Then
                        If cUser.getEnabledAccess(grid1.Item(row, "LockedRights").ToString) = False Then
                            res.resName = "PLCManual"
                            cLog.msgBoxComm(res.resStr("Funktion is locked (No Rights) !"))
                            GoTo endOut
                        End If
                    End If
                Catch ex As Exception

                End Try
            Else
                varName = aktClsConn.plcVar
            End If
        Catch ex As Exception

        End Try
        setBit = 0
        Try
            Dim rastend As String
            If varName <> "" Then
                ' Nothing is written unless both the primary-key and rastend columns are
                ' configured, even in the dom view, where bitOffset is read but not used.
                If aktClsConn.colPrimaryKey >= 0 Then
                    If aktClsConn.colRastend >= 0 Then
                        Dim bitOffset As String = grid1.Item(row, aktClsConn.colPrimaryKey).ToString
                        rastend = grid1.Item(row, aktClsConn.colRastend).ToString
                        rastend = rastend.ToUpper
                        ' Only the first character counts, so "Rastend" becomes "R" and "10"
                        ' becomes "1".
                        If rastend.Length > 1 Then
                            rastend = rastend.First
                        End If
                        ' Read, invert, write back: the write is skipped when the read does not
                        ' return 0, so a failed read never sends a guessed value.
                        If rastend = "R" Or rastend = "1" Then
                            If aktClsConn.viewType = clsConn.enumViewType.dom Then
                                Dim rastendState As Boolean
                                plcRes = cAds.ReadFromPLC(varName, rastendState, False)
                                If plcRes = 0 Then
                                    rastendState = Not rastendState
                                    plcRes = cAds.WriteToPLC(varName, rastendState, False)
                                End If
                            Else
                                ' A non-numeric key throws and is swallowed, and a negative offset
                                ' writes nothing. Example: key "5" reads one Boolean at offset 5
                                ' of plcVar, inverts it and writes it back to offset 5.
                                Dim i As Int32 = Convert.ToInt32(bitOffset)
                                If i >= 0 Then
                                    Dim tmpVal(0) As Boolean
                                    plcRes = cAds.ReadFromPLC(varName, i, tmpVal, 1, False)
                                    If plcRes = 0 Then
                                        tmpVal(0) = Not tmpVal(0)
                                        plcRes = cAds.WriteToPLC(varName, i, tmpVal, False)
                                    End If
                                End If
                            End If
                        Else
                            ' The output is set True and its name or offset is queued whatever
                            ' plcRes returned, so clearBit later writes False to it.
                            If aktClsConn.viewType = clsConn.enumViewType.dom Then
                                Dim rastendState As Boolean = True
                                plcRes = cAds.WriteToPLC(varName, rastendState, False)
                                colID.Add(varName)
                            Else
                                Dim i As Int32 = Convert.ToInt32(bitOffset)
                                If i >= 0 Then
                                    Dim tmpVal(0) As Boolean
                                    tmpVal(0) = True
                                    plcRes = cAds.WriteToPLC(varName, i, tmpVal, False)
                                    colID.Add(i)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            ' Repaints the row so setBorder shows the black border of the active row.
            grid1.RefreshRow(row)
        Catch ex As Exception

        End Try
endOut:
    End Function

    ''' <summary>
    ''' Only changes the grid cell: a value starting with R or 1 becomes "T", anything else becomes
    ''' "R"; nothing is written to the PLC. For example "1" gives "T" and "t" gives "R". The
    ''' function always returns 0.
    ''' </summary>
    Public Function toggleRastend(ByVal row As Integer) As Int64
        toggleRastend = 0
        Try
            If aktClsConn.colPrimaryKey >= 0 Then
                If aktClsConn.colRastend >= 0 Then
                    Dim bitOffset As String = grid1.Item(row, aktClsConn.colPrimaryKey).ToString
                    Dim rastend As String = grid1.Item(row, aktClsConn.colRastend).ToString
                    rastend = rastend.ToUpper
                    If rastend.Length > 1 Then
                        rastend = rastend.First
                    End If
                    If rastend = "R" Or rastend = "1" Then
                        grid1.Item(row, aktClsConn.colRastend) = "T"
                    Else
                        grid1.Item(row, aktClsConn.colRastend) = "R"
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' row is a grid row index into the dom arrays filled by setRowStyle. The dialog shows the
    ''' labels and current values; on OK the first input is written, and the second only when a
    ''' second label exists.
    ''' </summary>
    Public Function getInput(ByVal row As Integer) As Int64
        getInput = 0
        Try
            Dim frm As New frmInput(plcInputTxt1(row), plcInput1(row), plcInputTxt2(row), plcInput2(row), plcVarInput1(row), plcVarInput2(row), "")
            frm.ShowDialog()
            If frm.OK Then
                Dim input1 As String = frm.txtInput1.Text
                Dim input2 As String = frm.txtInput2.Text
                ' In a culture whose decimal separator is a comma, dots are turned into commas, so
                ' "3.5" is sent as "3,5".
                If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
                    input1 = input1.Replace(".", ",")
                    input2 = input2.Replace(".", ",")
                End If
                cAds.WriteToPLC(plcVarInput1(row), input1, False)
                If plcInputTxt2(row) <> "" Then
                    cAds.WriteToPLC(plcVarInput2(row), input2, False)
                End If
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Resets everything setBit queued and ends the active-row highlight. The function always
    ''' returns 0.
    ''' </summary>
    Public Function clearBit() As Int64
        clearBit = 0
        '-----------------------------------------------
        'Rastende zurücksetzen
        Dim rastend(0) As Boolean
        Dim setVal As Boolean
        Dim i As Int32
        Dim plcRes As Int64
        Dim varName As String
        Try
            ' Refetches the row that setBit marked, so its cell values come from the data source
            ' again, and clears the mark.
            If currActive >= 0 Then
                grid1.RefetchRow(currActive)
                currActive = -1
            End If
        Catch ex As Exception
        End Try
        Try
            ' In the dom view a single space is used only to pass the non-empty check; the real
            ' names come from the queue. Outside it, an empty plcVar leaves the queue untouched.
            If aktClsConn.viewType = clsConn.enumViewType.dom Then
                varName = " "
            Else
                varName = aktClsConn.plcVar
            End If
            If varName <> "" Then
                If colID.Count > 0 Then
                    ' The queue is drained from its front (Collection is 1-based). Each entry is
                    ' removed even when it is empty or negative, so the loop always shrinks the
                    ' queue.
                    Do While colID.Count > 0
                        If aktClsConn.viewType = clsConn.enumViewType.dom Then
                            varName = ""
                            varName = colID.Item(1).ToString
                            If varName <> "" Then
                                setVal = False
                                plcRes = cAds.WriteToPLC(varName, setVal, False)
                            End If
                            colID.Remove(1)
                        Else
                            ' A value that cannot be converted throws out of the loop, so the
                            ' remaining entries stay queued for the next call.
                            i = Convert.ToInt32(colID.Item(1))
                            If i >= 0 Then
                                rastend(0) = False
                                plcRes = cAds.WriteToPLC(varName, i, rastend, False)

                            End If
                            colID.Remove(1)
                        End If
                    Loop
                End If
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Re-entrance guard: setBorder may write cell values, which repaint and fetch the style again,
    ''' and the nested call then returns at once. It is reset after the outer Try, so an exception
    ''' cannot leave it set.
    ''' </summary>
    Dim at As Boolean 'refresh Bereich
    ''' <summary>
    ''' Styles one cell from the row's PLC state and, for the Funktion column, rewrites the cell
    ''' text from the cached arrays. The dom view indexes by e.Row; otherwise by the primary-key
    ''' value.
    ''' </summary>
    Public Sub setBorder(ByRef e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs)
        Try
            If at Then Exit Sub
            at = True
            Dim aktState As Boolean = False
            Dim varName As String
            Dim rowID As Int32
            ' A row beyond the arrays, for example before readPLCValues has sized them, counts as
            ' inactive.
            If aktClsConn.viewType = clsConn.enumViewType.dom Then
                Try
                    Try
                        aktState = plcBoolStatus(e.Row)
                    Catch ex As Exception
                        aktState = False
                    End Try
                Catch ex As Exception
                End Try
            Else
                Try
                    ' An empty key gives rowID 0, and a key beyond the array leaves the state
                    ' False. rowID is reused below as the index for the cached texts.
                    varName = grid1.Item(e.Row, aktClsConn.colPrimaryKey).ToString
                    rowID = 0
                    If varName <> "" Then
                        rowID = Convert.ToInt32(varName)
                    End If
                    If rowID <= plcBoolStatus.GetUpperBound(0) Then
                        If plcBoolStatus(rowID) = True Then
                            aktState = True
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If

            e.CellStyle.HorizontalAlignment = AlignHorzEnum.Center
            e.CellStyle.VerticalAlignment = AlignVertEnum.Center
            e.CellStyle.Trimming = System.Drawing.StringTrimming.EllipsisPath
            ' Inactive cells are sunken with the manual colours; active cells are raised with a
            ' White-to-Cyan gradient.
            If Not aktState Then
                e.CellStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Inset
                Try
                    e.CellStyle.BackColor = Color.FromArgb(manualBackColor1)
                    e.CellStyle.BackColor2 = Color.FromArgb(manualBackColor2)
                Catch ex As Exception
                End Try
            Else
                e.CellStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised
                e.CellStyle.BackColor = Color.White
                e.CellStyle.BackColor2 = Color.Cyan
            End If

            ' The width is always 2; only the colour varies. The current grid row gets DarkGray,
            ' other rows a fixed ARGB colour, and currActive overrides both with Black.
            Dim dist As Int32 = 2
            If grid1.Row = e.Row Then
                e.CellStyle.Borders.Color = Color.DarkGray
                dist = 2
            Else
                e.CellStyle.Borders.Color = Color.FromArgb(&HFFEFEFEF)
            End If
            If Me.currActive = e.Row Then
                e.CellStyle.Borders.Color = Color.Black
                dist = 2
            End If
            e.CellStyle.Borders.Left = dist
            e.CellStyle.Borders.Right = dist
            e.CellStyle.Borders.Bottom = dist
            e.CellStyle.Borders.Top = dist
            e.CellStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center

            ' The Funktion cell text is rebuilt on every style fetch and written only when it
            ' changed: a write repaints the grid, whose paint fetches the style again. The
            ' translated caption comes first, and each status is added on a new line as
            ' "label: value". Each input value is
            ' appended to the current line after two spaces, for example "Pump" / "Pressure: 3.2
            ' Setpoint: 4".
            If e.Column.DataColumn.DataField = "Funktion" Then
                Dim tmpStr As String
                If aktClsConn.viewType = clsConn.enumViewType.dom Then
                    ' In the dom view the text is assembled from fktTxt and the status and input
                    ' arrays. If the caption is empty, the first status starts the text without a
                    ' leading newline.
                    tmpStr = fktTxt(e.Row).Trim
                    If tmpStr <> "" Then
                        res.resName = "PLCManual"
                        tmpStr = res.resStr(tmpStr, clsResourceKeys.cellText)
                    End If
                    If plcStatusTxt1(e.Row) <> "" Then
                        Dim statusTxt As String = plcStatusTxt1(e.Row)
                        If tmpStr <> "" Then
                            res.resName = "PLCManual"
                            tmpStr = tmpStr & vbNewLine & res.resStr(statusTxt, clsResourceKeys.cellText) & ": " & plcStatus1(e.Row)
                        Else
                            res.resName = "PLCManual"
                            tmpStr = res.resStr(statusTxt, clsResourceKeys.cellText) & ": " & plcStatus1(e.Row)
                        End If
                    End If
                    If plcInputTxt1(e.Row) <> "" Then
                        Dim statusTxt As String = plcInputTxt1(e.Row)
                        res.resName = "PLCManual"
                        tmpStr = tmpStr & "  " & res.resStr(statusTxt, clsResourceKeys.cellText) & ": " & plcInput1(e.Row)
                    End If
                    If plcStatusTxt2(e.Row) <> "" Then
                        Dim statusTxt As String = plcStatusTxt2(e.Row)
                        If tmpStr <> "" Then
                            res.resName = "PLCManual"
                            tmpStr = tmpStr & vbNewLine & res.resStr(statusTxt, clsResourceKeys.cellText) & ": " & plcStatus2(e.Row)
                        Else
                            res.resName = "PLCManual"
                            tmpStr = res.resStr(statusTxt, clsResourceKeys.cellText) & ": " & plcStatus2(e.Row)
                        End If
                    End If
                    If plcInputTxt2(e.Row) <> "" Then
                        Dim statusTxt As String = plcInputTxt2(e.Row)
                        res.resName = "PLCManual"
                        tmpStr = tmpStr & "  " & res.resStr(statusTxt, clsResourceKeys.cellText) & ": " & plcInput2(e.Row)
                    End If
                    If Convert.ToString(grid1.Item(e.Row, e.Col)) <> tmpStr Then grid1.Item(e.Row, e.Col) = tmpStr
                Else
                    ' Outside the dom view the translated Funktion and Bereich texts cached by
                    ' setRowStyle are copied into the grid only once that entry is marked
                    ' refreshed.
                    If refreshed(rowID) Then
                        tmpStr = fktTxt(rowID)
                        If Convert.ToString(grid1.Item(e.Row, e.Col)) <> tmpStr Then grid1.Item(e.Row, e.Col) = tmpStr
                        tmpStr = berTxt(rowID)
                        If Convert.ToString(grid1.Item(e.Row, "Bereich")) <> tmpStr Then grid1.Item(e.Row, "Bereich") = tmpStr
                    End If
                End If
            End If
            ' Takes the grid's gradient mode so the BackColor/BackColor2 pair set above is drawn
            ' as a gradient.
            e.CellStyle.GradientMode = grid1.Style.GradientMode
        Catch ex As Exception
        End Try
        at = False
    End Sub

    ''' <summary>
    ''' Custom painting only for the Bereich column: it draws the gradient background, an optional
    ''' button image and the text, then sets Handled. Other columns, or an event already handled,
    ''' are left to the grid.
    ''' </summary>
    Friend Sub OwnerDraw(ByVal sender As Object, ByVal e As OwnerDrawCellEventArgs)

        If e.Handled Then Exit Sub

        Try
            Dim grid As C1TrueDBGrid = DirectCast(sender, C1TrueDBGrid)
            If grid Is Nothing Then Exit Sub
            Try
                If e.Column.DataColumn.DataField <> "Bereich" Then
                    Exit Sub
                End If
            Catch
            End Try
            ' A separate RectangleF is used so its width can be reduced for the button image
            ' without touching e.CellRect.
            Dim cellRectF As New RectangleF(e.CellRect.X, e.CellRect.Y, e.CellRect.Width, e.CellRect.Height)
            'fix the background because we are reusing the e.cellRect, the textwill not be clear
            Dim brush As Brush = New System.Drawing.Drawing2D.LinearGradientBrush(cellRectF, e.Style.BackColor, _
                                                                                   e.Style.BackColor2, Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(brush, cellRectF)
            brush.Dispose()

            ' bring button image in if appropriate
            Dim image As Image
            ' The button image appears only on the current cell of an unlocked button column. The
            ' text area is narrowed by the image width, so a cell of width 120 with an image of
            ' width w draws text in 120 - w and the image at X + 120 - w.
            If e.Column.Button Then
                If (grid.Row = e.Row) And (grid.Col = e.Col) Then
                    Try
                        If Not e.Column.Locked Then
                            image = fRefresh.imgMaschdat16.Images("ButtonDown")
                            cellRectF.Width = cellRectF.Width - image.Width
                            e.Graphics.DrawImage(image, cellRectF.X + cellRectF.Width, cellRectF.Y)
                        End If
                    Catch
                    End Try
                End If

            End If

            ' Text and font come from the first split's display column for this cell.
            Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn = grid.Splits(0).DisplayColumns(e.Col)
            Dim txt As String = col.DataColumn.CellText(e.Row)
            brush = New SolidBrush(e.Style.ForeColor)

            ' A single tab stop of 100 units makes tab characters in the text line up at fixed
            ' positions.
            Dim w As Single() = New Single() {100.0F}
            Dim format As New StringFormat
            format.SetTabStops(0, w)
            '  set string format
            Select Case e.Style.HorizontalAlignment
                Case AlignHorzEnum.Center
                    format.Alignment = StringAlignment.Center
                Case AlignHorzEnum.Far
                    format.Alignment = StringAlignment.Far
                Case AlignHorzEnum.Near
                    format.Alignment = StringAlignment.Near
                Case Else
                    format.Alignment = StringAlignment.Near
            End Select
            format.Trimming = e.Style.Trimming
            ' Unwrapped styles draw on one line and may run past the rectangle instead of being
            ' clipped.
            If e.Style.Wrap = TextWrapping.NoWrap Then
                format.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
            End If

            e.Graphics.DrawString(txt, col.Style.Font, brush, cellRectF, format)
            brush.Dispose()
            format.Dispose()
            e.Handled = True
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Sets the state icon and colours for a cell. It returns 1 after the dom branch and 0 when the
    ''' other branch runs; any exception falls back to the default colour and images.
    ''' </summary>
    Public Function setCellStyle(ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) As Int64
        setCellStyle = 1
        Dim rowID As Int32
        Dim varName As String
        Try
            If aktClsConn.viewType = clsConn.enumViewType.dom Then
                Try
                    Dim state As Boolean
                    Try
                        state = plcBoolStatus(e.Row)
                    Catch ex As Exception
                        state = False
                    End Try
                    ' Dom rows show the LICHTEIN image to the right of the text when their state
                    ' is True; otherwise the background colour and image are reset.
                    If state Then
                        e.CellStyle.ForegroundImage = fRefresh.imgEditFrm.Images("LICHTEIN")
                        e.CellStyle.ForeGroundPicturePosition = ForeGroundPicturePositionEnum.RightOfText
                    Else
                        e.CellStyle.ResetBackColor()
                        e.CellStyle.ResetBackgroundImage()
                    End If
                Catch
                    e.CellStyle.ResetBackColor()
                    e.CellStyle.ResetBackgroundImage()
                    e.CellStyle.ResetForegroundImage()
                End Try
                GoTo eO
            End If
        Catch
            e.CellStyle.ResetBackColor()
            e.CellStyle.ResetBackgroundImage()
            e.CellStyle.ResetForegroundImage()
        End Try
        Try
            setCellStyle = 0

            e.CellStyle.ResetBackColor()
            e.CellStyle.ResetBackgroundImage()
            ' Outside the dom view only the primary-key cell is styled, and only when plcVar is
            ' set. Example: key "3" with plcBool(3) True gives DarkRed, and plcBoolStatus(3) True
            ' adds LICHTEIN.
            If aktClsConn.plcVar <> "" Then
                If aktClsConn.colPrimaryKey = e.Col Then
                    varName = grid1.Item(e.Row, aktClsConn.colPrimaryKey).ToString
                    rowID = 0
                    If varName <> "" Then
                        rowID = Convert.ToInt32(varName)
                    End If
                    ' Keys beyond the arrays are skipped; a negative key throws and the catch
                    ' resets the style.
                    If rowID <= plcBool.GetUpperBound(0) Then
                        If plcBool(rowID) = True Then
                            e.CellStyle.BackColor = Color.DarkRed
                        End If
                    End If
                    If rowID <= plcBoolStatus.GetUpperBound(0) Then
                        If plcBoolStatus(rowID) Then
                            e.CellStyle.ForegroundImage = fRefresh.imgEditFrm.Images("LICHTEIN")
                            e.CellStyle.ForeGroundPicturePosition = ForeGroundPicturePositionEnum.RightOfText
                        End If
                    End If
                End If
            End If
        Catch
            e.CellStyle.ResetBackColor()
            e.CellStyle.ResetBackgroundImage()
            e.CellStyle.ResetForegroundImage()
        End Try
eO:
    End Function

    ''' <summary>
    ''' Makes the column square (width = row height) and shows only an image. The Rastend image is
    ''' used when the trimmed, upper-cased text starts with R or 1, otherwise Pfeil, so "r" and "1x"
    ''' both show Rastend.
    ''' </summary>
    Public Sub setRastend(ByRef e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs)
        Try
            e.Column.Width = grid1.RowHeight
            Try
                e.CellStyle.BackColor = Color.FromArgb(manualBackColor1)
                e.CellStyle.BackColor2 = Color.FromArgb(manualBackColor2)
            Catch
            End Try
            e.CellStyle.ForeGroundPicturePosition = ForeGroundPicturePositionEnum.PictureOnly
            Dim rastend As String = e.Column.DataColumn.CellText(e.Row)
            rastend = rastend.ToUpper
            rastend = rastend.Trim
            If rastend.StartsWith("R") Or rastend.StartsWith("1") Then
                e.CellStyle.ForegroundImage = fRefresh.imgHand.Images("Rastend")
            Else
                e.CellStyle.ForegroundImage = fRefresh.imgHand.Images("Pfeil")
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Square, picture-only column showing the Input.png image when the cell has any non-blank
    ''' text, and no image otherwise.
    ''' </summary>
    Public Sub setInput(ByRef e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs)
        Try
            e.Column.Width = grid1.RowHeight
            Try
                e.CellStyle.BackColor = Color.FromArgb(manualBackColor1)
                e.CellStyle.BackColor2 = Color.FromArgb(manualBackColor2)
            Catch
            End Try
            e.CellStyle.ForeGroundPicturePosition = ForeGroundPicturePositionEnum.PictureOnly
            Dim str As String = e.Column.DataColumn.CellText(e.Row)
            str = str.ToUpper
            str = str.Trim
            If str <> "" Then
                e.CellStyle.ForegroundImage = fRefresh.imgHand.Images("Input.png")
            Else
                e.CellStyle.ResetForegroundImage()
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Called for each row as it is styled; it always returns 1. The first call after init rebuilds
    ''' the arrays. The method then caches a row's captions and variable names once and re-reads its
    ''' PLC values on every call.
    ''' </summary>
    Public Function setRowStyle(ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) As Int64
        'Tabelle hier refreshen, da sonst konflikt gibt Ansicht zu Bearbeiten!
        Dim row As Int32 = e.Row
        setRowStyle = 1
        Try
            If redraw Then
                readPLCValues(True)
                ' After the rebuild the arrays have rowCount entries, so a grid row at or beyond
                ' that count is reported and skipped rather than indexed.
                If refreshed.GetUpperBound(0) < row Then
                    cLog.msgBoxComm("Error SetRowStyle Init!")
                    GoTo eO
                End If
            End If
        Catch
        End Try
        Try
            If aktClsConn.viewType = clsConn.enumViewType.dom Then
                Try
                    ' The Cls column is expected to hold a clsHandTreeData; rows without one are
                    ' left alone.
                    Dim cls As clsHandTreeData = grid1.Item(row, "Cls")

                    If cls IsNot Nothing Then
                        Dim state As Boolean = False
                        Dim wert As String = ""
                        Dim test As String = ""
                        Dim tmpTxt As String = ""
                        Try
                            ' Parsing runs only while the row is not yet refreshed. Each Try
                            ' isolates one field, so a failing property leaves "Error" or the
                            ' previous value and the others still load.
                            If Not refreshed(row) Then
                                Try
                                    tmpTxt = cls.Caption
                                    fktTxt(row) = tmpTxt
                                Catch
                                    fktTxt(row) = "Error"
                                End Try
                                Try
                                    tmpTxt = cls.DisplBereich.toStringLast
                                    berTxt(row) = tmpTxt
                                Catch
                                    berTxt(row) = "Error"
                                End Try
                                Try
                                    If cls.outp1 <> "" Then
                                        test = cls.outp1
                                        ' Definitions read "variable#label": "Var1#Speed" gives
                                        ' variable Var1 and label Speed, while "Var1" alone gets
                                        ' the default label "Output1". The value is cleared until
                                        ' the PLC read below fills it.
                                        Dim txt As String() = test.Split("#"c)
                                        If txt.Length > 1 Then
                                            tmpTxt = txt(1)
                                        Else
                                            tmpTxt = "Output1"
                                        End If
                                        plcVarStatus1(row) = txt(0)
                                        plcStatusTxt1(row) = tmpTxt
                                        plcStatus1(row) = ""
                                    Else
                                        plcStatusTxt1(row) = ""
                                        plcVarStatus1(row) = ""
                                        plcStatus1(row) = ""
                                    End If
                                Catch
                                End Try
                                Try
                                    If cls.outp2 <> "" Then
                                        test = cls.outp2
                                        Dim txt As String() = test.Split("#"c)
                                        If txt.Length > 1 Then
                                            tmpTxt = txt(1)
                                        Else
                                            tmpTxt = "Output2"
                                        End If
                                        plcVarStatus2(row) = txt(0)
                                        plcStatusTxt2(row) = tmpTxt
                                        plcStatus2(row) = ""
                                    Else
                                        plcStatusTxt2(row) = ""
                                        plcVarStatus2(row) = ""
                                        plcStatus2(row) = ""
                                    End If
                                Catch
                                End Try
                                Try 'Inputfelder
                                    If cls.inp1 <> "" Then
                                        test = cls.inp1
                                        Dim txt As String() = test.Split("#"c)
                                        If txt.Length > 1 Then
                                            tmpTxt = txt(1)
                                        Else
                                            tmpTxt = "Input1"
                                        End If
                                        plcVarInput1(row) = txt(0)
                                        plcInputTxt1(row) = tmpTxt
                                        plcInput1(row) = ""
                                        ' Records that at least one row has an input field.
                                        visInput = True
                                    Else
                                        plcInputTxt1(row) = ""
                                        plcVarInput1(row) = ""
                                        plcInput1(row) = ""
                                    End If
                                Catch
                                End Try
                                Try
                                    If cls.inp2 <> "" Then
                                        test = cls.inp2
                                        Dim txt As String() = test.Split("#"c)
                                        If txt.Length > 1 Then
                                            tmpTxt = txt(1)
                                        Else
                                            tmpTxt = "Input2"
                                        End If
                                        plcVarInput2(row) = txt(0)
                                        plcInputTxt2(row) = tmpTxt
                                        plcInput2(row) = ""
                                        visInput = True
                                    Else
                                        plcInputTxt2(row) = ""
                                        plcVarInput2(row) = ""
                                        plcInput2(row) = ""
                                    End If
                                Catch
                                End Try
                                Try
                                    refreshed(row) = True
                                Catch
                                End Try

                            End If
                        Catch
                        End Try
                        ' These reads happen on every row-style fetch, not only after parsing. A
                        ' read that does not return 0 keeps the previous value in the array.
                        Dim mylong As Int64
                        Try
                            mylong = cAds.ReadFromPLC(cls.plcStatus, state, False)
                            If mylong = 0 Then
                                plcBoolStatus(row) = state
                            End If
                            If plcVarStatus1(row) <> "" Then
                                mylong = cAds.ReadFromPLC(plcVarStatus1(row), wert, False)
                                If mylong = 0 Then
                                    plcStatus1(row) = wert
                                End If
                            End If
                            If plcVarStatus2(row) <> "" Then
                                mylong = cAds.ReadFromPLC(plcVarStatus2(row), wert, False)
                                If mylong = 0 Then
                                    plcStatus2(row) = wert
                                End If
                            End If
                            '---------------------------------------------------
                            'Inputs:
                            If plcVarInput1(row) <> "" Then
                                mylong = cAds.ReadFromPLC(plcVarInput1(row), wert, False)
                                If mylong = 0 Then
                                    plcInput1(row) = wert
                                End If
                            End If
                            If plcVarInput2(row) <> "" Then
                                mylong = cAds.ReadFromPLC(plcVarInput2(row), wert, False)
                                If mylong = 0 Then
                                    plcInput2(row) = wert
                                End If
                            End If
                            '---------------------------
                        Catch
                        End Try
                    End If

                Catch
                End Try
            Else
                ' Outside the dom view the ID column indexes the arrays. Only the translated
                ' Funktion and Bereich texts are cached here; setBorder later writes them into the
                ' grid.
                Try
                    Dim rowID As Int32
                    rowID = CInt(grid1.Item(row, "ID"))
                    If Not refreshed(rowID) Then
                        Try
                            Dim txt As String = grid1.Item(row, "Funktion").ToString
                            res.resName = "PLCManual"
                            txt = res.resStr(txt, clsResourceKeys.cellText)
                            fktTxt(rowID) = txt
                        Catch
                        End Try
                        Try
                            Dim txt As String = grid1.Item(row, "Bereich").ToString
                            res.resName = "PLCManual"
                            txt = res.resStr(txt, clsResourceKeys.cellText)
                            berTxt(rowID) = txt
                        Catch
                        End Try
                        Try
                            refreshed(rowID) = True
                        Catch
                        End Try
                    End If
                Catch
                End Try
            End If
        Catch
        End Try
eO:
    End Function

    ''' <summary>
    ''' With init True it resizes and clears every per-row array and resets redraw without
    ''' refreshing the grid. With init False it resizes only when the arrays are too short and,
    ''' outside the dom view, reads the bit arrays and refreshes the grid. It always returns 1.
    ''' </summary>
    Public Function readPLCValues(Optional ByVal init As Boolean = False) As Int64
        Dim res As Int64 = 1
        Dim res1 As Int64 = 1
        readPLCValues = 1
        Try
            If aktClsConn.viewType = clsConn.enumViewType.dom Then
                Try
                    Dim max As Int32 = 1
                    If aktClsConn IsNot Nothing Then
                        max = aktClsConn.rowCount
                        ' ReDim Preserve is followed by Array.Clear, so a rebuild always discards
                        ' the contents. rowCount 0 gives zero-length arrays, after which
                        ' setRowStyle reports every row.
                        If (refreshed.GetLength(0) < max) Or init Then
                            ReDim Preserve refreshed(max - 1)
                            Array.Clear(refreshed, refreshed.GetLowerBound(0), refreshed.Length)

                            ReDim Preserve plcStatus1(max - 1)
                            Array.Clear(plcStatus1, plcStatus1.GetLowerBound(0), plcStatus1.Length)

                            ReDim Preserve plcStatusTxt1(max - 1)
                            Array.Clear(plcStatusTxt1, plcStatusTxt1.GetLowerBound(0), plcStatusTxt1.Length)

                            ReDim Preserve plcVarStatus1(max - 1)
                            Array.Clear(plcVarStatus1, plcVarStatus1.GetLowerBound(0), plcVarStatus1.Length)


                            ReDim Preserve plcStatus2(max - 1)
                            Array.Clear(plcStatus2, plcStatus2.GetLowerBound(0), plcStatus2.Length)

                            ReDim Preserve plcStatusTxt2(max - 1)
                            Array.Clear(plcStatusTxt2, plcStatusTxt2.GetLowerBound(0), plcStatusTxt2.Length)


                            ReDim Preserve plcVarStatus2(max - 1)
                            Array.Clear(plcVarStatus2, plcVarStatus2.GetLowerBound(0), plcVarStatus2.Length)

                            'Input
                            ReDim Preserve plcInput1(max - 1)
                            Array.Clear(plcInput1, plcInput1.GetLowerBound(0), plcInput1.Length)

                            ReDim Preserve plcInputTxt1(max - 1)
                            Array.Clear(plcInputTxt1, plcInputTxt1.GetLowerBound(0), plcInputTxt1.Length)

                            ReDim Preserve plcVarInput1(max - 1)
                            Array.Clear(plcVarInput1, plcVarInput1.GetLowerBound(0), plcVarInput1.Length)


                            ReDim Preserve plcInput2(max - 1)
                            Array.Clear(plcInput2, plcInput1.GetLowerBound(0), plcInput2.Length)


                            ReDim Preserve plcInputTxt2(max - 1)
                            Array.Clear(plcInputTxt2, plcInputTxt2.GetLowerBound(0), plcInputTxt2.Length)

                            ReDim Preserve plcVarInput2(max - 1)
                            Array.Clear(plcVarInput2, plcVarInput2.GetLowerBound(0), plcVarInput2.Length)


                            ReDim Preserve fktTxt(max - 1)
                            Array.Clear(fktTxt, fktTxt.GetLowerBound(0), fktTxt.Length)

                            ReDim Preserve berTxt(max - 1)
                            Array.Clear(berTxt, berTxt.GetLowerBound(0), berTxt.Length)

                            ReDim Preserve plcBool(max - 1)
                            Array.Clear(plcBool, plcBool.GetLowerBound(0), plcBool.Length)

                            ReDim Preserve plcBoolStatus(max - 1)
                            Array.Clear(plcBoolStatus, plcBoolStatus.GetLowerBound(0), plcBoolStatus.Length)

                        End If
                    End If
                Catch
                End Try
            Else
                Try
                    Dim max As Int32 = 1
                    If aktClsConn IsNot Nothing Then
                        max = aktClsConn.rowCount
                        If (fktTxt.GetLength(0) < max) Or init Then
                            ReDim Preserve refreshed(max - 1)
                            Array.Clear(refreshed, refreshed.GetLowerBound(0), refreshed.Length)

                            ReDim Preserve plcStatus1(max - 1)
                            Array.Clear(plcStatus1, plcStatus1.GetLowerBound(0), plcStatus1.Length)

                            ReDim Preserve plcStatusTxt1(max - 1)
                            Array.Clear(plcStatusTxt1, plcStatusTxt1.GetLowerBound(0), plcStatusTxt1.Length)

                            ReDim Preserve plcVarStatus1(max - 1)
                            Array.Clear(plcVarStatus1, plcVarStatus1.GetLowerBound(0), plcVarStatus1.Length)


                            ReDim Preserve plcStatus2(max - 1)
                            Array.Clear(plcStatus2, plcStatus2.GetLowerBound(0), plcStatus2.Length)

                            ReDim Preserve plcStatusTxt2(max - 1)
                            Array.Clear(plcStatusTxt2, plcStatusTxt2.GetLowerBound(0), plcStatusTxt2.Length)


                            ReDim Preserve plcVarStatus2(max - 1)
                            Array.Clear(plcVarStatus2, plcVarStatus2.GetLowerBound(0), plcVarStatus2.Length)

                            'Input
                            ReDim Preserve plcInput1(max - 1)
                            Array.Clear(plcInput1, plcInput1.GetLowerBound(0), plcInput1.Length)

                            ReDim Preserve plcInputTxt1(max - 1)
                            Array.Clear(plcInputTxt1, plcInputTxt1.GetLowerBound(0), plcInputTxt1.Length)

                            ReDim Preserve plcVarInput1(max - 1)
                            Array.Clear(plcVarInput1, plcVarInput1.GetLowerBound(0), plcVarInput1.Length)


                            ReDim Preserve plcInput2(max - 1)
                            Array.Clear(plcInput2, plcInput1.GetLowerBound(0), plcInput2.Length)


                            ReDim Preserve plcInputTxt2(max - 1)
                            Array.Clear(plcInputTxt2, plcInputTxt2.GetLowerBound(0), plcInputTxt2.Length)

                            ReDim Preserve plcVarInput2(max - 1)
                            Array.Clear(plcVarInput2, plcVarInput2.GetLowerBound(0), plcVarInput2.Length)


                            ReDim Preserve fktTxt(max - 1)
                            Array.Clear(fktTxt, fktTxt.GetLowerBound(0), fktTxt.Length)

                            ReDim Preserve berTxt(max - 1)
                            Array.Clear(berTxt, berTxt.GetLowerBound(0), berTxt.Length)

                            ReDim Preserve plcBool(max - 1)
                            Array.Clear(plcBool, plcBool.GetLowerBound(0), plcBool.Length)

                            ReDim Preserve plcBoolStatus(max - 1)
                            Array.Clear(plcBoolStatus, plcBoolStatus.GetLowerBound(0), plcBoolStatus.Length)

                        End If
                    End If
                Catch
                End Try
                Try
                    If Not init Then
                        'Tabelle hier refreshen, da sonst konflikt gibt Ansicht zu Bearbeiten!
                        If aktClsConn.plcVar <> "" Then
                            ' Fills plcBool from plcVar starting at offset 0. The result codes are
                            ' kept in res and res1 but not checked.
                            res = cAds.ReadFromPLC(aktClsConn.plcVar, 0, plcBool, 0, False)
                        End If
                        If aktClsConn.plcStatus <> "" Then
                            res1 = cAds.ReadFromPLC(aktClsConn.plcStatus, 0, plcBoolStatus, 0, False)
                        Else
                            ' Without a status variable both names refer to the same array, so
                            ' plcBool's bits also act as the status until the next resize gives
                            ' each name its own array again.
                            plcBoolStatus = plcBool
                        End If
                    End If
                Catch
                End Try
            End If
            ' The init path is the one setRowStyle uses during painting, so it only clears redraw
            ' instead of triggering a refresh.
            If Not init Then
                grid1.Refresh()
            Else
                redraw = False
            End If
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Tells the PLC which row is selected and always returns 0. Row -1 writes False to the last
    ''' table variable and 0 to the last row variable, then forgets both.
    ''' </summary>
    Public Function rowChange(ByVal row As Integer) As Int64
        rowChange = 0
        Try
            Dim tab As String
            Dim rowName As String
            Dim res As Int64

            If row = -1 Then
                If lastTab <> "" Then
                    res = cAds.WriteToPLC(lastTab, False, False)
                    lastTab = ""
                End If
                If lastRow <> "" Then
                    cAds.WriteToPLC(lastRow, 0, False)
                    lastRow = ""
                End If
            Else

                If aktClsConn IsNot Nothing Then
                    ' Without configured plcTabAnwahl/plcLineNr the names are built from the
                    ' database: DBNameWithoutExt "Plant" and DBtable "Motors" give ".Plant_Motors"
                    ' and ".Plant_Motors_ID".
                    If (aktClsConn.plcTabAnwahl <> "") And (aktClsConn.plcLineNr <> "") Then
                        tab = aktClsConn.plcTabAnwahl
                        rowName = aktClsConn.plcLineNr
                    Else
                        tab = "." & aktClsConn.DBNameWithoutExt & "_" & aktClsConn.DBtable
                        rowName = tab & "_ID"
                    End If
                    Dim val As Int32 = 0

                    ' A non-numeric key throws before anything is written, and the exception is
                    ' swallowed.
                    val = CInt(grid1.Item(row, aktClsConn.colPrimaryKey).ToString)
                    If lastTab = "" Then
                        lastTab = tab
                        lastRow = rowName
                    End If
                    ' Within the same table the flag and row number are simply rewritten. On a
                    ' table change the old pair is first reset to False and 0, then the new pair
                    ' is written and remembered.
                    If lastTab = tab Then
                        cAds.WriteToPLC(tab, True, False)
                        cAds.WriteToPLC(rowName, val, False)
                    Else
                        res = cAds.WriteToPLC(lastTab, False, False)
                        cAds.WriteToPLC(lastRow, 0, False)
                        cAds.WriteToPLC(tab, True, False)
                        cAds.WriteToPLC(rowName, val, False)
                        lastTab = tab
                        lastRow = rowName
                    End If

                End If
            End If
        Catch
        End Try
    End Function
End Class
