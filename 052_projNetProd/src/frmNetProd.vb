''' <summary>
''' The production overview (fProdDaten): the loaded jobs grouped by lot, by lot/profile/colour or
''' by bar, from the Freigabe* queries of modQuery. The current row is released, cancelled or set
''' finished; a job or everything finished up to a date is deleted; an order file is loaded.
''' </summary>
Friend Class frmNetProd

    ''' <summary>
    ''' Resource key of the form, and the fktName checked in resF_evUserFkt.
    ''' </summary>
    Private Const FRMRESFKEYS_MAIN As String = "Proddaten"

    Private WithEvents resF As ProjNetMain.clsFormRes
    Private WithEvents resGProd As ProjNetMain.clsGridRes

    ''' <summary>
    ''' 0 = per lot, 1 = per lot, profile and colour, 2 = per bar. Finished rows are shown only when
    ''' mnuAlle is checked.
    ''' </summary>
    Friend ansicht As Integer = 0

    Private ReadOnly queryNames() As String = {"FreigabeLos", "FreigabeProfil", "FreigabeStab"}
    Private ReadOnly tabNames() As String = {"Lose", "Profile", "Staebe"}

#Region "Form events"

    ''' <summary>
    ''' A user close only hides the form, as for the other production forms.
    ''' </summary>
    Private Sub frmNetProd_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                closeMe()
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            If resGProd IsNot Nothing Then resGProd.close()
        Catch ex As Exception
        End Try
        Try
            If resF IsNot Nothing Then resF.close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmNetProd_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                closeMe()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub closeMe()
        Try
            Me.Visible = False
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "public functions"

    ''' <summary>
    ''' Registers the user functions of the form with the application.
    ''' </summary>
    Public Sub setFixProperties()
        Try
            app.resAddUserFkt(FRMRESFKEYS_MAIN, "Show", projStyleIcons.StyleIcons.DefIconNames.FrmIcon_ProdData)
            app.resAddUserFkt(FRMRESFKEYS_MAIN, "AuftragLaden", projStyleIcons.StyleIcons.DefIconNames.ProdFile)

            app.WriteStyleIconInfoToCtrlTag(mnuLose, projStyleIcons.StyleIcons.DefIconNames.Job_Job, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuProfile, projStyleIcons.StyleIcons.DefIconNames.Job_PrfJob, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuStaebe, projStyleIcons.StyleIcons.DefIconNames.Job_BarJob, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuAlle, projStyleIcons.StyleIcons.DefIconNames.Job_ShowReady, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuFreigabe, projStyleIcons.StyleIcons.DefIconNames.Job_JobAccept, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuStornierung, projStyleIcons.StyleIcons.DefIconNames.Job_JobCancel, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuFertig, projStyleIcons.StyleIcons.DefIconNames.Job_Accept, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuDelJob, projStyleIcons.StyleIcons.DefIconNames.Job_JobDelete, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuDelTermin, projStyleIcons.StyleIcons.DefIconNames.Job_DeleteTermin, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuAuftragLaden, projStyleIcons.StyleIcons.DefIconNames.ProdFile, -1)
            app.WriteStyleIconInfoToCtrlTag(mnuExit, projStyleIcons.StyleIcons.DefIconNames.Exit, -1)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure the Freigabe queries are stored in prog.mdb (a stored text replaces the built-in
    ''' one, its description becomes the grid caption), builds the function-key bar and loads the
    ''' list. Runs again on every settings reload.
    ''' </summary>
    Public Sub initFrm()
        Try
            colDescFreigabe = New Collection
            setQuery(prodFile, "FreigabeLos", FreigabeLos, descFreigabe, False)
            colDescFreigabe.Add(descFreigabe, "FreigabeLos")
            setQuery(prodFile, "FreigabeAllLos", FreigabeAllLos, descFreigabe, False)
            colDescFreigabe.Add(descFreigabe, "FreigabeAllLos")
            setQuery(prodFile, "FreigabeProfil", FreigabeProfil, descFreigabe, False)
            colDescFreigabe.Add(descFreigabe, "FreigabeProfil")
            setQuery(prodFile, "FreigabeAllProfil", FreigabeAllProfil, descFreigabe, False)
            colDescFreigabe.Add(descFreigabe, "FreigabeAllProfil")
            setQuery(prodFile, "FreigabeStab", FreigabeStab, descFreigabe, False)
            colDescFreigabe.Add(descFreigabe, "FreigabeStab")
            setQuery(prodFile, "FreigabeAllStab", FreigabeAllStab, descFreigabe, False)
            colDescFreigabe.Add(descFreigabe, "FreigabeAllStab")
        Catch ex As Exception
        End Try

        Try
            If resF IsNot Nothing Then
                resF.close()
                resF = Nothing
            End If
            resF = New ProjNetMain.clsFormRes(Me, FRMRESFKEYS_MAIN, FRMRESFKEYS_MAIN, Panel1, Nothing, False, Nothing, "", True, 0)
            resF.setFktButtonText(Keys.F1, 0, "Lose", projStyleIcons.StyleIcons.DefIconNames.Job_Job, FRMRESFKEYS_MAIN, "Lose", False)
            resF.setFktButtonText(Keys.F2, 0, "Profile", projStyleIcons.StyleIcons.DefIconNames.Job_PrfJob, FRMRESFKEYS_MAIN, "Profile", False)
            resF.setFktButtonText(Keys.F3, 0, "Stäbe", projStyleIcons.StyleIcons.DefIconNames.Job_BarJob, FRMRESFKEYS_MAIN, "Staebe", False)
            resF.setFktButtonText(Keys.F4, 0, "Fertige anzeigen", projStyleIcons.StyleIcons.DefIconNames.Job_ShowReady, FRMRESFKEYS_MAIN, "Alle", False)
            resF.setFktButtonText(Keys.F5, 0, "Freigabe", projStyleIcons.StyleIcons.DefIconNames.Job_JobAccept, FRMRESFKEYS_MAIN, "Freigabe", False)
            resF.setFktButtonText(Keys.F6, 0, "Stornierung", projStyleIcons.StyleIcons.DefIconNames.Job_JobCancel, FRMRESFKEYS_MAIN, "Stornierung", False)
            resF.setFktButtonText(Keys.F7, 0, "Fertig", projStyleIcons.StyleIcons.DefIconNames.Job_Accept, FRMRESFKEYS_MAIN, "Fertig", False)
            resF.setFktButtonText(Keys.F8, 0, "Delete Job", projStyleIcons.StyleIcons.DefIconNames.Job_JobDelete, FRMRESFKEYS_MAIN, "delJob", False)
            resF.setFktButtonText(Keys.F9, 0, "Delete Termin", projStyleIcons.StyleIcons.DefIconNames.Job_DeleteTermin, FRMRESFKEYS_MAIN, "delTermin", False)
            resF.setFktButtonText(Keys.F10, 0, "Auftrag laden", projStyleIcons.StyleIcons.DefIconNames.ProdFile, FRMRESFKEYS_MAIN, "AuftragLaden", False)
            resF.setFktButtonText(Keys.F11, 0, "Optimierung", projStyleIcons.StyleIcons.DefIconNames.LengthOpti, FRMRESFKEYS_MAIN, "Optimierung", False)
            resF.setFktButtonText(Keys.F12, 0, "Ende", projStyleIcons.StyleIcons.DefIconNames.Exit, FRMRESFKEYS_MAIN, "Ende", False)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

        Try
            refreshData(True)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the list while the form is hidden, then shows it in front.
    ''' </summary>
    Public Sub showProd()
        Try
            Try
                Me.Visible = False
            Catch ex As Exception
            End Try
            Try
                refreshData()
            Catch ex As Exception
                app.msgBoxComm(ex)
            End Try
            Try
                Me.Visible = True
                Me.TopMost = True
                Me.TopMost = False
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        Try
            app.resizeFrm(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Closes and reopens the connection; a visible form reloads and keeps its grid row.
    ''' </summary>
    Friend Sub refreshSceen()
        Try
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
            conn.Open()
        Catch ex As Exception
        End Try
        Try
            If Not Me.Visible Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            Dim gridPos As Integer = gridProd.Row
            refreshData()
            Try
                If gridPos >= 0 Then
                    gridProd.Row = gridPos
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Produktionsliste"

    ''' <summary>
    ''' The query text of the current view: the "All" variant when finished rows are shown.
    ''' </summary>
    Private Function aktQuery(ByRef name As String) As String
        name = queryNames(ansicht)
        If mnuAlle.Checked Then name = name.Replace("Freigabe", "FreigabeAll")
        Select Case name
            Case "FreigabeLos" : Return FreigabeLos
            Case "FreigabeAllLos" : Return FreigabeAllLos
            Case "FreigabeProfil" : Return FreigabeProfil
            Case "FreigabeAllProfil" : Return FreigabeAllProfil
            Case "FreigabeStab" : Return FreigabeStab
            Case Else : Return FreigabeAllStab
        End Select
    End Function

    Private Sub refreshData(Optional ByVal first As Boolean = False)
        Dim name As String = ""
        Dim sql As String
        Try
            sql = aktQuery(name)
            dsProdListe = New DataSet
            If conn.State <> ConnectionState.Open Then conn.Open()
            adapProd = New OleDb.OleDbDataAdapter(sql, conn)
            adapProd.Fill(dsProdListe, name)
            dsProdView = dsProdListe.Tables(name).DefaultView

            gridProd.DataSource = dsProdView
            gridProd.DataMember = ""
            gridProd.Refresh()
            gridProd.Enabled = False
            Try
                If resGProd IsNot Nothing Then
                    resGProd.close()
                    resGProd = Nothing
                End If
            Catch ex As Exception
            End Try
            resGProd = New ProjNetMain.clsGridRes(resF, Me, gridProd, name, FRMRESFKEYS_MAIN, False, True)
            gridLockColumns()
            Dim desc As String = ""
            Try
                desc = CStr(colDescFreigabe(name))
            Catch ex As Exception
            End Try
            If desc = "" Then desc = tabNames(ansicht)
            gridProd.Caption = resGProd.GetCaptionText(desc)
            gridProd.Enabled = True
        Catch ex As Exception
            gridProd.Caption = app.resStr("Query " & name & " not found!", "~grid.cap~Query " & name & " not found!")
            gridProd.DataSource = Nothing
            gridProd.DataMember = ""
        End Try
        Try
            conn.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub gridLockColumns()
        Try
            For Each col As C1.Win.C1TrueDBGrid.C1DisplayColumn In gridProd.Splits(0).DisplayColumns
                col.Locked = True
            Next
            gridProd.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Catch ex As Exception
        End Try
    End Sub

    Private Sub resGProd_refreshGridAfterEdit() Handles resGProd.refreshGridAfterEdit
        gridLockColumns()
    End Sub

    ''' <summary>
    ''' The StabDaten condition of the current row: its lot, in the profile view also profile and
    ''' colour, in the bar view the bar. Empty when no row is current.
    ''' </summary>
    Private Function aktWhere() As String
        Dim where As String = ""
        Try
            If dsProdView Is Nothing OrElse gridProd.Row < 0 OrElse gridProd.Row >= dsProdView.Count Then Return ""
            Dim row As DataRowView = dsProdView(gridProd.Row)
            where = "(StabDaten.LosName=" & sqlText(row("LosName")) & ")"
            Select Case ansicht
                Case 1
                    where = where & " and (StabDaten.ProfilName" & sqlEq(row("ProfilName")) & ")" & _
                                    " and (StabDaten.Farbe" & sqlEq(row("Farbe")) & ")"
                Case 2
                    where = where & " and (StabDaten.StabNr=" & CInt(row("StabNr")) & ")"
            End Select
        Catch ex As Exception
            where = ""
        End Try
        Return where
    End Function

    Private Function sqlText(ByVal v As Object) As String
        Return "'" & v.ToString.Replace("'", "''") & "'"
    End Function

    Private Function sqlEq(ByVal v As Object) As String
        If IsDBNull(v) Then Return " is Null"
        Return "=" & sqlText(v)
    End Function

    ''' <summary>
    ''' Releases the bars of the current row: they get the next IDs after the released bars still
    ''' in production, a release time, and lose a cancellation.
    ''' </summary>
    Friend Sub freigabe()
        Dim where As String = aktWhere()
        If where = "" Then Exit Sub
        Try
            updateAccessSetit(conn, "StabDaten", "Freigabe=Now(), Stornierung=Null", where & " and (StabDaten.Fertig is Null)", ansicht, tabNames(ansicht))
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        changed()
    End Sub

    ''' <summary>
    ''' Stamps the bars of the current row with the current time in column (Stornierung or Fertig).
    ''' </summary>
    Friend Sub setTermin(ByVal column As String)
        Dim where As String = aktWhere()
        If where = "" Then Exit Sub
        Try
            updateAccess(conn, "StabDaten", where, column, Format(Now, "yyyy-MM-dd HH:mm:ss"))
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        changed()
    End Sub

    Friend Sub deleteJob()
        Try
            If dsProdView Is Nothing OrElse gridProd.Row < 0 OrElse gridProd.Row >= dsProdView.Count Then Exit Sub
            delJob(dsProdView(gridProd.Row)("LosName").ToString)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        refreshData()
    End Sub

    ''' <summary>
    ''' Deletes the bars finished up to the chosen date; with finished rows shown, also the lots
    ''' loaded up to that date.
    ''' </summary>
    Friend Sub deleteTermin()
        Try
            delSelectedTermin(dtpTermin.Value.Date, mnuAlle.Checked)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        refreshData()
    End Sub

    ''' <summary>
    ''' Optimises the bars of the current row of the profile view (lot, profile, colour), starting on a
    ''' full bar of their raw length; the optimiser reports its own errors.
    ''' </summary>
    Friend Sub optimieren()
        If aktWhere() = "" Then Exit Sub
        Try
            If conn.State <> ConnectionState.Open Then conn.Open()
            Dim row As DataRowView = dsProdView(gridProd.Row)
            ' the raw length of the row's first bar
            Dim cmd As New OleDb.OleDbCommand("Select RohLaenge from StabDaten where LosName=? and StabNr=?", conn)
            cmd.Parameters.AddWithValue("@LosName", row("LosName"))
            cmd.Parameters.AddWithValue("@StabNr", row("StabNr"))
            clsP.optimize(row("LosName").ToString, row("ProfilName").ToString, row("Farbe").ToString, CInt(cmd.ExecuteScalar()))
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        changed()
    End Sub

    Private Sub auftragLaden()
        Try
            clsP.ladeAuftrag()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub changed()
        Try
            conn.Close()
        Catch ex As Exception
        End Try
        Try
            clsP.prodChanged(1)
        Catch ex As Exception
        End Try
        refreshData()
    End Sub

    Friend Sub setAnsicht(ByVal neu As Integer)
        ansicht = neu
        mnuLose.Checked = (neu = 0)
        mnuProfile.Checked = (neu = 1)
        mnuStaebe.Checked = (neu = 2)
        refreshData()
    End Sub

#End Region

#Region "Menus and function keys"

    Private Sub doFkt(ByVal subFkt As String)
        Select Case subFkt
            Case "Lose" : setAnsicht(0)
            Case "Profile" : setAnsicht(1)
            Case "Staebe" : setAnsicht(2)
            Case "Alle"
                mnuAlle.Checked = Not mnuAlle.Checked
                refreshData()
            Case "Freigabe" : freigabe()
            Case "Stornierung" : setTermin("Stornierung")
            Case "Fertig" : setTermin("Fertig")
            Case "delJob" : deleteJob()
            Case "delTermin" : deleteTermin()
            Case "AuftragLaden" : auftragLaden()
            Case "Optimierung" : optimieren()
            Case "Ende" : closeMe()
            Case "Show" : clsP.showProddaten()
        End Select
    End Sub

    ''' <summary>
    ''' Function buttons raise the event on press and release; the work is done on release.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As ProjNetMain.clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Try
            If Not e.buttonUp Then Exit Sub
            If e.fktName = FRMRESFKEYS_MAIN Then doFkt(e.subFktName)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub resF_errLine(ByVal e As ProjNetMain.clsFormRes.evErrLineArgs) Handles resF.errLine
        Try
            lblSPS.BackColor = e.backColor
            lblSPS.ForeColor = e.foreColor
            If e.bereich <> "" Then
                lblSPS.Text = e.bereich & " => " & e.meldetext
            Else
                lblSPS.Text = e.meldetext
            End If
            lblSPS.Visible = (lblSPS.Text <> "")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            mnuLose.Click, mnuProfile.Click, mnuStaebe.Click, mnuFreigabe.Click, mnuStornierung.Click, _
            mnuFertig.Click, mnuDelJob.Click, mnuDelTermin.Click, mnuAuftragLaden.Click, mnuExit.Click
        Try
            doFkt(CType(sender, ToolStripMenuItem).AccessibleName)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub mnuAlle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAlle.Click
        refreshData()
    End Sub

#End Region

End Class
