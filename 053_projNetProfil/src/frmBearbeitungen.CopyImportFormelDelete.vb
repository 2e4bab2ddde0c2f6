' Handlers for copying, importing, formula deletion and edit mode in the processing form. The
' three copy handlers share one path: they take the source profile from the first row of gridKopf,
' open the fExport dialog, and then read exportFile and colExport. They write one block per target
' profile into that file, finish it with writeUTF, load it back with loadXML, and redraw with
' updateBearb. Import runs the same load and redraw on a file the user picks. The formula-delete
' handlers read keys from the selected cells of grid, gridKopf or gridPara and pass them to
' cFormel.deleteFormel, redrawing when it returns True. Almost every handler discards its
' exceptions.
Imports ProjNetMain.clsModule


Imports System.Xml
Partial Friend Class frmBearbeitungen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies all processing entries of the current profile to the target profiles chosen in the
    ''' export dialog. exportFile and colExport are read only after showExport returns. An empty
    ''' exportFile skips the copy entirely, and an empty colExport skips writing, reloading and
    ''' redrawing but still clears the status.
    ''' </summary>
    Private Sub mnuKopfCopyAllBearb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKopfCopyAllBearb.Click
        Dim prof, qprof As String
        Try
            ' The source profile is taken from row 0 of the header grid before the dialog opens.
            prof = gridKopf(0, "ProfilName").ToString
            fExport.showExport(Me, gridKopf(0, "ProfilName").ToString, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.AlleBearbeitungen, True, "", Nothing)
            If exportFile <> "" Then
                Try
                    Call showStatus(Me, "Copy", True)
                    If colExport.Count > 0 Then
                        For Each qprof In colExport
                            ' Every target profile is appended to the same export file, so the
                            ' file is complete only after the loop ends.
                            cExport.writeBearbToFile(Me, exportFile, prof, qprof, 0, 0)
                        Next
                        ' writeUTF runs once, after the last target is written. loadXML then reads
                        ' the finished file back, and updateBearb redraws the grids from it. This
                        ' order matters because loading before writing ends would apply only part
                        ' of the copy.
                        cExport.writeUTF(exportFile)
                        Call loadXML(Me, exportFile)
                        Call updateBearb(0, 0, False)
                    End If
                    Call showStatus(Me, "", False)

                Catch ex As Exception
                    ' The status is cleared here too, so a failed copy does not leave the "Copy"
                    ' indicator showing.
                    Call showStatus(Me, "", False)
                    app.msgBoxComm(ex)
                End Try
                ' This is a separate Try so that showBearb still runs for a newly created target
                ' profile after a failed copy. Its own errors are ignored.
                Try
                    If fExport.flagEditNew Then Call showBearb(fExport.zielProfil)
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies one parameter value from the current selection to other profiles. The value string is
    ''' first built with an empty target profile as a probe. If that string is empty, or building it
    ''' throws, the export dialog never opens.
    ''' </summary>
    Private Sub mnuKopiereParamWert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyParamWert.Click
        Dim s As String = ""
        Dim prof, qprof As String
        Try
            prof = gridKopf(0, "ProfilName").ToString
            Try
                s = cExport.getExportValParamStr(prof, "", grid, gridPara, True)
            Catch ex As Exception
                s = ""
            End Try
            If s <> "" Then
                fExport.showExport(Me, gridKopf(0, "ProfilName").ToString, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.Parameterwert, True, "", Nothing)
                If exportFile <> "" Then
                    Try
                        Call showStatus(Me, "Copy", True)
                        If colExport.Count > 0 Then
                            For Each qprof In colExport
                                ' The probe string is discarded here. Each target gets its own
                                ' string, built with that target's name as qprof.
                                s = cExport.getExportValParamStr(prof, qprof, grid, gridPara, True)
                                Call cExport.writeBearbValToFile(Me, s, exportFile, prof, qprof)
                            Next
                            cExport.writeUTF(exportFile)
                            Call loadXML(Me, exportFile)
                            Call updateBearb(0, 0, False)
                        End If
                        Call showStatus(Me, "", False)

                    Catch ex As Exception
                        Call showStatus(Me, "", False)
                        app.msgBoxComm(ex)
                    End Try
                    Try
                        If fExport.flagEditNew Then Call showBearb(fExport.zielProfil)
                    Catch ex As Exception

                    End Try
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Works like the single-parameter copy, but uses getExportValAllParamStr so that every
    ''' parameter value is copied. When the probe throws, s keeps its initial empty value, so the
    ''' dialog is skipped.
    ''' </summary>
    Private Sub mnuKopiereAllParamWert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyAllParamWert.Click
        Dim s As String = ""
        Dim prof, qprof As String
        Try
            prof = gridKopf(0, "ProfilName").ToString
            Try
                s = cExport.getExportValAllParamStr(prof, "", grid, gridPara, True)
            Catch ex As Exception

            End Try
            If s <> "" Then
                fExport.showExport(Me, gridKopf(0, "ProfilName").ToString, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.AlleParameterwerte, True, "", Nothing)
                If exportFile <> "" Then
                    Try
                        Call showStatus(Me, "Copy", True)
                        If colExport.Count > 0 Then
                            For Each qprof In colExport
                                s = cExport.getExportValAllParamStr(prof, qprof, grid, gridPara, True)
                                Call cExport.writeBearbValToFile(Me, s, exportFile, prof, qprof)
                            Next
                            cExport.writeUTF(exportFile)
                            Call loadXML(Me, exportFile)
                            Call updateBearb(0, 0, False)
                        End If
                        Call showStatus(Me, "", False)

                    Catch ex As Exception
                        Call showStatus(Me, "", False)
                        app.msgBoxComm(ex)
                    End Try
                    Try
                        If fExport.flagEditNew Then Call showBearb(fExport.zielProfil)
                    Catch ex As Exception

                    End Try
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The header, processing and parameter import menus all route to the same import routine.
    ''' </summary>
    Private Sub mnuKopfImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKopfImport.Click
        Try
            Call import()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Lets the user pick an XML file and loads it into the form. FileName is set to empty before
    ''' the dialog, and the dialog result is not checked. A cancelled dialog therefore leaves
    ''' FileName empty, and the test below skips the load.
    ''' </summary>
    Private Sub import()
        Try
            Dim openFileDialog As New OpenFileDialog
            openFileDialog.FileName = ""
            openFileDialog.Filter = "*.xml|*.xml"
            ' The dialog opens in the directory that app.importExportPath returns.
            openFileDialog.InitialDirectory = app.importExportPath()
            openFileDialog.ShowDialog(Me)
            If openFileDialog.FileName <> "" Then
                ' This is the same load-then-redraw pair the copy handlers use after writing their
                ' export file.
                Call loadXML(Me, openFileDialog.FileName)
                Call updateBearb(0, 0, False)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuBearbImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBearbImport.Click
        Try
            Call import()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuParaImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuParaImport.Click
        Try
            Call import()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Visible changes on both show and hide, so this handler runs both times. It calls
    ''' afterFormClosing and then saves the formula object with save(False, False). The two steps
    ''' sit in separate Try blocks, so the save still runs if afterFormClosing throws.
    ''' </summary>
    Private Sub frmBearbeitungen_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Try
            Call afterFormClosing()
        Catch ex As Exception

        End Try
        Try
            If Not cFormel Is Nothing Then
                Call cFormel.save(False, False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deletes the formula in the selected cell of the processing grid. The row is identified by
    ''' its Bezeichnung, Wkz and BNr cells, and the column by the DataField of the current column.
    ''' Only the processing grid is redrawn after a successful delete.
    ''' </summary>
    Private Sub mnuPopUpBearbFormelDeleteCell_Click(sender As Object, e As EventArgs) Handles mnuPopUpBearbFormelDeleteCell.Click
        Try
            Dim row, col, value, para, bnr As String
            Dim zeile, spalte As Integer
            zeile = grid.Row
            spalte = grid.Col
            value = grid.Columns("Bezeichnung").CellText(zeile)
            para = grid.Columns("Wkz").CellText(zeile)
            bnr = grid.Columns("BNr").CellText(zeile)
            row = grid.Columns(spalte).DataField
            col = grid.Columns(spalte).CellText(zeile)

            Dim profil1 As String = Me.aktprofil
            Dim profil2 As String = ""
            If cFormel.deleteFormel(value, para, bnr, row, profil1, "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect) = True Then
                grid.Refresh()

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Uses the same row keys as the cell delete, but passes an empty column key. All three grids
    ''' are redrawn on success.
    ''' </summary>
    Private Sub mnuPopUpBearbFormelDeleteRow_Click(sender As Object, e As EventArgs) Handles mnuPopUpBearbFormelDeleteRow.Click
        Try
            Dim row, col, value, para, bnr As String
            Dim zeile, spalte As Integer
            zeile = grid.Row
            spalte = grid.Col
            value = grid.Columns("Bezeichnung").CellText(zeile)
            para = grid.Columns("Wkz").CellText(zeile)
            bnr = grid.Columns("BNr").CellText(zeile)
            row = grid.Columns(spalte).DataField
            col = grid.Columns(spalte).CellText(zeile)

            Dim profil1 As String = Me.aktprofil
            Dim profil2 As String = ""
            If cFormel.deleteFormel(value, para, bnr, "", profil1, "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect) = True Then
                grid.Refresh()
                gridKopf.Refresh()
                gridPara.Refresh()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only the current profile is taken from the form. Every other argument is a fixed literal, so
    ''' the current grid selection has no effect on this delete.
    ''' </summary>
    Private Sub mnuPopUpBearbFormelDeleteBearb_Click(sender As Object, e As EventArgs) Handles mnuPopUpBearbFormelDeleteBearb.Click
        Try
            Dim profil1 As String = Me.aktprofil
            Dim profil2 As String = ""
            If cFormel.deleteFormel(" ", 0, 0, "", profil1, "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect) = True Then
                grid.Refresh()
                gridKopf.Refresh()
                gridPara.Refresh()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' "Kopfdatum" is the row key used for header-grid formulas. The header context menu tests the
    ''' same literal before showing its formula submenu.
    ''' </summary>
    Private Sub mnuPopUpBearbFormelDeleteKopf_Click(sender As Object, e As EventArgs) Handles mnuPopUpBearbFormelDeleteKopf.Click
        Try
            Dim row As String = "Kopfdatum"
            Dim profil1 As String = Me.aktprofil
            Dim profil2 As String = ""
            If cFormel.deleteFormel(row, 0, 0, "", profil1, "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect) = True Then
                grid.Refresh()
                gridKopf.Refresh()
                gridPara.Refresh()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deletes the formula in the selected header cell. The row key is "Kopfdatum" and the column
    ''' is the DataField of the current gridKopf column. bnr and para are passed in the opposite
    ''' order from the processing-grid handlers, but both are "0", so the order has no effect.
    ''' </summary>
    Private Sub mnuPopUpKopfFormelDeleteCell_Click(sender As Object, e As EventArgs) Handles mnuPopUpKopfFormelDeleteCell.Click
        Try
            Dim value As String = "Kopfdatum"
            Dim bnr As String = "0"
            Dim para As String = "0"
            Dim row As String = gridKopf.Columns(gridKopf.Col).DataField
            Dim col As String = gridKopf.Columns(gridKopf.Col).CellText(gridKopf.Row)
            Dim profil1 As String = Me.aktprofil
            Dim profil2 As String = ""
            If cFormel.deleteFormel(value, bnr, para, row, profil1, "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect) = True Then
                grid.Refresh()
                gridKopf.Refresh()
                gridPara.Refresh()
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The arguments are identical to the processing-grid header delete above. Only the order in
    ''' which the grids are redrawn differs.
    ''' </summary>
    Private Sub mnuPopUpKopfFormelDeleteKopf_Click(sender As Object, e As EventArgs) Handles mnuPopUpKopfFormelDeleteKopf.Click
        Try
            Dim row As String = "Kopfdatum"
            Dim profil1 As String = Me.aktprofil
            Dim profil2 As String = ""
            If cFormel.deleteFormel(row, 0, 0, "", profil1, "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect) = True Then
                gridKopf.Refresh()
                grid.Refresh()
                gridPara.Refresh()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' No profile is passed here; every key and the profile argument are empty or zero.
    ''' </summary>
    Private Sub mnuPopUpBearbFormelDeleteAlles_Click(sender As Object, e As EventArgs) Handles mnuPopUpBearbFormelDeleteAlles.Click
        Try
            If cFormel.deleteFormel("", 0, 0, "", "", "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect) = True Then
                gridKopf.Refresh()
                grid.Refresh()
                gridPara.Refresh()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Like the handler above, except that the current profile is supplied as the only non-empty
    ''' key.
    ''' </summary>
    Private Sub mnuPopUpBearbFormelDeleteAllesVonDiesemProfil_Click(sender As Object, e As EventArgs) Handles mnuPopUpBearbFormelDeleteAllesVonDiesemProfil.Click
        Try
            Dim profil1 As String = Me.aktprofil
            Dim profil2 As String = ""
            If cFormel.deleteFormel("", 0, 0, "", profil1, "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect) = True Then
                gridKopf.Refresh()
                grid.Refresh()
                gridPara.Refresh()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' orgFormel receives the form itself, and the grids are reloaded afterwards so they show its
    ''' changes. Nothing happens when no formula object exists.
    ''' </summary>
    Private Sub mnuPopUpBearbFormelOrganize_Click(sender As Object, e As EventArgs) Handles mnuPopUpBearbFormelOrganize.Click
        Try

            If Not cFormel Is Nothing Then
                Call cFormel.orgFormel(Me)
                Call updateBearb(0, 0, False)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuPopUpKopfFormelOrganuze_Click(sender As Object, e As EventArgs) Handles mnuPopUpKopfFormelOrganuze.Click
        Try

            If Not cFormel Is Nothing Then
                Call cFormel.orgFormel(Me)
                Call updateBearb(0, 0, False)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Applies the edit switch to menus and grids. The state is read from mnuEditOnOff.Checked, so
    ''' callers must toggle that item before calling, as both click handlers do. The value is then
    ''' copied to the other three edit menu items, and each item gets the matching image.
    ''' </summary>
    Private Sub editOnOff()
        Dim flagOnOff As Boolean = mnuEditOnOff.Checked
        Try
            mnuEditOnOff.Checked = flagOnOff
            mnuParaEditOnOff.Checked = flagOnOff
            mnuPopUpEditOnOff.Checked = flagOnOff
            mnuKopfEditOnOff.Checked = flagOnOff
            If flagOnOff Then
                mnuEditOnOff.Image = getImageDef("checked")
                mnuPopUpEditOnOff.Image = getImageDef("checked")
                mnuKopfEditOnOff.Image = getImageDef("checked")
                mnuParaEditOnOff.Image = getImageDef("checked")
            Else
                mnuEditOnOff.Image = getImageDef("unchecked")
                mnuPopUpEditOnOff.Image = getImageDef("unchecked")
                mnuKopfEditOnOff.Image = getImageDef("unchecked")
                mnuParaEditOnOff.Image = getImageDef("unchecked")
            End If

        Catch ex As Exception

        End Try
        ' The header grid loses its context menu while flagProfilKopfLocked is non-zero. The other
        ' two grids always get theirs.
        Try
            grid.ContextMenuStrip = mnuGridBearbContext
            If flagProfilKopfLocked = 0 Then
                gridKopf.ContextMenuStrip = mnuGridKopfContext
            Else
                gridKopf.ContextMenuStrip = Nothing
            End If
            gridPara.ContextMenuStrip = mnuGridParaContext
            ' With FetchRowStyles set, the TrueDBGrid raises its FetchRowStyle event for each
            ' parameter row.
            gridPara.FetchRowStyles = True
        Catch ex As Exception

        End Try

        Try
            ' Every column is first locked and made unfocusable. Only visible columns outside the
            ' excluded names, and not locked by resG.getLockedUserRights, are reopened. Such a
            ' column gets AllowFocus True and is unlocked only while edit mode is on. For example,
            ' a visible "Wkz" column without a rights lock ends Locked False with edit on, and
            ' Locked True but still focusable with edit off.
            For Each c As C1.Win.C1TrueDBGrid.C1DisplayColumn In grid.Splits(0).DisplayColumns
                c.Locked = True
                c.AllowFocus = False
                If c.Visible = True Then
                    ' DataField is upper-cased, so the name match ignores case.
                    Select Case c.DataColumn.DataField.ToUpper
                        Case "BEZEICHNUNG", "BESCHREIBUNG", "UPR"

                        Case Else
                            If resG.getLockedUserRights(c.DataColumn.DataField, True) = False Then
                                c.Locked = Not flagOnOff
                                c.AllowFocus = True
                            End If
                    End Select
                End If
            Next
        Catch ex As Exception

        End Try

        Try
            ' When flagProfilKopfLocked is non-zero, the loop leaves every header column locked.
            ' ProfilName and ProfilHersteller are never reopened.
            For Each c As C1.Win.C1TrueDBGrid.C1DisplayColumn In gridKopf.Splits(0).DisplayColumns
                c.Locked = True
                c.AllowFocus = False
                If flagProfilKopfLocked = 0 Then
                    If c.Visible = True Then
                        Select Case c.DataColumn.DataField.ToUpper
                            Case "PROFILNAME", "PROFILHERSTELLER"
                            Case Else
                                If resG.getLockedUserRights(c.DataColumn.DataField, True) = False Then
                                    c.Locked = Not flagOnOff
                                    c.AllowFocus = True
                                End If
                        End Select
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

        Try
            ' In the parameter grid only the Wert column can become editable, under the same
            ' user-rights check.
            For Each c As C1.Win.C1TrueDBGrid.C1DisplayColumn In gridPara.Splits(0).DisplayColumns
                c.Locked = True
                c.AllowFocus = False
                If c.Visible = True Then
                    Select Case c.DataColumn.DataField.ToUpper
                        Case "WERT"
                            If resG.getLockedUserRights(c.DataColumn.DataField, True) = False Then
                                c.Locked = Not flagOnOff
                                c.AllowFocus = True
                            End If
                        Case Else
                    End Select
                End If
            Next
        Catch ex As Exception

        End Try
        Try
            ' The steel correction menu item is shown only when flagStahldaten is positive.
            If flagStahldaten > 0 Then
                mnuStahlkorrektur.Visible = True
            Else
                mnuStahlkorrektur.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The check mark is flipped first because editOnOff reads its new state from this menu item.
    ''' </summary>
    Private Sub mnuEditOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditOnOff.Click
        Try
            mnuEditOnOff.Checked = Not mnuEditOnOff.Checked
            Call editOnOff()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the header formula submenu only when testSpalte reports a formula for "Kopfdatum" in
    ''' the current column. A missing formula object or any exception hides it.
    ''' </summary>
    Private Sub mnuGridKopfContext_Opened(sender As Object, e As EventArgs) Handles mnuGridKopfContext.Opened
        Try
            Dim row As String = "Kopfdatum"
            Dim col As String = gridKopf.Columns(gridKopf.Col).DataField
            If Not cFormel Is Nothing Then
                If cFormel.testSpalte(row, col, "") = True Then
                    mnuPopUpKopfFormel.Visible = True
                Else
                    mnuPopUpKopfFormel.Visible = False
                End If
            Else
                mnuPopUpKopfFormel.Visible = False
            End If
        Catch ex As Exception
            mnuPopUpKopfFormel.Visible = False
        End Try

    End Sub

    ''' <summary>
    ''' The row key is the Bezeichnung text of the current row. This matches the value that the
    ''' processing-grid delete handlers pass as their first key.
    ''' </summary>
    Private Sub mnuGridBearbContext_Opened(sender As Object, e As EventArgs) Handles mnuGridBearbContext.Opened
        Try
            Dim row As String = grid.Columns("Bezeichnung").CellText(grid.Row)
            Dim col As String = grid.Columns(grid.Col).DataField
            If Not cFormel Is Nothing Then
                If cFormel.testSpalte(row, col, "") = True Then
                    mnuPopUpBearbFormel.Visible = True
                Else
                    mnuPopUpBearbFormel.Visible = False
                End If
            Else
                mnuPopUpBearbFormel.Visible = False
            End If
        Catch ex As Exception
            mnuPopUpBearbFormel.Visible = False
        End Try


    End Sub

    ''' <summary>
    ''' Runs on both Opening and Opened. Visibility depends only on the formula object existing and
    ''' flagFormelEdit being non-zero, not on the selected cell.
    ''' </summary>
    Private Sub mnuGridParaContext_Opened(sender As Object, e As EventArgs) Handles mnuGridParaContext.Opened, mnuGridParaContext.Opening
        Try
            If cFormel Is Nothing OrElse flagFormelEdit = 0 Then
                mnuPopUpParaFormel.Visible = False
            Else
                mnuPopUpParaFormel.Visible = True
            End If
        Catch ex As Exception
            mnuPopUpParaFormel.Visible = False
        End Try
    End Sub

#Region "deeply Editing"

    ''' <summary>
    ''' Once showMacroEditor returns, updateBearb reloads the grids so any changes appear.
    ''' </summary>
    Private Sub MacroeditorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuMacroeditor.Click
        Try
            fMacroEditor.showMacroEditor(Me)
            Call updateBearb(0, 0, False)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuPopUpEditOnOff_Click(sender As Object, e As EventArgs) Handles mnuPopUpEditOnOff.Click
        Try
            mnuEditOnOff.Checked = Not mnuEditOnOff.Checked
            Call editOnOff()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' When resF signals that editing has finished, the form sets itself up again and closes its
    ''' edit session through ende.
    ''' </summary>
    Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
        Try
            Call ende()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Calls doEinricht(0, 0, "") and then hides the form before calling editDone. Hiding raises
    ''' VisibleChanged, so afterFormClosing and the formula save also run as part of this sequence.
    ''' </summary>
    Private Sub ende()
        Try
            Call doEinricht(0, 0, "")
        Catch ex As Exception

        End Try

        Try
            Me.Hide()
            Call editDone()
        Catch ex As Exception

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Any open cell editor in the parameter grid is closed before the formula editor starts.
    ''' </summary>
    Private Sub mnuPopUpParaFormelEdit_Click(sender As Object, e As EventArgs) Handles mnuPopUpParaFormelEdit.Click
        Try
            If gridPara.EditActive Then
                gridPara.EditActive = False
            End If
        Catch ex As Exception

        End Try
        Try
            Call editFormelPara()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpParaFormelDeleteCell_Click(sender As Object, e As EventArgs) Handles mnuPopUpParaFormelDeleteCell.Click
        Try

            Dim row, col, inhalt, value, para, bnr, profil1, profil2 As String
            Dim zeile, parazeile, spalte As Integer
            zeile = grid.Row
            spalte = grid.Col
            parazeile = gridPara.Row
            Dim spalteP As Integer = gridPara.Columns.IndexOf("Wert")

            inhalt = grid.Columns("Bezeichnung").CellText(zeile)
            para = grid.Columns("Wkz").CellText(zeile)
            bnr = grid.Columns("BNr").CellText(zeile)
            Dim value1 As String = "@" + gridPara.Columns("ParameterName").CellText(parazeile)
            Dim val As String = gridPara.Columns("Wert").CellText(parazeile)
            profil1 = Me.aktprofil
            profil2 = ""

            If cFormel.deleteFormel(inhalt, para, bnr, value1, profil1, "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect) = True Then
                gridPara.Refresh()
            End If

        Catch ex As Exception

        End Try
    End Sub

End Class
