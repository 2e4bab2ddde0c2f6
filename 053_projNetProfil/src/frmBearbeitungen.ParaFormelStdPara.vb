' Handles the Bearbeitungen navigator's context-menu commands that delete or recalculate formulas,
' toggle edit mode, and add or realign standard parameters. Most handlers take their target from
' the current row of grid or gridPara, or from the rows of the gridViewTab view, and pass the work
' to cFormel or modProfil. Most then call updateBearb or Refresh on grid, gridPara and gridKopf so
' the display shows the result. The handlers share the form state aktprofil, idProfil, cFormel and
' gridViewTab; the all-profile handlers clear the view's RowFilter and then set it back to the
' current profile. Most steps catch and drop their own exceptions, so later steps such as the grid
' reload and the cursor reset still run.
Partial Class frmBearbeitungen
    Inherits System.Windows.Forms.Form

    '/* frmBearbeitungen.vb                                                  */
    '/* Navigator für die Bearbeitungen                                      */
    '/* Datum: 16.11.1999                                                    */

    Private Sub mnuPopUpParaFormelDeleteZeile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpParaFormelDeleteZeile.Click
        Dim iRow As Integer
        Dim i As Integer
        Dim formel As String
        Dim BearbBez As String
        Dim Bnr As String
        Dim parName As String
        Dim ok As Boolean
        Dim KopfDatum As String
        Dim wkname As String
        Dim value As String

        Try
            ' The current cell's row and column index pick the Bearbeitung whose identifying texts
            ' are passed to deleteFormel.
            iRow = grid.Row
            i = grid.Col

            BearbBez = grid.Columns("Bezeichnung").CellText(iRow)
            Bnr = grid.Columns("Wkz").CellText(iRow)
            wkname = grid.Columns("BNr").CellText(iRow)
            parName = grid.Columns(i).DataField
            formel = grid.Columns(i).CellText(iRow)
            ' The current profile value goes into the fifth argument; the other deletion handlers
            ' fill this slot the same way, except the delete-all handler.
            KopfDatum = aktprofil
            value = ""
            ''' immer direkt löschen ohne nachgefragt zu werden...
            ok = cFormel.deleteFormel(BearbBez, Bnr, wkname, "", KopfDatum, "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect)
            ' The grids are refreshed only when deleteFormel reports success. An exception is
            ' shown through app.msgBoxComm, unlike the sibling delete handlers, which drop it
            ' silently.
            If ok Then
                grid.Refresh()
                gridPara.Refresh()
            End If
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

    End Sub

    Private Sub mnuPopUpParaFormelDeleteAllBearb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpParaFormelDeleteAllBearb.Click
        Try
            Dim aktprof As String
            aktprof = aktprofil
            Dim wkname As String
            wkname = ""
            ''' immer direkt löschen ohne nachgefragt zu werden...
            If cFormel.deleteFormel(" ", 0, 0, "", aktprof, "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect) Then
                grid.Refresh()
                gridPara.Refresh()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpParaFormelDeleteAllKopf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpParaFormelDeleteAllKopf.Click
        Try
            Dim bezg As String
            bezg = "Kopfdatum"
            Dim aktprof As String
            aktprof = aktprofil
            Dim wkname As String
            wkname = ""
            ''' immer direkt löschen ohne nachgefragt zu werden...
            If cFormel.deleteFormel(bezg, 0, 0, "", aktprof, "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect) Then
                grid.Refresh()
                gridKopf.Refresh()
                gridPara.Refresh()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub mnuPopUpParaFormelDeleteProfil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpParaFormelDeleteProfil.Click
        Try
            Dim aktprof As String
            aktprof = aktprofil
            Dim wkname As String
            wkname = ""
            ''' immer direkt löschen ohne nachgefragt zu werden...
            If cFormel.deleteFormel("", 0, 0, "", aktprof, "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect) Then
                gridKopf.Refresh()
                grid.Refresh()
                gridPara.Refresh()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub mnuPopUpParaFormelDeleteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpParaFormelDeleteAll.Click
        Try
            ''' immer direkt löschen ohne nachgefragt zu werden...
            If cFormel.deleteFormel("", 0, 0, "", "", "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect) Then
                gridKopf.Refresh()
                grid.Refresh()
                gridPara.Refresh()
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub mnuPopUpParaFormelCalcZeile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpParaFormelCalcZeile.Click
        Try
            calcCurrentBearb()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpParaFormelCalcAllBearb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpParaFormelCalcAllBearb.Click
        Dim ok As Boolean = False
        ' Without a formula object there is nothing to calculate, so the handler leaves before
        ' touching the grids.
        If cFormel Is Nothing Then Exit Sub
        Try
            ok = ok Or cFormel.calcProfil(aktprofil)
        Catch ex As Exception

        End Try
        ' The reload and refreshes sit outside the Try, so the grids are rebuilt even when
        ' calcProfil throws.
        updateBearb(0, 0, False)
        grid.Refresh()
        gridPara.Refresh()
        gridKopf.Refresh()
    End Sub

    Private Sub mnuPopUpParaFormelCalcAllKopf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpParaFormelCalcAllKopf.Click
        Dim ok As Boolean = False

        If cFormel Is Nothing Then Exit Sub

        Try
            ' This handler differs from the Bearbeitung variant only in calling calcKopf. It
            ' reloads and refreshes the grids the same way, also when the calculation throws.
            ok = cFormel.calcKopf(aktprofil)
        Catch ex As Exception

        End Try
        updateBearb(0, 0, False)
        grid.Refresh()
        gridPara.Refresh()
        gridKopf.Refresh()
    End Sub

    Private Sub mnuPopUpParaFormelCalcProfilAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpParaFormelCalcProfilAll.Click
        Try
            calcAll()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub mnuPopUpParaFormelOrganize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpParaFormelOrganize.Click
        Try
            If Not cFormel Is Nothing Then
                ' The form itself is handed to orgFormel, and the Bearbeitungen are reloaded only
                ' when cFormel exists.
                cFormel.orgFormel(Me)
                updateBearb(0, 0, False)
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub mnuParaEditOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuParaEditOnOff.Click
        Try
            ' The parameter and header menus both flip the same mnuEditOnOff check state, so they
            ' share one edit mode. editOnOff runs after the flip so that it sees the new state.
            mnuEditOnOff.Checked = Not mnuEditOnOff.Checked
            editOnOff()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuKopfEditOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKopfEditOnOff.Click
        Try
            mnuEditOnOff.Checked = Not mnuEditOnOff.Checked
            editOnOff()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpErgaenzeStdParameterBearb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpErgaenzeStdParameterBearb.Click
        Dim idbearb As Integer
        Dim idPara As Integer

        Try
            Try
                ' An ID cell that cannot be converted, such as a DBNull value on which CInt
                ' throws, becomes -1 instead of aborting the handler.
                idbearb = CInt(grid(grid.Row, "IDBearbeitung"))
            Catch ex As Exception
                idbearb = -1
            End Try
            Try
                idPara = CInt(grid(grid.Row, "IDParameter"))
            Catch ex As Exception
                idPara = -1
            End Try

            ' The third argument is always Nothing in these handlers. Only the grid's current row
            ' is processed here.
            modProfil.insAllStdPara(idbearb, idPara, Nothing)
        Catch ex As Exception

        End Try

        Try
            ' The reload has its own Try so that it still runs after insAllStdPara throws.
            updateBearb(0, 0, False)
        Catch ex As Exception

        End Try


    End Sub

    Private Sub mnuPopUpErgaenzeStdParameterProfil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpErgaenzeStdParameterProfil.Click
        Dim idbearb As Integer
        Dim idPara As Integer

        Try
            ' The wait cursor is set before the loop and reset in a separate Try at the end, so it
            ' is restored even if the loop fails.
            Cursor.Current = Cursors.WaitCursor
        Catch ex As Exception

        End Try

        Try
            ' The loop walks gridViewTab under whatever RowFilter is active, so only the rows the
            ' view exposes are processed. The all-profiles variant clears the filter first.
            For Each drv As DataRowView In gridViewTab
                ' The per-row Try lets one failing row be skipped while the loop goes on with the
                ' rest.
                Try
                    Try
                        idbearb = CInt(drv("IDBearbeitung"))
                    Catch ex As Exception
                        idbearb = -1
                    End Try
                    Try
                        idPara = CInt(drv("IDParameter"))
                    Catch ex As Exception
                        idPara = -1
                    End Try

                    modProfil.insAllStdPara(idbearb, idPara, Nothing)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try

        Try
            updateBearb(0, 0, False)
        Catch ex As Exception

        End Try

        Try
            Cursor.Current = Cursors.Default
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuPopUpErgaenzeStdParameterAllProfil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpErgaenzeStdParameterAllProfil.Click
        Dim idbearb As Integer
        Dim idPara As Integer

        Try
            Cursor.Current = Cursors.WaitCursor
        Catch ex As Exception

        End Try

        Try
            ' The grid is hidden while the filter is empty, so the unfiltered rows of every
            ' profile are never shown to the user.
            grid.Visible = False
            ' Clearing the filter makes the loop below visit every row of the underlying table,
            ' not only those of the current profile.
            gridViewTab.RowFilter = ""
            For Each drv As DataRowView In gridViewTab
                Try
                    Try
                        idbearb = CInt(drv("IDBearbeitung"))
                    Catch ex As Exception
                        idbearb = -1
                    End Try
                    Try
                        idPara = CInt(drv("IDParameter"))
                    Catch ex As Exception
                        idPara = -1
                    End Try

                    modProfil.insAllStdPara(idbearb, idPara, Nothing)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try

        Try
            ' The filter is restored to the current profile by string concatenation; for example,
            ' idProfil "7" gives "IDProfilname=7". This happens before the grid is made visible
            ' again.
            gridViewTab.RowFilter = "IDProfilname=" + idProfil
        Catch ex As Exception

        End Try

        Try
            grid.Visible = True
        Catch ex As Exception

        End Try

        Try
            updateBearb(0, 0, False)
        Catch ex As Exception

        End Try

        Try
            Cursor.Current = Cursors.Default
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuPopUpStdParaAngleichenBearb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpStdParaAngleichenBearb.Click
        Dim idbearb As Integer
        Dim idPara As Integer

        Try
            Try
                idbearb = CInt(grid(grid.Row, "IDBearbeitung"))
            Catch ex As Exception
                idbearb = -1
            End Try
            Try
                idPara = CInt(grid(grid.Row, "IDParameter"))
            Catch ex As Exception
                idPara = -1
            End Try

            ' This mirrors the insertion handler but calls reorgAllStdPara, with the same -1
            ' fallback for IDs that cannot be converted.
            modProfil.reorgAllStdPara(idbearb, idPara)
        Catch ex As Exception

        End Try

        Try
            updateBearb(0, 0, False)
        Catch ex As Exception

        End Try


    End Sub

    Private Sub mnuPopUpStdParaAngleichenProfil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpStdParaAngleichenProfil.Click
        Dim idbearb As Integer
        Dim idPara As Integer

        Try
            Cursor.Current = Cursors.WaitCursor
        Catch ex As Exception

        End Try

        Try
            ' As in the insertion variant, only the rows under the current RowFilter are
            ' realigned, each in its own Try.
            For Each drv As DataRowView In gridViewTab
                Try
                    Try
                        idbearb = CInt(drv("IDBearbeitung"))
                    Catch ex As Exception
                        idbearb = -1
                    End Try
                    Try
                        idPara = CInt(drv("IDParameter"))
                    Catch ex As Exception
                        idPara = -1
                    End Try

                    modProfil.reorgAllStdPara(idbearb, idPara)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try

        Try
            updateBearb(0, 0, False)
        Catch ex As Exception

        End Try

        Try
            Cursor.Current = Cursors.Default
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuPopUpStdParaAngleichenAllProfil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpStdParaAngleichenAllProfil.Click
        Dim idbearb As Integer
        Dim idPara As Integer

        Try
            Cursor.Current = Cursors.WaitCursor
        Catch ex As Exception

        End Try

        Try
            grid.Visible = False
            ' The filter is emptied so that every profile's rows are realigned. It is set back to
            ' the current profile afterwards.
            gridViewTab.RowFilter = ""
            For Each drv As DataRowView In gridViewTab
                Try
                    Try
                        idbearb = CInt(drv("IDBearbeitung"))
                    Catch ex As Exception
                        idbearb = -1
                    End Try
                    Try
                        idPara = CInt(drv("IDParameter"))
                    Catch ex As Exception
                        idPara = -1
                    End Try

                    modProfil.reorgAllStdPara(idbearb, idPara)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try

        Try
            ' The filter is restored before the grid is shown again, so the user sees only the
            ' current profile once more.
            gridViewTab.RowFilter = "IDProfilname=" + idProfil
        Catch ex As Exception

        End Try

        Try
            grid.Visible = True
        Catch ex As Exception

        End Try

        Try
            updateBearb(0, 0, False)
        Catch ex As Exception

        End Try

        Try
            Cursor.Current = Cursors.Default
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuPopUpParaFormelCalcCell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpParaFormelCalcCell.Click
        Try
            Dim iRow As Integer
            Dim i As Integer
            Dim formel As String
            Dim value As String
            Dim BearbBez As String
            Dim Bnr As String
            Dim parName As String
            Dim ok As Boolean
            Dim KopfDatum As String
            Dim wkname As String

            iRow = grid.Row
            ' The parameter row comes from gridPara, while the Bearbeitung texts come from the
            ' current row of the main grid.
            i = gridPara.Row

            BearbBez = grid.Columns("Bezeichnung").CellText(iRow)
            Bnr = grid.Columns("Wkz").CellText(iRow)
            wkname = grid.Columns("BNr").CellText(iRow)
            ' The parameter name gets an "@" prefix before it is passed; for example, "Tiefe"
            ' becomes "@Tiefe".
            parName = "@" + gridPara.Columns("ParameterName").CellText(i)
            formel = gridPara.Columns("Wert").CellText(i)
            KopfDatum = aktprofil
            value = ""
            ' The last argument is False, and value starts out empty before the call.
            ok = cFormel.calcFormel(BearbBez, Bnr, wkname, parName, KopfDatum, formel, value, False)
            If ok Then
                ' The Wert cell is overwritten only when calcFormel reports success; otherwise the
                ' displayed formula text stays as it was.
                gridPara.Item(i, "Wert") = value
            End If
            Try
                ' The profile connection is closed and reopened after the calculation. A failure
                ' here is dropped, so the grid refreshes still run.
                modProfil.connProf.Close()
                modProfil.connProf.Open()
            Catch ex As Exception

            End Try
            grid.Refresh()
            gridPara.Refresh()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

End Class
