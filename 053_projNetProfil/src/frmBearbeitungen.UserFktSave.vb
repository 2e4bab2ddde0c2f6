' Handles the form's events for error lines, user-function buttons, menus and grid styling. It
' routes them to doEinricht, navigation to other forms, external file starts or saving. A
' button-down user-function event only calls doEinricht with codes chosen by the sub-function
' name, and for the NCIStatus case also starts or activates a program; it then returns. A
' button-up event first calls doEinricht(0, -1, "") and then runs an editing, navigation,
' file-opening or save action. Navigation calls editDone and hides this form; save commits the
' grids, saves the three resource objects and the formula object, then calls editDone. Most
' exceptions are swallowed, so a failing step leaves the form open and running.
Imports ProjNetMain.modVbaUtils
Imports ProjNetMain.modUtils
Imports C1.Win.C1TrueDBGrid
Imports ProjNetMain
Partial Class frmBearbeitungen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies resF's error line into lblSPS. The colours are set in their own Try so that a failure
    ''' there still lets the text be updated. A non-empty bereich is put before the text, so bereich
    ''' "A" with meldetext "x" shows "A =&gt; x". With no bereich, an empty meldetext hides the
    ''' label.
    ''' </summary>
    Private Sub resF_errLine(ByVal e As ProjNetMain.clsFormRes.evErrLineArgs) Handles resF.errLine
        Try
            lblSPS.BackColor = e.backColor
            lblSPS.ForeColor = e.foreColor
        Catch ex As Exception

        End Try
        Try

            If e.bereich <> "" Then
                lblSPS.Text = e.bereich & " => " & e.meldetext
                lblSPS.Visible = True
            Else
                If e.meldetext = "" Then
                    lblSPS.Visible = False
                Else
                    lblSPS.Text = e.meldetext
                    lblSPS.Visible = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub resF_evUserFkt(ByRef e As ProjNetMain.clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static userFktList As New Collection
        Try
            ' Button-down path. Only "ProfilBearb" events with a non-zero rights result and a
            ' confirmed popup reach the Select. Every button-down event leaves at the Exit Sub
            ' below, so the button-up part never runs for the same event.
            If Not e.buttonUp Then
                Try
                    If e.fktName = "ProfilBearb" Then
                        If e.userRightsResult = 0 Then
                            Exit Sub
                        End If
                        Try
                            ' A False answer cancels the action. If doMsgPopUp throws, the empty
                            ' Catch lets the action go ahead.
                            If resF.doMsgPopUp(e.ctrl) = False Then
                                Exit Sub
                            End If
                        Catch ex As Exception

                        End Try
                        Select Case e.subFktName
                            Case "WerkzeugEinrichtenJocker"
                                Dim pg As Integer = 0
                                Dim pos As Integer = 0
                                Try
                                    ' Val reads only the leading number, so path "3abc" gives 3
                                    ' and a non-numeric or empty path gives 0. If CInt overflows,
                                    ' the Catch also falls back to 0.
                                    pg = CInt(Val(e.path))
                                Catch ex As Exception
                                    pg = 0
                                End Try
                                Try
                                    pos = CInt(Val(e.parameter))
                                Catch ex As Exception
                                    pos = 0
                                End Try
                                doEinricht(pg, pos, "")

                            Case "WerkzeugVerstellen"
                                doEinricht(1, 0, "")
                            Case "WerkzeugVor"
                                doEinricht(2, 0, "")
                            Case "Werkzeug-NC-Bearbeitung"
                                doEinricht(3, 0, "")

                            ' Calls doEinricht(3, 0, "") like the plain NC case, then opens or
                            ' brings forward an external program built from e.path and
                            ' e.parameter.
                            Case "Werkzeug-NC-Bearb-NCIStatus"
                                doEinricht(3, 0, "")
                                Try
                                    Dim pr As New System.Diagnostics.ProcessStartInfo

                                    Dim filez As String = ""

                                    ' A path without ":" is taken as relative to appPath. For
                                    ' example, path "tools" with parameter "x.exe" gives
                                    ' appPath\tools\x.exe. An empty path starts nothing.
                                    If e.path <> "" Then
                                        filez = e.path
                                        If Not e.path.Contains(":") Then
                                            filez = appPath & "\" & e.path
                                        End If

                                        If e.parameter <> "" Then
                                            filez = filez & "\" & e.parameter
                                        End If

                                        pr.FileName = filez
                                        pr.WindowStyle = ProcessWindowStyle.Normal
                                        If System.IO.File.Exists(pr.FileName) Then
                                            ' Running processes are matched by file name without
                                            ' extension. If one is found it is only activated and
                                            ' e.handled stays False; only a fresh start sets
                                            ' handled.
                                            Dim p() As Process = Process.GetProcessesByName(System.IO.Path.GetFileNameWithoutExtension(pr.FileName))
                                            If p.Length > 0 Then
                                                AppActivate(p(0).Id)
                                            Else
                                                Process.Start(pr)
                                                e.handled = True
                                            End If
                                        Else
                                            app.msgBoxComm("File :" & filez & " not found!")
                                        End If

                                    End If

                                Catch ex As Exception
                                    app.msgBoxComm(ex)
                                End Try


                            Case "WerkzeugZurück"
                                doEinricht(4, 0, "")
                            Case "WerkzeugHand"
                                doEinricht(5, 0, "")

                            ' All manual-move cases pass 5 as the first argument and differ only
                            ' in the second value, for example 1 for Y+ and 14 for Ebene90-.
                            Case "WerkzeugHandY+"
                                doEinricht(5, 1, "")
                            Case "WerkzeugHandY-"
                                doEinricht(5, 2, "")
                            Case "WerkzeugHandZ+"
                                doEinricht(5, 3, "")
                            Case "WerkzeugHandZ-"
                                doEinricht(5, 4, "")

                            Case "WerkzeugHandEbene+"
                                doEinricht(5, 11, "")
                            Case "WerkzeugHandEbene-"
                                doEinricht(5, 12, "")

                            Case "WerkzeugHandEbene90+"
                                doEinricht(5, 13, "")

                            Case "WerkzeugHandEbene90-"
                                doEinricht(5, 14, "")

                            Case "ProfilSpannen"
                                doEinricht(10, 0, "")
                            Case "ProfilEntspannen"
                                doEinricht(11, 0, "")
                            Case "GreiferSpannen"
                                doEinricht(15, 0, "")
                            Case "GreiferEntspannen"
                                doEinricht(16, 0, "")

                            Case "ProfilVoreinstellungStatX"
                                ' The only case that passes e.path on as doEinricht's third
                                ' argument; every other case passes "".
                                doEinricht(12, 0, e.path)

                            Case "Station1GreiferVerstellen"
                                doEinricht(20, 0, "")
                            Case "Station2GreiferVerstellen"
                                doEinricht(21, 0, "")
                            Case "Station3GreiferVerstellen"
                                doEinricht(22, 0, "")
                            Case "Station4GreiferVerstellen"
                                doEinricht(23, 0, "")

                            Case "DruckerVerstellen"
                                doEinricht(24, 0, "")


                            Case "UebernahmeWkzYBezug"
                                doEinricht(30, 0, "")
                            Case "UebernahmeWkzZBezug"
                                doEinricht(31, 0, "")
                            Case "UebernahmeWkzY/ZBezug"
                                doEinricht(32, 0, "")


                            Case "Spannerkontrollfahrt"
                                doEinricht(40, 0, "")


                        End Select
                    End If


                Catch ex As Exception

                End Try
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try
            If e.fktName = "ProfilBearb" Then
                Try
                    ' Every button-up ProfilBearb event runs doEinricht(0, -1, "") before its own
                    ' action. It has its own Try so that a failure here does not block the action.
                    doEinricht(0, -1, "")
                Catch ex As Exception
                End Try

                Select Case e.subFktName

                    Case "ProfilListe"
                        Try
                            ' editDone runs before the other form is shown, and this form is
                            ' hidden only after the show call has not thrown.
                            editDone()
                            fProfListe.showListe()
                            Me.Hide()
                        Catch ex As Exception

                        End Try

                    Case "EditKopfdaten"
                        Try
                            editDone()
                            fKopfdaten.showKopf("")
                            ' EditStahldaten and EditStahlKorrektur open fStahlKorr with the same
                            ' arguments. Only EditKopfdaten and EditStahldaten also call
                            ' app.resizeFrm on the new form.
                            app.resizeFrm(fKopfdaten)
                            Me.Hide()
                        Catch ex As Exception

                        End Try

                    Case "EditStahldaten"
                        Try
                            editDone()
                            fStahlKorr.showStahlKorrektur(aktprofil, aktHersteller)
                            app.resizeFrm(fStahlKorr)
                            Me.Hide()
                        Catch ex As Exception

                        End Try
                    Case "EditFarbKorrektur"
                        Try
                            editDone()
                            fFarbKorr.showFarbKorrektur(aktprofil, aktHersteller)
                            Me.Hide()
                        Catch ex As Exception

                        End Try

                    Case "EditStahlKorrektur"
                        Try
                            editDone()
                            fStahlKorr.showStahlKorrektur(aktprofil, aktHersteller)
                            Me.Hide()
                        Catch ex As Exception
                        End Try

                    Case "EditUPR"
                        Try
                            ' e.handled is set only if editUpr returns without throwing.
                            editUpr(e.path)
                            e.handled = True
                        Catch ex As Exception
                        End Try


                    Case "EditProfilBild"
                        Try
                            ' getProfilBild supplies the base picture path. An empty result skips
                            ' the whole action silently.
                            Dim filez As String = getProfilBild()
                            If filez <> "" Then
                                Try
                                    Dim pr As New System.Diagnostics.ProcessStartInfo


                                    ' A non-empty parameter replaces the extension and is appended
                                    ' as it is, so it carries its own dot. With "C:\b\p1.png" and
                                    ' parameter ".dxf", an empty path gives C:\b\p1.dxf and path
                                    ' "img" gives appPath\img\p1.dxf. With no parameter and path
                                    ' "img", the result is appPath\img\p1.png. With both empty,
                                    ' the file is left unchanged.
                                    If e.parameter <> "" Then
                                        If e.path = "" Then
                                            filez = System.IO.Path.GetDirectoryName(filez) & "\" & System.IO.Path.GetFileNameWithoutExtension(filez) & e.parameter
                                        Else
                                            filez = appPath & "\" & e.path & "\" & System.IO.Path.GetFileNameWithoutExtension(filez) & e.parameter
                                        End If
                                    Else
                                        If e.path <> "" Then
                                            filez = appPath & "\" & e.path & "\" & System.IO.Path.GetFileName(filez)
                                        End If

                                    End If

                                    pr.FileName = filez
                                    pr.WindowStyle = ProcessWindowStyle.Normal
                                    If System.IO.File.Exists(filez) Then
                                        Process.Start(pr)
                                        e.handled = True
                                    Else
                                        app.msgBoxComm("File :" & filez & " not found!")
                                    End If

                                Catch ex As Exception
                                    app.msgBoxComm(ex)
                                End Try

                            End If
                        Catch ex As Exception

                        End Try

                    Case "AenderKontur"
                        ' These cases raise the menu items' Click events with PerformClick, so
                        ' they behave exactly like the menu. They have no Try of their own, so the
                        ' outer Catch absorbs their errors.
                        mnuAendereKontur.PerformClick()

                    Case "EditOnOff"
                        mnuEditOnOff.PerformClick()

                    Case "DupliziereKontur"
                        mnuDupliziereEinzelbearbeitung.PerformClick()


                    Case "LoescheBearbeitung"
                        mnuLoescheBearb.PerformClick()

                    Case "NeueBearbeitung"
                        mnuNeueBearb.PerformClick()

                    Case "CalcBearbeitungsFormel"
                        mnuPopUpBearbFormelCalc.PerformClick()
                    Case "EditBearbeitungsFormel"
                        mnuPopUpBearbFormelEdit.PerformClick()
                    Case "NeueEinzelBearbeitung"
                        mnuNeueEinzelbearbeitung.PerformClick()

                    Case "Save"
                        Try
                            save()
                        Catch ex As Exception

                        End Try
                    Case "Exit"
                        ' Exit calls doEinricht(0, 0, "") after the (0, -1) call above. Unlike the
                        ' navigation cases, it hides the form before calling editDone.
                        doEinricht(0, 0, "")
                        Me.Hide()
                        editDone()
                End Select

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            ' ende does the closing work; any exception from it is ignored, so the menu click
            ' never reports an error.
            ende()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub grid_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles grid.FetchCellStyle
        Try
            ' Per-cell styling of the machining grid is delegated to setBearbCellImage. A failure
            ' is swallowed so that one cell cannot break grid painting.
            setBearbCellImage(e)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub gridKopf_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles gridKopf.FetchCellStyle
        Try
            ' The same per-cell delegation for the header grid, through setKopfCellImage.
            setKopfCellImage(e)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Each step has its own Try, so a failure in one step does not stop the later ones. A failure
    ''' while saving the grids is reported; other failures are silent.
    ''' </summary>
    Private Sub save()
        Try
            ' UpdateData commits each grid's pending cell edit to its data source before the
            ' resource objects save, so the last typed value is included. A throw here skips the
            ' remaining grids but not the save steps below.
            grid.Update()
            grid.UpdateData()
            gridKopf.Update()
            gridKopf.UpdateData()
            gridPara.Update()
            gridPara.UpdateData()
        Catch ex As Exception

        End Try

        Try

            ' The three saves share one Try. If resG.Save throws, resGKopf and resGPara are not
            ' saved in this call, and the error is shown through msgBoxComm.
            resG.Save()
            resGKopf.Save()
            resGPara.Save()

        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try


        Try
            If cFormel IsNot Nothing Then
                ' The formula object is saved only when it exists. Its arguments are passed as
                ' they stand.
                cFormel.save(True, False)
            End If

        Catch ex As Exception

        End Try

        Try
            ' editDone comes last, after all data has been written.
            editDone()
        Catch ex As Exception

        End Try


    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        Try
            ' The menu Save and the "Save" user function both go through save(), so both keep the
            ' same order of steps.
            save()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuKopfdaten_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuKopfdaten.Click
        Try
            ' The same navigation as the EditKopfdaten user function, but without app.resizeFrm.
            editDone()
            fKopfdaten.showKopf("")
            Me.Hide()

        Catch ex As Exception

        End Try
    End Sub


End Class
