' Adds formula support to the editing form's three grids: grid, whose rows are keyed by
' Bezeichnung, Wkz and BNr; gridKopf, keyed by the fixed triple "Kopfdatum", "0", "0"; and
' gridPara, keyed by the current grid row plus "@" and the parameter name. Mouse-move handlers
' call the tooltip builders, which ask cFormel for a formula tooltip. FetchCellStyle helpers
' colour cells by cFormel.getFormelStatus. Ctrl+E or the popup menus open cFormel.editFormel and
' write the returned value back into the cell, then call updateBearb(0, 0, False). Copy and paste
' share the fCopy fields, so a copy must run before a paste can act.
Partial Friend Class frmBearbeitungen
    Inherits System.Windows.Forms.Form

    'Formel

#Region "Fomeln und Toolps"
    ''' <summary>
    ''' Builds the tooltip for a gridKopf cell. It prefers the formula tooltip from cFormel when
    ''' flagFormelEdit is positive, and otherwise uses "Caption: cell text"; for example, caption
    ''' "Name" and text "A1" give "Name: A1". A negative row or column leaves the text empty, and
    ''' ToolTip1.RemoveAll then clears the tooltips of every control, not only gridKopf.
    ''' </summary>
    Private Sub setKopfToolTip(rowKopf As Integer, colkopf As Integer)

        Try
            Dim s As String = ""



            ' A failing grid or cFormel call is swallowed here, so s keeps whatever it held and
            ' the tooltip update below still runs.
            Try
                If flagFormelEdit > 0 Then
                    If (Not cFormel Is Nothing) Then
                        If (rowKopf >= 0 And colkopf >= 0) Then
                            s = cFormel.getToolTip(
                                "Kopfdatum",
                                "0",
                                "0",
                                gridKopf.Columns(colkopf).DataField,
                                aktprofil,
                                gridKopf.Columns(colkopf).CellText(rowKopf))

                        End If

                    End If
                End If

                If (s = "") Then
                    ' Display cell text as tooltip
                    If (rowKopf >= 0 And colkopf >= 0) Then
                        s = gridKopf.Columns(colkopf).Caption & ": " & gridKopf.Columns(colkopf).CellText(rowKopf)
                    End If
                End If

            Catch ex As Exception

            End Try


            If (s = "") Then
                ToolTip1.RemoveAll()
            Else
                ' When the text is unchanged it is cleared first and then set again, so ToolTip1
                ' re-registers it instead of ignoring an identical assignment.
                If (Not (s = ToolTip1.GetToolTip(gridKopf))) Then
                    ToolTip1.SetToolTip(gridKopf, s)
                Else

                    ToolTip1.SetToolTip(gridKopf, "")
                    ToolTip1.SetToolTip(gridKopf, s)
                End If

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Tooltip for a gridPara cell. The formula is looked up with the Bezeichnung, Wkz and BNr of
    ''' the current grid row and the key "@" plus ParameterName. When pos is False it behaves like
    ''' the header tooltip. When pos is True it pops the text up beside the current parameter cell
    ''' for 4000 ms.
    ''' </summary>
    Private Sub setParaToolTip(row As Integer, col As Integer, rowp As Integer, colp As Integer, pos As Boolean)

        Try
            Dim s As String = ""


            Try
                If flagFormelEdit > 0 Then
                    If Not cFormel Is Nothing Then
                        If (row >= 0 And col >= 0) Then
                            s = cFormel.getToolTip(
                                grid.Columns("Bezeichnung").CellText(row),
                                grid.Columns("Wkz").CellText(row),
                                grid.Columns("BNr").CellText(row),
                                "@" & gridPara.Columns("ParameterName").CellText(rowp),
                                aktprofil,
                                gridPara.Columns("Wert").CellText(rowp))

                        End If

                    End If
                End If

                ' Combines both sources. With no formula text, only "Caption: text" is shown. With
                ' formula text, the caption line plus a line break is prefixed, except in the
                ' "Wert" column, where the formula text stands alone.
                If (colp >= 0 And rowp >= 0) Then
                    If (s = "") Then

                        s = gridPara.Columns(colp).Caption & ": " & gridPara.Columns(colp).CellText(rowp)

                    Else
                        Dim sp As String = gridPara.Columns(colp).Caption & ": " & gridPara.Columns(colp).CellText(rowp) & vbCrLf
                        If Not gridPara.Columns(colp).DataField = "Wert" Then
                            s = sp & s
                        End If

                    End If
                End If


            Catch ex As Exception

            End Try


            If Not pos Then
                If (s = "") Then
                    ToolTip1.RemoveAll()
                Else
                    If (Not (s = ToolTip1.GetToolTip(gridPara))) Then
                        ToolTip1.SetToolTip(gridPara, s)
                    Else

                        ToolTip1.SetToolTip(gridPara, "")
                        ToolTip1.SetToolTip(gridPara, s)
                    End If

                End If
            Else
                ' The x offset starts at 70 and adds the widths of the visible display columns
                ' from 0 up to and including gridPara.Col; for example, visible widths 50 and 80
                ' with Col = 1 give 70 + 50 + 80 = 200. The y position is the top of the current
                ' row.
                Dim x As Integer = 70
                For ix As Integer = 0 To gridPara.Col
                    If gridPara.Splits(0).DisplayColumns(ix).Visible Then
                        x = x + gridPara.Splits(0).DisplayColumns(ix).Width
                    End If
                Next
                ToolTip1.Show(s, gridPara, x, gridPara.RowTop(gridPara.Row), 4000)
            End If

        Catch ex As Exception

        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Calls setBearbToolTip only when the pointer moves to a different cell, so the tooltip is not
    ''' rebuilt on every pixel of movement. Nothing happens while flagFormelToolTip is off.
    ''' </summary>
    Private Sub grid_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles grid.MouseMove

        If Not flagFormelToolTip Then Exit Sub

        Try
            ' Static locals keep the last row and column between events; starting at -1 makes the
            ' first move onto any real cell count as a change.
            Static iRow As Integer = -1
            Static iBNr As Integer = -1

            Dim irw = -1
            Dim icl = -1

            grid.CellContaining(e.X, e.Y, irw, icl)

            If Not iBNr = icl Or Not iRow = irw Then
                iBNr = icl
                iRow = irw
                setBearbToolTip(irw, icl, False)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same change-of-cell filter as grid_MouseMove, with its own static values, feeding
    ''' setKopfToolTip.
    ''' </summary>
    Private Sub gridKopf_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles gridKopf.MouseMove

        If Not flagFormelToolTip Then Exit Sub

        Try
            Static iRow As Integer = -1
            Static iBNr As Integer = -1

            Dim irw = -1
            Dim icl = -1

            gridKopf.CellContaining(e.X, e.Y, irw, icl)

            If Not iBNr = icl Or Not iRow = irw Then
                iBNr = icl
                iRow = irw
                setKopfToolTip(irw, icl)
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens the formula editor for grid. With editSelect False it edits only the current cell.
    ''' With editSelect True it edits the first selected cell interactively and applies the
    ''' resulting formula to every other selected cell. Nothing happens when cFormel is Nothing.
    ''' </summary>
    Private Sub editFormelBearb(Optional editSelect As Boolean = False)
        Try
            If (cFormel Is Nothing) Then Exit Sub
        Catch ex As Exception

        End Try


        Try
            If editSelect Then
                If grid.SelectedRows.Count = 0 Then Exit Sub
                Dim firstRow As Boolean = False
                Dim sFormel As String = ""
                Dim sFormelName As String = ""
                Dim selprofils As New Collection

                Dim istat As Boolean = False

                ' Rows form the outer loop and columns the inner one, so the first cell is the
                ' first selected column of the first selected row. Each cell has its own Try, so
                ' one failing cell does not stop the rest.
                For Each row As Integer In grid.SelectedRows
                    For Each column As C1.Win.C1TrueDBGrid.C1DataColumn In grid.SelectedCols
                        Try
                            Dim pBez As String = Me.grid.Columns("Bezeichnung").CellText(row)
                            Dim pWkz As String = Me.grid.Columns("Wkz").CellText(row)
                            Dim pBNr As String = Me.grid.Columns("BNr").CellText(row)
                            Dim pKopf As String = column.DataField
                            Dim pWert As String = column.CellText(row)
                            Dim pProfil As String = Me.aktprofil
                            Dim sWert As String = ""

                            ' Only the first cell opens the editor. A True result means a value
                            ' was produced, and it is written into the cell.
                            If firstRow = False Then
                                If (cFormel.editFormel(Me, pBez, pWkz, pBNr, pKopf, pProfil, pWert, sWert, istat)) Then
                                    grid(row, pKopf) = sWert
                                End If

                                ' Reads the formula just edited back, together with selprofils,
                                ' the profiles it is defined for; these drive the remaining cells.
                                cFormel.getFormel(pBez, pWkz, pBNr, pKopf, pProfil, sFormelName, sFormel, selprofils)

                                firstRow = True
                            Else
                                ' For each profile in selprofils, the formula is stored on this
                                ' cell under that profile's name and text and recalculated, and
                                ' the result is written back when the calculation returns True.
                                If selprofils.Count > 0 Then
                                    For Each pr As clsProfilFormeln.clsProfilNamen In selprofils
                                        cFormel.setFormel(pBez, pWkz, pBNr, pKopf, pr.profil, pr.formelname, pr.formel, False, False)
                                        If (cFormel.calcFormel(pBez, pWkz, pBNr, pKopf, pr.profil, pWert, sWert, False)) Then
                                            grid(row, pKopf) = sWert
                                        End If
                                    Next
                                Else

                                    ' An empty selprofils means the first cell ended up without a
                                    ' formula, so the formula is deleted directly from this cell
                                    ' for both the current profile and "all".
                                    cFormel.deleteFormel(pBez, pWkz, pBNr, pKopf, Me.aktprofil, "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect)
                                    cFormel.deleteFormel(pBez, pWkz, pBNr, pKopf, "all", "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect)

                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                Next


                ' Exit Sub keeps the single-cell path below from also running on the current cell
                ' after a selection edit.
                grid.Refresh()
                updateBearb(0, 0, False)
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        ' The single-cell path works on grid.Row and grid.Col. The column's DataField is the
        ' formula key, and the displayed cell text is passed as the current value.
        Try
            Dim pRow As Integer = grid.Row
            Dim pCol As Integer = grid.Col

            Dim pBez As String = Me.grid.Columns("Bezeichnung").CellText(pRow)
            Dim pWkz As String = Me.grid.Columns("Wkz").CellText(pRow)
            Dim pBNr As String = Me.grid.Columns("BNr").CellText(pRow)
            Dim pKopf As String = Me.grid.Columns(pCol).DataField
            Dim pWert As String = Me.grid.Columns(pCol).CellText(pRow)
            Dim pProfil As String = Me.aktprofil
            Dim sWert As String = ""
            Dim istat As Boolean = False


            If (cFormel.editFormel(Me, pBez, pWkz, pBNr, pKopf, pProfil, pWert, sWert, istat)) Then
                Me.grid(pRow, pCol) = sWert
            End If

            grid.Refresh()
            updateBearb(0, 0, False)


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Opens the formula editor for the current gridKopf cell under the fixed key "Kopfdatum", "0",
    ''' "0". It writes the returned value back only when editFormel returns True.
    ''' </summary>
    Private Sub editFormelKopf()
        Try
            If (cFormel Is Nothing) Then Exit Sub
        Catch ex As Exception

        End Try
        Try

            Dim pRow As Integer = Me.gridKopf.Row
            Dim pCol As Integer = Me.gridKopf.Col

            Dim pKopf As String = Me.gridKopf.Columns(pCol).DataField
            Dim pWert As String = Me.gridKopf.Columns(pCol).CellText(pRow)

            Dim pProfil As String = Me.aktprofil
            Dim sWert As String = ""
            Dim istat As Boolean = False

            If (cFormel.editFormel(Me, "Kopfdatum", "0", "0", pKopf, pProfil, pWert, sWert, istat)) Then
                Me.gridKopf(pRow, pCol) = sWert
            End If

            gridKopf.Refresh()
            updateBearb(0, 0, False)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens the formula editor for the current parameter. The owner is taken from the current grid
    ''' row, and the key is "@" plus the ParameterName of the current gridPara row.
    ''' </summary>
    Private Sub editFormelPara()
        Try
            If (cFormel Is Nothing) Then Exit Sub
        Catch ex As Exception

        End Try


        Dim pRow As Integer
        Dim pCol As Integer

        Dim pParaName As String
        Dim pWert As String

        Dim pProfil As String
        Dim pBez As String
        Dim pWkz As String
        Dim pBNr As String

        Dim pColpara As Integer
        Dim pRowpara As Integer

        Try
            pRow = Me.grid.Row
            pCol = Me.grid.Col

            pRowpara = Me.gridPara.Row
            ' The result always goes into the "Wert" column of the parameter row, whichever
            ' gridPara column is current.
            pColpara = Me.gridPara.Columns.IndexOf("Wert")

            pBez = Me.grid.Columns("Bezeichnung").CellText(pRow)
            pWkz = Me.grid.Columns("Wkz").CellText(pRow)
            pBNr = Me.grid.Columns("BNr").CellText(pRow)
            pParaName = "@" & Me.gridPara.Columns("ParameterName").CellText(pRowpara)
            pWert = Me.gridPara.Columns("Wert").CellText(pRowpara)
            pProfil = Me.aktprofil

            Dim sWert As String = ""
            Dim istat As Boolean = False

            If (cFormel.editFormel(Me, pBez, pWkz, pBNr, pParaName, pProfil, pWert, sWert, istat)) Then
                Me.gridPara(pRowpara, pColpara) = sWert
            End If


            gridPara.Refresh()
            updateBearb(0, 0, False)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Ctrl+E on grid opens the single-cell formula editor. SuppressKeyPress keeps the key from
    ''' also reaching the grid as typed input.
    ''' </summary>
    Private Sub grid_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles grid.KeyDown
        Try
            If e.KeyCode = Keys.E And e.Control Then
                editFormelBearb()
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Ctrl+E on gridKopf opens the header formula editor.
    ''' </summary>
    Private Sub gridKopf_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles gridKopf.KeyDown
        Try
            If e.KeyCode = Keys.E And e.Control Then
                editFormelKopf()
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' FetchCellStyle helper that colours a grid cell by its formula status. Errors and not-found
    ''' formulas turn red, mismatching values orange, and matching values LimeGreen, or LightGreen
    ''' for the "All" variant. The fore colour comes from app.ContrastForeColor of the new back
    ''' colour.
    ''' </summary>
    Private Sub setBearbCellImage(e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs)

        If Not flagFormelCellColor Then Exit Sub

        Dim x As clsProfilFormeln.enumFormelStatus = clsProfilFormeln.enumFormelStatus.none
        Try
            Try
                If (flagFormelEdit > 0) Then
                    If (Not cFormel Is Nothing) Then
                        Dim row As Integer = e.Row
                        Dim col As Integer = e.Col


                        If row >= 0 And col >= 0 Then
                            Dim pBez As String = grid.Columns("Bezeichnung").CellText(row)
                            Dim pWkz As String = grid.Columns("Wkz").CellText(row)
                            Dim pBNr As String = grid.Columns("BNr").CellText(row)
                            Dim pKSp As String = grid.Columns(col).DataField
                            Dim pDWert As String = grid.Columns(col).CellText(row)
                            Dim pProfil As String = Me.aktprofil


                            x = cFormel.getFormelStatus(pBez, pWkz, pBNr, pKSp, pProfil, pDWert)

                            Try
                                Select Case x
                                    ' For overrun, bRefreshGrid is set and the method exits
                                    ' without touching the cell style.
                                    Case clsProfilFormeln.enumFormelStatus.overrun
                                        bRefreshGrid = True
                                        Exit Sub
                                    ' A cell without a formula keeps its normal style.
                                    Case clsProfilFormeln.enumFormelStatus.nonFormelDefined
                                    Case clsProfilFormeln.enumFormelStatus.formelDefindedWithError
                                        e.CellStyle.BackColor = Color.Red
                                        e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                                    Case clsProfilFormeln.enumFormelStatus.formelDefindedValueNotEquel
                                        e.CellStyle.BackColor = Color.Orange
                                        e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                                    Case clsProfilFormeln.enumFormelStatus.formelDefindedValueNotEquelAll
                                        e.CellStyle.BackColor = Color.Orange
                                        e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                                    Case clsProfilFormeln.enumFormelStatus.formelDefindedValueEquel
                                        e.CellStyle.BackColor = Color.LimeGreen
                                        e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                                    Case clsProfilFormeln.enumFormelStatus.formelDefindedValueEquelAll
                                        e.CellStyle.BackColor = Color.LightGreen
                                        e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                                    Case clsProfilFormeln.enumFormelStatus.formelDefindedNotFound
                                        e.CellStyle.BackColor = Color.Red
                                        e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                                End Select
                            Catch ex As Exception

                            End Try

                        End If
                    End If
                End If

            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Header-grid counterpart of setBearbCellImage, using the fixed key "Kopfdatum", "0", "0".
    ''' </summary>
    Private Sub setKopfCellImage(e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs)

        If Not flagFormelCellColor Then Exit Sub

        Dim x As clsProfilFormeln.enumFormelStatus = clsProfilFormeln.enumFormelStatus.none
        Try
            Try
                If (flagFormelEdit > 0) Then
                    If (Not cFormel Is Nothing) Then
                        Dim row As Integer = e.Row
                        Dim col As Integer = e.Col

                        If row >= 0 And col >= 0 Then
                            Dim pKSp As String = gridKopf.Columns(col).DataField
                            Dim pDWert As String = gridKopf.Columns(col).CellText(row)
                            Dim pProfil As String = Me.aktprofil

                            x = cFormel.getFormelStatus("Kopfdatum", "0", "0", pKSp, pProfil, pDWert)
                        End If
                    End If
                End If

            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

        ' If a flag is off, cFormel is Nothing, the cell index is negative or the lookup throws, x
        ' stays none. None matches no Case, so the style is left unchanged.
        Try
            Select Case x
                Case clsProfilFormeln.enumFormelStatus.overrun
                    ' For overrun, bRefreshGridKopf is set and no colour is applied.
                    bRefreshGridKopf = True
                    Exit Sub
                Case clsProfilFormeln.enumFormelStatus.nonFormelDefined
                Case clsProfilFormeln.enumFormelStatus.formelDefindedWithError
                    e.CellStyle.BackColor = Color.Red
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                Case clsProfilFormeln.enumFormelStatus.formelDefindedValueNotEquel
                    e.CellStyle.BackColor = Color.Orange
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                Case clsProfilFormeln.enumFormelStatus.formelDefindedValueNotEquelAll
                    e.CellStyle.BackColor = Color.Orange
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                Case clsProfilFormeln.enumFormelStatus.formelDefindedValueEquel
                    e.CellStyle.BackColor = Color.LimeGreen
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                Case clsProfilFormeln.enumFormelStatus.formelDefindedValueEquelAll
                    e.CellStyle.BackColor = Color.LightGreen
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                Case clsProfilFormeln.enumFormelStatus.formelDefindedNotFound
                    e.CellStyle.BackColor = Color.Red
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
            End Select
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Popup command for the single-cell formula editor on grid.
    ''' </summary>
    Private Sub mnuPopUpBearbFormelEdit_Click(sender As Object, e As System.EventArgs) Handles mnuPopUpBearbFormelEdit.Click
        Try

            editFormelBearb()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpKopfFormelEdit_Click(sender As Object, e As System.EventArgs) Handles mnuPopUpKopfFormelEdit.Click
        Try

            editFormelKopf()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Recalculates the formula of the current gridKopf cell, using the cell text as input, and
    ''' writes the result back only when calcFormel returns True.
    ''' </summary>
    Private Sub mnuPopUpKopfFormelCalcCell_Click(sender As Object, e As System.EventArgs) Handles mnuPopUpKopfFormelCalcCell.Click
        Try

            Dim pRow As Integer = Me.gridKopf.Row
            Dim pCol As Integer = Me.gridKopf.Col

            Dim pKopf As String = Me.gridKopf.Columns(pCol).DataField

            Dim wert As String = Me.gridKopf.Columns(pCol).CellText(pRow)
            Dim profil = Me.aktprofil
            Dim dwert As String = ""

            If (cFormel.calcFormel("Kopfdatum", "0", "0", pKopf, profil, wert, dwert, False)) Then
                gridKopf(pRow, pCol) = dwert
                gridKopf.Refresh()
            End If
            ' connProf is closed and reopened after every calculation, whether or not it
            ' succeeded; an error there is swallowed on its own.
            Try
                connProf.Close()
                connProf.Open()

            Catch ex As Exception

            End Try


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Recalculates every header formula of the current profile through cFormel.calcKopf. It exits
    ''' before any refresh when cFormel is Nothing.
    ''' </summary>
    Private Sub mnuPopUpKopfFormelCalcKopf_Click(sender As Object, e As System.EventArgs) Handles mnuPopUpKopfFormelCalcKopf.Click

        Dim istat As Boolean = False

        If (cFormel Is Nothing) Then Exit Sub
        Try
            istat = cFormel.calcKopf(Me.aktprofil)
        Catch ex As Exception

        End Try

        ' The refresh of all three grids and updateBearb run even when calcKopf threw, because
        ' that exception is caught above.
        updateBearb(0, 0, False)
        grid.Refresh()
        gridPara.Refresh()
        gridKopf.Refresh()

    End Sub


    ''' <summary>
    ''' Popup command for the selection path of editFormelBearb.
    ''' </summary>
    Private Sub mnuPopUpBearbFormelEditSelect_Click(sender As Object, e As System.EventArgs) Handles mnuPopUpBearbFormelEditSelect.Click
        Try
            editFormelBearb(True)
        Catch ex As Exception
        End Try
    End Sub

#Region "Formel kopieren/einfügen"
    ''' <summary>
    ''' Stores the source cell key and its formula status in the shared fCopy fields, as
    ''' frmKopfdaten does for its header grid. The paste handlers choose from that status.
    ''' </summary>
    Private Sub formelKopieren(bez As String, wkz As Integer, bnr As Integer, spalte As String, wert As String)
        fCopyBez = bez
        fCopyWkz = wkz
        fCopyBnr = bnr
        fCopySpalte = spalte
        fCopyProfil = aktprofil
        ' The status is captured at copy time, so a later edit of the source cell does not change
        ' how a following paste behaves.
        fCopyFStat = cFormel.getFormelStatus(fCopyBez, fCopyWkz, fCopyBnr, fCopySpalte, fCopyProfil, wert)
    End Sub

    ''' <summary>
    ''' For the "All" statuses the formula is copied to "all" instead of to this profile, and in
    ''' every case it is then calculated for this profile. Any other status copies nothing.
    ''' </summary>
    Private Sub formelEinfuegen(bez As String, wkz As Integer, bnr As Integer, feld As String)
        ' For example, a source copied with formelDefindedValueEquelAll is stored on the target
        ' under "all", while one copied with formelDefindedValueNotEquel is stored under the
        ' current profile. Both are then calculated for the current profile with empty value
        ' strings.
        Select Case fCopyFStat
            Case clsProfilFormeln.enumFormelStatus.formelDefindedValueEquel, clsProfilFormeln.enumFormelStatus.formelDefindedValueNotEquel
                cFormel.copyFormel(fCopyBez, fCopyWkz, fCopyBnr, fCopySpalte, fCopyProfil, bez, wkz, bnr, feld, aktprofil)
                cFormel.calcFormel(bez, wkz, bnr, feld, aktprofil, "", "", False)
            Case clsProfilFormeln.enumFormelStatus.formelDefindedValueEquelAll, clsProfilFormeln.enumFormelStatus.formelDefindedValueNotEquelAll
                cFormel.copyFormel(fCopyBez, fCopyWkz, fCopyBnr, fCopySpalte, fCopyProfil, bez, wkz, bnr, feld, "all")
                cFormel.calcFormel(bez, wkz, bnr, feld, aktprofil, "", "", False)
        End Select
        ' Runs for every status, including none, so a paste without a usable copy still refreshes
        ' through updateBearb.
        updateBearb(0, 0, False)
    End Sub

    Private Sub mnuPopUpFormelKopieren_Click(sender As Object, e As System.EventArgs) Handles mnuPopUpFormelKopieren.Click
        Try
            Dim row As Integer = grid.Row
            ' CInt throws on non-numeric Wkz or BNr text, and the handler's Catch then leaves the
            ' fCopy fields as they were.
            formelKopieren(grid.Columns("Bezeichnung").CellText(row), CInt(grid.Columns("Wkz").CellText(row)), CInt(grid.Columns("BNr").CellText(row)),
                           grid.Columns(grid.Col).DataField, grid.Columns(grid.Col).CellText(row))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuPopUpFormelEinfuegen_Click(sender As Object, e As System.EventArgs) Handles mnuPopUpFormelEinfuegen.Click
        Try
            Dim row As Integer = grid.Row
            ' Pastes onto the current grid cell and redraws grid so the new status colour shows.
            formelEinfuegen(grid.Columns("Bezeichnung").CellText(row), CInt(grid.Columns("Wkz").CellText(row)), CInt(grid.Columns("BNr").CellText(row)),
                            grid.Columns(grid.Col).DataField)
            grid.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuPopUpKopfFormelKopieren_Click(sender As Object, e As System.EventArgs) Handles mnuPopUpKopfFormelKopieren.Click
        Try
            ' Header cells use the same fixed "Kopfdatum", 0, 0 key as the rest of the header
            ' formula code, so copies between header cells line up with it.
            formelKopieren("Kopfdatum", 0, 0, gridKopf.Columns(gridKopf.Col).DataField, gridKopf.Columns(gridKopf.Col).CellText(gridKopf.Row))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuPopUpKopfFormelEinfuegen_Click(sender As Object, e As System.EventArgs) Handles mnuPopUpKopfFormelEinfuegen.Click
        Try
            ' Pastes onto the current gridKopf column under the header key.
            formelEinfuegen("Kopfdatum", 0, 0, gridKopf.Columns(gridKopf.Col).DataField)
            gridKopf.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuPopUpParaFormelKopieren_Click(sender As Object, e As System.EventArgs) Handles mnuPopUpParaFormelKopieren.Click
        Try
            Dim row As Integer = grid.Row
            ' Parameter formulas are copied with the key "@" plus ParameterName, under the current
            ' grid row, matching editFormelPara and setParaToolTip.
            formelKopieren(grid.Columns("Bezeichnung").CellText(row), CInt(grid.Columns("Wkz").CellText(row)), CInt(grid.Columns("BNr").CellText(row)),
                           "@" & gridPara.Columns("ParameterName").CellText(gridPara.Row), gridPara.Columns("Wert").CellText(gridPara.Row))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuPopUpParaFormelEinfuegen_Click(sender As Object, e As System.EventArgs) Handles mnuPopUpParaFormelEinfuegen.Click
        Try
            Dim row As Integer = grid.Row
            ' The paste target is the current parameter of the current grid row; gridPara is
            ' redrawn afterwards.
            formelEinfuegen(grid.Columns("Bezeichnung").CellText(row), CInt(grid.Columns("Wkz").CellText(row)), CInt(grid.Columns("BNr").CellText(row)),
                            "@" & gridPara.Columns("ParameterName").CellText(gridPara.Row))
            gridPara.Refresh()
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
