' Runs formula recalculation and copy/export actions from the context menus of the operations grid
' (grid), the parameter grid (gridPara) and the header grid (gridKopf). Single-cell and single-row
' recalculation read the Bezeichnung, Wkz and BNr of the current grid row and hand each field name
' and cell text to cFormel.calcFormel, writing the result back only when it reports success.
' Whole-profile runs call cFormel.calcKopf and cFormel.calcProfil, then reload with updateBearb(0,
' 0, False) and refresh the grids. Every copy handler opens fExport.showExport with a value kind,
' writes through cExport to exportFile for each target in colExport, then calls writeUTF, loadXML
' and updateBearb, and shows the target profile when flagEditNew is set. Nearly every step sits in
' its own Try with an empty Catch, so a failing step is skipped and the next one still runs.
Imports projNetSlide
Imports System.Data.OleDb
Imports C1.Win.C1TrueDBGrid

Partial Friend Class frmBearbeitungen
    Inherits System.Windows.Forms.Form

#Region "Formelberechnungen"
    ''' <summary>
    ''' Recalculates the current operation row: first every column of grid, then every parameter row
    ''' of gridPara. Both passes take their key values from the same grid row.
    ''' </summary>
    Private Sub calcCurrentBearb()
        Try
            Dim intI As Integer
            ' The row is captured once, so every column and every parameter below is evaluated
            ' against this row even though cells of it are overwritten on the way.
            Dim intRow As Integer = grid.Row
            For intI = 0 To grid.Columns.Count - 1   '21.06.06
                ' Each column has its own Try, so a column whose formula throws is skipped and the
                ' loop goes on to the next column.
                Try
                    ' The key columns are read again on every pass. A key column that was
                    ' recalculated earlier in the loop therefore passes its new value to later
                    ' columns.
                    Dim bez As String = grid.Columns.Item("Bezeichnung").CellText(intRow)
                    Dim wkz As String = grid.Columns.Item("Wkz").CellText(intRow)
                    Dim bnr As String = grid.Columns.Item("BNr").CellText(intRow)
                    ' The column's DataField serves as the field name, and its displayed text
                    ' serves as the source text for the formula evaluation.
                    Dim feldname As String = grid.Columns.Item(intI).DataField
                    Dim quelltext As String = grid.Columns.Item(intI).CellText(intRow)
                    Dim datei As String = aktprofil
                    Dim ergebnis As String = ""
                    ' The result arrives in ergebnis. The cell is overwritten only when calcFormel
                    ' returns True; otherwise it keeps its old text.
                    If cFormel.calcFormel(bez, wkz, bnr, feldname, datei, quelltext, ergebnis, False) = True Then
                        grid(intRow, intI) = ergebnis   ' anzeigen
                    End If
                Catch exp As Exception
                End Try
            Next
            '' Parameter
            For intI = 0 To gridPara.RowCount - 1   '21.06.06
                ' Parameters are evaluated in the context of the current operation row, so
                ' changing the selected row changes what the same parameter formulas produce.
                Try
                    Dim bez As String = grid.Columns.Item("Bezeichnung").CellText(intRow)
                    Dim wkz As String = grid.Columns.Item("Wkz").CellText(intRow)
                    Dim bnr As String = grid.Columns.Item("BNr").CellText(intRow)
                    ' Parameter names get an "@" prefix, so a parameter named Tiefe reaches
                    ' calcFormel as "@Tiefe" and is told apart from column DataFields.
                    Dim feldname As String = "@" & gridPara.Columns.Item("ParameterName").CellText(intI)
                    Dim quelltext As String = gridPara.Columns.Item("Wert").CellText(intI)
                    Dim datei As String = aktprofil
                    Dim ergebnis As String = ""
                    If cFormel.calcFormel(bez, wkz, bnr, feldname, datei, quelltext, ergebnis, False) = True Then
                        ' The result replaces the Wert cell of the same parameter row that
                        ' supplied the source text.
                        gridPara.Item(intI, "Wert") = ergebnis   ' anzeigen
                    End If
                Catch exp As Exception
                End Try
            Next
            ' The profile connection is closed and reopened after all evaluations. A failure here
            ' is caught on its own, so the grid refreshes below still run.
            Try
                connProf.Close()
                connProf.Open()
            Catch exp As Exception
            End Try
            grid.Refresh()
            gridPara.Refresh()
        Catch exp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recalculates only the header formulas of the active profile, in a single pass. The
    ''' operations are then reloaded whether or not the calculation succeeded.
    ''' </summary>
    Private Sub mnuPopUpBearbFormelCalcKopf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpBearbFormelCalcKopf.Click
        Dim ok As Boolean = False
        ' Without a formula engine there is nothing to calculate, and the grids are left
        ' untouched.
        If cFormel Is Nothing Then
            Exit Sub
        End If
        Try
            ok = cFormel.calcKopf(aktprofil)
        Catch exp As System.Exception
        End Try
        ' The reload runs even when calcKopf threw, because its exception is caught above.
        updateBearb(0, 0, False)
        grid.Refresh()
        gridPara.Refresh()
        gridKopf.Refresh()
    End Sub

    ''' <summary>
    ''' Recalculates only the cell under the cursor (grid.Row, grid.Col), using the same inputs that
    ''' calcCurrentBearb builds for each column.
    ''' </summary>
    Private Sub mnuPopUpBearbFormelCalcCell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpBearbFormelCalcCell.Click
        Try
            Dim intRow As Integer
            Dim intCol As Integer
            intRow = grid.Row
            intCol = grid.Col

            Dim bez As String = grid.Columns.Item("Bezeichnung").CellText(intRow)
            Dim wkz As String = grid.Columns.Item("Wkz").CellText(intRow)
            Dim bnr As String = grid.Columns.Item("BNr").CellText(intRow)
            Dim feldname As String = grid.Columns.Item(intCol).DataField
            Dim quelltext As String = grid.Columns.Item(intCol).CellText(intRow)
            Dim datei As String = aktprofil
            Dim ergebnis As String = ""
            If cFormel.calcFormel(bez, wkz, bnr, feldname, datei, quelltext, ergebnis, False) = True Then
                grid.Item(intRow, intCol) = ergebnis   ' anzeigen
                ' Only this path refreshes the grid. A failed or unsuccessful evaluation leaves
                ' the display as it was.
                grid.Refresh()
            End If
            ' The connection is cycled after the evaluation whether or not calcFormel succeeded.
            Try
                connProf.Close()
                connProf.Open()
            Catch exp As Exception
            End Try
        Catch exp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Row recalculation is delegated to calcCurrentBearb. The outer Try only guards exceptions
    ''' that escape it.
    ''' </summary>
    Private Sub mnuPopUpBearbFormelCalcRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpBearbFormelCalcRow.Click
        Try
            calcCurrentBearb()
        Catch exp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recalculates the operation formulas of the active profile once, without the header pass and
    ''' without repetition.
    ''' </summary>
    Private Sub mnuPopUpBearbFormelCalcAllBearb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpBearbFormelCalcAllBearb.Click
        Dim ok As Boolean = False
        If cFormel Is Nothing Then
            Exit Sub
        End If
        Try
            ok = ok Or cFormel.calcProfil(aktprofil)
        Catch exp As System.Exception
        End Try
        ' The operations are reloaded from the source before refreshing, so values written by
        ' calcProfil become visible.
        updateBearb(0, 0, False)
        grid.Refresh()
        gridPara.Refresh()
        gridKopf.Refresh()
    End Sub

    ''' <summary>
    ''' Runs the combined header-and-operations calculation from the operations context menu.
    ''' </summary>
    Private Sub mnuPopUpBearbFormelCalcBearbKopf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpBearbFormelCalcBearbKopf.Click
        Try
            calcAll()
        Catch exp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs calcKopf and then calcProfil for the active profile, repeated flagFormelRuns times, and
    ''' reloads once after all passes.
    ''' </summary>
    Private Sub calcAll()
        Dim ok As Boolean = False
        ' A local copy is counted down, so flagFormelRuns itself is not changed.
        Dim i As Integer = flagFormelRuns
        If cFormel Is Nothing Then
            Exit Sub
        End If
        ' The condition is tested after the body, so at least one pass always runs. flagFormelRuns
        ' = 3 runs passes with i = 3, 2, 1; a value of 0 or less still runs exactly one pass.
        Do
            Try
                ' Within each pass the header is calculated before the operations. An exception in
                ' either is caught separately, so the other call still runs.
                ok = cFormel.calcKopf(aktprofil)
            Catch exp As System.Exception
            End Try
            Try
                ok = ok Or cFormel.calcProfil(aktprofil)
            Catch exp As System.Exception
            End Try
            i = i - 1
        Loop While i > 0
        ' The reload and refreshes run once, after the last pass, rather than after every pass.
        updateBearb(0, 0, False)
        gridPara.Refresh()
        grid.Refresh()
        gridKopf.Refresh()
    End Sub

    ''' <summary>
    ''' The same combined calculation as the operations-menu entry, reached from the header context
    ''' menu.
    ''' </summary>
    Private Sub mnuPopUpKopfFormelCalcKopfBearb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpKopfFormelCalcKopfBearb.Click
        Try
            calcAll()
        Catch exp As Exception
        End Try
    End Sub
#End Region

#Region "Export Bearbeitungswert copy/cut"
    '''' Export Bearbeitung Wert kopieren
    Private Sub mnuCopyWert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCopyWert.Click
        ' Copies the value of the current operations cell to the targets chosen in the export
        ' dialog. Columns listed in colNCProgListeFields are refused with a message.
        Dim wert As String = ""
        Dim s As String
        Try
            s = grid.Columns.Item(grid.Col).DataField
            ' The DataField is upper-cased before the lookup, so a column NcProg is checked as
            ' "NCPROG". The list must therefore hold upper-case names.
            If colNCProgListeFields.Contains(s.ToUpper) Then
                app.msgBoxComm(app.resStr("Funktion gesperrt!"))
                Exit Sub
            End If
        Catch exp As Exception
        End Try
        ' If reading the current column threw above, the check is skipped and copying proceeds.
        Try
            ' The profile name comes from the first row of gridKopf and is both shown in the
            ' dialog and passed to every write call.
            Dim name As String = gridKopf.Item(0, "ProfilName").ToString
            fExport.showExport(Me, gridKopf.Item(0, "ProfilName").ToString, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.Bearbeitungswert, True, "", Nothing)
            ' After the dialog, an empty exportFile means nothing is written and the form is not
            ' reloaded.
            If exportFile <> "" Then
                Try
                    showStatus(Me, "Copy", True)
                    If colExport.Count > 0 Then
                        For Each elem As String In colExport
                            Try
                                ' Each entry of colExport is one target. A target whose value
                                ' string comes back empty is skipped, and a failing target does
                                ' not stop the others.
                                wert = cExport.getExportValBearbStr(name, elem, grid, grid, True)
                                If wert <> "" Then
                                    cExport.writeBearbValToFile(Me, wert, exportFile, name, elem)
                                End If
                            Catch exp As Exception
                            End Try
                        Next
                        ' The file is finished with writeUTF before it is loaded back into this
                        ' form, and only then are the operations reloaded.
                        cExport.writeUTF(exportFile)
                        loadXML(Me, exportFile)
                        updateBearb(0, 0, False)
                    End If
                    ' The status line is cleared only on the normal path; when a write throws, the
                    ' Catch below skips this call.
                    showStatus(Me, "", False)
                Catch exp As System.Exception
                End Try
                Try
                    ' When the dialog reports flagEditNew, the target profile chosen there
                    ' (zielProfil) is opened after the copy.
                    If fExport.flagEditNew = True Then
                        showBearb(fExport.zielProfil)
                    End If
                Catch exp As Exception
                End Try
            End If
        Catch exp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies whole operations, identified by Wkz and BNr, either of all selected rows or of the
    ''' current row.
    ''' </summary>
    Private Sub mnuCopyBearb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyBearb.Click
        ' The description starts with a line break and gains one line per operation. Rows Wkz
        ' 5/BNr 1 and Wkz 7/BNr 2 give CrLf, CrLf "Wkz=5  BNr=1", CrLf "Wkz=7  BNr=2".
        Dim bearbStr As String = ControlChars.CrLf
        Try
            ' The selection is used only when more than one row is selected. With exactly one or
            ' no selected row, the current row is used instead.
            If grid.SelectedRows.Count > 1 Then
                Try
                    For Each i As Integer In grid.SelectedRows
                        bearbStr &= ControlChars.CrLf & "Wkz=" & grid.Item(i, "Wkz").ToString & "  BNr=" & grid.Item(i, "BNr").ToString
                    Next
                Catch exp As Exception
                End Try
            Else
                bearbStr &= ControlChars.CrLf & "Wkz=" & grid.Item(grid.Row, "Wkz").ToString & "  BNr=" & grid.Item(grid.Row, "BNr").ToString
            End If
        Catch exp As Exception
        End Try
        Try
            Dim name As String = gridKopf.Item(0, "ProfilName").ToString
            ' The text built above is handed to the export dialog as a description of what will be
            ' copied.
            fExport.showExport(Me, gridKopf.Item(0, "ProfilName").ToString, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.Bearbeitungszeile, True, bearbStr, Nothing)
            If exportFile <> "" Then
                Try
                    showStatus(Me, "Copy", True)
                    If colExport.Count > 0 Then
                        For Each elem As String In colExport
                            ' For every target, the same row choice is repeated. Each selected
                            ' operation is written once per target, keyed by its Wkz and BNr.
                            If grid.SelectedRows.Count > 1 Then
                                Try
                                    For Each i As Integer In grid.SelectedRows
                                        cExport.writeBearbToFile(Me, exportFile, name, elem, grid.Item(i, "Wkz"), grid.Item(i, "BNr"))
                                    Next
                                Catch exp As Exception
                                End Try
                            Else
                                cExport.writeBearbToFile(Me, exportFile, name, elem, grid.Item(grid.Row, "Wkz"), grid.Item(grid.Row, "BNr"))
                            End If
                        Next
                        ' The row selection is cleared after all targets are written and before
                        ' the reload rebuilds the grid.
                        grid.SelectedRows.Clear()
                        cExport.writeUTF(exportFile)
                        loadXML(Me, exportFile)
                        updateBearb(0, 0, False)
                    End If
                    showStatus(Me, "", False)
                Catch exp As System.Exception
                End Try
                Try
                    If fExport.flagEditNew = True Then
                        showBearb(fExport.zielProfil)
                    End If
                Catch exp As Exception
                End Try
            End If
        Catch exp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the complete profile: for each target, the header and then the operations are
    ''' written.
    ''' </summary>
    Private Sub mnuCopyKopfBearb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyKopfBearb.Click
        Try
            Dim name As String = gridKopf.Item(0, "ProfilName").ToString
            fExport.showExport(Me, gridKopf.Item(0, "ProfilName").ToString, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.KomplettesProfil, True, "", Nothing)
            If exportFile <> "" Then
                Try
                    showStatus(Me, "Copy", True)
                    If colExport.Count > 0 Then
                        For Each elem As String In colExport
                            cExport.writeKopfToFile(Me, exportFile, name, elem)
                            ' Passing 0 for Wkz and BNr is the same call mnuCopyAllBearb makes for
                            ' its all-operations copy.
                            cExport.writeBearbToFile(Me, exportFile, name, elem, 0, 0)
                        Next
                        cExport.writeUTF(exportFile)
                        loadXML(Me, exportFile)
                        updateBearb(0, 0, False)
                    End If
                    showStatus(Me, "", False)
                Catch exp As System.Exception
                End Try
                Try
                    If fExport.flagEditNew = True Then
                        showBearb(fExport.zielProfil)
                    End If
                Catch exp As Exception
                End Try
            End If
        Catch exp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies all header values of the profile to each target and leaves the operations out.
    ''' </summary>
    Private Sub mnuCopyKopf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyKopf.Click
        Try
            Dim name As String = gridKopf.Item(0, "ProfilName").ToString
            fExport.showExport(Me, gridKopf.Item(0, "ProfilName").ToString, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.AlleKopfwerte, True, "", Nothing)
            If exportFile <> "" Then
                Try
                    showStatus(Me, "Copy", True)
                    If colExport.Count > 0 Then
                        For Each elem As String In colExport
                            cExport.writeKopfToFile(Me, exportFile, name, elem)
                        Next
                        cExport.writeUTF(exportFile)
                        loadXML(Me, exportFile)
                        updateBearb(0, 0, False)
                    End If
                    showStatus(Me, "", False)
                Catch exp As System.Exception
                End Try
                Try
                    If fExport.flagEditNew = True Then
                        showBearb(fExport.zielProfil)
                    End If
                Catch exp As Exception
                End Try
            End If
        Catch exp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies all operations of the profile to each target without the header.
    ''' </summary>
    Private Sub mnuCopyAllBearb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyAllBearb.Click
        Try
            Dim name As String = gridKopf.Item(0, "ProfilName").ToString
            fExport.showExport(Me, gridKopf.Item(0, "ProfilName").ToString, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.AlleBearbeitungen, True, "", Nothing)
            If exportFile <> "" Then
                Try
                    showStatus(Me, "Copy", True)
                    If colExport.Count > 0 Then
                        For Each elem As String In colExport
                            cExport.writeBearbToFile(Me, exportFile, name, elem, 0, 0)
                        Next
                        cExport.writeUTF(exportFile)
                        loadXML(Me, exportFile)
                        updateBearb(0, 0, False)
                    End If
                    showStatus(Me, "", False)
                Catch exp As System.Exception
                End Try
                Try
                    If fExport.flagEditNew = True Then
                        showBearb(fExport.zielProfil)
                    End If
                Catch exp As Exception
                End Try
            End If
        Catch exp As Exception
        End Try
    End Sub

    '''' Export Kopf kopieren

    Private Sub mnuKopfCopyWert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKopfCopyWert.Click
        ' Copies a single header value from gridKopf to each target; a target whose value string
        ' is empty is skipped.
        Dim wert As String = ""
        Try
            Dim name As String = gridKopf.Item(0, "ProfilName").ToString
            fExport.showExport(Me, gridKopf.Item(0, "ProfilName").ToString, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.KopfWert, True, "", Nothing)
            If exportFile <> "" Then
                Try
                    showStatus(Me, "Copy", True)
                    If colExport.Count > 0 Then
                        For Each elem As String In colExport
                            Try
                                ' The value is derived from gridKopf instead of grid, and it is
                                ' written with the header-specific writer.
                                wert = cExport.getExportValKopfStr(name, elem, gridKopf, True)
                                If wert <> "" Then
                                    cExport.writeKopfValToFile(Me, wert, exportFile, name, elem)
                                End If
                            Catch exp As Exception
                            End Try
                        Next
                        cExport.writeUTF(exportFile)
                        loadXML(Me, exportFile)
                        updateBearb(0, 0, False)
                    End If
                    showStatus(Me, "", False)
                Catch exp As System.Exception
                End Try
                Try
                    If fExport.flagEditNew = True Then
                        showBearb(fExport.zielProfil)
                    End If
                Catch exp As Exception
                End Try
            End If
        Catch exp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The same complete-profile copy as mnuCopyKopfBearb_Click, reached from the header context
    ''' menu.
    ''' </summary>
    Private Sub mnuKopfCopyKopfBearb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKopfCopyKopfBearb.Click
        Try
            Dim name As String = gridKopf.Item(0, "ProfilName").ToString
            fExport.showExport(Me, gridKopf.Item(0, "ProfilName").ToString, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.KomplettesProfil, True, "", Nothing)
            If exportFile <> "" Then
                Try
                    showStatus(Me, "Copy", True)
                    If colExport.Count > 0 Then
                        For Each elem As String In colExport
                            cExport.writeKopfToFile(Me, exportFile, name, elem)
                            cExport.writeBearbToFile(Me, exportFile, name, elem, 0, 0)
                        Next
                        cExport.writeUTF(exportFile)
                        loadXML(Me, exportFile)
                        updateBearb(0, 0, False)
                    End If
                    showStatus(Me, "", False)
                Catch exp As System.Exception
                End Try
                Try
                    If fExport.flagEditNew = True Then
                        showBearb(fExport.zielProfil)
                    End If
                Catch exp As Exception
                End Try
            End If
        Catch exp As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The same header-only copy as mnuCopyKopf_Click, reached from the header context menu.
    ''' </summary>
    Private Sub mnuKopfCopyKopf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKopfCopyKopf.Click
        Try
            Dim name As String = gridKopf.Item(0, "ProfilName").ToString
            fExport.showExport(Me, gridKopf.Item(0, "ProfilName").ToString, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.AlleKopfwerte, True, "", Nothing)
            If exportFile <> "" Then
                Try
                    showStatus(Me, "Copy", True)
                    If colExport.Count > 0 Then
                        For Each elem As String In colExport
                            cExport.writeKopfToFile(Me, exportFile, name, elem)
                        Next
                        cExport.writeUTF(exportFile)
                        loadXML(Me, exportFile)
                        updateBearb(0, 0, False)
                    End If
                    showStatus(Me, "", False)
                Catch exp As System.Exception
                End Try
                Try
                    If fExport.flagEditNew = True Then
                        showBearb(fExport.zielProfil)
                    End If
                Catch exp As Exception
                End Try
            End If
        Catch exp As Exception
        End Try
    End Sub

#End Region 'Export
    ''' <summary>
    ''' Recalculates header and operation formulas of all profiles, in the same passes as
    ''' calcAll, as frmProfilListe does for its all-profiles calculation.
    ''' </summary>
    Private Sub mnuPopUpBearbFormelCalcAllProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpBearbFormelCalcAllProfile.Click, mnuPopUpParaFormelCalcProfilKomplettAll.Click
        ' The pass count works as in calcAll, with at least one pass. Two menu items share this
        ' handler.
        Dim i As Integer = flagFormelRuns
        If cFormel Is Nothing Then
            Exit Sub
        End If
        Do
            Try
                ' Unlike calcAll, an empty profile name is passed in place of aktprofil, and the
                ' return values are not kept.
                cFormel.calcKopf("")
            Catch exp As System.Exception
            End Try
            Try
                cFormel.calcProfil("")
            Catch exp As System.Exception
            End Try
            i = i - 1
        Loop While i > 0
        ' Only this form's grids are reloaded and refreshed after the passes.
        updateBearb(0, 0, False)
        gridPara.Refresh()
        grid.Refresh()
        gridKopf.Refresh()
    End Sub

End Class
