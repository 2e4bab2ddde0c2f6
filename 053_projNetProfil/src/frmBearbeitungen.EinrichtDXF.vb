' Handles the machining grid on this form: it sends setup commands for the selected row to the
' PLC, colours parameter cells, shows tooltips, opens the DXF view and the NC file, and switches
' to the correction forms. Most methods read their context from the main grid's selected row
' (grid.Row), combined with the form's aktprofil, aktHersteller and idBearbeitung. gridPara cells
' are coloured first by formula status when that flag is set, and otherwise by comparing them with
' the standard parameters in dvStdPara. Nearly every step sits in its own Try block, so a bad cell
' only drops that step.
Partial Friend Class frmBearbeitungen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sends a setup command to the PLC. Command 0 writes just the command and function and marks
    ''' setup inactive. Any other command first writes manufacturer, profile, tool, BNr and station
    ''' from the selected row, then command, function and machine. Passing funktion -1 resets a
    ''' function that an earlier command 5 started.
    ''' </summary>
    Private Sub doEinricht(ByVal aktion As Integer, Optional ByVal funktion As Integer = 0, Optional ByVal masch As String = "")
        ' Static locals keep their values between calls. This one becomes True after a nonzero
        ' command is sent and False after command 0.
        Static einrichtAktiv As Boolean
        ' Set by command 5 with a nonzero function. Only the funktion = -1 path clears it.
        Static funktionAktiv As Boolean
        Dim maschine As Integer
        Dim wkz As Integer = 0
        Dim bnr As Integer = 0
        Dim station As Integer = 0
        ' A failing conversion or PLC write just moves on to the next statement. For example, a
        ' non-numeric Wkz cell leaves wkz at 0, and all other values are still written.
        On Error Resume Next
        maschine = 0
        ' Val reads the leading number, so "3A" gives 3 and an empty string gives 0.
        maschine = CInt(Val(masch))
        ' When a function is active, the reset writes the given command with function 0 and clears
        ' the flag. Execution then continues below with funktion 0.
        If funktion = -1 Then
            If funktionAktiv Then
                funktion = 0
                modNetProfil.app.WriteToPLC(".EinrichtBefehl", aktion, False)
                modNetProfil.app.WriteToPLC(".EinrichtFunktion", funktion, False)
                funktionAktiv = False
            End If
        End If
        ' Only command 5 with a function arms the later -1 reset.
        If aktion = 5 And funktion <> 0 Then
            funktionAktiv = True
        End If
        If aktion = 0 Then
            modNetProfil.app.WriteToPLC(".EinrichtBefehl", aktion, False)
            modNetProfil.app.WriteToPLC(".EinrichtFunktion", funktion, False)
            einrichtAktiv = False
        Else
            ' All three values come from the main grid's selected row. If a cell can't be read,
            ' its variable keeps 0.
            wkz = CInt(grid.Columns("Wkz").CellText(grid.Row))
            bnr = CInt(grid.Columns("BNr").CellText(grid.Row))
            station = CInt(grid.Columns("Station").CellText(grid.Row))
            modNetProfil.app.WriteToPLC(".EinrichtHersteller", aktHersteller, False)
            modNetProfil.app.WriteToPLC(".EinrichtProfil", aktprofil, False)
            modNetProfil.app.WriteToPLC(".EinrichtWkz", wkz, False)
            ' The same tool number goes to both the tool and the tool-code tags.
            modNetProfil.app.WriteToPLC(".EinrichtWkzCode", wkz, False)
            modNetProfil.app.WriteToPLC(".EinrichtBNr", bnr, False)
            modNetProfil.app.WriteToPLC(".EinrichtStation", station, False)
            ' Command, function and machine are written after the tool and position data.
            modNetProfil.app.WriteToPLC(".EinrichtBefehl", aktion, False)
            modNetProfil.app.WriteToPLC(".EinrichtFunktion", funktion, False)
            modNetProfil.app.WriteToPLC(".EinrichtMaschine", maschine, False)
            einrichtAktiv = True
        End If
    End Sub

    ''' <summary>
    ''' Exceptions are swallowed here, so a failing refresh never propagates back into the grid
    ''' component that raised the event.
    ''' </summary>
    Private Sub resG_refreshGridAfterEdit() Handles resG.refreshGridAfterEdit
        Try
            refreshFrm()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub resG_updateAfterTouchInput(ByVal row As Integer, ByVal col As Integer) Handles resG.updateAfterTouchInput
        Try
            ' The touched row and column of the main grid are passed on unchanged.
            updateBearbTab(row, col)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub resGKopf_refreshGridAfterEdit() Handles resGKopf.refreshGridAfterEdit
        Try
            refreshFrm()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub resGKopf_updateAfterTouchInput(ByVal row As Integer, ByVal col As Integer) Handles resGKopf.updateAfterTouchInput
        Try
            ' The same relay for the header grid, going to updateKopfTab.
            updateKopfTab(row, col)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub resGPara_refreshGridAfterEdit() Handles resGPara.refreshGridAfterEdit
        Try
            refreshFrm()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub resGPara_updateAfterTouchInput(ByVal row As Integer, ByVal col As Integer) Handles resGPara.updateAfterTouchInput
        Try
            ' The same relay for the parameter grid, going to updatePara.
            updatePara(row, col)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Colours only the Wert column of gridPara. A formula status, when enabled and recognised,
    ''' sets the colour and returns. Otherwise the cell is compared with the standard parameter row
    ''' for the same machining ID and parameter ID.
    ''' </summary>
    Private Sub gridPara_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles gridPara.FetchCellStyle
        Try
            Dim idBearb As Integer
            ' Two slots, one per column of sortKey, because DataView.Find matches the key values
            ' against the sort columns in order.
            Dim keys(1) As Object
            Dim sortKey As String = "IDBearbeitung,IDParameterName"
            Dim idPara As Integer
            Dim wert As Double
            Try
                ' Other columns keep their default style. If DataField can't be read, colouring
                ' still goes ahead.
                If e.Column.DataColumn.DataField <> "Wert" Then Exit Sub
            Catch ex As Exception
            End Try
            ' Turns off the gradient, so the cell shows a solid BackColor.
            e.CellStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.None
            If modNetProfil.flagFormelCellColor Then
                Try
                    ' The formula context comes from the main grid's selected row, while the
                    ' parameter comes from the cell's own row. The parameter name gets an "@"
                    ' prefix.
                    Dim row As Integer = grid.Row
                    Dim bezeichnung As String = grid.Columns("Bezeichnung").CellText(row)
                    Dim wkz As String = grid.Columns("Wkz").CellText(row)
                    Dim bnr As String = grid.Columns("BNr").CellText(row)
                    Dim paraName As String = "@" & gridPara.Columns("ParameterName").CellText(e.Row)
                    Dim wertText As String = gridPara.Columns("Wert").CellText(e.Row)
                    Dim profil As String = aktprofil
                    Dim status As clsProfilFormeln.enumFormelStatus = clsProfilFormeln.enumFormelStatus.none
                    ' CLng throws on an empty or non-numeric Wkz or BNr. The outer Try catches
                    ' this, and the code falls through to the standard comparison.
                    If modNetProfil.cFormel IsNot Nothing Then status = modNetProfil.cFormel.getFormelStatus(bezeichnung, CLng(wkz), CLng(bnr), paraName, profil, wertText)
                    Try
                        Select Case status
                            Case clsProfilFormeln.enumFormelStatus.overrun
                                ' On overrun the flag is raised and the cell is left without a
                                ' colour.
                                bRefreshGridPara = True
                                Exit Sub
                            ' Statuses with no colour (nonFormelDefined, none and anything
                            ' unlisted) fall through to the standard comparison below.
                            Case clsProfilFormeln.enumFormelStatus.nonFormelDefined
                            Case clsProfilFormeln.enumFormelStatus.formelDefindedWithError
                                e.CellStyle.BackColor = Color.Red
                                ' The text colour is derived from the chosen background so that it
                                ' stays readable.
                                e.CellStyle.ForeColor = modNetProfil.app.ContrastForeColor(e.CellStyle.BackColor)
                                Exit Sub
                            Case clsProfilFormeln.enumFormelStatus.formelDefindedValueNotEquel
                                e.CellStyle.BackColor = Color.Orange
                                e.CellStyle.ForeColor = modNetProfil.app.ContrastForeColor(e.CellStyle.BackColor)
                                Exit Sub
                            Case clsProfilFormeln.enumFormelStatus.formelDefindedValueNotEquelAll
                                e.CellStyle.BackColor = Color.Orange
                                e.CellStyle.ForeColor = modNetProfil.app.ContrastForeColor(e.CellStyle.BackColor)
                                Exit Sub
                            Case clsProfilFormeln.enumFormelStatus.formelDefindedValueEquel
                                e.CellStyle.BackColor = Color.LimeGreen
                                e.CellStyle.ForeColor = modNetProfil.app.ContrastForeColor(e.CellStyle.BackColor)
                                Exit Sub
                            Case clsProfilFormeln.enumFormelStatus.formelDefindedValueEquelAll
                                e.CellStyle.BackColor = Color.LightGreen
                                e.CellStyle.ForeColor = modNetProfil.app.ContrastForeColor(e.CellStyle.BackColor)
                                Exit Sub
                            Case clsProfilFormeln.enumFormelStatus.formelDefindedNotFound
                                e.CellStyle.BackColor = Color.Red
                                e.CellStyle.ForeColor = modNetProfil.app.ContrastForeColor(e.CellStyle.BackColor)
                                Exit Sub
                            Case Else
                        End Select
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                End Try
            End If
            Try
                ' Sort is assigned only when it differs, and it must be set before Find, because
                ' Find searches the sort columns.
                If modNetProfil.dvStdPara.Sort <> sortKey Then modNetProfil.dvStdPara.Sort = sortKey
            Catch ex As Exception
            End Try
            Try
                ' The filter uses the form's idBearbeitung, but the lookup key uses the grid row's
                ' IDBearbeitung. When the two differ, Find returns -1 and the cell turns
                ' LightSalmon.
                If modNetProfil.dvStdPara.RowFilter <> "IDBearbeitung=" & idBearbeitung Then modNetProfil.dvStdPara.RowFilter = "IDBearbeitung=" & idBearbeitung
            Catch ex As Exception
            End Try
            Try
                ' -1 marks an unreadable ID, and the check below then treats it as missing.
                idBearb = CInt(grid(grid.Row, "IDBearbeitung"))
            Catch ex As Exception
                idBearb = -1
            End Try
            Try
                idPara = CInt(gridPara(e.Row, "IDParameterName"))
            Catch ex As Exception
                idPara = -1
            End Try
            Try
                ' A non-numeric value counts as 0 in the comparison.
                wert = CDbl(gridPara(e.Row, "Wert"))
            Catch ex As Exception
                wert = 0
            End Try
            ' Both IDs must be positive before any lookup is made. Otherwise the cell is painted
            ' red.
            If idBearb > 0 And idPara > 0 Then
                keys(0) = idBearb
                keys(1) = idPara
                Dim index As Integer = modNetProfil.dvStdPara.Find(keys)
                If Not (index < 0) Then
                    ' Equal values give WhiteSmoke and different values give LightYellow. For
                    ' example, a cell of 12.5 against a standard of 12 turns LightYellow.
                    If Not (wert = CDbl(modNetProfil.dvStdPara(index)("Wert"))) Then
                        e.CellStyle.BackColor = Color.LightYellow
                    Else
                        e.CellStyle.BackColor = Color.WhiteSmoke
                    End If
                Else
                    ' LightSalmon means no standard row exists for this machining/parameter pair.
                    e.CellStyle.BackColor = Color.LightSalmon
                End If
            Else
                e.CellStyle.BackColor = Color.Red
            End If
        Catch ex As Exception
            ' Any unexpected error paints the cell fully red, including the second gradient
            ' colour.
            e.CellStyle.BackColor = Color.Red
            e.CellStyle.BackColor2 = Color.Red
        End Try
    End Sub

    Private Sub gridPara_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridPara.MouseMove
        ' The formula tooltip flag gates the whole handler.
        If Not modNetProfil.flagFormelToolTip Then Exit Sub
        Try
            ' Static locals hold the last combination of main-grid selection and hovered parameter
            ' cell between mouse events.
            Static lastRow As Integer = -1
            Static lastCol As Integer = -1
            Static lastParaRow As Integer = -1
            Static lastParaCol As Integer = -1
            Dim row, col, paraRow, paraCol As Integer
            row = grid.Row
            col = grid.Col
            ' The -1 presets give a defined value whenever CellContaining reports no cell.
            paraRow = -1
            paraCol = -1
            gridPara.CellContaining(e.X, e.Y, paraRow, paraCol)
            ' The tooltip is rebuilt only when the selection or the hovered cell changes, not on
            ' every pixel of movement.
            If Not (lastCol = col) Or Not (lastRow = row) Or Not (lastParaCol = paraCol) Or Not (lastParaRow = paraRow) Then
                lastCol = col
                lastRow = row
                lastParaCol = paraCol
                lastParaRow = paraRow
                setParaToolTip(row, col, paraRow, paraCol, False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when DXF editing is enabled and the DXF control is initialised. It moves the NC
    ''' slide control into the picture panel, fills the process data from the selected row and the
    ''' parameter rows, then loads the profile picture with the tool.
    ''' </summary>
    Public Sub showDXF()
        If modNetProfil.flagDXFEdit = 0 Then Exit Sub
        If Not isDXFInit Then Exit Sub
        Try
            ' A control can belong to only one Controls collection, so it is taken out of the
            ' parameter panel before being added to the picture panel.
            If Not SplitProfilBildBearb.Panel2.Controls.Contains(CtrlNetSlideNC) Then
                If SplitParam.Panel2.Controls.Contains(CtrlNetSlideNC) Then SplitParam.Panel2.Controls.Remove(CtrlNetSlideNC)
            End If
            If SplitProfilBildBearb.Panel2.Controls.Contains(CtrlNetSlideInfo) Then SplitProfilBildBearb.Panel2.Controls.Remove(CtrlNetSlideInfo)
            If Not SplitProfilBildBearb.Panel2.Controls.Contains(CtrlNetSlideNC) Then SplitProfilBildBearb.Panel2.Controls.Add(CtrlNetSlideNC)
        Catch ex As Exception
        End Try
        Try
            Dim row As Integer = grid.Row
            Dim paraName As String = ""
            Dim processData As projProfilDXFVisu.ctrlProfilDXFVisu.visuDxf_ProcessData = Nothing
            Try
                processData = New projProfilDXFVisu.ctrlProfilDXFVisu.visuDxf_ProcessData()
            Catch ex As Exception
                modNetProfil.app.msgBoxComm(ex, "Error init DXF-Processdata: ")
            End Try
            ' This flag is switched off around the cell reads below and switched back on
            ' afterwards. The same bracket is used around the parameter loop.
            modNetProfil.app.firstChangeLogOnOff = False
            Try
                ' Each value has its own Try, so an empty or non-numeric cell leaves just that
                ' property at its default.
                processData.BNr = CInt(grid.Columns("BNr").CellText(row))
            Catch ex As Exception
            End Try
            Try
                processData.WkzNr = CInt(grid.Columns("Wkz").CellText(row))
            Catch ex As Exception
            End Try
            Try
                processData.Tiefe = CDbl(grid.Columns("Tiefe").CellText(row))
            Catch ex As Exception
            End Try
            Try
                processData.WkzLaenge = CDbl(grid.Columns("WkzLaenge").CellText(row))
            Catch ex As Exception
            End Try
            Try
                processData.WkzWinkel = CDbl(grid.Columns("WkzWinkel").CellText(row))
            Catch ex As Exception
            End Try
            Try
                processData.ZPos = CDbl(grid.Columns("ZPos").CellText(row))
            Catch ex As Exception
            End Try
            Try
                processData.YPos = CDbl(grid.Columns("YPos").CellText(row))
            Catch ex As Exception
            End Try
            modNetProfil.app.firstChangeLogOnOff = True
            Try
                ' A parameter is passed only when gridPara has focus. What is passed is the
                ' parameter ID as text, otherwise an empty string.
                If gridPara.Focused Then paraName = gridPara(gridPara.Row, "IDParameterName").ToString()
            Catch ex As Exception
                paraName = ""
            End Try
            Try
                Dim drv As DataRowView
                Dim idParameterName As Integer = 0
                modNetProfil.app.firstChangeLogOnOff = False
                Try
                    ' Each parameter row is mapped by ID: 1–5 go to Tiefe(1..5), 18–22 to
                    ' Param(1..5), 26 to VorPosOffset and 42 to WkzWinkel. Other IDs are ignored.
                    ' For example, ID 20 with value 7.5 sets Param(3) = 7.5.
                    For i As Integer = 0 To gridViewPara.Count - 1
                        ' The per-row Try means a bad value skips only that row.
                        Try
                            drv = gridViewPara(i)
                            idParameterName = CInt(drv("IDParameterName"))
                            Select Case idParameterName
                                Case 1
                                    processData.NcParam.Tiefe(1) = CDbl(drv("Wert"))
                                Case 2
                                    processData.NcParam.Tiefe(2) = CDbl(drv("Wert"))
                                Case 3
                                    processData.NcParam.Tiefe(3) = CDbl(drv("Wert"))
                                Case 4
                                    processData.NcParam.Tiefe(4) = CDbl(drv("Wert"))
                                Case 5
                                    processData.NcParam.Tiefe(5) = CDbl(drv("Wert"))
                                Case 18
                                    processData.NcParam.Param(1) = CDbl(drv("Wert"))
                                Case 19
                                    processData.NcParam.Param(2) = CDbl(drv("Wert"))
                                Case 20
                                    processData.NcParam.Param(3) = CDbl(drv("Wert"))
                                Case 21
                                    processData.NcParam.Param(4) = CDbl(drv("Wert"))
                                Case 22
                                    processData.NcParam.Param(5) = CDbl(drv("Wert"))
                                Case 26
                                    processData.NcParam.VorPosOffset = CDbl(drv("Wert"))
                                Case 42
                                    ' This runs after the grid read above, so a parameter with ID
                                    ' 42 overrides the angle taken from the WkzWinkel column.
                                    processData.WkzWinkel = CDbl(drv("Wert"))
                            End Select
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                End Try
                modNetProfil.app.firstChangeLogOnOff = True
                ' Mode 2 also shows the profile and parameter being passed to the visualisation.
                If modNetProfil.flagDXFEdit = 2 Then modNetProfil.app.msgBoxComm("DXFVisu:<" & aktprofil & "/" & paraName & ">", False)
                ctrlProfilDXFVisu.LoadProfilPictureWithTool(aktprofil, processData, paraName, True)
                ctrlProfilDXFVisu.Visible = True
            Catch ex As Exception
                modNetProfil.app.msgBoxComm(ex, "Error showDXF: ")
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the selected row's NC program, built as appPath\path\UPR.nc with "NCDaten" as the
    ''' default folder. For example, UPR "A12" with an empty path gives appPath\NCDaten\A12.nc. It
    ''' returns silently when the UPR cell is empty or unreadable, and shows a message when the file
    ''' is missing.
    ''' </summary>
    Private Sub editUpr(ByVal path As String)
        Try
            If path = "" Then path = "NCDaten"
            Dim upr As String
            Try
                upr = grid.Columns("UPR").CellText(grid.Row)
                If upr = "" Then Exit Sub
            Catch ex As Exception
                Exit Sub
            End Try
            upr = modNetProfil.app.appPath() & "\" & path & "\" & upr & ".nc"
            If System.IO.File.Exists(upr) Then
                Try
                    Dim psi As New ProcessStartInfo()
                    psi.FileName = upr
                    psi.WindowStyle = ProcessWindowStyle.Normal
                    ' Starting a document path depends on the program associated with .nc files.
                    Process.Start(psi)
                Catch ex As Exception
                    modNetProfil.app.msgBoxComm(ex)
                End Try
            Else
                modNetProfil.app.msgBoxComm("File :" & upr & " not found!")
            End If
        Catch ex As Exception
            modNetProfil.app.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub mnuPopUpEditUPR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPopUpEditUPR.Click
        Try
            ' The empty path selects the default folder.
            editUpr("")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuFarbkorrektur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFarbkorrektur.Click
        Try
            ' Edits are finished first. The correction form then gets the current profile and
            ' manufacturer, and only after that is this form hidden.
            modNetProfil.editDone()
            modNetProfil.fFarbKorr.showFarbKorrektur(aktprofil, aktHersteller)
            Me.Hide()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuStahlkorrektur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuStahlkorrektur.Click
        Try
            modNetProfil.editDone()
            modNetProfil.fStahlKorr.showStahlKorrektur(aktprofil, aktHersteller)
            Me.Hide()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the tooltip for a main-grid cell. It uses the formula tooltip when formula editing is
    ''' on and one is returned, otherwise "Caption: value". When pos is True, the tip is shown next
    ''' to the selected column for 4 seconds; otherwise it is set as the grid's tooltip.
    ''' </summary>
    Private Sub setBearbToolTip(ByVal row As Integer, ByVal col As Integer, ByVal pos As Boolean)
        Try
            Dim tip As String = ""
            Try
                If modNetProfil.flagFormelEdit > 0 Then
                    If modNetProfil.cFormel IsNot Nothing Then
                        If row >= 0 And col >= 0 Then
                            Dim bezeichnung As String = grid.Columns("Bezeichnung").CellText(row)
                            Dim wkz As String = grid.Columns("Wkz").CellText(row)
                            Dim bnr As String = grid.Columns("BNr").CellText(row)
                            Dim dataField As String = grid.Columns(col).DataField
                            Dim wert As String = grid.Columns(col).CellText(row)
                            Dim profil As String = aktprofil
                            ' CLng throws on an empty Wkz or BNr, which leaves tip empty so that
                            ' the caption fallback applies.
                            tip = modNetProfil.cFormel.getToolTip(bezeichnung, CLng(wkz), CLng(bnr), dataField, profil, wert)
                        End If
                    End If
                End If
                If tip = "" Then
                    If row >= 0 And col >= 0 Then tip = grid.Columns(col).Caption & ": " & grid.Columns(col).CellText(row)
                End If
            Catch ex As Exception
            End Try
            If pos Then
                ' The x position starts at an offset of 70 and adds the widths of visible columns
                ' 0 through grid.Col. For example, visible widths 50 and 80 with Col = 1 give x =
                ' 200. The position follows the grid's current selection, not the row and col
                ' arguments.
                Dim x As Integer = 70
                Dim i As Integer
                For i = 0 To grid.Col
                    If grid.Splits(0).DisplayColumns(i).Visible Then x = x + grid.Splits(0).DisplayColumns(i).Width
                Next
                ToolTip1.Show(tip, grid, x, grid.RowTop(grid.Row), 4000)
            Else
                If tip = "" Then
                    ' RemoveAll clears every tooltip held by ToolTip1, not only the grid's.
                    ToolTip1.RemoveAll()
                Else
                    If tip <> ToolTip1.GetToolTip(grid) Then
                        ToolTip1.SetToolTip(grid, tip)
                    Else
                        ' Clearing and then setting again makes an unchanged text still get
                        ' reapplied to the grid.
                        ToolTip1.SetToolTip(grid, "")
                        ToolTip1.SetToolTip(grid, tip)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
