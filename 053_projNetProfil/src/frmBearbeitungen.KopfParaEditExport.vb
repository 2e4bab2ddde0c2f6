' Handles edits and exports for the header grid (gridKopf), the parameter grid (gridPara) and the
' main grid (grid) of the form. An edit first passes the formula key and the new value to
' cFormel.deleteFormel. It then writes that one field to the database through updateAccess, whose
' WHERE clause uses numeric keys rebuilt by idLiteral; a False result or an exception makes
' mnuRefresh reload. The export handlers call fExport.showExport, then read the shared exportFile
' and colExport, write each listed field through cExport, call writeUTF once and refresh with
' updateBearb.
Imports ADODB
Imports C1.Win.C1TrueDBGrid
Imports System.Data.Odbc

Partial Friend Class frmBearbeitungen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds a key for a SQL WHERE clause by parsing it as Long with the invariant culture and
    ''' printing it again, so only a plain integer reaches the SQL text: " 0042 " becomes "42" and
    ''' "-7" stays "-7". Empty, non-numeric or out-of-range text throws, and the caller's catch
    ''' shows the message and reloads.
    ''' </summary>
    Private Shared Function idLiteral(ByVal text As String) As String
        Return Long.Parse(text.Trim(), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Sub gridkopf_AfterColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles gridKopf.AfterColEdit
        ' Static flag kept between calls. While one header edit is being processed, another
        ' AfterColEdit on this form returns at once instead of running a nested update.
        Static z As Boolean = False
        Try
            If z Then Exit Sub
        Catch ex As Exception
        End Try
        ' Set before any work. Every later step is wrapped in Try, so execution always reaches the
        ' reset at the end.
        z = True
        Dim col As Integer
        Dim row As Integer
        Dim val As String
        Dim feld As String
        Dim nummer As String
        Dim profil As String

        Try
            col = e.ColIndex
            row = gridKopf.Row
            feld = e.Column.DataColumn.DataField
            ' The value is read back from the grid cell, so it is the edited text as the grid now
            ' holds it, turned into a string.
            val = gridKopf(row, col).ToString()
            ' The key is taken from the current row's IDProfilname cell and is passed through
            ' idLiteral before it enters the WHERE clause.
            nummer = gridKopf.Columns("IDProfilname").Text
            downlProfil = Me.aktprofil
            profil = Me.aktprofil

            Try
                If flagStatusMsg > 0 Then
                    app.msgBoxComm("Update Kopf Row: " & row & "  Col: " & col, False, True)
                End If
            Catch ex As Exception
            End Try
            Try
                Try
                    ' Header values are stored in the formula store under table name "Kopfdatum",
                    ' paragraph "0" and line "0", with the data field name as the formula field.
                    Dim pFormelNameTab As String = "Kopfdatum"
                    Dim pAbsatz As String = "0"
                    Dim pZeile As String = "0"
                    Dim pText As String = ""
                    If Not cFormel Is Nothing Then
                        ' Runs before the database write, so the formula store is handled with the
                        ' new value first. A failure here is swallowed and the update below still
                        ' runs.
                        Call cFormel.deleteFormel(pFormelNameTab, pAbsatz, pZeile, feld, profil, val, clsProfilFormeln.enumFormelDelStatus.updateFormelAfterEdit)
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            ' Writes only the edited field of the ProfilListe row whose IDProfilName matches. For
            ' example, nummer "12" gives the condition "IDProfilName=12".
            If Not updateAccess(connProf, "ProfilListe", "IDProfilName=" & idLiteral(nummer), feld, val, profil) Then

                ' A False result from updateAccess triggers the refresh menu, so the grids reload
                ' from the database and drop the edit.
                mnuRefresh.PerformClick()

            End If

        Catch ex As Exception
            ' Any exception, including a bad key from idLiteral, is shown to the user, and the
            ' same reload is triggered.
            app.msgBoxComm(ex.Message)
            mnuRefresh.PerformClick()
        End Try
        Try
            If Not cFormel Is Nothing Then
                ' Rebuilds the formula context for the current profile after the write. The grids
                ' are repainted only when it returns True.
                If cFormel.initFormelnKontext(Me.aktprofil, True) Then
                    grid.Refresh()
                    gridKopf.Refresh()
                End If
            End If
        Catch ex As Exception

        End Try
        ' Releases the guard so the next edit is processed.
        z = False
    End Sub

    ''' <summary>
    ''' Writes one header cell given by row and column, with the same formula step and database
    ''' update as the AfterColEdit handler. It has no re-entry guard and does not rebuild the
    ''' formula context.
    ''' </summary>
    Private Sub updateKopfTab(ByVal row As Integer, ByVal col As Integer)

        Try
            Dim val As String
            Dim feld As String
            Dim nummer As String
            ' Moving the grid cursor first makes Columns("IDProfilname").Text return the key of
            ' the target row, not the row that was current before.
            gridKopf.Row = row
            gridKopf.Col = col
            nummer = gridKopf.Columns("IDProfilname").Text
            downlProfil = Me.aktprofil

            feld = gridKopf.Columns(col).DataField
            val = gridKopf(row, col).ToString()

            Dim profil As String = Me.aktprofil

            Try
                If flagStatusMsg > 0 Then
                    app.msgBoxComm("UpdateKopfTab Row: " & row & "  Col: " & col, False, True)
                End If
            Catch ex As Exception
            End Try
            Try
                Dim pFormelNameTab As String = "Kopfdatum"
                Dim pAbsatz As String = "0"
                Dim pZeile As String = "0"
                If Not cFormel Is Nothing Then Call cFormel.deleteFormel(pFormelNameTab, pAbsatz, pZeile, feld, profil, val, clsProfilFormeln.enumFormelDelStatus.updateFormelAfterEdit)
            Catch ex As Exception
            End Try
            ' Uses the same condition form as the edit handler, for example "IDProfilName=12".
            If Not updateAccess(connProf, "ProfilListe", "IDProfilName=" & idLiteral(nummer), feld, val, profil) Then

                mnuRefresh.PerformClick()

            End If
        Catch ex As Exception
            app.msgBoxComm(ex.Message)
            mnuRefresh.PerformClick()
        End Try


    End Sub


    ''' <summary>
    ''' Handles an edit in the parameter grid. The formula key comes from the current row of the
    ''' main grid, and the database key comes from the ID and IDParameter of the parameter row. It
    ''' uses the same static guard pattern as the header handler.
    ''' </summary>
    Private Sub gridpara_AfterColEdit(ByVal sender As Object, ByVal e As ColEventArgs) Handles gridPara.AfterColEdit
        Static z As Boolean = False
        Try
            If z Then Exit Sub
        Catch ex As Exception
        End Try
        z = True
        Dim col As Integer
        Dim row As Integer
        Dim profilname As String
        Dim entityID As String

        Try
            profilname = grid.Columns("IDProfilname").Text
            entityID = grid.Columns("IDBearbeitung").Text

            downlProfil = Me.aktprofil

            row = grid.Row
            col = grid.Col

            Dim prow As Integer = gridPara.Row
            Dim pcol As Integer = gridPara.Columns.IndexOf("Wert")


            ' Bezeichnung, Wkz and BNr of the selected main-grid row take the table, paragraph and
            ' line slots that the header code fills with "Kopfdatum", "0" and "0".
            Dim pBzName As String = grid.Columns("Bezeichnung").CellText(row)
            Dim pWkz As String = grid.Columns("Wkz").CellText(row)
            Dim pBNr As String = grid.Columns("BNr").CellText(row)
            ' Parameter names are prefixed with "@" in the formula key, so a parameter named X is
            ' handled as field "@X".
            Dim pFeldName As String = "@" & gridPara.Columns("ParameterName").CellText(prow)
            Dim pProfil As String = Me.aktprofil
            Dim pFeldVal As String = gridPara.Columns("Wert").CellText(prow)
            Try
                If flagStatusMsg > 0 Then
                    app.msgBoxComm("Update Para Row: " & row & "  Col: " & col, False, True)
                End If
            Catch ex As Exception
            End Try
            Try
                If Not cFormel Is Nothing Then cFormel.deleteFormel(pBzName, pWkz, pBNr, pFeldName, pProfil, pFeldVal, clsProfilFormeln.enumFormelDelStatus.updateFormelAfterEdit)
            Catch ex As Exception
            End Try


        Catch ex As Exception

        End Try
        Try

            Dim entityParaID As String
            Dim entityParaIDParam As String
            entityParaID = gridPara.Columns("ID").Text
            entityParaIDParam = gridPara.Columns("IDParameter").Text
            downlProfil = Me.aktprofil

            ' Composite key. ID "5" and IDParameter "3" give "(ID=5 and IDParameter=3)". The value
            ' is read by column name from the current parameter row, and an empty profile is
            ' passed, unlike the header writes.
            If Not updateAccess(connProf, "[NC-Parameterliste]", "(ID=" & idLiteral(entityParaID) & " and IDParameter=" & idLiteral(entityParaIDParam) & ")", e.Column.DataColumn.DataField, gridPara(gridPara.Row, e.Column.Name).ToString(), "") Then

                mnuRefresh.PerformClick()
            End If
        Catch ex As Exception
            app.msgBoxComm(ex.Message)
            mnuRefresh.PerformClick()
        End Try
        Try
            ' The drawing is redrawn after every parameter edit, whether or not the write
            ' succeeded.
            showDXF()
        Catch ex As Exception

        End Try
        z = False
    End Sub


    ''' <summary>
    ''' Writes one parameter cell given by row and column in gridPara, using the main grid's current
    ''' row for the formula key. It has no re-entry guard.
    ''' </summary>
    Private Sub updatePara(ByVal row As Integer, ByVal col As Integer)

        Dim entityParaID As String = ""
        Dim entityParaIDParam As String = ""
        Try

            ' Moving the cursor makes the ID and IDParameter cells below belong to the target row.
            gridPara.Row = row
            gridPara.Col = col
            ' If reading these keys fails, they stay "". idLiteral then throws on "", and the
            ' update below shows the message and reloads.
            entityParaID = gridPara.Columns("ID").Text
            entityParaIDParam = gridPara.Columns("IDParameter").Text


            downlProfil = Me.aktprofil

        Catch ex As Exception

        End Try
        Try
            Dim prow As Integer = grid.Row
            Dim pBzName As String = grid.Columns("Bezeichnung").CellText(prow)
            Dim pWkz As String = grid.Columns("Wkz").CellText(prow)
            Dim pBNr As String = grid.Columns("BNr").CellText(prow)
            Dim pFeldName As String = "@" & gridPara.Columns("ParameterName").CellText(row)
            Dim pFeldVal As String = gridPara.Columns("Wert").CellText(row)

            Try
                If flagStatusMsg > 0 Then
                    app.msgBoxComm("UpdatePara Row: " & row & "  Col: " & col, False, True)
                End If
            Catch ex As Exception
            End Try
            Try
                ' The profile passed here is downlProfil, the value set in the block above, not
                ' Me.aktprofil read again.
                If Not cFormel Is Nothing Then cFormel.deleteFormel(pBzName, pWkz, pBNr, pFeldName, downlProfil, pFeldVal, clsProfilFormeln.enumFormelDelStatus.updateFormelAfterEdit)
            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try
        Try

            ' Unlike the edit handler, the field and value come from the given row and column
            ' index rather than from an event column name.
            If Not updateAccess(connProf, "[NC-Parameterliste]", "(ID=" & idLiteral(entityParaID) & " and IDParameter=" & idLiteral(entityParaIDParam) & ")", gridPara.Columns(col).DataField, gridPara(row, col).ToString(), "") Then

                mnuRefresh.PerformClick()
            End If
        Catch ex As Exception
            app.msgBoxComm(ex.Message)
            mnuRefresh.PerformClick()
        End Try
        Try
            showDXF()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Exports the machining lines of the selected main-grid rows, or of the current row when at
    ''' most one row is selected.
    ''' </summary>
    Private Sub mnuExportBearbeitung_Click(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) _
                                       Handles mnuExportBearbeitung.Click

        ' The text starts with a line break, and each row adds another line break plus its Wkz and
        ' BNr. Two selected rows with Wkz 3 and BNr 10 and 20 give a blank line, then "Wkz=3
        ' BNr=10", then "Wkz=3  BNr=20".
        Dim exportVal As String = vbNewLine
        Try
            If grid.SelectedRows.Count > 1 Then
                Try
                    ' SelectedRows yields row indices, which are used directly to read cells.
                    For Each aktrow As Integer In grid.SelectedRows
                        exportVal = exportVal & vbNewLine & "Wkz=" & grid(aktrow, "Wkz").ToString() & _
                          "  BNr=" & grid(aktrow, "BNr").ToString()
                    Next
                Catch ex As Exception

                End Try
            Else
                exportVal = exportVal & vbNewLine & "Wkz=" & grid(grid.Row, "Wkz").ToString() & _
                            "  BNr=" & grid(grid.Row, "BNr").ToString()
            End If
        Catch ex As Exception

        End Try
        Dim profil As String

        Try
            profil = gridKopf(0, "ProfilName").ToString()
            ' The row list built above is passed to the export dialog as the value to show.
            fExport.showExport(Me, profil, _
                               enumCopyExportKind.Export, _
                               enumCopyExportValueKinds.Bearbeitungszeile, _
                               False, exportVal, Nothing)

            ' An empty exportFile after the dialog returns means nothing is written.
            If exportFile <> "" Then
                Try
                    showStatus(Me, "Export", True)

                    If colExport.Count > 0 Then
                        Dim kopFld As String
                        For Each kopFld In colExport
                            ' The outer loop runs over the fields in colExport and the inner loop
                            ' over the rows. With two fields and three selected rows,
                            ' writeBearbToFile is called six times.
                            If grid.SelectedRows.Count > 1 Then
                                Try
                                    For Each aktrow As Integer In grid.SelectedRows
                                        ' A Wkz or BNr cell that cannot be converted to Long
                                        ' throws here. The catch then passes the error on, which
                                        ' ends the export with a message.
                                        cExport.writeBearbToFile(Me, exportFile, profil, kopFld, CType(grid(aktrow, "Wkz"), Long), CType(grid(aktrow, "BNr"), Long))
                                    Next
                                Catch ex As Exception
                                    Throw
                                End Try
                            Else
                                cExport.writeBearbToFile(Me, exportFile, profil, kopFld, CType(grid(grid.Row, "Wkz"), Long), CType(grid(grid.Row, "BNr"), Long))
                            End If
                        Next
                        ' The selection is cleared only after all fields and rows have been
                        ' written.
                        grid.SelectedRows.Clear()


                        ' Called once, after every writeBearbToFile call for this export.
                        cExport.writeUTF(exportFile)

                        ' Reloads the machining list once the export is finished.
                        updateBearb(0, 0, False)
                    End If
                    showStatus(Me, "", False)

                Catch ex As Exception
                    showStatus(Me, "", False)
                    app.msgBoxComm(ex.Message)
                End Try

            End If

        Catch ex As Exception
            ' Failures outside the write block, such as reading ProfilName from header row 0 or
            ' the dialog call, all end with this one message.
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub
    ''' <summary>
    ''' Exports the whole profile. For each field in colExport, the header part is written before
    ''' the machining part.
    ''' </summary>
    Private Sub mnuExportKopfBearb_Click(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) _
                           Handles mnuExportKopfBearb.Click
        Try


            Dim profil As String = gridKopf(0, "ProfilName").ToString()

            fExport.showExport(Me, gridKopf(0, "ProfilName").ToString(), _
                               enumCopyExportKind.Export, _
                               enumCopyExportValueKinds.KomplettesProfil, _
                               False, "", Nothing)

            If exportFile <> "" Then
                Try
                    showStatus(Me, "Export", True)

                    If colExport.Count > 0 Then
                        For Each kopFld As String In colExport
                            cExport.writeKopfToFile(Me, exportFile, profil, kopFld)

                            ' Passes 0 for Wkz and BNr instead of the values of a selected row.
                            cExport.writeBearbToFile(Me, exportFile, profil, kopFld, 0, 0)

                        Next


                        cExport.writeUTF(exportFile)


                        updateBearb(0, 0, False)
                    End If
                    showStatus(Me, "", False)

                Catch ex As Exception

                End Try

            End If

        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub

    ''' <summary>
    ''' Exports only the header part for each field in colExport. Errors while writing are swallowed
    ''' and no message is shown.
    ''' </summary>
    Private Sub mnuExportKopf_Click(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) _
                           Handles mnuExportKopf.Click
        Try

            Dim profil As String = gridKopf(0, "ProfilName").ToString()

            fExport.showExport(Me, gridKopf(0, "ProfilName").ToString(), _
                               enumCopyExportKind.Export, _
                               enumCopyExportValueKinds.AlleKopfwerte, _
                               False, "", Nothing)

            If exportFile <> "" Then
                Try
                    showStatus(Me, "Export", True)

                    If colExport.Count > 0 Then
                        For Each kopFld As String In colExport
                            cExport.writeKopfToFile(Me, exportFile, profil, kopFld)
                        Next


                        cExport.writeUTF(exportFile)

                        updateBearb(0, 0, False)
                    End If
                    showStatus(Me, "", False)

                Catch ex As Exception

                End Try

            End If

        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub
    ''' <summary>
    ''' Exports only the machining part for each field in colExport, passing 0 for Wkz and BNr as in
    ''' the whole-profile export.
    ''' </summary>
    Private Sub mnuExportBearb_Click(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) _
                           Handles mnuExportBearb.Click
        Try


            Dim profil As String = gridKopf(0, "ProfilName").ToString()

            fExport.showExport(Me, gridKopf(0, "ProfilName").ToString(), _
                               enumCopyExportKind.Export, _
                               enumCopyExportValueKinds.AlleBearbeitungen, _
                               False, "", Nothing)

            If exportFile <> "" Then
                Try
                    showStatus(Me, "Export", True)

                    If colExport.Count > 0 Then
                        For Each kopFld As String In colExport
                            cExport.writeBearbToFile(Me, exportFile, profil, kopFld, 0, 0)
                        Next


                        cExport.writeUTF(exportFile)

                        updateBearb(0, 0, False)
                    End If
                    showStatus(Me, "", False)

                Catch ex As Exception

                End Try

            End If

        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub
    ''' <summary>
    ''' Exports single header values. For each field, the value text is built from gridKopf and then
    ''' written to the file.
    ''' </summary>
    Private Sub mnuExportKopfWert_Click(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) _
                                        Handles mnuExportKopfWert.Click

        Dim exportVal As String = ""
        Dim feld As String

        Try
            Dim profil As String = gridKopf(0, "ProfilName").ToString()

            fExport.showExport(Me, gridKopf(0, "ProfilName").ToString(), _
                               enumCopyExportKind.Export, _
                               enumCopyExportValueKinds.KopfWert, _
                               False, "", Nothing)

            If exportFile <> "" Then
                Try
                    showStatus(Me, "Export", True)

                    If colExport.Count > 0 Then

                        For Each feld In colExport

                            ' Each field has its own Try, so a field whose value cannot be built
                            ' or written is skipped and the loop moves on to the next one.
                            Try
                                exportVal = cExport.getExportValKopfStr(profil, feld, gridKopf, True)

                                cExport.writeKopfValToFile(Me, exportVal, exportFile, profil, feld)

                            Catch ex As Exception

                            End Try

                        Next

                        cExport.writeUTF(exportFile)
                        updateBearb(0, 0, False)
                    End If
                    showStatus(Me, "", False)

                Catch ex As Exception

                End Try

            End If

        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as mnuExportKopfBearb_Click, with header and machining parts written for each
    ''' field, bound to the menu entry of the header grid.
    ''' </summary>
    Private Sub mnuExportGridKopfKopfBearb_Click(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) _
                           Handles mnuExportGridKopfKopfBearb.Click
        Try

            Dim profil As String = gridKopf(0, "ProfilName").ToString()

            fExport.showExport(Me, gridKopf(0, "ProfilName").ToString(), _
                               enumCopyExportKind.Export, _
                               enumCopyExportValueKinds.KomplettesProfil, _
                               False, "", Nothing)

            If exportFile <> "" Then
                Try
                    showStatus(Me, "Export", True)

                    If colExport.Count > 0 Then
                        For Each kopFld As String In colExport
                            cExport.writeKopfToFile(Me, exportFile, profil, kopFld)

                            cExport.writeBearbToFile(Me, exportFile, profil, kopFld, 0, 0)

                        Next


                        cExport.writeUTF(exportFile)


                        updateBearb(0, 0, False)
                    End If
                    showStatus(Me, "", False)

                Catch ex As Exception

                End Try

            End If

        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as mnuExportKopf_Click, writing only the header part for each field, bound to the
    ''' menu entry of the header grid.
    ''' </summary>
    Private Sub mnuExportGridKopfKopf_Click(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) _
                           Handles mnuExportGridKopfKopf.Click
        Try


            Dim profil As String = gridKopf(0, "ProfilName").ToString()

            fExport.showExport(Me, gridKopf(0, "ProfilName").ToString(), _
                               enumCopyExportKind.Export, _
                               enumCopyExportValueKinds.AlleKopfwerte, _
                               False, "", Nothing)

            If exportFile <> "" Then
                Try
                    showStatus(Me, "Export", True)

                    If colExport.Count > 0 Then
                        For Each kopFld As String In colExport
                            cExport.writeKopfToFile(Me, exportFile, profil, kopFld)
                        Next


                        cExport.writeUTF(exportFile)

                        updateBearb(0, 0, False)
                    End If
                    showStatus(Me, "", False)

                Catch ex As Exception

                End Try

            End If

        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub

End Class
