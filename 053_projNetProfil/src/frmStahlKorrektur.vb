' Shows the Stahldaten rows of one profile in a C1 TrueDBGrid and writes every cell edit straight
' back to the database through the shared connProf connection. showStahlKorrektur is the entry
' point: it stores the profile, rebuilds the form through refreshFrm when needed, filters the
' shared dataset view by idProfil and shows the form. Adding, renaming and deleting rows go
' through OleDb commands and a modal frmNewStahl dialog, after which refreshStahlKorr reloads the
' dataset. The resF and resG helpers are created in refreshFrm and raise the button, message and
' touch events handled below. Closing by the user hides the form instead of disposing it, so the
' same instance is reused.
Imports System.Data.OleDb
Imports C1.Win.C1TrueDBGrid
Imports ProjNetMain
Imports projStyleIcons

Friend Class frmStahlKorrektur

    ''' <summary>
    ''' When True, the next showStahlKorrektur call rebuilds the form through refreshFrm and then
    ''' resets this flag to False.
    ''' </summary>
    Public settingsChanged As Boolean = False
    ''' <summary>
    ''' Replaced in refreshFrm and set to Nothing by resF_refreshFormAfterEdit; a Nothing value
    ''' makes the next showStahlKorrektur call rebuild the form.
    ''' </summary>
    Private WithEvents resF As clsFormRes
    ''' <summary>
    ''' Built from resF in refreshFrm, so it is always replaced together with resF; it supplies
    ''' caption texts, column rights and grid saving.
    ''' </summary>
    Private WithEvents resG As clsGridRes
    Private currentRow As Integer = -1

    ''' <summary>
    ''' Picks the image file for CtrlNetSlide1. It first tries a file named after the current row's
    ''' Stahlname, e.g. "S1" gives appPath\Bilder\Profile\Stahl\S1 plus profilExt. If that file is
    ''' missing, it falls back to a path built from aktprofil, chosen by flagProfilPic.
    ''' </summary>
    Private Sub showStahlBild()
        Try
            Dim profil As String
            Dim profilPath As String
            Dim profilName As String = ""
            profilName = grid.Columns.Item("Stahlname").Text
            profilName = appPath & "\Bilder\Profile\Stahl\" & profilName & profilExt
            If System.IO.File.Exists(profilName) Then
                If flagProfilLageStahl Then
                    ' VB turns the Boolean into the text "True", so the control receives the path
                    ' followed by ":True".
                    CtrlNetSlide1.FileName = profilName & ":" & flagProfilLageStahl
                Else
                    CtrlNetSlide1.FileName = profilName
                End If
            Else
                ' If flagProfilPic is not 1 to 4, the name stays empty and the control receives
                ' only profilExt.
                profilName = ""
                ' flagProfilPic 4 uses externApp\Profile\<aktHersteller>\<aktprofil>, 3 uses
                ' externApp\Profile\<aktprofil>\<aktprofil>, 2 uses
                ' appPath\Bilder\Profile\<aktprofil>\<aktprofil> and 1 uses
                ' appPath\Bilder\Profile\<aktprofil>. The checks are independent, but only one
                ' value can match.
                If flagProfilPic = 4 Then
                    profilPath = externApp & "\Profile\" & aktHersteller
                    Err.Clear()
                    profilName = profilPath & "\" & aktprofil
                End If
                If flagProfilPic = 3 Then
                    profilPath = externApp & "\Profile\" & aktprofil
                    Err.Clear()
                    profilName = profilPath & "\" & aktprofil
                End If
                If flagProfilPic = 2 Then
                    profilPath = appPath & "\Bilder\Profile\" & aktprofil
                    Err.Clear()
                    profilName = profilPath & "\" & aktprofil
                End If
                If flagProfilPic = 1 Then
                    profilPath = appPath & "\Bilder\Profile"
                    profilName = profilPath & "\" & aktprofil
                End If
                ' The extension is added here because, unlike the Stahl branch, these fallback
                ' names are built without it.
                CtrlNetSlide1.FileName = profilName & profilExt
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each step has its own Try, so a failure in one step, such as a missing image, does not stop
    ''' the form from being shown and captioned.
    ''' </summary>
    Public Sub showStahlKorrektur(ByVal profil As String, ByVal hersteller As String)
        Try
            ' The menu check is the edit-mode state that editOnOff reads later. It only follows
            ' the global flag when valEditOnOff is positive.
            If valEditOnOff > 0 Then mnuEditOnOff.Checked = flagEditOnOff
        Catch ex As Exception
        End Try
        Try
            aktprofil = profil
            aktHersteller = hersteller
        Catch ex As Exception
        End Try
        Try
            ' A full rebuild happens only on the first use or after a settings change; otherwise
            ' the existing binding and layout are kept.
            If resF Is Nothing Then
                refreshFrm()
            Else
                If resF.changed OrElse settingsChanged Then
                    refreshFrm()
                    settingsChanged = False
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            ' The filter compares against idProfil without quotes, e.g. "17" gives
            ' "IDProfilname=17". It is set after any refreshFrm call, so the rows always belong to
            ' the current profile.
            gridViewStahl.RowFilter = "IDProfilname=" & idProfil
            grid.Splits(0).Caption = ""
            Try
                showStahlBild()
            Catch ex As Exception
            End Try
            Me.Show()
            ' Switching TopMost on and straight off brings the form to the front without leaving
            ' it above other windows.
            Me.TopMost = True
            Me.TopMost = False
            editOnOff()
            grid.Focus()
        Catch ex As Exception
            ' The form is still shown even when filtering or setup fails.
            Me.Show()
        End Try
        Try
            ' The captions are set again here because refreshFrm counted the rows before this
            ' call's RowFilter was applied.
            grid.Caption = gridViewStahl.Count & " " & resG.GetCaptionText("Stahlkorrektur(en)")
            grid.Splits(0).Caption = resG.GetSplitCaptionText("Profil") & "  " & aktprofil
        Catch ex As Exception
        End Try
#If isTouch = 0 Then
        Try
            ' Only compiled when isTouch is 0.
            app.resizeFrm(Me)
        Catch ex As Exception
        End Try
#End If
    End Sub


    ''' <summary>
    ''' A user close is cancelled and turned into a hide, after the grid settings are saved, so the
    ''' instance and its state survive for the next showStahlKorrektur. For any other close reason,
    ''' the settings are saved and both helpers are closed.
    ''' </summary>
    Private Sub frmStahlKorrektur_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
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
    ''' Binds the grid to the sorted default view of the qStahlKorr table, styles it and replaces
    ''' resF and resG. It registers the F1, F3, F11 and F12 buttons and three user functions. The
    ''' subFktName values given here must match the cases in resF_evUserFkt. All columns are left
    ''' locked, and editOnOff decides which ones become editable.
    ''' </summary>
    Private Sub refreshFrm()
        Try
            gridViewStahl = dsStahlKorr.Tables(qStahlKorr).DefaultView
            gridViewStahl.Sort = "Stahlname"
            grid.DataSource = gridViewStahl
            grid.DataMember = ""
            grid.Rebind(False)
            grid.MultiLineExtendColumns()
            grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
            grid.BackColor = Color.FloralWhite
            grid.Caption = ""
            grid.Splits(0).Caption = ""
            grid.Style.BackColor = Color.WhiteSmoke
            grid.Style.BackColor2 = Color.White
            grid.Style.Trimming = StringTrimming.EllipsisCharacter
            grid.Style.Wrap = TextWrapping.Normal
            ' The old helpers are closed before new ones are created, so no old instance keeps
            ' raising events for this grid.
            If Not resG Is Nothing Then
                resG.close()
                resG = Nothing
            End If
            If Not resF Is Nothing Then
                resF.close()
                resF = Nothing
            End If
            grid.ContextMenuStrip = mnuGridKopfContext
            ' resF has to be created first because the resG constructor takes it.
            resF = New clsFormRes(Me, "ProfilStahlKorrektur", "Profildaten", Panel1)
            resG = New clsGridRes(resF, Me, grid, "ProfilStahlKorrektur", "Profildaten", True, True)
            Try
                ' The last two arguments are the fktName and subFktName that resF_evUserFkt
                ' receives when the button is pressed.
                resF.setFktButtonText(System.Windows.Forms.Keys.F1, 0, "Profil Liste", getImageDef("ProfilListe"), "ProfilStahlKorrektur", "ProfilListe")
                resF.setFktButtonText(System.Windows.Forms.Keys.F3, 0, "Neue Korr.", getImageDef("AddRow"), "ProfilStahlKorrektur", "NeueStahlkorrektur")
                resF.setFktButtonText(System.Windows.Forms.Keys.F11, 0, "Save", getImageDef("Save"), "ProfilStahlKorrektur", "Save")
                resF.setFktButtonText(System.Windows.Forms.Keys.F12, 0, "Exit", getImageDef("Exit"), "ProfilStahlKorrektur", "Exit")
                resF.addUserFkt("ProfilStahlKorrektur", "DeleteStahlZeile")
                resF.addUserFkt("ProfilStahlKorrektur", "EditBezeichnung")
                resF.addUserFkt("ProfilStahlKorrektur", "RefreshAllStahlProfile")
            Catch ex As Exception
            End Try
            Dim dspCol As C1.Win.C1TrueDBGrid.C1DisplayColumn
            aktBereich = ""
            grid.Caption = ""
            grid.Splits(0).Caption = ""
            Try
                ' Every column starts read-only and unfocusable; editOnOff unlocks the allowed
                ' ones afterwards.
                For Each dspCol In grid.Splits(0).DisplayColumns
                    dspCol.Style.Trimming = StringTrimming.EllipsisCharacter
                    dspCol.Style.Wrap = TextWrapping.Normal
                    dspCol.Visible = True
                    dspCol.AllowFocus = False
                    dspCol.Locked = True
                    Try
                    Catch ex As Exception
                    End Try
                Next
                Try
                    ' Hidden because every row shown has the same id, which the RowFilter selects.
                    grid.Splits(0).DisplayColumns("IDProfilName").Visible = False
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            ' Grid updates are allowed, but the per-column Locked flags from editOnOff control
            ' what can actually be edited. Rows are never added or deleted in the grid; that goes
            ' through insStahl and delStahl, followed by a reload.
            grid.AllowUpdate = True
            grid.AllowUpdateOnBlur = True
            grid.AllowAddNew = False
            grid.AllowColMove = False
            grid.AllowDelete = False
            grid.FetchRowStyles = True
        Catch ex As Exception
        End Try
        Try
            ' When called from the constructor, no profile filter may be set yet, so this count
            ' can include more rows than showStahlKorrektur later shows.
            grid.Caption = gridViewStahl.Count & " " & resG.GetCaptionText("Stahlkorrektur(en)")
            grid.Splits(0).Caption = resG.GetSplitCaptionText("Profil") & "  " & aktprofil
        Catch ex As Exception
        End Try
        Try
            editOnOff()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Escape returns to the profile list only when flagLeaveMenuEsc is positive and no cell editor
    ''' is open, so Escape during an edit does not leave the form. Enter first moves the editor one
    ''' cell to the right, then commits the grid, which fires AfterColEdit and writes the value.
    ''' </summary>
    Private Sub frmStahlKorrektur_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                If flagLeaveMenuEsc > 0 Then
                    If Not grid.EditActive Then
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
                If grid.EditActive Then SendKeys.Send("{RIGHT}")
                grid.Update()
                grid.UpdateData()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmStahlKorrektur_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Public way for other forms to force the same full rebuild that refreshFrm does.
    ''' </summary>
    Public Sub rebind()
        Try
            refreshFrm()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmStahlKorrektur_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows resF messages in lblSPS with the colours it supplies. A non-empty bereich is shown as
    ''' "bereich =&gt; meldetext", even if meldetext is empty. Without a bereich, an empty meldetext
    ''' hides the label.
    ''' </summary>
    Private Sub resF_errLine(ByVal e As clsFormRes.evErrLineArgs) Handles resF.errLine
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

    ''' <summary>
    ''' Acts only on button release and only for fktName "ProfilStahlKorrektur". Each subFktName is
    ''' mapped to the method registered for it in refreshFrm, and each call is wrapped so that one
    ''' failing action cannot raise out of the event.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static bg As New Collection
        Try
            ' Without this check, a button press would run its action on both press and release.
            If Not e.buttonUp Then Exit Sub
        Catch ex As Exception
        End Try
        Try
            If e.fktName = "ProfilStahlKorrektur" Then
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
                    Case "NeueStahlkorrektur"
                        Try
                            neueStahlkorrektur()
                        Catch ex As Exception
                        End Try
                    Case "DeleteStahlZeile"
                        Try
                            delStahlZeile()
                        Catch ex As Exception
                        End Try
                    Case "EditBezeichnung"
                        Try
                            editBez()
                        Catch ex As Exception
                        End Try
                    Case "RefreshAllStahlProfile"
                        Try
                            insAllStahl()
                        Catch ex As Exception
                        End Try
                    Case "Exit"
                        Me.Hide()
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
    ''' Hides the form and calls editDone; the instance is kept for reuse.
    ''' </summary>
    Private Sub ende()
        Try
            Me.Hide()
            editDone()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Styles a fetched cell as a raised button: contents centred, a 2-pixel border on all sides, a
    ''' gradient from the given colour to white and, if supplied, a centred background image. The
    ''' gradient mode is copied from the grid's base style.
    ''' </summary>
    Private Sub showButton(ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs, ByVal color As Drawing.Color, ByVal img As Drawing.Image)
        Dim bdSize As Integer = 2
        Try
            e.CellStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
            e.CellStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
            e.CellStyle.Trimming = StringTrimming.EllipsisPath
            e.CellStyle.Borders.BorderType = BorderTypeEnum.Raised
            e.CellStyle.BackColor = color
            e.CellStyle.BackColor2 = Color.White
            e.CellStyle.Borders.Left = bdSize
            e.CellStyle.Borders.Right = bdSize
            e.CellStyle.Borders.Bottom = bdSize
            e.CellStyle.Borders.Top = bdSize
            e.CellStyle.VerticalAlignment = AlignVertEnum.Center
            If Not img Is Nothing Then
                e.CellStyle.BackgroundImage = img
                e.CellStyle.BackgroundPictureDrawMode = BackgroundPictureDrawModeEnum.Centered
            End If
            e.CellStyle.GradientMode = grid.Style.GradientMode
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Grid Update and UpdateData commit a pending cell edit, which goes to the database through
    ''' AfterColEdit. The grid settings are then saved through resG, and editDone is called.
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

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        Try
            save()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Leaves this form for fBearbeitungen with an empty argument, after editDone has run.
    ''' </summary>
    Private Sub mnuBearbeitungen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBearbeitungen.Click
        Try
            editDone()
            fBearbeitungen.showBearb("")
            Me.Hide()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Current profile name. It is shown in the split caption and copied into downlProfil after
    ''' each database write.
    ''' </summary>
    Private aktprofil As String = ""
    Private aktHersteller As String = ""
    Private gridViewStahl As DataView
    Private aktBereich As String

    ''' <summary>
    ''' refreshFrm runs here, so the grid and both helpers exist before the first showStahlKorrektur
    ''' call.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.refreshFrm()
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
    ''' Writes the edited cell straight to Stahldaten. The row is found by idProfil plus its
    ''' Stahlname, and the column by the cell's DataField. The static flag makes the handler ignore
    ''' calls while an earlier call is still writing.
    ''' </summary>
    Private Sub grid_AfterColEdit(ByVal sender As Object, ByVal e As ColEventArgs) Handles grid.AfterColEdit
        Static sbsy As Boolean = False
        Try
            If sbsy Then Exit Sub
        Catch ex As Exception
        End Try
        sbsy = True
        Try
            downlProfil = aktprofil
            ' Quotes are doubled so the name fits inside the quoted SQL literal, e.g. O'X becomes
            ' Stahlname='O''X'.
            updateAccess(connProf, "Stahldaten", "IDProfilName=" & idProfil & " and Stahlname='" & grid(grid.Row, "Stahlname").ToString.Replace("'", "''") & "'", e.Column.DataColumn.DataField, grid(grid.Row, e.ColIndex).ToString)
        Catch ex As Exception
        End Try
        sbsy = False
    End Sub

    ''' <summary>
    ''' Same write as AfterColEdit, for touch input. The current cell is moved first, so that
    ''' grid.Row in the filter refers to the row that was edited.
    ''' </summary>
    Private Sub updateGrid(ByVal row As Integer, ByVal col As Integer)
        Try
            grid.Row = row
            grid.Col = col
            downlProfil = aktprofil
            updateAccess(connProf, "Stahldaten", "IDProfilName=" & idProfil & " and Stahlname='" & grid(grid.Row, "Stahlname").ToString.Replace("'", "''") & "'", grid.Columns(col).DataField, grid(row, col).ToString)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reopens the connection, clears the dataset and refills it through adapStahlKorr, then
    ''' rebinds the sorted default view. The caption count is taken from the refilled view.
    ''' </summary>
    Private Sub refreshStahlKorr()
        Try
            Try
                If connProf.State = ConnectionState.Open Then connProf.Close()
                connProf.Open()
            Catch ex As Exception
                ' An open failure is reported, but the refill is still attempted.
                app.msgBoxComm(ex)
            End Try
            dsStahlKorr.Clear()
            adapStahlKorr.Fill(dsStahlKorr, qStahlKorr)
            gridViewStahl = dsStahlKorr.Tables(qStahlKorr).DefaultView
            gridViewStahl.Sort = "Stahlname"
            grid.DataSource = gridViewStahl
            grid.DataMember = ""
            grid.Refresh()
        Catch ex As Exception
        End Try
        Try
            grid.Caption = gridViewStahl.Count & " " & app.resStr("Stahlkorrektur")
            grid.Focus()
        Catch ex As Exception
        End Try
    End Sub


    Private Sub resG_refreshGridAfterEdit() Handles resG.refreshGridAfterEdit
        Try
            editOnOff()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub resG_updateAfterTouchInput(ByVal row As Integer, ByVal col As Integer) Handles resG.updateAfterTouchInput
        Try
            updateGrid(row, col)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the shared frmNewStahl dialog and reads its results once showNewStahl returns. The
    ''' trimmed name is added to the current profile, e.g. " S235 " becomes "S235". If insAll was
    ''' chosen, the name is also added to every profile; the grid is then reloaded. On Error Resume
    ''' Next means a failing step is skipped and the next one still runs.
    ''' </summary>
    Private Sub neueStahlkorrektur()
        On Error Resume Next
        If fNewStahl Is Nothing Then
            fNewStahl = New frmNewStahl
        End If
        With fNewStahl
            .showNewStahl(Me)
            Dim stahlname As String = .stahlname.Trim
            Dim insAll As Boolean = .insAll
            Dim bez As String = .bez
            If stahlname <> "" And idProfil <> "" Then
                insStahl(idProfil, stahlname, bez)
            End If
            If insAll Then
                insAllStahl(stahlname, bez)
            End If
            refreshStahlKorr()
            downlProfil = aktprofil
        End With
    End Sub
    ''' <summary>
    ''' Fills the dialog with the current row's Bezeichnung and Stahlname and stops if the row has
    ''' no name. Through insStahl, a non-empty new Bezeichnung overwrites the existing row's value,
    ''' and it is also applied to all profiles if insAll is set.
    ''' </summary>
    Private Sub editBez()
        On Error Resume Next
        If fNewStahl Is Nothing Then
            fNewStahl = New frmNewStahl
        End If
        With fNewStahl
            .txtBez.Text = grid.Columns.Item("Bezeichnung").Text
            .txtStahlname.Text = grid.Columns.Item("Stahlname").Text
            Dim stahlname As String = .txtStahlname.Text
            If stahlname = "" Then Exit Sub
            ' Set to True here and not reset in this method, so the dialog instance keeps it for
            ' later calls.
            .editbez = True
            .showNewStahl(Me)
            Dim insAll As Boolean = .insAll
            Dim bez As String = .bez
            If stahlname <> "" And idProfil <> "" Then
                insStahl(idProfil, stahlname, bez)
            End If
            If insAll Then
                insAllStahl(stahlname, bez)
            End If
            refreshStahlKorr()
        End With
    End Sub

    ''' <summary>
    ''' Adds or updates one Stahldaten row for profile id. An existing row gets bez when bez is not
    ''' empty. If bez is empty and the row's Bezeichnung is also empty, the ProfilListe Bezeichnung
    ''' of that id is copied in instead. A missing row is inserted. openProf returning True, or
    ''' throwing, aborts before any SQL runs. The grid is not reloaded here; callers do that.
    ''' </summary>
    Private Sub insStahl(ByVal id As String, ByVal stahlname As String, ByVal bez As String)
        If stahlname = "" Then Exit Sub
        If id = "" Then Exit Sub
        Try
            If openProf() Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            Dim sqlStr As String = ""
            Dim comm As OleDbCommand
            Dim bez1 As String = ""
            Dim reader As OleDbDataReader
            Dim readerP As OleDbDataReader
            sqlStr = "Select * from ProfilListe where IDProfilname=" & id
            comm = New OleDbCommand(sqlStr, connProf)
            readerP = comm.ExecuteReader
            sqlStr = "Select * from Stahldaten where IDProfilname=" & id & " and Stahlname=?"
            comm = New OleDbCommand(sqlStr, connProf)
            ' OleDb binds ? markers by position, not by parameter name, so the AddWithValue calls
            ' must follow the order of the ? markers in the SQL.
            comm.Parameters.AddWithValue("@Stahlname", stahlname)
            reader = comm.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                If bez <> "" Then
                    sqlStr = "Update Stahldaten Set Bezeichnung=? where IDProfilname=" & id & " and Stahlname=?"
                    comm = New OleDbCommand(sqlStr, connProf)
                    comm.Parameters.AddWithValue("@Bezeichnung", bez)
                    comm.Parameters.AddWithValue("@Stahlname", stahlname)
                    comm.ExecuteNonQuery()
                Else
                    If reader("Bezeichnung").ToString = "" Then
                        If readerP.HasRows Then
                            readerP.Read()
                            If readerP("Bezeichnung").ToString <> "" Then
                                bez1 = readerP("Bezeichnung").ToString
                                sqlStr = "Update Stahldaten Set Bezeichnung=? where IDProfilname=" & id & " and Stahlname=?"
                                comm = New OleDbCommand(sqlStr, connProf)
                                comm.Parameters.AddWithValue("@Bezeichnung", bez1)
                                comm.Parameters.AddWithValue("@Stahlname", stahlname)
                                comm.ExecuteNonQuery()
                            End If
                        End If
                    End If
                End If
            Else
                ' The two ? markers are Stahlname and Bezeichnung, in that order; the id is placed
                ' into the SQL text between them.
                sqlStr = "Insert into Stahldaten (Stahlname,IDProfilname,Bezeichnung) Values (?, " & id & ",?)"
                comm = New OleDbCommand(sqlStr, connProf)
                comm.Parameters.AddWithValue("@Stahlname", stahlname)
                comm.Parameters.AddWithValue("@Bezeichnung", If(bez, ""))
                comm.ExecuteNonQuery()
            End If
            reader.Close()
            readerP.Close()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            ' The connection is closed and reopened after the commands have run, whether or not
            ' they succeeded.
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        downlProfil = aktprofil
    End Sub

    ''' <summary>
    ''' Deletes every Stahldaten row with this id and name. Errors from the delete are swallowed
    ''' without a message. The connection is then reopened and the grid is reloaded.
    ''' </summary>
    Private Sub delStahl(ByVal id As String, ByVal stahlname As String)
        If stahlname = "" Then Exit Sub
        If id = "" Then Exit Sub
        Try
            If openProf() Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            Dim comm As OleDbCommand
            Dim sqlStr As String = "Delete * from Stahldaten where IDProfilname=" & id & " and Stahlname=?"
            comm = New OleDbCommand(sqlStr, connProf)
            comm.Parameters.AddWithValue("@Stahlname", stahlname)
            comm.ExecuteNonQuery()
        Catch ex As Exception
        End Try
        Try
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            refreshStahlKorr()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Runs the same add-or-update as insStahl for every id in ProfilListe. When bez is empty, the
    ''' fallback description comes from the ProfilListe row currently being read. If a step fails
    ''' inside the loop, the rest of the profiles are skipped without a message.
    ''' </summary>
    Private Sub insAllStahl(ByVal stahlname As String, ByVal bez As String)
        If stahlname = "" Then Exit Sub
        Try
            If openProf() Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            Dim sqlStr As String = ""
            Dim id As String
            Dim comm As OleDbCommand
            Dim reader As OleDbDataReader
            Dim reader1 As OleDbDataReader
            sqlStr = "Select * from Profilliste"
            comm = New OleDbCommand(sqlStr, connProf)
            reader1 = comm.ExecuteReader
            If reader1.HasRows Then
                Do While reader1.Read
                    id = reader1("IDProfilname").ToString
                    sqlStr = "Select * from Stahldaten where IDProfilname=" & id & " and Stahlname=?"
                    comm = New OleDbCommand(sqlStr, connProf)
                    comm.Parameters.AddWithValue("@Stahlname", stahlname)
                    reader = comm.ExecuteReader
                    If reader.HasRows Then
                        reader.Read()
                        If bez <> "" Then
                            sqlStr = "Update Stahldaten Set Bezeichnung=? where IDProfilname=" & id & " and Stahlname=?"
                            comm = New OleDbCommand(sqlStr, connProf)
                            comm.Parameters.AddWithValue("@Bezeichnung", bez)
                            comm.Parameters.AddWithValue("@Stahlname", stahlname)
                            comm.ExecuteNonQuery()
                        Else
                            If reader("Bezeichnung").ToString = "" Then
                                If reader1.HasRows Then
                                    If reader1("Bezeichnung").ToString <> "" Then
                                        Dim bez1 As String = reader1("Bezeichnung").ToString
                                        sqlStr = "Update Stahldaten Set Bezeichnung=? where IDProfilname=" & id & " and Stahlname=?"
                                        comm = New OleDbCommand(sqlStr, connProf)
                                        comm.Parameters.AddWithValue("@Bezeichnung", bez1)
                                        comm.Parameters.AddWithValue("@Stahlname", stahlname)
                                        comm.ExecuteNonQuery()
                                    End If
                                End If
                            End If
                        End If
                    Else
                        sqlStr = "Insert into Stahldaten (Stahlname,IDProfilname,Bezeichnung) Values (?, " & id & ",?)"
                        comm = New OleDbCommand(sqlStr, connProf)
                        comm.Parameters.AddWithValue("@Stahlname", stahlname)
                        comm.Parameters.AddWithValue("@Bezeichnung", If(bez, ""))
                        comm.ExecuteNonQuery()
                    End If
                    reader.Close()
                Loop
            End If
            reader1.Close()
        Catch ex As Exception
        End Try
        Try
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        downlProfil = aktprofil
    End Sub
    ''' <summary>
    ''' Copies every distinct Stahlname and Bezeichnung pair found anywhere in Stahldaten into every
    ''' profile, so the query runs once per profile and one lookup runs per pair. Because pairs are
    ''' grouped by both columns, a name with descriptions "A" and "B" gives two pairs. An existing
    ''' row ends up with whichever non-empty pair is read last.
    ''' </summary>
    Private Sub insAllStahl()
        Try
            If openProf() Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            Dim sqlStr As String = ""
            Dim id As String
            Dim comm As OleDbCommand
            Dim reader As OleDbDataReader
            Dim reader1 As OleDbDataReader
            Dim reader2 As OleDbDataReader
            sqlStr = "Select * from Profilliste"
            comm = New OleDbCommand(sqlStr, connProf)
            reader1 = comm.ExecuteReader
            ' With no profiles, the method returns here, so the connection reset and the grid
            ' reload below do not happen.
            If Not reader1.HasRows Then
                reader1.Close()
                Exit Sub
            End If
            Do While reader1.Read
                sqlStr = "SELECT Stahlname, Bezeichnung FROM Stahldaten GROUP BY Stahlname, Bezeichnung;"
                comm = New OleDbCommand(sqlStr, connProf)
                reader2 = comm.ExecuteReader
                If reader2.HasRows Then
                    Do While reader2.Read
                        id = reader1("IDProfilname").ToString()
                        Dim stahlname As String = reader2("Stahlname").ToString()
                        Dim bez As String = reader2("Bezeichnung").ToString()
                        sqlStr = "Select * from Stahldaten where IDProfilname=" & id & " and Stahlname=?"
                        comm = New OleDbCommand(sqlStr, connProf)
                        comm.Parameters.AddWithValue("@Stahlname", stahlname)
                        reader = comm.ExecuteReader
                        If reader.HasRows Then
                            reader.Read()
                            If bez <> "" Then
                                sqlStr = "Update Stahldaten Set Bezeichnung=? where IDProfilname=" & id & " and Stahlname=?"
                                comm = New OleDbCommand(sqlStr, connProf)
                                comm.Parameters.AddWithValue("@Bezeichnung", bez)
                                comm.Parameters.AddWithValue("@Stahlname", stahlname)
                                comm.ExecuteNonQuery()
                            Else
                                If reader("Bezeichnung").ToString = "" Then
                                    If reader2.HasRows Then
                                        If reader2("Bezeichnung").ToString <> "" Then
                                            Dim bez1 As String = reader2("Bezeichnung").ToString()
                                            sqlStr = "Update Stahldaten Set Bezeichnung=? where IDProfilname=" & id & " and Stahlname=?"
                                            comm = New OleDbCommand(sqlStr, connProf)
                                            comm.Parameters.AddWithValue("@Bezeichnung", bez1)
                                            comm.Parameters.AddWithValue("@Stahlname", stahlname)
                                            comm.ExecuteNonQuery()
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            sqlStr = "Insert into Stahldaten (Stahlname,IDProfilname,Bezeichnung) Values (?, " & id & ",?)"
                            comm = New OleDbCommand(sqlStr, connProf)
                            comm.Parameters.AddWithValue("@Stahlname", stahlname)
                            comm.Parameters.AddWithValue("@Bezeichnung", bez)
                            comm.ExecuteNonQuery()
                        End If
                        reader.Close()
                    Loop
                End If
                reader2.Close()
            Loop
            reader1.Close()
        Catch ex As Exception
        End Try
        Try
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            refreshStahlKorr()
        Catch ex As Exception
        End Try
        downlProfil = aktprofil
    End Sub

    Private Sub mnuNeueStahlkorrektur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNeueStahlkorrektur.Click
        Try
            neueStahlkorrektur()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuInsAllProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsAllProfilStahl.Click
        Try
            insAllStahl()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuLoescheZeile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoescheZeile.Click
        Try
            delStahlZeile()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Asks for an OK or Cancel confirmation that names the current row's Stahlname, and deletes
    ''' only after OK.
    ''' </summary>
    Private Sub delStahlZeile()
        Try
            Dim msg As String = app.resStr("Delete Stahlkorrektur:") & grid.Columns.Item("Stahlname").Text
            Dim reply As MsgBoxResult = MsgBox(msg, MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal)
            If reply = MsgBoxResult.Ok Then
                delStahl(idProfil, grid.Columns.Item("Stahlname").Text)
            End If
        Catch ex As Exception
        End Try
    End Sub


    Private Sub mnuEditBezeichnung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditBezeichnung.Click
        Try
            editBez()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuPopUpNeueStahlkorrektur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpNeueStahlkorrektur.Click
        Try
            neueStahlkorrektur()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hides the form and discards resF, so the next showStahlKorrektur finds it Nothing and
    ''' rebuilds everything through refreshFrm.
    ''' </summary>
    Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
        Try
            ende()
        Catch ex As Exception
        End Try
        Try
            If Not resF Is Nothing Then
                resF.close()
                resF = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses the main menu check as the edit-mode state and copies it to the popup item and both
    ''' icons. It then locks all columns. Visible columns other than STAHLNAME, BEZEICHNUNG and
    ''' BESCHREIBUNG (compared in upper case) are made focusable, and become editable in edit mode,
    ''' unless getLockedUserRights returns True. Those three columns stay read-only; names and
    ''' descriptions change only through editBez.
    ''' </summary>
    Private Sub editOnOff()
        Dim onOff As Boolean = mnuEditOnOff.Checked
        Try
            mnuEditOnOff.Checked = onOff
            mnuPopUpEditOnOff.Checked = onOff
            If onOff Then
                mnuEditOnOff.Image = getImageDef("checked")
                mnuPopUpEditOnOff.Image = getImageDef("checked")
            Else
                mnuEditOnOff.Image = getImageDef("unchecked")
                mnuPopUpEditOnOff.Image = getImageDef("unchecked")
            End If
        Catch ex As Exception
        End Try
        Try
        Catch ex As Exception
        End Try
        Try
            grid.ContextMenuStrip = mnuGridKopfContext
        Catch ex As Exception
        End Try
        Dim dspCol As C1.Win.C1TrueDBGrid.C1DisplayColumn
        Try
            For Each dspCol In grid.Splits(0).DisplayColumns
                dspCol.Locked = True
                dspCol.AllowFocus = False
                If dspCol.Visible Then
                    Select Case dspCol.DataColumn.DataField.ToUpper
                        Case "STAHLNAME", "BEZEICHNUNG", "BESCHREIBUNG"
                        Case Else
                            If Not resG.getLockedUserRights(dspCol.DataColumn.DataField) Then
                                ' When edit mode is off, these columns can still receive focus but
                                ' stay locked, so they can be navigated but not changed.
                                dspCol.Locked = Not onOff
                                dspCol.AllowFocus = True
                            End If
                    End Select
                End If
            Next
        Catch ex As Exception
        End Try
        Try
            ' Only this main menu item is switched here.
            mnuNeueStahlkorrektur.Enabled = onOff
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Both toggles flip the main menu check, because editOnOff reads only that item and copies its
    ''' state to the popup item.
    ''' </summary>
    Private Sub mnuEditOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditOnOff.Click
        Try
            mnuEditOnOff.Checked = Not mnuEditOnOff.Checked
            editOnOff()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuPopUpEditOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpEditOnOff.Click
        Try
            mnuEditOnOff.Checked = Not mnuEditOnOff.Checked
            editOnOff()
        Catch ex As Exception
        End Try
    End Sub
End Class
