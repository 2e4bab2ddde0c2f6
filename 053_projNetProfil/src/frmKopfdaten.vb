' Shows one profile's header record in a C1TrueDBGrid and writes each cell edit back to the
' profile database. The grid uses the inverted view, so each field is a row. refreshFrm rebuilds
' the grid binding and the form and grid helpers resF and resG, creating resF first because resG
' is built on it. showKopf filters the shared profile table to the chosen profile, reads its name
' and picture path, sets the formula context and shows the form. Column visibility comes from the
' active area (aktBereich) and from user rights, and cell colours come from the formula status in
' FetchCellStyle. The export, copy, import and formula actions all end in updateKopf, which
' reloads every dataset from the open connection.
Imports System.Data.OleDb
Imports ADODB
Imports projProfilDXFVisu
Imports projStyleIcons
Friend Class frmKopfdaten
    ''' <summary>
    ''' Set to True from outside to force showKopf to run a full refreshFrm on its next call;
    ''' showKopf resets it to False after that rebuild.
    ''' </summary>
    Public settingsChanged As Boolean = False

    ''' <summary>
    ''' Form-level helper created in refreshFrm; it owns the function buttons and raises errLine,
    ''' evUserFkt and refreshFormAfterEdit, which are handled further down.
    ''' </summary>
    Private WithEvents resF As ProjNetMain.clsFormRes
    ''' <summary>
    ''' Grid helper built on resF in refreshFrm; it saves the grid layout, answers the visibility
    ''' and locking rights checks and reports touch input and edits back to this form.
    ''' </summary>
    Private WithEvents resG As ProjNetMain.clsGridRes
    Private ctrlProfilDXFVisu As projProfilDXFVisu.ctrlProfilDXFVisu
    ''' <summary>
    ''' Holds the grid row at the moment editFarben or editStahl hands over to the colour or steel
    ''' correction form.
    ''' </summary>
    Dim currentRow As Integer = -1
    ''' <summary>
    ''' DefaultView of the shared profile list table; its RowFilter narrows the grid to a single
    ''' IDProfilname, and the filter stays in place when updateKopf refills the table.
    ''' </summary>
    Dim gridView As DataView
    ''' <summary>
    ''' Name of the area whose columns are shown; an empty value shows every column, and refreshFrm
    ''' sets it to the first non-empty area if it is still empty.
    ''' </summary>
    Friend aktBereich As String = ""
    ''' <summary>
    ''' Profile name read from the current grid row in showKopf; it is the profile key for every
    ''' formula, export and copy call in this form.
    ''' </summary>
    Dim kopfProfName As String
    ''' <summary>
    ''' A user close is cancelled and turned into hiding the form, so the instance and its helpers
    ''' survive for the next showKopf; any other close reason falls through to the final save and to
    ''' closing both helpers.
    ''' </summary>
    Private Sub frmProfilkopf_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            If (e.CloseReason = CloseReason.UserClosing) Then
                e.Cancel = True
                ' Saves the grid layout before hiding; Exit Sub then skips the close calls below,
                ' so the helpers stay alive while the form is only hidden.
                resG.Save()
                Me.Hide()
                editDone()
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        ' Reached only when the close was not started by the user; the layout is saved before resG
        ' and resF are closed, because a closed helper can no longer save.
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
    ''' Rebuilds column visibility for the active area. Each column is first reset to visible and
    ''' locked, with FetchStyle on so FetchCellStyle fires for it, and is then filtered by area and
    ''' by user rights. Coloured columns get a matching header gradient, and the ID and name helper
    ''' columns are hidden. Locking is only reset here; editOnOff must run afterwards to unlock
    ''' editable fields again.
    ''' </summary>
    Private Sub setColVisibleBereich()
        Try
            For Each col As C1.Win.C1TrueDBGrid.C1DisplayColumn In Me.grid.Splits(0).DisplayColumns
                Try
                    Dim Feld As String = col.DataColumn.DataField
                    col.Visible = True
                    col.Locked = True
                    col.FetchStyle = True
                    ' colKopfColumnBereich maps a field to its area name; a field that is not in
                    ' it is shown in every area, and an empty aktBereich skips the area filter
                    ' altogether.
                    If colKopfColumnBereich.Contains(Feld) Then
                        If aktBereich <> "" Then
                            Feld = colKopfColumnBereich(Feld)
                            If Feld <> aktBereich Then col.Visible = False
                        End If
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' User rights are applied only to columns the area check left visible, so a
                    ' column hidden by area is never shown again here.
                    If col.Visible = True Then
                        If resG.getVisibleUserRights(col.DataColumn.DataField, True) = False Then col.Visible = False
                    End If
                Catch ex As Exception

                End Try
                Try
                    If col.Visible = True Then
                        ' WhiteSmoke is the grid default set in refreshFrm, so only columns with
                        ' their own colour get a coloured header. With the default 0.8 shade, a
                        ' back colour of (100,0,200) gives BackColor2 (193,153,233), which is 60%
                        ' of the way to white.
                        If col.Style.BackColor <> Color.WhiteSmoke Then
                            col.HeadingStyle.BackColor = col.Style.BackColor
                            col.HeadingStyle.BackColor2 = setColorShade(col.HeadingStyle.BackColor)
                            col.HeadingStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.VerticalCenter
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
            Me.grid.HeadingStyle.Borders.Color = Color.LightGray
            Me.grid.HeadingStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.SolidBorder
        Catch ex As Exception

        End Try
        ' Each helper column is hidden in its own Try, so a column missing from the current
        ' binding does not stop the others from being hidden.
        Try
            Me.grid.Splits(0).DisplayColumns("IDProfilName").Visible = False
        Catch ex As Exception

        End Try
        Try
            Me.grid.Splits(0).DisplayColumns("Profilliste.IDHersteller").Visible = False
        Catch ex As Exception

        End Try
        Try
            Me.grid.Splits(0).DisplayColumns("Herstellerliste.IDHersteller").Visible = False
        Catch ex As Exception

        End Try
        Try
            Me.grid.Splits(0).DisplayColumns("Profilname").Visible = False
            Me.grid.Splits(0).DisplayColumns("ProfilHersteller").Visible = False
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the whole form in a fixed order: close the old helpers, rebind and style the grid,
    ''' create resF and then resG, register the buttons, build the area buttons, apply visibility,
    ''' set the row filter and reapply edit locking. The grid stays disabled during the rebuild and
    ''' is enabled again at the end.
    ''' </summary>
    Private Sub refreshFrm()
        Dim col As Integer
        Dim Bereich As String

        Try
            CtrlNetSlide1.profilLage = flagProfilLagePvc
        Catch ex As Exception

        End Try
        ' The old helpers are closed before new ones are created, so two helper instances never
        ' handle the same grid and panel at the same time.
        Try
            If resG IsNot Nothing Then
                resG.close()
                resG = Nothing
            End If
            If resF IsNot Nothing Then
                resF.close()
                resF = Nothing
            End If
        Catch ex As Exception

        End Try

        Try
            Try
                Me.grid.Enabled = False
                ' Binds to the shared table's DefaultView sorted by Profilname; Rebind(False)
                ' rebuilds the columns from that view.
                gridView = dsProfilListe.Tables(sProfilListe).DefaultView
                gridView.Sort = "Profilname"
                Me.grid.DataSource = gridView
                Me.grid.DataMember = ""
                Me.grid.Rebind(False)
                Me.grid.MultiLineExtendColumns()
                Me.grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
                Me.grid.BackColor = Color.FloralWhite
                Me.grid.Caption = ""
                Me.grid.Splits.Item(0).Caption = ""
                Me.grid.Style.BackColor = Color.WhiteSmoke
                Me.grid.Style.BackColor2 = Color.White
                Me.grid.Style.Trimming = StringTrimming.EllipsisCharacter
                Me.grid.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.Character
                ' Inverted view shows each record as a column and each field as a row;
                ' getGridColSize measures widths differently for this mode.
                Me.grid.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Inverted
                Me.grid.ContextMenuStrip = Me.mnuGridKopfContext

            Catch ex As Exception

            End Try

            Try
                ' resF must exist before resG, because resG is built on it; if creating resF
                ' fails, resG is built on Nothing.
                resF = New ProjNetMain.clsFormRes(Me, "ProfilKopf", "Profildaten", Me.Panel1, Nothing, False, Nothing, "", False, 0)
            Catch ex As Exception

            End Try
            Try
                resG = New ProjNetMain.clsGridRes(resF, Me, Me.grid, "ProfilKopf", "Profildaten", True, True)
            Catch ex As Exception

            End Try
            Try
                ' The captions show the manufacturer and name of the current record. showKopf
                ' repeats this after filtering, because here the row may still be any profile.
                Me.grid.Caption = resG.GetCaptionText("Hersteller") & "  " & Me.grid.Columns("ProfilHersteller").Text
                Me.grid.Splits.Item(0).Caption = resG.GetSplitCaptionText("Profil") & "  " & Me.grid.Columns("Profilname").Text
            Catch ex As Exception

            End Try
            Try
                ' Each button's last two text arguments are the fktName and subFktName that come
                ' back in resF_evUserFkt. F3 is registered under "Profilliste", which is why that
                ' handler tests that name separately.
                resF.setFktButtonText(Keys.F1, 0, "Profil Liste", getImageDef("ProfilListe"), "ProfilKopf", "ProfilListe", False)
                resF.setFktButtonText(Keys.F2, 0, "Editiere Bearb", getImageDef("ProfildatenEditBearb"), "ProfilKopf", "EditBearb", False)
                resF.setFktButtonText(Keys.F3, 0, "Editiere Farben", getImageDef("ProfildatenEditFarbe"), "Profilliste", "EditFarben", False)
                resF.setFktButtonText(Keys.F11, 0, "Save", getImageDef("Save"), "ProfilKopf", "Save", False)
                resF.setFktButtonText(Keys.F12, 0, "Exit", getImageDef("Exit"), "ProfilKopf", "Exit", False)
                resF.addUserFkt("ProfilKopf", "EditStahldaten", False, StyleIcons.DefIconNames.NULL)
                resF.addUserFkt("ProfilKopf", "Bereich", False, StyleIcons.DefIconNames.NULL)
            Catch ex As Exception

            End Try
            Try
                ' col counts the areas from 3, so only the first eight areas (3 to 10) get a
                ' button; later areas are looped over but not added. An empty area name never gets
                ' a button, and aktBereich takes the first non-empty name. For areas {"", "A",
                ' "B"}, aktBereich becomes "A".
                col = 3
                For Each Bereich In colKopfBereiche
                    If aktBereich = "" Then aktBereich = Bereich
                    If col <= 10 Then
                        If Bereich <> "" Then resF.addUserFkt("ProfilKopf", "Bereich~" & Bereich, False, StyleIcons.DefIconNames.NULL)
                    End If
                    col = col + 1
                Next
            Catch ex As Exception

            End Try
            Try
                setColVisibleBereich()
            Catch ex As Exception

            End Try
            ' Updating is allowed at grid level, but each column was just locked in
            ' setColVisibleBereich; editOnOff below decides which fields can really be edited.
            Me.grid.AllowUpdate = True
            Me.grid.AllowUpdateOnBlur = True
            Me.grid.AllowAddNew = False
            Me.grid.AllowColMove = False
            Me.grid.AllowDelete = False
            Me.grid.FetchRowStyles = True
        Catch ex As Exception

        End Try
        Try
            ' idProfil is put unquoted into the filter expression, so it must be a numeric ID; an
            ' empty ID removes the filter and shows every profile.
            If idProfil <> "" Then
                gridView.RowFilter = "IDProfilname=" & idProfil
            Else
                gridView.RowFilter = ""
            End If
        Catch ex As Exception
        End Try

        Try
            editOnOff()
        Catch ex As Exception

        End Try
        Try
            Me.grid.Enabled = True
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Escape leaves for the profile list only when flagLeaveMenuEsc is above 0 and no cell edit is
    ''' open, so Escape during an edit is left to the grid to cancel that edit.
    ''' </summary>
    Private Sub frmKopfdaten_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            If (e.KeyCode = Keys.Escape) Then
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
            ' Enter commits the value in place. During an edit, a Right arrow key is sent so the
            ' cell loses edit mode, and Update and UpdateData then push the value into the bound
            ' view.
            If (e.KeyCode = Keys.Enter) Then
                e.Handled = True
                If grid.EditActive = True Then SendKeys.Send("{RIGHT}")
                grid.Update()
                grid.UpdateData()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmKopfdaten_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Public entry for callers that need the binding rebuilt, for example after the shared profile
    ''' table was replaced.
    ''' </summary>
    Public Sub rebind()
        Try
            refreshFrm()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmKopfdaten_Resize(sender As Object, e As System.EventArgs) Handles MyBase.Resize
        Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows messages from resF in lblSPS using the colours given by the event. With an area the
    ''' text reads "area =&gt; message"; with no area and no message the label is hidden. For
    ''' example, bereich "Bearb" and meldetext "Fehler" give "Bearb =&gt; Fehler".
    ''' </summary>
    Private Sub resF_errLine(e As ProjNetMain.clsFormRes.evErrLineArgs) Handles resF.errLine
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
    ''' Dispatches the function buttons and user functions registered in refreshFrm by their fktName
    ''' and subFktName. The area buttons are matched by the "Bereich" prefix in Case Else, and the
    ''' area name itself comes from e.path.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As ProjNetMain.clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static bereichListe As New Collection
        Try
            ' Returns on button press, so each action runs once, on release.
            If e.buttonUp = False Then Exit Sub
        Catch ex As Exception

        End Try

        Try
            If e.fktName = "Profilliste" And e.subFktName = "EditFarben" Then editFarben()
            If e.fktName = "ProfilKopf" Then
                Select Case e.subFktName
                    Case "ProfilListe"
                        Try
                            editDone()
                            fProfListe.showListe()
                            Me.Hide()
                        Catch ex As Exception

                        End Try
                    ' The processing form is opened before this form hides, so one of the two
                    ' stays on screen.
                    Case "EditBearb"
                        Try
                            Call fBearbeitungen.showBearb("")
                            Me.Hide()
                        Catch ex As Exception

                        End Try
                    Case "EditFarben"
                        Try
                            editFarben()
                        Catch ex As Exception

                        End Try
                    Case "EditStahldaten"
                        Try
                            editStahl()
                        Catch ex As Exception

                        End Try
                    Case "Save"
                        Try
                            save()
                        Catch ex As Exception

                        End Try
                    ' Hides before editDone, the same order as ende, so editDone runs once the
                    ' form is no longer visible.
                    Case "Exit"
                        Me.Hide()
                        editDone()
                    Case Else
                        ' Matches both the plain "Bereich" function and the "Bereich~name"
                        ' buttons. The grid is disabled while visibility, locking and the splitter
                        ' width are recomputed, because switching areas changes which fields are
                        ' visible and how wide the grid must be.
                        If e.subFktName.StartsWith("Bereich") = True Then
                            aktBereich = e.path
                            Try
                                Me.grid.Enabled = False
                                setColVisibleBereich()
                                editOnOff()
                                SetSplitterSize()
                            Catch ex As Exception

                            End Try
                            Try

                            Catch ex As Exception

                            End Try

                            Try
                                Me.grid.Enabled = True
                            Catch ex As Exception

                            End Try
                        End If
                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub mnuExit_Click(sender As Object, e As System.EventArgs) Handles mnuExit.Click
        Try
            ende()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shared leave path for the menu and for resF's refreshFormAfterEdit: hide the form, then
    ''' finish editing.
    ''' </summary>
    Private Sub ende()
        Try
            Me.Hide()
            editDone()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Styles a fetched cell like a button: left-aligned, 2-pixel simple borders on all sides, a
    ''' gradient to white using the grid's gradient mode, and an optional image centred with its
    ''' aspect ratio kept.
    ''' </summary>
    Private Sub showButton(e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs, cellColor As Color, Optional img As Image = Nothing)
        Dim borders As Integer = 2
        Try
            e.CellStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Near

            e.CellStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
            e.CellStyle.Trimming = StringTrimming.EllipsisPath

            e.CellStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Simple
            e.CellStyle.BackColor = cellColor
            e.CellStyle.BackColor2 = Color.White
            e.CellStyle.Borders.Left = borders
            e.CellStyle.Borders.Right = borders
            e.CellStyle.Borders.Bottom = borders
            e.CellStyle.Borders.Top = borders
            e.CellStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
            If img IsNot Nothing Then
                e.CellStyle.BackgroundImage = img
                e.CellStyle.BackgroundPictureDrawMode = C1.Win.C1TrueDBGrid.BackgroundPictureDrawModeEnum.CenterAlignedPreserveAspect
            End If
            e.CellStyle.GradientMode = grid.Style.GradientMode
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Commits any open cell edit into the bound view before resG saves, so the saved state
    ''' includes the last typed value; each step has its own Try, so a failure does not skip
    ''' editDone.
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
    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles mnuSave.Click
        Try
            save()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Main entry for showing a profile header. editProfil, when given, selects the profile by
    ''' name; otherwise the shared idProfil is used. The form is rebuilt only when there are no
    ''' helpers yet, when resF reports changes or when settingsChanged is set. It then filters,
    ''' reads the profile name, sets the picture and formula context, shows the form and sizes the
    ''' splitter.
    ''' </summary>
    Public Sub showKopf(Optional editProfil As String = "")
        Dim rows() As DataRow
        Try
            ' Other modal forms are closed before this form is shown.
            closeModaleForms()
        Catch ex As Exception

        End Try

        Try
            If resF Is Nothing Then
                refreshFrm()
            Else
                ' When a rebuild happens, settingsChanged is cleared afterwards, so a later call
                ' without changes only refilters.
                If resF.changed Or settingsChanged Then
                    refreshFrm()
                    settingsChanged = False
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            If editProfil <> "" Then
                ' Single quotes are doubled for the DataTable.Select expression, so the name
                ' O'Neil is searched as 'O''Neil'. If no row matches, idProfil keeps its previous
                ' value.
                rows = dsProfilListe.Tables(sProfilListe).Select("ProfilName='" & editProfil.Replace("'", "''") & "'")
                If rows.Count > 0 Then
                    idProfil = rows(0).Item("IDProfilname")
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            Me.grid.Enabled = False
            gridView.RowFilter = "IDProfilname=" & idProfil
        Catch ex As Exception
        End Try

        Try
            Me.grid.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Inverted
            Try
                ' After the filter the current row is the chosen profile; its name becomes the key
                ' for formulas, exports and the picture path below.
                kopfProfName = Me.grid.Item(Me.grid.Row, "ProfilName").ToString
            Catch ex As Exception

            End Try
            Try
                If cFormel Is Nothing = False Then cFormel.initFormelnKontext(kopfProfName, True)
            Catch ex As Exception

            End Try
            Try
                Dim newPath As String
                Dim picFile As String = ""
                ' flagProfilPic picks the picture location. With 4 it is
                ' externApp\Profile\<manufacturer>\<name>, with 3 externApp\Profile\<name>\<name>,
                ' with 2 appPath\Bilder\Profile\<name>\<name>, and with 1
                ' appPath\Bilder\Profile\<name>. profilExt is appended in every case, and any
                ' other value leaves picFile empty.
                If flagProfilPic = 4 Then
                    newPath = externApp & "\Profile\" & Me.grid.Item(Me.grid.Row, "ProfilHersteller").ToString
                    Err.Clear()
                    picFile = newPath & "\" & Me.grid.Item(Me.grid.Row, "ProfilName").ToString
                End If
                If flagProfilPic = 3 Then
                    newPath = externApp & "\Profile\" & Me.grid.Item(Me.grid.Row, "ProfilName").ToString
                    Err.Clear()
                    picFile = newPath & "\" & Me.grid.Item(Me.grid.Row, "ProfilName").ToString
                End If
                If flagProfilPic = 2 Then
                    newPath = appPath & "\Bilder\Profile\" & Me.grid.Item(Me.grid.Row, "ProfilName").ToString
                    Err.Clear()
                    picFile = newPath & "\" & Me.grid.Item(Me.grid.Row, "ProfilName").ToString
                End If
                If flagProfilPic = 1 Then
                    newPath = appPath & "\Bilder\Profile"
                    picFile = newPath & "\" & Me.grid.Item(Me.grid.Row, "ProfilName").ToString
                End If
                CtrlNetSlide1.FileName = picFile & profilExt
            Catch ex As Exception

            End Try

            Try
                ' flagRefreshKopfdaten is a one-shot request for a full rebuild and is cleared
                ' before use; otherwise only column visibility is reapplied.
                If flagRefreshKopfdaten Then
                    flagRefreshKopfdaten = False
                    refreshFrm()
                Else
                    Try
                        setColVisibleBereich()
                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception

            End Try
            Try
                If valEditOnOff > 0 Then
                    mnuEditOnOff.Checked = flagEditOnOff
                End If
            Catch ex As Exception

            End Try
            Try
                initFormeln()
            Catch ex As Exception

            End Try
            ' The form is shown before editOnOff, and the outer Catch also shows it, so a failure
            ' in the steps above still brings the form up.
            MyBase.Show()
            editOnOff()
            Me.grid.Focus()

        Catch ex As Exception
            MyBase.Show()
        End Try
        ' Captions are set again after the filter so they name the profile actually shown, not the
        ' first row seen during refreshFrm.
        Try
            Me.grid.Caption = resG.GetCaptionText("Hersteller") & "  " & Me.grid.Columns("ProfilHersteller").Text
            Me.grid.Splits.Item(0).Caption = resG.GetSplitCaptionText("Profil") & "  " & Me.grid.Columns("Profilname").Text
        Catch ex As Exception

        End Try
        Try
            app.resizeFrm(Me)
        Catch ex As Exception

        End Try
        Try
            Me.grid.Enabled = True
        Catch ex As Exception

        End Try
        ' Runs last so the width is measured with final column visibility and after resizeFrm.
        SetSplitterSize()
    End Sub
    ''' <summary>
    ''' Sets the left panel to exactly the grid's measured width: the minimum size is the splitter
    ''' width plus getGridColSize, and the splitter is moved to that minimum. For a grid width of
    ''' 330 and a splitter width of 4, both values become 334.
    ''' </summary>
    Private Sub SetSplitterSize()
        Try
            SplitMain.SuspendLayout()
            SplitMain.Panel1MinSize = SplitMain.SplitterWidth + getGridColSize(grid)
            SplitMain.SplitterDistance = SplitMain.Panel1MinSize
            SplitMain.ResumeLayout()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' With formula editing on, the formula menu is shown and the formula context is set for the
    ''' current profile; with it off, the menu is hidden and all tooltips are removed.
    ''' </summary>
    Private Sub initFormeln()
        Try
            If flagFormelEdit > 0 Then
                mnuFormel.Visible = True
                Try
                    cFormel.initFormelnKontext(kopfProfName, True)
                Catch ex As Exception

                End Try
            Else
                ToolTip1.RemoveAll()
                mnuFormel.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds the formula tooltip for a header cell. CellContaining gives negative indices outside
    ''' any cell, and then no text is requested. No text removes all tooltips. When the text equals
    ''' the current one, it is cleared and set again, so the ToolTip gets a fresh value even on a
    ''' repeated text.
    ''' </summary>
    Private Sub setKopfToolTip(rowKopf As Integer, colkopf As Integer)
        Try
            Dim tipText As String = ""
            Try
                If flagFormelEdit > 0 Then
                    If cFormel Is Nothing = False Then
                        If rowKopf >= 0 And colkopf >= 0 Then
                            ' Header cells use the fixed formula keys "Kopfdatum" with tool and
                            ' number "0"; every formula call in this form uses the same triple,
                            ' with the column as field.
                            Dim bez As String = "Kopfdatum"
                            Dim wkz As String = "0"
                            Dim bnr As String = "0"
                            Dim spalte As String = grid.Columns(colkopf).DataField
                            Dim wert As String = grid.Columns(colkopf).CellText(rowKopf)
                            Dim profil As String = kopfProfName

                            tipText = cFormel.getToolTip(bez, wkz, bnr, spalte, profil, wert)
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
            If tipText = "" Then
                ToolTip1.RemoveAll()
            Else
                If tipText <> ToolTip1.GetToolTip(grid) Then
                    ToolTip1.SetToolTip(grid, tipText)
                Else
                    ToolTip1.SetToolTip(grid, "")
                    ToolTip1.SetToolTip(grid, tipText)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub mnuBearbeitungen_Click(sender As Object, e As System.EventArgs) Handles mnuBearbeitungen.Click
        Try
            editDone()
            fBearbeitungen.showBearb("")
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The form is rebuilt right after InitializeComponent, so resF and resG exist before the first
    ''' showKopf, which then rebuilds only on change.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'Das ist für den WindowsForm-Designer notwendig.
        InitializeComponent()
        refreshFrm()
    End Sub
    Private Sub mnuProfilListe_Click(sender As System.Object, e As System.EventArgs) Handles mnuProfilListe.Click
        Try
            editDone()
            fProfListe.showListe()
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes one edited cell back to the database. The formula store is told about the new value
    ''' first, the field is written to its mapped table and column, and the formula context is then
    ''' recomputed. A static flag stops a nested run while this work raises further grid events, and
    ''' it is cleared at the end.
    ''' </summary>
    Private Sub grid_AfterColEdit(sender As Object, e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit
        Static inCall As Boolean = False
        Try
            If inCall = True Then Exit Sub
        Catch ex As Exception

        End Try
        inCall = True
        Try
            Dim spalte As String = e.Column.DataColumn.DataField
            Dim wert As String = grid.Item(grid.Row, e.ColIndex).ToString
            Dim profil As String = kopfProfName

            Try
                Dim bez As String = "Kopfdatum"
                Dim wkz As String = "0"
                Dim bnr As String = "0"
                ' deleteFormel with updateFormelAfterEdit passes the new value to the formula
                ' store before the database write.
                If cFormel Is Nothing = False Then cFormel.deleteFormel(bez, wkz, bnr, spalte, profil, wert, clsProfilFormeln.enumFormelDelStatus.updateFormelAfterEdit)
            Catch ex As Exception

            End Try
            downlProfil = kopfProfName
            Dim done As Boolean
            ' colKopfColumn and colKopfColumnTab map a grid field to another table and column; an
            ' unmapped field is written to ProfilListe under its own name. Both paths select the
            ' record by IDProfilName=idProfil.
            If colKopfColumn.Contains(spalte) = True Then
                done = updateAccess(connProf, colKopfColumnTab(spalte).ToString, "IDProfilName=" & idProfil, colKopfColumn(spalte).ToString, wert, profil)
            Else
                done = updateAccess(connProf, "ProfilListe", "IDProfilName=" & idProfil, spalte, wert, profil)
            End If
            ' A failed write reloads the header data, so the grid shows the stored value instead
            ' of the refused edit.
            If Not done Then updateKopf()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            If cFormel Is Nothing = False Then
                ' The grid is repainted only when initFormelnKontext returns True, so the formula
                ' colours follow the new value.
                If cFormel.initFormelnKontext(kopfProfName, True) = True Then
                    grid.Refresh()
                End If
            End If
        Catch ex As Exception

        End Try
        inCall = False
    End Sub
    ''' <summary>
    ''' Same write path as grid_AfterColEdit for a cell given by row and column, used for touch
    ''' input. The grid cursor is moved to that cell first, and there is no re-entry guard and no
    ''' formula context reload.
    ''' </summary>
    Private Sub updateGrid(row As Integer, col As Integer)
        Try
            grid.Row = row
            grid.Col = col
            downlProfil = kopfProfName

            Dim spalte As String
            Dim wert As String
            Dim profil As String

            spalte = grid.Columns(col).DataField
            wert = grid.Item(row, col).ToString
            profil = kopfProfName
            Try
                Dim bez As String = "Kopfdatum"
                Dim wkz As String = "0"
                Dim bnr As String = "0"
                If cFormel Is Nothing = False Then cFormel.deleteFormel(bez, wkz, bnr, spalte, profil, wert, clsProfilFormeln.enumFormelDelStatus.updateFormelAfterEdit)
            Catch ex As Exception

            End Try
            Dim done As Boolean
            If colKopfColumn.Contains(spalte) = True Then
                done = updateAccess(connProf, colKopfColumnTab(spalte).ToString, "IDProfilName=" & idProfil, colKopfColumn(spalte).ToString, wert, profil)
            Else
                done = updateAccess(connProf, "ProfilListe", "IDProfilName=" & idProfil, spalte, wert, profil)
            End If
            ' A failed write reloads the header data, so the grid shows the stored value instead
            ' of the refused edit.
            If Not done Then updateKopf()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Exports the selected single header values. showExport fills the shared exportFile and
    ''' colExport; an empty exportFile skips everything. A failing entry is skipped and the loop
    ''' goes on. writeUTF runs once after all entries, then updateKopf reloads the data.
    ''' </summary>
    Private Sub mnuExportKopfWert_Click(sender As System.Object, e As System.EventArgs) Handles mnuExportKopfWert.Click
        Dim s As String = ""
        Dim valP As String
        Try
            fExport.showExport(Me, kopfProfName, enumCopyExportKind.Export, enumCopyExportValueKinds.KopfWert, False, "", Nothing)
            If exportFile <> "" Then
                Try
                    showStatus(Me, "Export", True)
                    If colExport.Count > 0 Then
                        For Each valP In colExport
                            Try
                                s = cExport.getExportValKopfStr(kopfProfName, valP, grid, True)
                                cExport.writeKopfValToFile(Me, s, exportFile, kopfProfName, valP)
                            Catch ex As Exception

                            End Try
                        Next
                        cExport.writeUTF(exportFile)
                        updateKopf()
                    End If
                    showStatus(Me, "", False)
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Exports the complete profile: for each selected entry, the header is written first and then
    ''' its processing data, into the same file.
    ''' </summary>
    Private Sub mnuExportGridKopfKopfBearb_Click(sender As System.Object, e As System.EventArgs) Handles mnuExportGridKopfKopfBearb.Click
        Dim s As String
        Try
            fExport.showExport(Me, kopfProfName, enumCopyExportKind.Export, enumCopyExportValueKinds.KomplettesProfil, False, "", Nothing)
            If exportFile <> "" Then
                Try
                    showStatus(Me, "Export", True)
                    If colExport.Count > 0 Then
                        For Each s In colExport
                            cExport.writeKopfToFile(Me, exportFile, kopfProfName, s)
                            cExport.writeBearbToFile(Me, exportFile, kopfProfName, s, 0, 0)
                        Next
                        cExport.writeUTF(exportFile)
                        updateKopf()
                    End If
                    showStatus(Me, "", False)
                Catch ex As Exception
                    ' The status display is cleared in the Catch too, so a failed export does not
                    ' leave it showing.
                    showStatus(Me, "", False)
                End Try

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Exports all header values for each selected entry, without processing data.
    ''' </summary>
    Private Sub mnuExportGridKopfKopf_Click(sender As System.Object, e As System.EventArgs) Handles mnuExportGridKopfKopf.Click
        Dim s As String
        Try
            fExport.showExport(Me, kopfProfName, enumCopyExportKind.Export, enumCopyExportValueKinds.AlleKopfwerte, False, "", Nothing)
            If exportFile <> "" Then
                Try
                    showStatus(Me, "Export", True)
                    If colExport.Count > 0 Then
                        For Each s In colExport
                            cExport.writeKopfToFile(Me, exportFile, kopfProfName, s)
                        Next
                        cExport.writeUTF(exportFile)
                        updateKopf()
                    End If
                    showStatus(Me, "", False)
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Exports only the processing data for each selected entry.
    ''' </summary>
    Private Sub mnuExportGridKopfBearb_Click(sender As System.Object, e As System.EventArgs) Handles mnuExportGridKopfBearb.Click
        Dim s As String
        Try
            fExport.showExport(Me, kopfProfName, enumCopyExportKind.Export, enumCopyExportValueKinds.AlleBearbeitungen, False, "", Nothing)

            If exportFile <> "" Then
                Try
                    showStatus(Me, "Export", True)
                    If colExport.Count > 0 Then
                        For Each s In colExport
                            cExport.writeBearbToFile(Me, exportFile, kopfProfName, s, 0, 0)
                        Next
                        cExport.writeUTF(exportFile)
                        updateKopf()
                    End If
                    showStatus(Me, "", False)
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reloads all profile data. The connection is closed and reopened, each dataset is cleared and
    ''' refilled, and the steel corrections are refilled only when flagStahldaten is above 0.
    ''' refKopf is cleared and refBearb and refListe are set, marking the other views for reload.
    ''' Standard parameters and edit locking are then reapplied. gridView is the DefaultView of the
    ''' refilled table, so its row filter still applies.
    ''' </summary>
    Private Sub updateKopf()
        Try
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()

        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            initFormeln()
        Catch ex As Exception

        End Try
        Try
            ' Clear before Fill, so refilled rows replace the old ones rather than adding to them.
            dsProfilListe.Clear()
            adapProfilListe.Fill(dsProfilListe, sProfilListe)
            dsProfPara.Clear()
            adapProfPara.Fill(dsProfPara, qProfPara)
            dsProfBearb.Clear()
            adapProfBearb.Fill(dsProfBearb, qProfBearb)
            dsFarbKorr.Clear()
            adapFarbKorr.Fill(dsFarbKorr, qFarbKorr)
            If flagStahldaten > 0 Then
                dsStahlKorr.Clear()
                adapStahlKorr.Fill(dsStahlKorr, qStahlKorr)
            End If
            grid.Refresh()
            refKopf = False
            refBearb = True
            refListe = True
        Catch ex As Exception

        End Try

        Try
            loadStdPara()
        Catch ex As Exception

        End Try
        Try
            editOnOff()
        Catch ex As Exception

        End Try
        Try
            grid.Focus()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the pixel width the grid needs. In inverted view the caption and value widths start
    ''' at 200 and 100 and grow to the widest field name and the widest string value of any visible
    ''' column. Otherwise the visible column widths are summed, with 20 extra for owner-drawn ones.
    ''' The record selector, and the scroll bar when visible, are added; any error gives 300.
    ''' </summary>
    Private Function getGridColSize(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid) As Integer
        Dim result As Integer
        Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn
        Dim textSize As SizeF
        Try
            result = 0
            If grid.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Inverted Then
                Using lbl As New System.Windows.Forms.Label
                grid.ViewCaptionWidth = 200
                grid.ViewColumnWidth = 100
                For Each col In grid.Splits(0).DisplayColumns
                    If col.Visible Then
                        lbl.Font = col.Style.Font
                        ' Caption
                        textSize = getTextSize(col.DataColumn.DataField.ToString, lbl)
                        ' For example, a widest field name of 230 and a widest value of 80 give
                        ' caption 230, column 100 and a result of 330 before the record selector
                        ' is added.
                        If grid.ViewCaptionWidth < textSize.Width Then
                            grid.ViewCaptionWidth = textSize.Width
                        End If

                        ' Column
                        If col.DataColumn.Value.GetType Is GetType(String) Then
                            textSize = getTextSize(CType(col.DataColumn.Value, String), lbl)
                            If grid.ViewColumnWidth < textSize.Width Then
                                grid.ViewColumnWidth = textSize.Width
                            End If
                        End If
                    End If

                Next
                result = grid.ViewCaptionWidth + grid.ViewColumnWidth
                End Using
            Else
                For Each col In grid.Splits(0).DisplayColumns
                    If col.OwnerDraw Then
                        If col.Visible Then result = result + col.Width + 20
                    Else
                        ' Visible columns count with their own width; hidden ones add nothing.
                        If col.Visible Then result = result + col.Width
                    End If

                Next
            End If
            If grid.VScrollBar.Visible Then
                result = result + (grid.RecordSelectorWidth + grid.VScrollBar.Width)
            Else
                result = result + grid.RecordSelectorWidth
            End If
        Catch ex As Exception
            result = 300
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Measures text with the label's font through a temporary Graphics; if measuring fails, a
    ''' fixed 20 by 10 size is returned.
    ''' </summary>
    Private Function getTextSize(ByVal measureText As String, ByVal lbl As Label) As SizeF
        Dim textSize As New SizeF()
        Try

            Using g As Graphics = lbl.CreateGraphics()
                g.PageUnit = GraphicsUnit.Display
                ' Add one to avoid truncating names:
                textSize = g.MeasureString(measureText & "_", lbl.Font)
            End Using
        Catch ex As Exception
            textSize.Height = 10
            textSize.Width = 20
        End Try
        Return textSize
    End Function
    ''' <summary>
    ''' Lightens or darkens a colour and keeps alpha. percent 0.5 returns it unchanged. Above 0.5
    ''' each channel moves toward 255 by (percent-0.5)*2, so 0.8 moves 60% of the way, and R 100
    ''' becomes 155*0.6+100 = 193. Below 0.5 each channel is scaled by percent*2, so 0.25 halves it.
    ''' </summary>
    Private Function setColorShade(Col As Color, Optional percent As Double = 0.8) As Color
        If percent = 0.5 Then
            setColorShade = Col
        Else
            If percent > 0.5 Then
                setColorShade = Color.FromArgb(Col.A, (255 - Col.R) * ((percent - 0.5) * 2) + Col.R, (255 - Col.G) * ((percent - 0.5) * 2) + Col.G, (255 - Col.B) * ((percent - 0.5) * 2) + Col.B)
            Else
                setColorShade = Color.FromArgb(Col.A, Col.R * percent * 2, Col.G * percent * 2, Col.B * percent * 2)
            End If
        End If
    End Function
    ''' <summary>
    ''' Colours a header cell by its formula status when flagFormelCellColor is set. The status is
    ''' read only with formula editing on and a formula object present; otherwise it stays none and
    ''' Case Else applies.
    ''' </summary>
    Private Sub setKopfCellImage(e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs)
        If flagFormelCellColor = False Then Exit Sub
        Dim fStat As clsProfilFormeln.enumFormelStatus = clsProfilFormeln.enumFormelStatus.none
        Dim spalte As String

        Try
            Try
                If flagFormelEdit > 0 Then
                    If cFormel Is Nothing = False Then
                        Dim row As Integer = e.Row
                        Dim col As Integer = e.Col
                        If row >= 0 And col >= 0 Then
                            Dim bez As String = "Kopfdatum"
                            Dim wkz As String = "0"
                            Dim bnr As String = "0"
                            spalte = grid.Columns(col).DataField
                            Dim wert As String = grid.Columns(col).CellText(row)
                            Dim profil As String = kopfProfName

                            fStat = cFormel.getFormelStatus(bez, wkz, bnr, spalte, profil, wert)
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        Try
            Select Case fStat
                ' No formula defined: the back colour is reset, and a gradient, if present,
                ' becomes the column colour shaded toward WhiteSmoke.
                Case clsProfilFormeln.enumFormelStatus.nonFormelDefined
                    e.CellStyle.ResetBackColor()
                    If e.CellStyle.GradientMode <> 0 Then
                        Dim gridStyle As New C1.Win.C1TrueDBGrid.Style
                        e.CellStyle.BackColor = setColorShade(e.CellStyle.BackColor2)
                        e.CellStyle.BackColor2 = Color.WhiteSmoke
                        e.CellStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.VerticalCenter
                    End If
                ' Red marks a formula with an error or a formula not found, orange a value that
                ' differs from the formula result, and green a matching value; ContrastForeColor
                ' keeps the text readable on each colour.
                Case clsProfilFormeln.enumFormelStatus.formelDefindedWithError
                    e.CellStyle.BackColor = Color.Red
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                    e.CellStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.VerticalCenter
                Case clsProfilFormeln.enumFormelStatus.formelDefindedValueNotEquel
                    e.CellStyle.BackColor = Color.Orange
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                    e.CellStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.VerticalCenter
                Case clsProfilFormeln.enumFormelStatus.formelDefindedValueNotEquelAll
                    e.CellStyle.BackColor = Color.Orange
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                    e.CellStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.VerticalCenter
                Case clsProfilFormeln.enumFormelStatus.formelDefindedValueEquel
                    e.CellStyle.BackColor = Color.LimeGreen
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                    e.CellStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.VerticalCenter
                Case clsProfilFormeln.enumFormelStatus.formelDefindedValueEquelAll
                    e.CellStyle.BackColor = Color.LightGreen
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                    e.CellStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.VerticalCenter
                Case clsProfilFormeln.enumFormelStatus.formelDefindedNotFound
                    e.CellStyle.BackColor = Color.Red
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                    e.CellStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.VerticalCenter
                ' Without a status, formula edit mode shows plain white cells. Otherwise a column
                ' whose header got the VerticalCenter gradient in setColVisibleBereich gets the
                ' same shaded gradient in its cells.
                Case Else
                    If flagFormelEdit > 0 Then
                        e.CellStyle.BackColor = Color.White
                        e.CellStyle.ForeColor = Color.Black
                    Else
                        e.CellStyle.ResetBackColor()
                        If e.Column.HeadingStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.VerticalCenter Then
                            Dim gridStyle As New C1.Win.C1TrueDBGrid.Style
                            e.CellStyle.BackColor = setColorShade(e.CellStyle.BackColor2)
                            e.CellStyle.BackColor2 = Color.WhiteSmoke
                            e.CellStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.VerticalCenter
                        End If
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Applies the area and rights visibility again for each fetched cell, the same checks as
    ''' setColVisibleBereich, and then the formula colour. It only fires for columns that
    ''' setColVisibleBereich set FetchStyle on.
    ''' </summary>
    Private Sub grid_FetchCellStyle(sender As Object, e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles grid.FetchCellStyle
        Try
            Dim Feld As String = e.Column.DataColumn.DataField

            e.Column.Visible = True
            If colKopfColumnBereich.Contains(Feld) Then
                If aktBereich <> "" Then
                    Feld = colKopfColumnBereich(Feld)
                    If Feld <> aktBereich Then e.Column.Visible = False
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            If e.Column.Visible = True Then
                If resG.getVisibleUserRights(e.Column.DataColumn.DataField, True) = False Then e.Column.Visible = False
            End If
        Catch ex As Exception

        End Try
        Try
            setKopfCellImage(e)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub grid_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles grid.MouseMove
        ' Tooltips are built only when flagFormelToolTip is set; the static position holds the
        ' last cell, so the tooltip is rebuilt only when the mouse enters another cell.
        If flagFormelToolTip = False Then Exit Sub
        Try
            Static rowPos As Integer = -1
            Static colPos As Integer = -1
            Dim row As Integer
            Dim col As Integer
            grid.CellContaining(e.X, e.Y, row, col)
            If colPos = col And rowPos = row Then

                Exit Sub
            End If
            colPos = col
            rowPos = row
            setKopfToolTip(row, col)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Reapplies edit locking after resG reports an edit refresh, because the refresh can leave
    ''' columns in their default state.
    ''' </summary>
    Private Sub resG_refreshGridAfterEdit() Handles resG.refreshGridAfterEdit
        Try
            editOnOff()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Touch input from resG goes through updateGrid, so it reaches the database the same way a
    ''' typed edit does.
    ''' </summary>
    Private Sub resG_updateAfterTouchInput(row As Integer, col As Integer) Handles resG.updateAfterTouchInput
        Try
            updateGrid(row, col)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub mnuEditFarben_Click(sender As System.Object, e As System.EventArgs) Handles mnuEditFarben.Click
        Try
            editFarben()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens the colour correction form for the shown profile. idProfil and the row are stored
    ''' first, and editDone runs before the other form is shown. If reading the Hersteller column
    ''' fails, an empty manufacturer is passed.
    ''' </summary>
    Public Sub editFarben()
        Try
            Dim hers As String = ""
            Try
                idProfil = grid.Columns("IDProfilname").Text
                Try
                    hers = grid.Columns("Hersteller").Text
                Catch ex As Exception
                    hers = ""
                End Try
                currentRow = grid.Row
                editDone()
                fFarbKorr.showFarbKorrektur(kopfProfName, hers)
                Me.Hide()
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub
    Private Sub mnuStahlkorrektur_Click(sender As System.Object, e As System.EventArgs) Handles mnuStahlkorrektur.Click
        Try
            editStahl()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens the steel correction form the same way as editFarben, passing the profile name and
    ''' manufacturer.
    ''' </summary>
    Public Sub editStahl()
        Try
            Dim Hersteller As String = ""
            Try
                idProfil = grid.Columns("IDProfilname").Text
                Try
                    Hersteller = grid.Columns("Hersteller").Text
                Catch ex As Exception
                    Hersteller = ""
                End Try
                currentRow = grid.Row

                editDone()
                fStahlKorr.showStahlKorrektur(kopfProfName, Hersteller)
                Me.Hide()
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Copies the selected single header values. Unlike the export, empty value strings are not
    ''' written. After writing, the file is loaded back into the database with loadXML and the data
    ''' is reloaded. When the dialog set flagEditNew, the target profile is opened with showKopf.
    ''' </summary>
    Private Sub mnuCopyKopfWert_Click(sender As System.Object, e As System.EventArgs) Handles mnuCopyKopfWert.Click
        Dim s As String = ""
        Dim valP As String
        Try
            fExport.showExport(Me, kopfProfName, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.KopfWert, True, "", Nothing)
            If exportFile <> "" Then
                Try
                    showStatus(Me, "Copy", True)
                    If colExport.Count > 0 Then
                        For Each valP In colExport
                            Try
                                s = cExport.getExportValKopfStr(kopfProfName, valP, grid, True)
                                If s <> "" Then cExport.writeKopfValToFile(Me, s, exportFile, kopfProfName, valP)
                            Catch ex As Exception

                            End Try
                        Next
                        cExport.writeUTF(exportFile)
                        loadXML(Me, exportFile)
                        updateKopf()
                    End If
                    showStatus(Me, "", False)
                Catch ex As Exception

                End Try
                Try
                    If fExport.flagEditNew Then showKopf(fExport.zielProfil)
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the complete profile, header and processing data per entry, then loads the file back
    ''' in the same way as the other copy actions.
    ''' </summary>
    Private Sub mnuCopyKopfBearb_Click(sender As System.Object, e As System.EventArgs) Handles mnuCopyKopfBearb.Click
        Dim s As String
        Try
            fExport.showExport(Me, kopfProfName, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.KomplettesProfil, True, "", Nothing)
            If exportFile <> "" Then
                Try
                    showStatus(Me, "Copy", True)
                    If colExport.Count > 0 Then
                        For Each s In colExport
                            cExport.writeKopfToFile(Me, exportFile, kopfProfName, s)
                            cExport.writeBearbToFile(Me, exportFile, kopfProfName, s, 0, 0)
                        Next
                        cExport.writeUTF(exportFile)
                        loadXML(Me, exportFile)
                        updateKopf()
                    End If
                    showStatus(Me, "", False)
                Catch ex As Exception

                End Try
                Try
                    If fExport.flagEditNew Then showKopf(fExport.zielProfil)
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Copies all header values per entry, loads the file back and optionally opens the target
    ''' profile.
    ''' </summary>
    Private Sub mnuCopyKopf_Click(sender As System.Object, e As System.EventArgs) Handles mnuCopyKopf.Click
        Dim s As String
        Try
            fExport.showExport(Me, kopfProfName, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.AlleKopfwerte, True, "", Nothing)
            If exportFile <> "" Then
                Try
                    showStatus(Me, "Copy", True)
                    If colExport.Count > 0 Then
                        For Each s In colExport
                            cExport.writeKopfToFile(Me, exportFile, kopfProfName, s)
                        Next
                        cExport.writeUTF(exportFile)
                        loadXML(Me, exportFile)
                        updateKopf()
                    End If
                    showStatus(Me, "", False)
                Catch ex As Exception

                End Try
                Try
                    If fExport.flagEditNew Then showKopf(fExport.zielProfil)
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Copies only the processing data per entry, loads the file back and optionally opens the
    ''' target profile.
    ''' </summary>
    Private Sub mnuCopyBearb_Click(sender As System.Object, e As System.EventArgs) Handles mnuCopyBearb.Click
        Dim s As String
        Try
            fExport.showExport(Me, kopfProfName, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.AlleBearbeitungen, True, "", Nothing)
            If exportFile <> "" Then
                Try
                    showStatus(Me, "Copy", True)
                    If colExport.Count > 0 Then
                        For Each s In colExport
                            cExport.writeBearbToFile(Me, exportFile, kopfProfName, s, 0, 0)
                        Next
                        cExport.writeUTF(exportFile)
                        loadXML(Me, exportFile)
                        updateKopf()
                    End If
                    showStatus(Me, "", False)
                Catch ex As Exception

                End Try
                Try
                    If fExport.flagEditNew Then showKopf(fExport.zielProfil)
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens the formula editor for the current cell and writes the returned value into the cell
    ''' only when the editor returns True. The data is reloaded afterwards in either case. Without a
    ''' formula object it returns at once.
    ''' </summary>
    Private Sub editKopf()
        Dim row As Integer
        Dim col As Integer
        Dim bez As String
        Dim wkz As String
        Dim bnr As String
        Dim Feld As String
        Dim Wert As String
        Dim Profil As String
        Dim newValue As String
        Dim formel As String
        Dim subF As String

        Try
            If cFormel Is Nothing Then Exit Sub
        Catch ex As Exception

        End Try
        Try
            row = grid.Row
            col = grid.Col
            bez = "Kopfdatum"
            wkz = "0"
            bnr = "0"
            Feld = grid.Columns(col).DataField
            Wert = grid.Columns(col).CellText(row)
            newValue = ""
            Profil = kopfProfName
            formel = ""
            subF = ""
            Dim liBereich As New Collection


            Dim ret As Boolean = cFormel.editFormel(Me, bez, wkz, bnr, Feld, Profil, Wert, newValue, False)
            If ret = True Then
                grid.Item(row, col) = newValue
            End If
            cFormel.getFormel(bez, wkz, bnr, Feld, Profil, subF, formel, liBereich)
            grid.Refresh()
            updateKopf()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuFormelEdit_Click(sender As System.Object, e As System.EventArgs) Handles mnuFormelEdit.Click
        Try
            editKopf()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Recalculates the formula for the current cell. Base fields such as width, height, overlap,
    ''' name, manufacturer and description are compared in upper case and skipped. The profile name
    ''' is taken from the current row, and the connection is reopened after the calculation.
    ''' </summary>
    Private Sub mnuFormelCalcWert_Click(sender As System.Object, e As System.EventArgs) Handles mnuFormelCalcWert.Click
        Dim row As Integer
        Dim col As Integer
        Dim bez As String
        Dim wkz As String
        Dim bnr As String
        Dim Feld As String
        Dim Wert As String
        Dim Profil As String
        Dim ret As Boolean
        Dim newValue As String

        Try
            row = grid.Row
            col = grid.Col
            bez = "Kopfdatum"
            wkz = "0"
            bnr = "0"
            Feld = grid.Columns(col).DataField
            Wert = grid.Columns(col).CellText(row)
            Profil = grid.Item(row, "ProfilName").ToString
            newValue = ""
            Feld = Feld.ToUpper
            If Feld <> "PROFILBREITE" And Feld <> "PROFILHOEHE" And Feld <> "UEBERSCHLAG" And Feld <> "PROFILNAME" And Feld <> "PROFILHERSTELLER" _
                And Feld <> "BEZEICHNUNG" Then


                ' The field name is passed in upper case; a True result writes the new value into
                ' the cell and repaints the grid.
                ret = cFormel.calcFormel(bez, wkz, bnr, Feld, Profil, Wert, newValue, False)
                If ret = True Then
                    grid.Item(row, col) = newValue
                    grid.Refresh()
                End If
                Try
                    connProf.Close()
                    connProf.Open()

                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Recalculates every header formula of the profile, then always reloads and repaints, whether
    ''' or not the calculation succeeded.
    ''' </summary>
    Private Sub mnuFormelCalcKopf_Click(sender As System.Object, e As System.EventArgs) Handles mnuFormelCalcKopf.Click
        Dim ret As Boolean = False
        If cFormel Is Nothing Then Exit Sub
        Try
            ret = cFormel.calcKopf(kopfProfName)
        Catch ex As Exception

        End Try
        updateKopf()
        grid.Refresh()
    End Sub
    Private Sub mnuImport_Click(sender As System.Object, e As System.EventArgs) Handles mnuImport.Click
        Try
            import()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Imports an XML file from the import/export folder into the database and reloads the data;
    ''' cancelling the dialog leaves FileName empty and imports nothing.
    ''' </summary>
    Private Sub import()
        Try
            Dim fileImp As New System.Windows.Forms.OpenFileDialog

            fileImp.FileName = ""
            fileImp.Filter = "*.xml|*.xml"
            fileImp.InitialDirectory = app.importExportPath()
            fileImp.ShowDialog(Me)
            If fileImp.FileName <> "" Then
                loadXML(Me, fileImp.FileName)
                updateKopf()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs on every show and hide: afterFormClosing is called and pending formula changes are
    ''' saved.
    ''' </summary>
    Private Sub frmKopfdaten_VisibleChanged(sender As Object, e As System.EventArgs) Handles MyBase.VisibleChanged
        Try
            afterFormClosing()
        Catch ex As Exception

        End Try
        Try
            If Not cFormel Is Nothing Then
                cFormel.save(False, False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deletes the formula of the current cell directly. The profile comes from record 0, the
    ''' record the filtered grid shows first, and the same base fields as in the value calculation
    ''' are excluded.
    ''' </summary>
    Private Sub mnuFormelDeleteCell_Click(sender As System.Object, e As System.EventArgs) Handles mnuFormelDeleteCell.Click
        Try
            Dim bez As String = "Kopfdatum"
            Dim wkz As String = "0"
            Dim bnr As String = "0"
            Dim spalte As String = ""
            Dim wert As String = ""
            Dim profil As String = ""
            Dim subF As String = ""
            spalte = grid.Columns(grid.Col).DataField
            wert = grid.Columns(grid.Col).CellText(grid.Row)
            profil = grid.Item(0, "ProfilName").ToString
            spalte = spalte.ToUpper
            If spalte <> "PROFILBREITE" And spalte <> "PROFILHOEHE" And spalte <> "UEBERSCHLAG" And spalte <> "PROFILNAME" And spalte <> "PROFILHERSTELLER" _
                And spalte <> "BEZEICHNUNG" Then
                If cFormel.deleteFormel(bez, wkz, bnr, spalte, profil, "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect) = True Then grid.Refresh()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' When resF reports an edit refresh, the form is left through ende.
    ''' </summary>
    Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
        Try
            ende()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the formula organiser and reloads the data afterwards, since it can change any header
    ''' value.
    ''' </summary>
    Private Sub mnuFormelOrganize_Click(sender As System.Object, e As System.EventArgs) Handles mnuFormelOrganize.Click
        Try
            If Not cFormel Is Nothing Then
                cFormel.orgFormel(Me)
                updateKopf()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies edit mode from the menu check state, which is the only place that state is kept.
    ''' Both menu items are synced and every column is locked and made unfocusable first. Visible
    ''' columns other than name and manufacturer are then unlocked when edit mode is on and rights
    ''' allow it. Name and manufacturer stay locked in every mode.
    ''' </summary>
    Private Sub editOnOff()
        Dim newV As Boolean = mnuEditOnOff.Checked

        Try
            mnuEditOnOff.Checked = newV
            mnuPopUpEditOnOff.Checked = newV
            If newV = True Then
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
            Me.grid.ContextMenuStrip = Me.mnuGridKopfContext
        Catch ex As Exception

        End Try

        Try
            For Each col As C1.Win.C1TrueDBGrid.C1DisplayColumn In Me.grid.Splits(0).DisplayColumns
                col.Locked = True
                col.AllowFocus = False
                If col.Visible = True Then
                    Select Case col.DataColumn.DataField.ToUpper
                        Case "PROFILNAME", "PROFILHERSTELLER"
                        Case Else
                            ' A column that rights do not lock becomes focusable even with edit
                            ' mode off, but it stays locked; when the rights check returns False
                            ' for visibility, it is hidden as well.
                            If resG.getLockedUserRights(col.DataColumn.DataField, True) = False Then
                                col.Locked = Not newV
                                col.AllowFocus = True
                            End If
                            If resG.getVisibleUserRights(col.DataColumn.DataField, True) = False Then col.Visible = False
                    End Select
                End If
            Next
        Catch ex As Exception

        End Try
        Try
            If flagStahldaten > 0 Then
                mnuStahlkorrektur.Visible = True
            Else
                mnuStahlkorrektur.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The toggle flips the check state first, because editOnOff reads the new mode from it.
    ''' </summary>
    Private Sub mnuEditOnOff_Click(sender As System.Object, e As System.EventArgs) Handles mnuEditOnOff.Click
        Try
            mnuEditOnOff.Checked = Not mnuEditOnOff.Checked
            editOnOff()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The formula submenu is shown when testSpalte accepts the current column. Without a formula
    ''' object, flagFormelEdit decides, and any error shows the submenu.
    ''' </summary>
    Private Sub mnuGridContext_Opened(sender As Object, e As System.EventArgs) Handles mnuGridKopfContext.Opened
        Try
            Dim bez As String = "Kopfdatum"
            Dim spalte As String = grid.Columns(grid.Col).DataField
            If Not cFormel Is Nothing Then
                If cFormel.testSpalte(bez, spalte, "") = True Then
                    mnuFormel.Visible = True
                Else
                    mnuFormel.Visible = False
                End If
            Else
                mnuFormel.Visible = If(flagFormelEdit > 0, True, False)
            End If
        Catch ex As Exception
            mnuFormel.Visible = True
        End Try
    End Sub

    ''' <summary>
    ''' The popup toggle flips the main menu item, so both items share one state that editOnOff then
    ''' mirrors.
    ''' </summary>
    Private Sub mnuPopUpEditOnOff_Click(sender As System.Object, e As System.EventArgs) Handles mnuPopUpEditOnOff.Click
        Try
            mnuEditOnOff.Checked = Not mnuEditOnOff.Checked
            editOnOff()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes a formula directly with an empty column name, which passes the base-field check. The
    ''' profile comes from record 0.
    ''' </summary>
    Private Sub mnuFormelDeleteKopf_Click(sender As System.Object, e As System.EventArgs) Handles mnuFormelDeleteKopf.Click
        Try
            Dim bez As String = "Kopfdatum"
            Dim wkz As String = "0"
            Dim bnr As String = "0"
            Dim spalte As String = ""
            Dim wert As String = ""
            Dim profil As String = ""
            Dim subF As String = ""

            profil = grid.Item(0, "ProfilName").ToString
            spalte = spalte.ToUpper
            If spalte <> "PROFILBREITE" And spalte <> "PROFILHOEHE" And spalte <> "UEBERSCHLAG" And spalte <> "PROFILNAME" And spalte <> "PROFILHERSTELLER" _
                And spalte <> "BEZEICHNUNG" Then
                If cFormel.deleteFormel(bez, wkz, bnr, spalte, profil, "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect) = True Then grid.Refresh()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Stores the current cell's formula key and status in the shared fCopy values, so the paste
    ''' handler can copy that formula to another cell or profile.
    ''' </summary>
    Private Sub mnuPopUpKopfFormelKopieren_Click(sender As System.Object, e As System.EventArgs) Handles mnuPopUpKopfFormelKopieren.Click

        Try
            Dim Profil As String = grid.Item(0, "ProfilName").ToString
            Dim row As Integer = grid.Row
            Dim col As Integer = grid.Col
            Dim Wert As String = grid.Columns(col).CellText(row)
            fCopyBez = "Kopfdatum"
            fCopyWkz = 0
            fCopyBnr = 0
            fCopySpalte = grid.Columns(col).DataField
            fCopyProfil = Profil
            fCopyFStat = cFormel.getFormelStatus(fCopyBez, fCopyWkz, fCopyBnr, fCopySpalte, fCopyProfil, Wert)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Pastes the stored formula into the current cell and recalculates it. Statuses ending in All
    ''' copy to the profile key "all", the others to the current profile. A copied status of none,
    ''' error or not found copies nothing, but the data is still reloaded.
    ''' </summary>
    Private Sub mnuPopUpKopfFormelEinfuegen_Click(sender As System.Object, e As System.EventArgs) Handles mnuPopUpKopfFormelEinfuegen.Click
        Dim bez As String
        Dim wkz As Integer
        Dim bnr As Integer
        Dim Feld As String
        Dim Profil As String

        Try

            Profil = grid.Item(0, "ProfilName").ToString
            Dim row As Integer = grid.Row
            Dim col As Integer = grid.Col

            bez = "Kopfdatum"
            wkz = 0
            bnr = 0
            Feld = grid.Columns(col).DataField
            Select Case fCopyFStat

                Case clsProfilFormeln.enumFormelStatus.formelDefindedValueEquel
                    cFormel.copyFormel(fCopyBez, fCopyWkz, fCopyBnr, fCopySpalte, fCopyProfil, bez, wkz, bnr, Feld, Profil)
                    cFormel.calcFormel(bez, wkz, bnr, Feld, Profil, "", "", False)
                Case clsProfilFormeln.enumFormelStatus.formelDefindedValueEquelAll
                    cFormel.copyFormel(fCopyBez, fCopyWkz, fCopyBnr, fCopySpalte, fCopyProfil, bez, wkz, bnr, Feld, "all")
                    cFormel.calcFormel(bez, wkz, bnr, Feld, Profil, "", "", False)
                Case clsProfilFormeln.enumFormelStatus.formelDefindedValueNotEquel
                    cFormel.copyFormel(fCopyBez, fCopyWkz, fCopyBnr, fCopySpalte, fCopyProfil, bez, wkz, bnr, Feld, Profil)
                    cFormel.calcFormel(bez, wkz, bnr, Feld, Profil, "", "", False)
                Case clsProfilFormeln.enumFormelStatus.formelDefindedValueNotEquelAll
                    cFormel.copyFormel(fCopyBez, fCopyWkz, fCopyBnr, fCopySpalte, fCopyProfil, bez, wkz, bnr, Feld, "all")
                    cFormel.calcFormel(bez, wkz, bnr, Feld, Profil, "", "", False)
            End Select
        Catch ex As Exception

        End Try

        Try
            updateKopf()
            grid.Refresh()
        Catch ex As Exception

        End Try
    End Sub


End Class
