' Menu handlers of the operations form: they export operations and their values through the export
' dialog, edit and delete parameters and operations, insert operations from the catalogue, and
' duplicate or rename contours. The export handlers call fExport.showExport first and then read
' the shared exportFile and colExport, writing once per entry of colExport and finishing the file
' with writeUTF. Almost every action ends in updateBearb, which reopens connProf, refills all
' datasets, selects the last edited row again and refreshes the grids. Failures are mostly caught
' and shown as "Wrong Selection !", so an empty header grid or missing current row never reaches
' the caller.
Imports ProjNetMain
Partial Friend Class frmBearbeitungen
    Inherits System.Windows.Forms.Form

#Region "initializations"

    'dataviews

#End Region

    ''' <summary>
    ''' Exports all operations of the header profile. The profile name comes from row 0 of gridKopf,
    ''' so with no header row the outer Catch shows "Wrong Selection !" and no dialog opens.
    ''' </summary>
    Private Sub mnuExportGridKopfBearb_Click(sender As System.Object, e As System.EventArgs) Handles mnuExportGridKopfBearb.Click
        Try
            Dim profName As String = gridKopf(0, "ProfilName").ToString
            Dim prog As String

            ' showExport must set exportFile and colExport before they are read below; each entry
            ' of colExport is one program written separately into the same file.
            Call fExport.showExport(Me, gridKopf(0, "ProfilName").ToString, modProfil.enumCopyExportKind.Export, modProfil.enumCopyExportValueKinds.AlleBearbeitungen, False, "", Nothing)

            ' An empty file name from the dialog skips the whole export, including the reload.
            If exportFile <> "" Then
                Try
                    Call showStatus(Me, "Export", True)

                    If colExport.Count > 0 Then
                        For Each prog In colExport
                            cExport.writeBearbToFile(Me, exportFile, profName, prog, 0, 0)
                        Next
                        ' writeUTF runs once after the loop, after every program has been written.
                        cExport.writeUTF(exportFile)
                        Call updateBearb()
                    End If
                    ' The status text is cleared both here and in the Catch, so a failed write
                    ' does not leave "Export" showing.
                    Call showStatus(Me, "", False)
                Catch ex As Exception
                    Call showStatus(Me, "", False)
                    app.msgBoxComm(ex)
                End Try
            End If

        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub

    ''' <summary>
    ''' Exports the value of the current grid column for each chosen program. Columns listed in
    ''' colNCProgListeFields are refused.
    ''' </summary>
    Private Sub mnuExportBearbWert_Click(sender As System.Object, e As System.EventArgs) Handles mnuExportBearbWert.Click
        Dim sline As String = ""
        Dim bez As String
        Dim pf As String
        Dim prog As String

        Try
            ' The DataField is upper-cased before the lookup, so it only matches entries of
            ' colNCProgListeFields stored in upper case. If reading the current column throws, the
            ' empty Catch lets the export go ahead.
            bez = grid.Columns(grid.Col).DataField
            If colNCProgListeFields.Contains(bez.ToUpper) Then
                app.msgBoxComm(app.resStr("Funktion gesperrt!"))
                Exit Sub
            End If

        Catch ex As Exception

        End Try

        Try
            pf = gridKopf(0, "ProfilName").ToString

            Call fExport.showExport(Me, gridKopf(0, "ProfilName").ToString, modProfil.enumCopyExportKind.Export, modProfil.enumCopyExportValueKinds.Bearbeitungswert, False, "", Nothing)

            If exportFile <> "" Then
                Try
                    Call showStatus(Me, "Export", True)

                    If colExport.Count > 0 Then

                        For Each prog In colExport
                            Try

                                ' The operations grid is passed for both grid arguments. An empty
                                ' result means nothing to write for that program.
                                sline = cExport.getExportValBearbStr(pf, prog, grid, grid, True)

                                If sline <> "" Then
                                    cExport.writeBearbValToFile(Me, sline, exportFile, pf, prog)
                                End If

                            Catch ex As Exception

                            End Try
                        Next
                        cExport.writeUTF(exportFile)
                        Call updateBearb()
                    End If
                    Call showStatus(Me, "", False)
                Catch ex As Exception
                    Call showStatus(Me, "", False)
                    app.msgBoxComm(ex)
                End Try
            End If

        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the parameter dialog for the current operation row. An IDParameter of 0 means the row
    ''' has no parameter record and only gives the message. updateBearb runs in both cases.
    ''' </summary>
    Private Sub mnuEditParameter_Click(sender As System.Object, e As System.EventArgs) Handles mnuEditParameter.Click
        Try

            Dim work As String
            Dim para As Long = 0
            Dim dbl As Long = 0

            ' A DBNull or non-numeric cell throws on the Long conversion and ends in the "Wrong
            ' Selection !" handler.
            para = grid(grid.Row, "IDParameter")
            dbl = grid(grid.Row, "IDBearbeitung")
            work = ""
            work = grid(grid.Row, "Bezeichnung").ToString

            If para <> 0 Then
                fInsParamBearb.showInsParam(Me, work, aktPic, para, dbl, frmInsParam.insParamBefehle.insParam)
            Else
                app.msgBoxComm("Wrong Selection !")
            End If
            Call updateBearb()
        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the gridPara row at the given index without asking. The multi-selection branch of
    ''' mnuLöscheParameter calls it after its single confirmation.
    ''' </summary>
    Private Sub deleteParameter(ByVal row As Integer)
        Try
            Dim work As String
            Dim para As Long = 0
            Dim paraName As Long = 0

            para = gridPara(row, "IDParameter")
            paraName = gridPara(row, "IDParameterName")
            work = ""
            work = gridPara(row, "ParameterName").ToString

            delParam(work, para, paraName)
        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub

    ''' <summary>
    ''' Two paths. With more than one selected row, one confirmation deletes them all and the method
    ''' exits. Otherwise only the current row gridPara.Row is deleted after a prompt naming it. With
    ''' exactly one selected row, that second path still uses the current row, not the selection.
    ''' </summary>
    Private Sub mnuLöscheParameter_Click(sender As System.Object, e As System.EventArgs) Handles mnuLoescheParameter.Click
        Dim antw As MsgBoxResult
        Dim row As Integer

        Try

            If gridPara.SelectedRows.Count > 1 Then
                antw = MsgBox(app.resStr("Lösche selektierte Parameter?", "LoescheSelektierteParameter"), MsgBoxStyle.SystemModal Or MsgBoxStyle.OkCancel)

                Try
                    If antw = MsgBoxResult.Ok Then
                        For Each row In gridPara.SelectedRows
                            Call deleteParameter(row)
                        Next

                        ' The selection is cleared before updateBearb refills the data, because
                        ' its row indices refer to the rows being replaced.
                        Call gridPara.SelectedRows.Clear()
                        Try
                            Call updateBearb()
                        Catch

                        End Try
                    Else
                        Call gridPara.SelectedRows.Clear()
                        Call gridPara.Refresh()
                    End If
                Catch ex As Exception

                End Try
                ' Without this exit, the single-row path below would also delete the current row
                ' after a multi-delete.
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        ' This path is reached when at most one row is selected, or when the block above threw
        ' before its exit.
        Try

            Dim work As String
            Dim para As Long = 0
            Dim paraName As Long = 0

            para = gridPara(gridPara.Row, "IDParameter")
            paraName = gridPara(gridPara.Row, "IDParameterName")
            work = ""
            work = gridPara(gridPara.Row, "ParameterName").ToString

            antw = MsgBox(app.resStr("Lösche Parameter:", "LoescheParameter") + " " + work, MsgBoxStyle.SystemModal Or MsgBoxStyle.OkCancel, work)
            If antw = MsgBoxResult.Ok Then
                delParam(work, para, paraName)
                Call updateBearb()
            End If
        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub

    ''' <summary>
    ''' Inserts operations picked in the catalogue dialog. The current Bezeichnung is passed as the
    ''' starting entry and the manufacturer comes from the header row.
    ''' </summary>
    Private Sub mnuNeueBearb_Click(sender As System.Object, e As System.EventArgs) Handles mnuNeueBearb.Click
        Try
            Dim work As String
            Dim winkel As Long
            Dim tool As Long
            Dim toolset As Long
            Dim firma As String
            Dim prof As String
            Dim bez As String
            Dim wkz As Long
            Dim bnr As Long
            Dim bezold As String

            bezold = ""
            prof = ""
            prof = gridKopf(0, "Profilname").ToString
            firma = ""
            firma = gridKopf(0, "ProfilHersteller").ToString

            work = ""
            work = grid(grid.Row, "Bezeichnung").ToString
            bezold = work

            Call fInsBearb.showInsBearb(Me, prof, work, False, True, False)

            ' flagInsBearb is read as the dialog's confirmation; colInsBearb holds every picked
            ' operation.
            If fInsBearb.flagInsBearb Then

                For Each newBearb As frmInsBearb.clsBearbeitung In fInsBearb.colInsBearb
                    bez = newBearb.Bezeichnung
                    wkz = newBearb.Wkz
                    bnr = newBearb.BNr
                    ' prof is replaced by each picked entry's own profile, so the header profile
                    ' name is only the dialog's starting value.
                    prof = newBearb.profil

                    winkel = 0
                    toolset = 0
                    tool = 0

                    ' Both Wkz and BNr must be positive. For example, an entry with Wkz 3 and BNr
                    ' 0 is skipped silently. Tool, toolset and angle are always inserted as 0
                    ' here.
                    If wkz > 0 And bnr > 0 Then
                        Call insProfBearb(firma, prof, bez, tool, toolset, wkz, bnr, Nothing, winkel, True, Nothing)
                    End If
                Next

            End If

            Call updateBearb()
        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes one operation row without asking. It uses aktprofil rather than the header's profile
    ''' name, and passes the row's Wkz and BNr as the old values.
    ''' </summary>
    Private Sub deleteRow(ByVal row As Integer)
        Try
            Dim prof As String = aktprofil
            Dim para As Long = 0
            Dim wkzold As Long = 0
            Dim bnrold As Long = 0
            Dim work As String

            para = grid(row, "IDParameter")
            wkzold = grid(row, "Wkz")
            bnrold = grid(row, "BNr")
            work = ""
            work = grid(row, "Bezeichnung").ToString

            delBearb(work, wkzold, bnrold, para, prof)
        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes operations. The first Try only builds the Wkz/BNr list shown in the multi-delete
    ''' prompt.
    ''' </summary>
    Private Sub mnuLöscheBearb_Click(sender As System.Object, e As System.EventArgs) Handles mnuLoescheBearb.Click
        Dim antw As MsgBoxResult
        Dim row As Integer
        ' infoStr starts with CRLF and each row adds another CRLF. Two rows Wkz 3 BNr 10 and Wkz 3
        ' BNr 20 give the prompt, a blank line, then "Wkz=3  BNr=10" and "Wkz=3  BNr=20" on their
        ' own lines.
        Dim infoStr As String = Chr(13) + Chr(10)

        Try
            If grid.SelectedRows.Count > 1 Then
                Try

                    For Each row In grid.SelectedRows
                        infoStr = infoStr + Chr(13) + Chr(10) + "Wkz=" + grid(row, "Wkz").ToString + "  BNr=" + grid(row, "BNr").ToString
                    Next
                Catch ex As Exception

                End Try
            Else
                infoStr = infoStr + Chr(13) + Chr(10) + "Wkz=" + grid(grid.Row, "Wkz").ToString + "  BNr=" + grid(grid.Row, "BNr").ToString
            End If
        Catch ex As Exception

        End Try

        Try
            ' The same rule as for parameters: more than one selected row deletes all of them
            ' after one prompt and exits; otherwise only grid.Row is deleted after its own prompt.
            If grid.SelectedRows.Count > 1 Then
                antw = MsgBox(app.resStr("Lösche selektierte Bearbeitungen?", "LoescheSelektierteBearbeitungen") + infoStr, MsgBoxStyle.SystemModal Or MsgBoxStyle.OkCancel)

                Try
                    If antw = MsgBoxResult.Ok Then
                        For Each row In grid.SelectedRows
                            Call deleteRow(row)
                        Next

                        Call grid.SelectedRows.Clear()
                        Try
                            Call updateBearb()
                        Catch

                        End Try
                    Else
                        Call grid.SelectedRows.Clear()
                        Call grid.Refresh()
                    End If
                Catch ex As Exception

                End Try
                ' The exit keeps the single-row deletion below from also running on the current
                ' row.
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try

            Dim work As String
            Dim prof As String = aktprofil
            Dim para As Long = 0
            Dim wkz As Long = 0
            Dim bnr As Long = 0

            para = grid(grid.Row, "IDParameter")
            wkz = grid(grid.Row, "Wkz")
            bnr = grid(grid.Row, "BNr")
            work = ""
            work = grid(grid.Row, "Bezeichnung").ToString

            antw = MsgBox(app.resStr("Lösche Bearbeitung:", "LoescheBearbeitung") + " " + work, MsgBoxStyle.SystemModal Or MsgBoxStyle.OkCancel, work)
            If antw = MsgBoxResult.Ok Then
                delBearb(work, wkz, bnr, para, prof)
                Call updateBearb()
            End If
        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub

    ''' <summary>
    ''' Exports all parameter values. The string is first built with an empty program name to check
    ''' there is anything to export. If it is empty or throws, the export dialog never opens.
    ''' </summary>
    Private Sub mnuExportAllParamWert_Click(sender As System.Object, e As System.EventArgs) Handles mnuExportAllParamWert.Click
        Dim sline As String = ""
        Dim pf As String
        Dim prog As String

        Try
            pf = gridKopf(0, "ProfilName").ToString
            Try
                sline = cExport.getExportValAllParamStr(pf, "", grid, gridPara, True)
            Catch ex As Exception
                sline = ""
            End Try

            If sline <> "" Then

                Call fExport.showExport(Me, gridKopf(0, "ProfilName").ToString, modProfil.enumCopyExportKind.Export, modProfil.enumCopyExportValueKinds.AlleParameterwerte, False, "", Nothing)

                If exportFile <> "" Then
                    Try
                        Call showStatus(Me, "Export", True)

                        If colExport.Count > 0 Then
                            For Each prog In colExport
                                ' The string is rebuilt for each program because the program name
                                ' is part of the input. Any error in this method ends silently in
                                ' the empty outer Catch, without a message.
                                sline = cExport.getExportValAllParamStr(pf, prog, grid, gridPara, True)
                                cExport.writeBearbValToFile(Me, sline, exportFile, pf, prog)
                            Next
                            cExport.writeUTF(exportFile)
                            Call updateBearb()
                        End If
                        Call showStatus(Me, "", False)
                    Catch ex As Exception
                        Call showStatus(Me, "", False)
                        app.msgBoxComm(ex)
                    End Try
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same flow as mnuExportAllParamWert, but getExportValParamStr builds the string and the
    ''' dialog is opened with the Parameterwert kind.
    ''' </summary>
    Private Sub mnuExportParamWert_Click(sender As System.Object, e As System.EventArgs) Handles mnuExportParamWert.Click
        Dim sline As String = ""
        Dim pf As String
        Dim prog As String

        Try
            pf = gridKopf(0, "ProfilName").ToString
            Try
                sline = cExport.getExportValParamStr(pf, "", grid, gridPara, True)
            Catch ex As Exception
                sline = ""
            End Try

            If sline <> "" Then

                Call fExport.showExport(Me, gridKopf(0, "ProfilName").ToString, modProfil.enumCopyExportKind.Export, modProfil.enumCopyExportValueKinds.Parameterwert, False, "", Nothing)

                If exportFile <> "" Then
                    Try
                        Call showStatus(Me, "Export", True)

                        If colExport.Count > 0 Then
                            For Each prog In colExport
                                sline = cExport.getExportValParamStr(pf, prog, grid, gridPara, True)
                                Call cExport.writeBearbValToFile(Me, sline, exportFile, pf, prog)
                            Next
                            cExport.writeUTF(exportFile)
                            Call updateBearb()
                        End If
                        Call showStatus(Me, "", False)
                    Catch ex As Exception
                        Call showStatus(Me, "", False)
                        app.msgBoxComm(ex)
                    End Try
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reloads all data of the form and selects the operation again. findBnr and findIDPara are
    ''' used only when both are above 0; otherwise the current grid row's values are read first,
    ''' before the refill changes it. Each step has its own Try, so one failing step does not skip
    ''' the rest.
    ''' </summary>
    Private Sub updateBearb(Optional findBnr As Integer = 0, Optional findIDPara As Integer = 0, Optional calcBearb As Boolean = False)

        Dim feldArr As Object() = New Object(1) {}
        Dim idpara As Integer = 0

        Try
            If findBnr > 0 And findIDPara > 0 Then
                feldArr(0) = findBnr
                feldArr(1) = findIDPara
                idpara = findIDPara
            Else
                feldArr(0) = CInt(grid(grid.Row, "BNr"))
                feldArr(1) = CInt(grid(grid.Row, "IDParameter"))
                idpara = CInt(grid(grid.Row, "IDParameter"))
            End If
        Catch ex As Exception
            ' If the current row cannot be read, idpara stays 0 and the reselection step below is
            ' skipped.
            feldArr(0) = 0
            idpara = 0
        End Try

        Try
            ' The connection is always closed and opened again, so the fills below run on a fresh
            ' connection.
            If connProf.State = Data.ConnectionState.Open Then
                connProf.Close()
            End If
            connProf.Open()
        Catch excpt As Exception
            app.msgBoxComm(excpt)
        End Try

        Try
            'immer die letzte Formel laden
            Call initFormeln()
        Catch ex As Exception

        End Try

        Try
            ' Each dataset is cleared first, so Fill starts from an empty table instead of merging
            ' into the old rows.
            dsProfilListe.Clear()
            adapProfilListe.Fill(dsProfilListe, sProfilListe)
            dsProfPara.Clear()
            adapProfPara.Fill(dsProfPara, qProfPara)
            dsProfBearb.Clear()
            adapProfBearb.Fill(dsProfBearb, qProfBearb)
            dsFarbKorr.Clear()
            adapFarbKorr.Fill(dsFarbKorr, qFarbKorr)
            ' The steel correction data is only reloaded when flagStahldaten is above 0.
            If flagStahldaten > 0 Then
                dsStahlKorr.Clear()
                adapStahlKorr.Fill(dsStahlKorr, qStahlKorr)
            End If
            Call grid.Refresh()
            Call gridPara.Refresh()
            Call gridKopf.Refresh()
            refBearb = False
            refBearb = True
            refListe = True
        Catch ex As Exception

        End Try

        Try
            'markieren der Bearbeitung mit der zuletzt bearbeiteten bnr und parameter
            If idpara > 0 Then
                ' Only the first row with this IDParameter is used to build the search key.
                Dim aFound() As Data.DataRow = gridViewTab.Table.Select("IDParameter=" & idpara)
                If aFound.Count > 0 Then
                    ' sortBearb is a comma-separated list of column names, trimmed one by one.
                    ' With "Wkz, BNr", feldArr becomes {Wkz, BNr} of the found row. The ReDim
                    ' replaces the two values set at the top. DataView.Find matches these values
                    ' against the view's Sort columns in order, so this relies on sortBearb
                    ' listing those columns.
                    Dim sArr As String() = sortBearb.Split(","c)
                    ReDim feldArr(sArr.Count - 1)
                    Dim iRow As Integer = 0

                    For iRow = 0 To sArr.Count - 1
                        feldArr(iRow) = aFound(0)(sArr(iRow).ToString.Trim)
                    Next

                    iRow = gridViewTab.Find(feldArr)
                    ' Find returns -1 when the key is not in the view, and the current row then
                    ' stays as it is.
                    If iRow >= 0 Then
                        grid.Row = iRow
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            ' refreshPara(-1) runs here and again after loadStdPara, so the parameter grid also
            ' reflects the standard parameters.
            Call refreshPara(-1)
        Catch ex As Exception

        End Try

        Try
            ' Captions show the row count of each view, for example "12 Parameter" when
            ' gridViewPara holds 12 rows.
            gridPara.Caption = gridViewPara.Count & " " & resGPara.GetCaptionText("Parameter")
        Catch ex As Exception

        End Try

        Try
            grid.Caption = gridViewTab.Count & " " & resG.GetCaptionText("Bearbeitungen")
        Catch ex As Exception

        End Try

        Try
            Call loadStdPara()
        Catch ex As Exception

        End Try

        Try

            Call grid.Refresh()
            Call gridPara.Refresh()
            Call gridKopf.Refresh()
        Catch ex As Exception

        End Try

        Try

            Call refreshPara(-1)

        Catch ex As Exception

        End Try

        Try
            ' The current operation is recalculated only when the caller asks for it; every call
            ' in this file uses the default False.
            If calcBearb Then
                calcCurrentBearb()
            End If

        Catch ex As Exception

        End Try

        Try
            grid.Focus()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Like mnuNeueBearb, but the catalogue opens in single-contour mode: one contour, taken
    ''' without the tool-number check, is added to this profile.
    ''' </summary>
    Private Sub mnuNeueEinzelbearbeitung_Click(sender As System.Object, e As System.EventArgs) Handles mnuNeueEinzelbearbeitung.Click
        Try
            Dim prof As String = gridKopf(0, "Profilname").ToString
            Dim firma As String = gridKopf(0, "ProfilHersteller").ToString
            Dim work As String = grid(grid.Row, "Bezeichnung").ToString

            Call fInsBearb.showInsBearb(Me, prof, work, False, False, True)

            If fInsBearb.flagInsBearb Then
                For Each newBearb As frmInsBearb.clsBearbeitung In fInsBearb.colInsBearb
                    ' newBearb.idBearb goes into the fifth argument, the slot mnuNeueBearb fills
                    ' with 0 and dupliziereKontur fills with the id returned through insKontur.
                    Call insProfBearb(firma, newBearb.profil, newBearb.Bezeichnung, 0, newBearb.idBearb, newBearb.Wkz, newBearb.BNr, Nothing, 0, True, Nothing)
                Next
            End If

            Call updateBearb()
        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the selected operation onto a new contour: a new Bezeichnung with the same Upr,
    ''' attached to this profile with the same Wkz and BNr. With mitPara the parameter values of
    ''' the operation are copied too.
    ''' </summary>
    Private Sub dupliziereKontur(ByVal mitPara As Boolean)
        Try
            Dim prof As String = gridKopf(0, "Profilname").ToString
            Dim firma As String = gridKopf(0, "ProfilHersteller").ToString
            Dim bez As String = grid(grid.Row, "Bezeichnung").ToString
            Dim upr As String = grid(grid.Row, "Upr").ToString
            Dim wkz As Long = CLng(grid(grid.Row, "Wkz"))
            Dim bnr As Long = CLng(grid(grid.Row, "BNr"))
            Dim colPara As Dictionary(Of String, String) = Nothing

            ' The new name defaults to the old one. An empty answer or an unchanged name aborts
            ' before anything is written.
            Dim newBez As String = myInputBox(Me, app.resStr("Dupliziere Kontur") & " (" & bez & "):", bez)
            If newBez = "" Or newBez = bez Then Exit Sub

            If mitPara Then
                colPara = New Dictionary(Of String, String)
                ' Only the parameter rows currently in gridViewPara are copied. If a ParameterName
                ' appears twice, the later row's Wert wins because the indexer overwrites.
                For Each drv As DataRowView In gridViewPara
                    colPara(drv("ParameterName").ToString) = drv("Wert").ToString
                Next
            End If

            Dim idBearb As Long = 0
            ' A non-zero result from insKontur aborts before the contour is attached. On 0,
            ' idBearb is used as the new contour's id for the Upr update and the insert.
            If Not insKontur(newBez, idBearb) = 0 Then Exit Sub
            ' The new catalogue row gets the Upr of the source operation. Without mitPara, colPara
            ' stays Nothing and no parameter values are passed.
            updateAccess(connProf, "[NC-ProgrammeListe]", "(IDBearbeitung=" & idBearb & ")", "Upr", upr)
            Call insProfBearb(firma, prof, newBez, 0, idBearb, wkz, bnr, colPara, 0, True, Nothing)

            Call updateBearb()
        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub

    ''' <summary>
    ''' Both duplicate menu entries share dupliziereKontur and differ only in whether parameter
    ''' values are copied.
    ''' </summary>
    Private Sub mnuDupliziereEinzelbearbeitung_Click(sender As System.Object, e As System.EventArgs) Handles mnuDupliziereEinzelbearbeitung.Click
        dupliziereKontur(False)
    End Sub

    Private Sub mnuDupliziereEinzelbearbeitungMitPara_Click(sender As System.Object, e As System.EventArgs) Handles mnuDupliziereEinzelbearbeitungMitPara.Click
        dupliziereKontur(True)
    End Sub

    ''' <summary>
    ''' Renames the contour of the selected operation in the catalogue (renKontur asks for the new
    ''' name and renames its formulas), then reloads the operations.
    ''' </summary>
    Private Sub mnuAendereKontur_Click(sender As System.Object, e As System.EventArgs) Handles mnuAendereKontur.Click
        Try
            Dim bez As String = grid(grid.Row, "Bezeichnung").ToString
            ' A row without a Bezeichnung is ignored. The reload only happens when renKontur
            ' returns 0, so on a cancel or failure the grid stays as it was.
            If bez = "" Then Exit Sub
            If renKontur(Me, bez, enumDeleteUpdateKonturTyp.bez) = 0 Then
                Call updateBearb()
            End If
        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the default remarks into every parameter row and shows the result.
    ''' </summary>
    Private Sub mnuUpdateAllZusatzbemerkung_Click(sender As System.Object, e As System.EventArgs) Handles mnuUpdateAllZusatzbemerkung.Click
        Try
            ' refreshPara is called with the current row after the full reload. Errors are ignored
            ' here without a message.
            updateAllZusatzbemerkung()
            Call updateBearb()
            refreshPara(grid.Row)
        Catch ex As Exception
        End Try
    End Sub

End Class
