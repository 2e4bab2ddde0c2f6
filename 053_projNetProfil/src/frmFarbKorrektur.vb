' Shows and edits the colour-correction rows (table FarbKorrekturListe) of the current profile in
' a C1 TrueDBGrid, and writes changes straight back to the database through connProf. refreshFrm
' binds the grid to the sorted DefaultView of the shared dsFarbKorr table and rebuilds the
' resF/resG helpers, which supply function-key buttons and named user functions that
' resF_evUserFkt dispatches. showFarbKorrektur is the entry point: it stores the profile and
' manufacturer, rebuilds the form only when needed, filters the view by idProfil, sets the slide
' control's picture file and shows the window. Single cell edits go through updateAccess; adding,
' renaming, deleting and copying colours to all profiles use OleDb commands, after which the
' connection is closed and reopened and refreshFarbKorr refills the dataset. editOnOff turns the
' menu check state into column locks, and database-changing paths set downlProfil to the current
' profile.
Imports ProjNetMain.clsFormRes
Imports projNetSlide

Friend Class frmFarbKorrektur
    ''' <summary>
    ''' Read and reset in showFarbKorrektur: when True, the next call rebuilds the form through
    ''' refreshFrm even if resF reports no change.
    ''' </summary>
    Public settingsChanged As Boolean = False
    ''' <summary>
    ''' Both helpers are recreated on every refreshFrm; being WithEvents, their events reach the
    ''' resF_ and resG_ handlers below.
    ''' </summary>
    Private WithEvents resF As ProjNetMain.clsFormRes
    Private WithEvents resG As ProjNetMain.clsGridRes
    Dim currentRow As Integer = -1
    ''' <summary>
    ''' The table's DefaultView, sorted by Farbe; showFarbKorrektur adds the per-profile RowFilter
    ''' and the captions count its visible rows.
    ''' </summary>
    Dim gridViewFarbe As DataView
    ''' <summary>
    ''' aktprofil feeds the split caption, the profile picture path and downlProfil after database
    ''' changes.
    ''' </summary>
    Dim aktBereich As String, aktprofil As String = ""
    Dim aktHersteller As String = ""

    ''' <summary>
    ''' A close by the user is cancelled and turned into save, hide and editDone, so the form object
    ''' and its helpers survive for the next showFarbKorrektur. Any other close reason falls through
    ''' to save and then close both helpers. If the user branch throws, Exit Sub is skipped and the
    ''' lower blocks also run, closing the helpers while Cancel stays True.
    ''' </summary>
    Private Sub frmFarbKorrektur_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                resG.Save()

                Me.Hide()
                editDone()
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            resG.Save()
        Catch ex As Exception

        End Try
        Try
            resG.close()
            resF.close()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds binding, helpers and column setup; called by the constructor, rebind and
    ''' showFarbKorrektur. Binding comes before the helpers are created because clsGridRes is handed
    ''' the already bound grid. All columns are locked here and only editOnOff, run at the end,
    ''' unlocks some of them.
    ''' </summary>
    Private Sub refreshFrm()
        Try
            ' In its own Try so a failure on the slide control does not stop the grid from being
            ' bound.
            Me.CtrlNetSlide1.profilLage = flagProfilLagePvc
        Catch ex As Exception

        End Try
        Try
            ' DataTable.DefaultView returns the same view object each time, so the Sort set here
            ' and the RowFilter set in showFarbKorrektur apply to every user of that view.
            gridViewFarbe = dsFarbKorr.Tables(qFarbKorr).DefaultView
            gridViewFarbe.Sort = "Farbe"
            Me.grid.DataSource = gridViewFarbe

            ' DataSource is the view itself, so no member name is needed.
            Me.grid.DataMember = ""
            grid.Rebind(False)
            Me.grid.MultiLineExtendColumns()
            grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
            grid.BackColor = Color.FloralWhite
            grid.Caption = ""
            grid.Splits(0).Caption = ""

            grid.Style.BackColor = Color.WhiteSmoke
            grid.Style.BackColor2 = Color.White
            grid.Style.Trimming = StringTrimming.EllipsisCharacter
            grid.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.Wrap


            ' Old helpers are closed before new ones are made, so repeated rebuilds do not leave
            ' earlier ones open; setting a WithEvents field to Nothing also detaches its handlers.
            If Not resG Is Nothing Then
                resG.close()
                resG = Nothing
            End If
            If Not resF Is Nothing Then
                resF.close()
                resF = Nothing
            End If

            grid.ContextMenuStrip = mnuGridKopfContext


            ' Both helpers use the same "ProfilFarbKorrektur"/"Profildaten" keys, and resG
            ' receives resF, so the two must be created in this order.
            resF = New ProjNetMain.clsFormRes(Me, "ProfilFarbKorrektur", "Profildaten", Me.Panel1, Nothing, False, Nothing)
            resG = New ProjNetMain.clsGridRes(resF, Me, Me.grid, "ProfilFarbKorrektur", "Profildaten", True, True)
            Try
                ' F1, F3, F11 and F12 raise ProfilListe, NeueFarbe, Save and Exit; the three
                ' addUserFkt entries have no key. Each sub-function name must match a Case in
                ' resF_evUserFkt or it does nothing.
                resF.setFktButtonText(Keys.F1, 0, "Profil Liste", getImageDef("ProfilListe"), "ProfilFarbKorrektur", "ProfilListe") 'Profil Liste
                resF.setFktButtonText(Keys.F3, 0, "Neue Farbe", getImageDef("NeueFarbe"), "ProfilFarbKorrektur", "NeueFarbe") 'Profil Liste
                resF.setFktButtonText(Keys.F11, 0, "Save", getImageDef("Save"), "ProfilFarbKorrektur", "Save") 'Save
                resF.setFktButtonText(Keys.F12, 0, "Exit", getImageDef("Exit"), "ProfilFarbKorrektur", "Exit") 'Ende
                resF.addUserFkt("ProfilFarbKorrektur", "DeleteColor")
                resF.addUserFkt("ProfilFarbKorrektur", "EditBezeichnung")
                resF.addUserFkt("ProfilFarbKorrektur", "RefreshAllProfileColors")
            Catch ex As Exception

            End Try

            aktBereich = ""
            grid.Caption = ""
            grid.Splits(0).Caption = ""
            Try
                ' Every display column starts visible, locked and unfocusable; editOnOff later
                ' decides which ones become editable.
                For Each dc As C1.Win.C1TrueDBGrid.C1DisplayColumn In grid.Splits(0).DisplayColumns
                    dc.Style.Trimming = StringTrimming.EllipsisCharacter
                    dc.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.Wrap
                    dc.Visible = True
                    dc.AllowFocus = False
                    dc.Locked = True
                    Try

                    Catch ex As Exception

                    End Try
                Next dc
                ' The view is filtered to one profile, so the profile id column carries no
                ' information and is hidden.
                Try
                    grid.Splits(0).DisplayColumns("IDProfilName").Visible = False
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
            ' Updates are allowed but columns are locked, so editing happens only where editOnOff
            ' unlocks. Adding and deleting rows through the grid is off; rows change through
            ' neueFarbe and delColor instead.
            grid.AllowUpdate = True
            grid.AllowUpdateOnBlur = True
            grid.AllowAddNew = False
            grid.AllowColMove = False
            grid.AllowDelete = False
            grid.FetchRowStyles = True

        Catch ex As Exception

        End Try
        Try
            ' Counts the filtered rows, so 12 visible colours give "12 " followed by the text
            ' returned for "Farben". During the constructor call aktprofil is still "" and no
            ' filter is set yet.
            grid.Caption = gridViewFarbe.Count & " " & resG.GetCaptionText("Farben")
            grid.Splits(0).Caption = resG.GetSplitCaptionText("Profil") & "  " & aktprofil
        Catch ex As Exception

        End Try
        Try
            grid.ContextMenuStrip = mnuGridKopfContext
        Catch ex As Exception

        End Try
        Try
            editOnOff()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Escape leaves to the profile list only when flagLeaveMenuEsc &gt; 0 and no cell is being
    ''' edited, so Escape during an edit is left to the grid. Enter is consumed; while editing, a
    ''' Right arrow is sent to move on from the cell, and Update/UpdateData push pending edits into
    ''' the view.
    ''' </summary>
    Private Sub frmFarbKorrektur_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                If flagLeaveMenuEsc > 0 Then
                    If grid.EditActive = False Then
                        e.Handled = True
                        editDone()
                        fProfListe.showListe()
                        Me.Hide()
                        e.Handled = True
                    End If
                End If
            End If
            If e.KeyCode = Keys.Enter Then
                e.Handled = True

                If grid.EditActive = True Then
                    SendKeys.Send("{RIGHT}")
                End If

                grid.Update()
                grid.UpdateData()

            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmFarbKorrektur_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try


        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Public entry to refreshFrm for callers outside the form; errors are swallowed.
    ''' </summary>
    Sub rebind()
        Try
            refreshFrm()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmFarbKorrektur_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the helper's status message in lblSPS, with colours applied first. Bereich "DB" and
    ''' meldetext "Timeout" give "DB =&gt; Timeout"; with an empty bereich only the text is shown,
    ''' and with both empty the label is hidden.
    ''' </summary>
    Private Sub resF_errLine(ByVal e As ProjNetMain.clsFormRes.evErrLineArgs) Handles resF.errLine
        Try
            lblSPS.BackColor = e.backColor
            lblSPS.ForeColor = e.foreColor
        Catch ex As Exception

        End Try
        Try
            If Not e.bereich = "" Then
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

    ''' <summary>
    ''' Acts only on button-up, so one press runs a function once, and only for the
    ''' "ProfilFarbKorrektur" group registered in refreshFrm. Each case has its own Try so a failure
    ''' is swallowed without leaving the handler in a mixed state.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As ProjNetMain.clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static bk As New Collection

        Try
            If e.buttonUp = False Then Exit Sub
        Catch ex As Exception

        End Try
        Try
            If e.fktName = "ProfilFarbKorrektur" Then
                Select Case e.subFktName
                    Case "ProfilListe"
                        Try
                            editDone()
                            fProfListe.showListe()
                            Me.Hide()
                        Catch ex As Exception

                        End Try
                    Case "Save"
                        Try
                            save()
                        Catch ex As Exception

                        End Try
                    Case "NeueFarbe"
                        Try
                            neueFarbe()
                        Catch ex As Exception

                        End Try
                    Case "DeleteColor"
                        Try
                            delColor()
                        Catch ex As Exception

                        End Try
                    Case "EditBezeichnung"
                        Try
                            editBez()
                        Catch ex As Exception

                        End Try
                    Case "RefreshAllProfileColors"
                        Try
                            insAllColor()
                        Catch ex As Exception

                        End Try

                    ' Exit hides before calling editDone, while ProfilListe calls editDone first
                    ' and then opens the profile list.
                    Case "Exit"
                        Hide()
                        editDone()

                End Select
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            ende()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Common way out of the form used by the Exit menu and by resF_refreshFormAfterEdit: hide,
    ''' then editDone.
    ''' </summary>
    Private Sub ende()
        Try
            Me.Hide()
            editDone()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Styles one cell as a raised button with a 2-pixel border on each side and a background
    ''' running from the given colour to white, taking its gradient mode from the grid style. The
    ''' image is set only when one is passed.
    ''' </summary>
    Private Sub showButton(e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs, color As Color, img As System.Drawing.Image)
        Dim margin As Integer = 2

        Try
            e.CellStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
            e.CellStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
            e.CellStyle.Trimming = StringTrimming.EllipsisPath
            e.CellStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.RaisedBevel
            e.CellStyle.BackColor = color

            e.CellStyle.BackColor2 = Color.White

            e.CellStyle.Borders.Left = margin
            e.CellStyle.Borders.Right = margin
            e.CellStyle.Borders.Bottom = margin
            e.CellStyle.Borders.Top = margin
            e.CellStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center


            If Not img Is Nothing Then
                e.CellStyle.BackgroundImage = img
                e.CellStyle.BackgroundPictureDrawMode = CType(5, C1.Win.C1TrueDBGrid.BackgroundPictureDrawModeEnum)
            End If
            e.CellStyle.GradientMode = grid.Style.GradientMode
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Pending grid edits are committed to the view first, so that resG.Save and editDone run after
    ''' the edit is finished. Cell values are also written to the database one by one in
    ''' grid_AfterColEdit.
    ''' </summary>
    Private Sub save()
        Try
            grid.Update()
            grid.UpdateData()

        Catch ex As Exception

        End Try
        Try
            resG.Save()
        Catch ex As Exception

        End Try
        Try
            editDone()
        Catch ex As Exception

        End Try
    End Sub


    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        Try
            save()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Main entry from other forms. The row filter uses idProfil, not the profil parameter, so the
    ''' caller must set idProfil to the same profile: idProfil "17" gives the filter
    ''' "IDProfilname=17". If the filter or anything later in that block throws, the Catch still
    ''' shows the form.
    ''' </summary>
    Sub showFarbKorrektur(ByVal profil As String, hersteller As String)
        Try
            closeModaleForms()
        Catch ex As Exception

        End Try

        Try
            aktprofil = profil
            aktHersteller = hersteller
        Catch ex As Exception

        End Try

        Try
            ' The first call has no helpers and must build them; later calls rebuild only when
            ' resF reports a change or settingsChanged is set.
            If resF Is Nothing Then
                refreshFrm()
            Else
                If resF.changed Or settingsChanged = True Then
                    refreshFrm()
                    settingsChanged = False
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            gridViewFarbe.RowFilter = "IDProfilname=" & idProfil

            grid.Splits(0).Caption = ""
            Try

            Catch ex As Exception

            End Try
            Try
                Dim auswahlProfilname As String = ""
                Dim auswahlProfilDir As String
                ' flagProfilPic values 1 to 4 choose where the profile picture lives. With 2,
                ' profile "P70" gives appPath & "\Bilder\Profile\P70\P70" & profilExt. Any other
                ' value leaves the name empty, so FileName becomes profilExt alone.
                If flagProfilPic = 4 Then
                    auswahlProfilDir = externApp & "\Profile\" & aktHersteller
                    Err.Clear()
                    auswahlProfilname = auswahlProfilDir & "\" & aktprofil
                End If

                If flagProfilPic = 3 Then
                    auswahlProfilDir = externApp & "\Profile\" & aktprofil
                    Err.Clear()
                    auswahlProfilname = auswahlProfilDir & "\" & aktprofil
                End If

                If flagProfilPic = 2 Then
                    auswahlProfilDir = appPath & "\Bilder\Profile\" & aktprofil
                    Err.Clear()
                    auswahlProfilname = auswahlProfilDir & "\" & aktprofil
                End If
                If flagProfilPic = 1 Then
                    auswahlProfilDir = appPath & "\Bilder\Profile"
                    auswahlProfilname = auswahlProfilDir & "\" & aktprofil
                End If


                CtrlNetSlide1.FileName = auswahlProfilname & profilExt
            Catch ex As Exception

            End Try
            Try
                ' The menu checks are taken from flagEditOnOff only when valEditOnOff > 0;
                ' otherwise they keep their previous state.
                If valEditOnOff > 0 Then
                    mnuEditOnOff.Checked = flagEditOnOff
                    mnuPopUpEditOnOff.Checked = flagEditOnOff
                End If
            Catch ex As Exception

            End Try

            ' Switching TopMost on and straight off brings the window to the front without keeping
            ' it above other windows.
            Me.Show()
            Me.TopMost = True
            Me.TopMost = False

            ' Applies the current edit lock state to the columns after showing, then gives the
            ' grid focus.
            editOnOff()
            grid.Focus()
        Catch ex As Exception
            Me.Show()
        End Try
        Try
            ' Recomputed after the filter, so the count covers only this profile's colours.
            grid.Caption = gridViewFarbe.Count & " " & resG.GetCaptionText("Farben")
            grid.Splits(0).Caption = resG.GetSplitCaptionText("Profil") & "  " & aktprofil
        Catch ex As Exception

        End Try
        Try
            app.resizeFrm(Me)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuBearbeitungen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBearbeitungen.Click
        Try
            editDone()
            fBearbeitungen.showBearb("")
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub


    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        refreshFrm()

    End Sub

    Private Sub mnuProfilListe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProfilListe.Click
        Try
            editDone()
            fProfListe.showListe()
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the edited field of the current row to FarbKorrekturListe, matching on profile id and
    ''' colour. Quotes in the colour are doubled, so O'Neil becomes 'O''Neil'. The static inloop
    ''' flag drops nested calls while a write is running, and it is reset outside the Try so an
    ''' error cannot leave it stuck at True.
    ''' </summary>
    Private Sub grid_AfterColEdit(sender As Object, e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit
        Static inloop As Boolean = False
        Try
            If inloop = True Then Exit Sub
        Catch ex As Exception

        End Try
        inloop = True
        Try
            downlProfil = aktprofil
            updateAccess(ProjNetProfil.connProf, "FarbKorrekturListe", "IDProfilName=" & idProfil & " and Farbe='" & Replace(grid(grid.Row, "Farbe").ToString, "'", "''") & "'", e.Column.DataColumn.DataField, grid(grid.Row, e.ColIndex).ToString, "")

        Catch ex As Exception

        End Try
        inloop = False
    End Sub

    ''' <summary>
    ''' Same write as grid_AfterColEdit for touch input. Row and Col are set first because the WHERE
    ''' clause reads the colour from grid.Row.
    ''' </summary>
    Private Sub updateGrid(row As Integer, col As Integer)
        Try
            grid.Row = row
            grid.Col = col

            downlProfil = aktprofil
            updateAccess(ProjNetProfil.connProf, "FarbKorrekturListe", "IDProfilName=" & idProfil & " and Farbe='" & Replace(grid(grid.Row, "Farbe").ToString, "'", "''") & "'", Me.grid.Columns(col).DataField, Me.grid.Item(row, col).ToString, "")

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Closes and reopens connProf, reporting open errors but carrying on. Then it clears the
    ''' dataset, refills the qFarbKorr table and rebinds. Fill reuses the existing table, so
    ''' DefaultView is the same object and the RowFilter from showFarbKorrektur stays in place. The
    ''' caption here uses app.resStr, not resG.
    ''' </summary>
    Private Sub refreshFarbKorr()
        Try
            Try
                If connProf.State = ConnectionState.Open Then
                    connProf.Close()
                End If
                connProf.Open()
            Catch ex As Exception
                app.msgBoxComm(ex)

            End Try


            dsFarbKorr.Clear()
            adapFarbKorr.Fill(dsFarbKorr, qFarbKorr)
            gridViewFarbe = dsFarbKorr.Tables(qFarbKorr).DefaultView()
            gridViewFarbe.Sort = "Farbe"
            Me.grid.DataSource = gridViewFarbe

            Me.grid.DataMember = ""
            grid.Refresh()

        Catch ex As Exception

        End Try
        Try
            grid.Caption = gridViewFarbe.Count & " " & app.resStr("Farben")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reapplies the column locks after the grid helper has refreshed the grid.
    ''' </summary>
    Private Sub resG_refreshGridAfterEdit() Handles resG.refreshGridAfterEdit
        Try
            editOnOff()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Raised by the grid helper after touch input, passing the cell to write back.
    ''' </summary>
    Private Sub resG_updateAfterTouchInput(ByVal row As Integer, col As Integer) Handles resG.updateAfterTouchInput
        Try
            updateGrid(row, col)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' On Error Resume Next skips any failing line, so the refresh at the end still runs. The
    ''' dialog instance is reused between calls, and its colour (trimmed), name and "all profiles"
    ''' flag are read after showNewColor returns. A colour is added to the current profile only if
    ''' both colour and idProfil are non-empty; with insAll it is also added to or updated in every
    ''' profile.
    ''' </summary>
    Private Sub neueFarbe()
        On Error Resume Next

        If fNewColor Is Nothing Then
            fNewColor = New frmNewColor
        End If
        With fNewColor
            .showNewColor(Me)
            Dim colorCode As String = .color.Trim
            Dim insAll As Boolean = .insAll
            Dim bez As String = .bez
            If colorCode <> "" And idProfil <> "" Then
                insProfileColor(idProfil, colorCode, bez)
            End If
            If insAll = True Then
                insAllProfileColor(colorCode, bez)
            End If
        End With
        refreshFarbKorr()
        downlProfil = aktprofil

    End Sub

    ''' <summary>
    ''' Prefills the dialog from the current row and leaves if there is no colour. The colour is
    ''' taken before the dialog is shown, so only the name entered there is used. The upsert then
    ''' overwrites Bezeichnung when the new name is non-empty.
    ''' </summary>
    Private Sub editBez()
        On Error Resume Next

        If fNewColor Is Nothing Then
            fNewColor = New frmNewColor
        End If
        With fNewColor
            .txtBez.Text = grid.Columns("Bezeichnung").Text
            .txtColor.Text = grid.Columns("Farbe").Text
            Dim colorCode As String = .txtColor.Text
            If colorCode = "" Then Exit Sub
            .editbez = True
            .showNewColor(Me)
            Dim insAll As Boolean = .insAll
            Dim bez As String = .bez
            If colorCode <> "" And idProfil <> "" Then
                insProfileColor(idProfil, colorCode, bez)
            End If
            If insAll = True Then
                insAllProfileColor(colorCode, bez)
            End If
        End With
        refreshFarbKorr()
        downlProfil = aktprofil

    End Sub

    ''' <summary>
    ''' Inserts or updates one colour for one profile, and does nothing when color or id is empty or
    ''' openProf is non-zero. An existing row gets bez when bez is given. If bez is empty and the
    ''' row has no name, the row takes the profile's own Bezeichnung from ProfilListe. A missing row
    ''' is inserted. The "?" parameters are positional, so the AddWithValue order must follow the
    ''' order of the "?" marks. id goes into the SQL unquoted and must be numeric text.
    ''' </summary>
    Private Sub insProfileColor(id As String, color As String, bez As String)
        If color = "" Then Exit Sub
        If id = "" Then Exit Sub
        Try
            If ProjNetProfil.openProf <> 0 Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            Dim command As OleDb.OleDbCommand
            Dim bezeichnung As String
            Dim reader, readerFlag As OleDb.OleDbDataReader
            Dim sql As String
            bezeichnung = ""

            sql = "Select * from ProfilListe where IDProfilname=" & id
            command = New OleDb.OleDbCommand(sql, connProf)
            readerFlag = command.ExecuteReader()

            sql = "Select * from FarbKorrekturListe where IDProfilname=" & id & " and Farbe=?"
            command = New OleDb.OleDbCommand(sql, connProf)
            command.Parameters.AddWithValue("?", color)
            reader = command.ExecuteReader()
            If reader.HasRows Then
                reader.Read()
                If Not bez = "" Then
                    sql = "Update FarbKorrekturListe Set Bezeichnung=? where IDProfilname=" & id & " and Farbe=?"
                    command = New OleDb.OleDbCommand(sql, connProf)
                    command.Parameters.AddWithValue("?", bez)
                    command.Parameters.AddWithValue("?", color)
                    command.ExecuteNonQuery()
                Else
                    If reader.Item("Bezeichnung").ToString = "" Then
                        If readerFlag.HasRows Then
                            readerFlag.Read()
                            If Not readerFlag.Item("Bezeichnung").ToString = "" Then
                                bezeichnung = readerFlag.Item("Bezeichnung").ToString
                                sql = "Update FarbKorrekturListe Set Bezeichnung=? where IDProfilname=" & id & " and Farbe=?"
                                command = New OleDb.OleDbCommand(sql, connProf)
                                command.Parameters.AddWithValue("?", bezeichnung)
                                command.Parameters.AddWithValue("?", color)
                                command.ExecuteNonQuery()
                            End If
                        End If
                    End If

                End If
            Else
                sql = "Insert into FarbKorrekturListe (Farbe,IDProfilname,Bezeichnung) Values (?, " & id & ",?)"
                command = New OleDb.OleDbCommand(sql, connProf)
                command.Parameters.AddWithValue("?", color)
                ' If(bez, "") turns a Nothing name into an empty string before the insert.
                command.Parameters.AddWithValue("?", If(bez, ""))
                command.ExecuteNonQuery()

            End If
            reader.Close()
            readerFlag.Close()
        Catch ex As Exception

        End Try
        ' Closing and reopening the connection also ends any reader still open after an exception
        ' skipped the Close calls above.
        Try
            If connProf.State = ConnectionState.Open Then
                connProf.Close()
            End If
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

        downlProfil = aktprofil

    End Sub

    ''' <summary>
    ''' Removes the profile's rows for this colour, then reopens the connection and refills the
    ''' grid. Empty arguments or a non-zero openProf skip everything.
    ''' </summary>
    Private Sub delProfileColor(id As String, color As String)
        If color = "" Then Exit Sub
        If id = "" Then Exit Sub
        Try
            If ProjNetProfil.openProf <> 0 Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            Dim sql As String
            Dim command As OleDb.OleDbCommand

            sql = "Delete * from FarbKorrekturListe where IDProfilname=" & id & " and Farbe=?"
            command = New OleDb.OleDbCommand(sql, connProf)
            command.Parameters.AddWithValue("?", color)
            command.ExecuteNonQuery()

        Catch ex As Exception

        End Try
        Try
            If connProf.State = ConnectionState.Open Then
                connProf.Close()
            End If
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            refreshFarbKorr()
        Catch ex As Exception

        End Try
        downlProfil = aktprofil

    End Sub

    ''' <summary>
    ''' Applies the same insert-or-update as insProfileColor to every profile in Profilliste, using
    ''' the profile row the loop is on as the fallback name. It does not refresh the grid itself;
    ''' neueFarbe and editBez call refreshFarbKorr afterwards.
    ''' </summary>
    Private Sub insAllProfileColor(colorCode As String, bez As String)
        If colorCode = "" Then Exit Sub
        Try
            If ProjNetProfil.openProf <> 0 Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            Dim id As String
            Dim command As OleDb.OleDbCommand
            Dim reader, readerFlag As OleDb.OleDbDataReader
            Dim sql As String

            sql = "Select * from Profilliste"
            command = New OleDb.OleDbCommand(sql, connProf)
            readerFlag = command.ExecuteReader()
            If readerFlag.HasRows Then
                Do While readerFlag.Read
                    id = readerFlag.Item("IDProfilname").ToString
                    sql = "Select * from FarbKorrekturListe where IDProfilname=" & id & " and Farbe=?"
                    command = New OleDb.OleDbCommand(sql, connProf)
                    command.Parameters.AddWithValue("?", colorCode)
                    reader = command.ExecuteReader()
                    If reader.HasRows Then
                        reader.Read()
                        If Not bez = "" Then
                            sql = "Update FarbKorrekturListe Set Bezeichnung=? where IDProfilname=" & id & " and Farbe=?"
                            command = New OleDb.OleDbCommand(sql, connProf)
                            command.Parameters.AddWithValue("?", bez)
                            command.Parameters.AddWithValue("?", colorCode)
                            command.ExecuteNonQuery()

                        Else
                            If reader.Item("Bezeichnung").ToString = "" Then
                                If readerFlag.HasRows Then
                                    If Not readerFlag.Item("Bezeichnung").ToString = "" Then
                                        Dim bezeichnung As String = readerFlag.Item("Bezeichnung").ToString
                                        sql = "Update FarbKorrekturListe Set Bezeichnung=? where IDProfilname=" & id & " and Farbe=?"
                                        command = New OleDb.OleDbCommand(sql, connProf)
                                        command.Parameters.AddWithValue("?", bezeichnung)
                                        command.Parameters.AddWithValue("?", colorCode)
                                        command.ExecuteNonQuery()
                                    End If
                                End If
                            End If

                        End If

                    Else
                        sql = "Insert into FarbKorrekturListe (Farbe,IDProfilname,Bezeichnung) Values (?, " & id & ",?)"
                        command = New OleDb.OleDbCommand(sql, connProf)
                        command.Parameters.AddWithValue("?", colorCode)
                        command.Parameters.AddWithValue("?", If(bez, ""))
                        command.ExecuteNonQuery()

                    End If
                    reader.Close()

                Loop
            End If

            readerFlag.Close()
        Catch ex As Exception

        End Try
        Try
            If connProf.State = ConnectionState.Open Then
                connProf.Close()
            End If
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        downlProfil = aktprofil

    End Sub

    ''' <summary>
    ''' Gives every profile every distinct (Farbe, Bezeichnung) pair found in the whole table: 3
    ''' profiles and 4 pairs mean 12 lookups. A colour stored under two names forms two pairs, and
    ''' for an existing row the later non-empty name overwrites the earlier one. The grouped query
    ''' runs again for each profile, so rows added for earlier profiles only repeat pairs that
    ''' already exist.
    ''' </summary>
    Private Sub insAllColor()
        Try
            If ProjNetProfil.openProf <> 0 Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            Dim id As String
            Dim command As OleDb.OleDbCommand
            Dim reader1, reader, readerFlag As OleDb.OleDbDataReader
            Dim sql As String

            sql = "Select * from Profilliste"
            command = New OleDb.OleDbCommand(sql, connProf)
            readerFlag = command.ExecuteReader()
            If readerFlag.HasRows = False Then
                readerFlag.Close()
                Exit Sub
            End If
            Do While readerFlag.Read
                sql = "SELECT FarbKorrekturListe.Farbe, FarbKorrekturListe.Bezeichnung FROM FarbKorrekturListe GROUP BY FarbKorrekturListe.Farbe, FarbKorrekturListe.Bezeichnung;"
                command = New OleDb.OleDbCommand(sql, connProf)
                reader1 = command.ExecuteReader()
                If reader1.HasRows Then
                    Do While reader1.Read
                        ' The profile id comes from the outer reader's current row and is the same
                        ' for every pair in this inner loop.
                        id = readerFlag.Item("IDProfilname").ToString
                        Dim bezeichnung As String
                        Dim colorCode As String = reader1.Item("Farbe").ToString
                        bezeichnung = reader1.Item("Bezeichnung").ToString

                        sql = "Select * from FarbKorrekturListe where IDProfilname=" & id & " and Farbe=?"
                        command = New OleDb.OleDbCommand(sql, connProf)
                        command.Parameters.AddWithValue("?", colorCode)
                        reader = command.ExecuteReader()
                        If reader.HasRows Then
                            reader.Read()
                            If Not bezeichnung = "" Then
                                sql = "Update FarbKorrekturListe Set Bezeichnung=? where IDProfilname=" & id & " and Farbe=?"
                                command = New OleDb.OleDbCommand(sql, connProf)
                                command.Parameters.AddWithValue("?", bezeichnung)
                                command.Parameters.AddWithValue("?", colorCode)
                                command.ExecuteNonQuery()

                            Else
                                If reader.Item("Bezeichnung").ToString = "" Then
                                    If reader1.HasRows Then
                                        If Not reader1.Item("Bezeichnung").ToString = "" Then
                                            bezeichnung = reader1.Item("Bezeichnung").ToString
                                            sql = "Update FarbKorrekturListe Set Bezeichnung=? where IDProfilname=" & id & " and Farbe=?"
                                            command = New OleDb.OleDbCommand(sql, connProf)
                                            command.Parameters.AddWithValue("?", bezeichnung)
                                            command.Parameters.AddWithValue("?", colorCode)
                                            command.ExecuteNonQuery()
                                        End If
                                    End If
                                End If
                            End If

                        Else
                            ' Missing rows are inserted with the pair's name, which may be empty.
                            sql = "Insert into FarbKorrekturListe (Farbe,IDProfilname,Bezeichnung) Values (?, " & id & ",?)"
                            command = New OleDb.OleDbCommand(sql, connProf)
                            command.Parameters.AddWithValue("?", colorCode)
                            command.Parameters.AddWithValue("?", bezeichnung)
                            command.ExecuteNonQuery()

                        End If
                        reader.Close()
                    Loop
                End If
                reader1.Close()
            Loop

            readerFlag.Close()
        Catch ex As Exception

        End Try
        Try
            If connProf.State = ConnectionState.Open Then
                connProf.Close()
            End If
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            refreshFarbKorr()
        Catch ex As Exception

        End Try
        downlProfil = aktprofil

    End Sub

    ''' <summary>
    ''' Menu entry points below map to the same routines as the function keys: new colour, copy all
    ''' colours to all profiles, delete the row and edit the name.
    ''' </summary>
    Private Sub mnuNeueFarbe_Click(sender As Object, e As System.EventArgs) Handles mnuNeueFarbe.Click
        Try
            neueFarbe()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuInsAllProfile_Click(sender As Object, e As System.EventArgs) Handles mnuInsAllProfile.Click
        Try
            insAllColor()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuLoescheZeile_Click(sender As Object, e As System.EventArgs) Handles mnuLoescheZeile.Click
        Try
            delColor()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation in a system-modal OK/Cancel box showing the colour, then deletes it
    ''' for idProfil only. downlProfil is set whether or not the deletion was confirmed.
    ''' </summary>
    Private Sub delColor()
        Try
            Dim msgBoxRes As MsgBoxResult = MsgBox(app.resStr("Delete Color:") + grid.Columns("Farbe").Text, MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal)
            If msgBoxRes = MsgBoxResult.Ok Then
                delProfileColor(idProfil, grid.Columns("Farbe").Text)
            End If

        Catch ex As Exception

        End Try
        downlProfil = aktprofil

    End Sub

    Private Sub mnuEditBezeichnung_Click(sender As Object, e As System.EventArgs) Handles mnuEditBezeichnung.Click
        Try
            editBez()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpNeueFarbe_Click(sender As Object, e As System.EventArgs) Handles mnuPopUpNeueFarbe.Click
        Try
            neueFarbe()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' When the form helper signals a refresh after editing, the form is closed the same way as
    ''' Exit.
    ''' </summary>
    Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
        Try
            ende()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' mnuEditOnOff.Checked decides the state, which is copied to the popup item and its icon.
    ''' Every column is locked first. Farbe, Bezeichnung and Beschreibung always stay locked. Any
    ''' other visible column becomes focusable when getLockedUserRights returns False, and editable
    ''' only when edit mode is on.
    ''' </summary>
    Private Sub editOnOff()
        Dim ex As Exception
        Dim status As Boolean = mnuEditOnOff.Checked

        Try
            mnuEditOnOff.Checked = status
            mnuPopUpEditOnOff.Checked = status
            If status = True Then
                mnuEditOnOff.Image = getImageDef("checked")
                mnuPopUpEditOnOff.Image = getImageDef("checked")
            Else
                mnuEditOnOff.Image = getImageDef("unchecked")
                mnuPopUpEditOnOff.Image = getImageDef("unchecked")
            End If
        Catch ex1 As Exception
            ex = ex1

        End Try

        Try

        Catch ex1 As Exception
            ex = ex1

        End Try

        Try
            grid.ContextMenuStrip = mnuGridKopfContext

        Catch ex1 As Exception
            ex = ex1

        End Try
        Try
            For Each dc As C1.Win.C1TrueDBGrid.C1DisplayColumn In grid.Splits(0).DisplayColumns
                dc.Locked = True
                dc.AllowFocus = False
                If dc.Visible = True Then
                    Select Case dc.DataColumn.DataField.ToUpper
                        Case "FARBE", "BEZEICHNUNG", "BESCHREIBUNG"

                        Case Else
                            If resG.getLockedUserRights(dc.DataColumn.DataField, True) = False Then
                                dc.Locked = Not status
                                dc.AllowFocus = True
                            End If
                    End Select
                End If
            Next dc

        Catch ex1 As Exception

        End Try
        ' Adding a colour from the main menu is possible only while edit mode is on.
        Try
            mnuNeueFarbe.Enabled = status

        Catch ex1 As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Both toggles flip mnuEditOnOff, because editOnOff reads its state from that item and copies
    ''' it to the popup item, keeping the two in step.
    ''' </summary>
    Private Sub mnuEditOnOff_Click(sender As Object, e As System.EventArgs) Handles mnuEditOnOff.Click
        Try
            mnuEditOnOff.Checked = Not mnuEditOnOff.Checked
            editOnOff()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuPopUpEditOnOff_Click(sender As Object, e As System.EventArgs) Handles mnuPopUpEditOnOff.Click
        Try
            mnuEditOnOff.Checked = Not mnuEditOnOff.Checked
            editOnOff()
        Catch ex As Exception

        End Try

    End Sub

End Class
