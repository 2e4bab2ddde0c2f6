' Shows the shared profile list table in a C1 TrueDBGrid, lets the user edit visible header
' columns inline, and opens the header, machining, colour and steel-correction forms for the
' selected profile while hiding itself. Rows flow from the dsProfilListe table into gridViewListe,
' its DefaultView, which is sorted by sortProfilListe, filtered either by the menu text box or by
' the grid filter bar, and then bound to the grid. refreshFrm rebuilds the grid layout and the
' resF/resG helper objects, whose events drive the function keys, status messages and touch edits.
' Inline edits go through grid_AfterColEdit or updateGrid, which clear dependent formulas and
' write the value with updateAccess, while updateProfilListe refills every shared dataset and
' reselects a profile by name. currentRow carries the grid row from the moment the form is left
' until showListe shows it again.
Imports ProjNetMain
Imports projProfilDXFVisu
Imports projNetSlide
Imports projStyleIcons
Friend Class frmProfilListe
    ''' <summary>
    ''' Public flag that other code can raise: the next showListe then rebuilds the grid layout
    ''' through refreshFrm and sets it back to False. It starts False in New.
    ''' </summary>
    Public settingsChanged As Boolean

    ''' <summary>
    ''' Form helper declared WithEvents so errLine, evUserFkt and refreshFormAfterEdit reach the
    ''' handlers below. refreshFrm closes and replaces it on every call, and FormClosing closes it
    ''' when the form really ends.
    ''' </summary>
    Private WithEvents resF As ProjNetMain.clsFormRes
    ''' <summary>
    ''' Grid helper built on top of resF in refreshFrm; it is closed and recreated together with
    ''' resF, and its Save is called on close, on hide and from save().
    ''' </summary>
    Private WithEvents resG As ProjNetMain.clsGridRes
    ''' <summary>
    ''' Grid row remembered when the user leaves for a sibling form; -1 means nothing to restore.
    ''' showListe moves the grid back to it once and then resets it to -1.
    ''' </summary>
    Private currentRow As Integer
    ''' <summary>
    ''' The view every filter, Find and caption count in this form works on. It is reassigned from
    ''' the table's DefaultView in refreshFrm, showListe and updateProfilListe, so code must not
    ''' keep an older reference.
    ''' </summary>
    Private gridViewListe As DataView
    Private oldVal As Object
    ''' <summary>
    ''' Raised by delFilter while it blanks each column's FilterText, so grid_FilterChange ignores
    ''' the FilterChange events that the clearing itself raises.
    ''' </summary>
    Private flagDelFilter As Boolean

    ''' <summary>
    ''' Construction order matters: currentRow must be -1 before the first refreshFrm, and
    ''' setFixProperties registers functions and icon tags before refreshFrm creates resF and resG.
    ''' </summary>
    Public Sub New()
        settingsChanged = False
        currentRow = -1
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Call setFixProperties()
        ' Building the layout here means the grid is bound and resF/resG exist before the first
        ' showListe; showListe still rebuilds when resF is Nothing.
        Call refreshFrm()
    End Sub
    ''' <summary>
    ''' A user close is turned into a hide so the same instance, its bindings and its shared state
    ''' are reused by the next showListe. Any other close reason saves the grid layout and closes
    ''' both helpers.
    ''' </summary>
    Private Sub frmNetProd_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                ' Cancelling keeps the form alive; the grid layout is saved before hiding, and
                ' editDone runs after the form is no longer visible.
                e.Cancel = True
                'Hide 
                resG.Save()
                Me.Hide()
                editDone()
                Return
            End If
        Catch ex As Exception

        End Try
        ' Reached for every close reason other than UserClosing, and also when the user-close
        ' branch threw before its Return.
        Try
            resG.Save()
        Catch ex As Exception

        End Try
        ' Both helpers share one Try, so an exception from resG.close skips resF.close.
        Try
            resG.close()
            resF.close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Registers the three user functions this form offers with app and tags every menu item with
    ''' its style icon. Everything sits in one Try, so a failing call skips all the lines after it.
    ''' </summary>
    Private Sub setFixProperties()
        Try
            With app
                Call .resAddUserFkt("Profildaten", "Show", StyleIcons.DefIconNames.Profildaten)
                Call .resAddUserFkt("Profilliste", "Show", StyleIcons.DefIconNames.Profilliste)
                Call .resAddUserFkt("Profilliste", "EditStahldaten", StyleIcons.DefIconNames.EditStahldaten)

                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuBearbeitungen, StyleIcons.DefIconNames.Prf_Bearbdaten, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuCopyBearb, StyleIcons.DefIconNames.Copy, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuCopyKopf, StyleIcons.DefIconNames.Copy, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuCopyKopfBearb, StyleIcons.DefIconNames.Copy, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuEditFarben, StyleIcons.DefIconNames.Prf_Farben, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuEditOnOff, StyleIcons.DefIconNames.ToggleEdit, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuExit, StyleIcons.DefIconNames.Exit, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuExport, StyleIcons.DefIconNames.Export, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuExportBearb, StyleIcons.DefIconNames.Export, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuExportKopf, StyleIcons.DefIconNames.Export, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuExportKopfBearb, StyleIcons.DefIconNames.Export, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuFormel, StyleIcons.DefIconNames.Prf_Formel, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuFormelCalcAlleProfile, StyleIcons.DefIconNames.Berechnung, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuFormelCalcProfil, StyleIcons.DefIconNames.Berechnung, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuFormelOrganizeProfil, StyleIcons.DefIconNames.Prf_Organize, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuImport, StyleIcons.DefIconNames.Import, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuKopfdaten, StyleIcons.DefIconNames.Prf_Kopfdaten, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuKopiere, StyleIcons.DefIconNames.Copy, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuLoescheFilter, StyleIcons.DefIconNames.DeleteFilter, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuLöscheProfil, StyleIcons.DefIconNames.Delete, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuMacroeditor, StyleIcons.DefIconNames.Prf_EditMacro, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuNeuesProfil, StyleIcons.DefIconNames.New, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuPopUpEditOnOff, StyleIcons.DefIconNames.ToggleEdit, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuRefresh, StyleIcons.DefIconNames.Refresh, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuRenameHersteller, StyleIcons.DefIconNames.Rename, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuRenameProfil, StyleIcons.DefIconNames.Rename, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuSave, StyleIcons.DefIconNames.Save, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuStahlkorrektur, StyleIcons.DefIconNames.EditStahldaten, -1)
                Call app.WriteStyleIconInfoToCtrlTag(Me.mnuSuche, StyleIcons.DefIconNames.Search, -1)
            End With
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the whole list view: binds the sorted, unfiltered view, styles the grid, recreates
    ''' resF and resG, sets function keys, decides column visibility and editability, switches the
    ''' search mode and writes the caption. Each block has its own Try, so a failure in one block
    ''' leaves the later blocks to run.
    ''' </summary>
    Private Sub refreshFrm()
        Try
            ' The slide control takes its profile orientation from the shared flagProfilLagePvc; a
            ' failure here does not stop the rebind.
            CtrlNetSlide1.profilLage = flagProfilLagePvc
        Catch ex As Exception
        End Try
        Try
            ' DefaultView is the single view a DataTable keeps, so Sort and RowFilter set here
            ' also apply wherever else that view is bound.
            gridViewListe = dsProfilListe.Tables(sProfilListe).DefaultView
            Try
                ' DataView.Sort throws when sortProfilListe names a column the table lacks;
                ' Profilname is the fallback. The Find calls in this form build their key arrays
                ' from sortProfilListe, so the sort must match it.
                gridViewListe.Sort = sortProfilListe
            Catch ex As Exception
                gridViewListe.Sort = "Profilname"
            End Try
            ' Both search inputs are cleared so the freshly bound grid shows every row; clearing
            ' mnuTextSuche.Text also raises its TextChanged handler.
            gridViewListe.RowFilter = ""
            mnuTextSuche.Text = ""
            grid.DataSource = gridViewListe
            grid.DataMember = ""
            grid.Rebind(False)
        Catch ex As Exception
            Call app.msgBoxComm(ex)
        End Try

        Try
            ' The grid's own filter support is switched on only in filter-bar search mode;
            ' otherwise searching goes through mnuTextSuche.
            If flagProfilListeSuche > 0 Then grid.AllowFilter = True
            grid.MultiLineExtendColumns()
            grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
            grid.BackColor = Color.FloralWhite
            grid.Style.BackColor = Color.WhiteSmoke
            grid.Style.BackColor2 = Color.White
            grid.Style.Trimming = StringTrimming.EllipsisCharacter
            grid.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.NoWrap
            ' Old helpers are closed and dropped before new ones are built, so repeated refreshFrm
            ' calls from rebind and showListe do not leave the previous objects wired to this
            ' form's event handlers.
            If resG IsNot Nothing Then
                resG.close()
                resG = Nothing
            End If
            If resF IsNot Nothing Then
                resF.close()
                resF = Nothing
            End If
            grid.ContextMenuStrip = mnuGridContext
            ' resF has to exist first because resG receives it as its first argument.
            resF = New clsFormRes(Me, "Profilliste", "Profildaten", Panel1, Nothing, False, Nothing, "", False, 0)
            resG = New clsGridRes(resF, Me, grid, "Profilliste", "Profildaten", False, True)
            Try
                ' Temporary caption without a count; the count version is written near the end of
                ' this method.
                grid.Caption = resG.GetCaptionText("Profile")
            Catch ex As Exception

            End Try
            Try
                ' F1–F3 open the profile, header and colour editors, F11 saves and F12 exits; each
                ' key's last two strings match the fktName/subFktName cases dispatched in
                ' resF_evUserFkt.
                Call resF.setFktButtonText(Keys.F1, 0, "Editiere Profil", StyleIcons.DefIconNames.EditProfil, "Profilliste", "EditBearb", False)
                Call resF.setFktButtonText(Keys.F2, 0, "Editiere Kopfdaten", StyleIcons.DefIconNames.Prf_Kopfdaten, "Profilliste", "EditKopfdaten", False)
                Call resF.setFktButtonText(Keys.F3, 0, "Editiere Farben", StyleIcons.DefIconNames.Prf_Farben, "Profilliste", "EditFarben", False)
                Call resF.setFktButtonText(Keys.F11, 0, "Save", StyleIcons.DefIconNames.Save, "Profilliste", "Save", False)
                Call resF.setFktButtonText(Keys.F12, 0, "Exit", StyleIcons.DefIconNames.Exit, "Profilliste", "Exit", False)
                ' The saw corrections are offered only where their tables exist.
                If hasSaegeKorr Then Call resF.addUserFkt("Profilliste", "EditSaegeKorrektur")
                If hasSaegeAnKorr Then Call resF.addUserFkt("Profilliste", "EditSaegeAnKorrektur")
            Catch ex As Exception
                Call app.msgBoxComm(ex)
            End Try
            Try
                Dim dcolumn As C1.Win.C1TrueDBGrid.C1DisplayColumn
                ' Every display column starts hidden and locked; colProfillisteFields holds
                ' upper-case field names that may be shown. Fields containing IDPROF or IDHERST
                ' stay hidden even when listed, e.g. IDProfilname becomes IDPROFILNAME, which
                ' contains IDPROF.
                For Each dcolumn In grid.Splits(0).DisplayColumns
                    dcolumn.Style.Trimming = StringTrimming.EllipsisCharacter
                    dcolumn.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.NoWrap
                    dcolumn.Visible = False
                    dcolumn.Locked = True
                    ' With an empty field list every column stays hidden here and the fixed
                    ' default set is made visible further down.
                    If colProfillisteFields.Count > 0 Then
                        If colProfillisteFields.Contains(dcolumn.DataColumn.DataField.ToUpper) Then
                            dcolumn.Visible = True
                        End If
                        Dim feldUpper As String = dcolumn.DataColumn.DataField.ToUpper
                        If feldUpper.Contains("IDPROF") Then dcolumn.Visible = False
                        If feldUpper.Contains("IDHERST") Then dcolumn.Visible = False
                    Else
                        dcolumn.Visible = False
                    End If
                    Try
                        ' When formulas are active, FetchStyle is set on the visible columns
                        ' outside the six basic ones, so only those cells raise FetchCellStyle and
                        ' get coloured by setKopfCellImage.
                        If cFormel IsNot Nothing Then
                            If dcolumn.Visible Then
                                Select Case dcolumn.DataColumn.DataField.ToUpper
                                    Case "PROFILBREITE"
                                    Case "PROFILHOEHE"
                                    Case "UEBERSCHLAG"
                                    Case "PROFILNAME"
                                    Case "PROFILHERSTELLER"
                                    Case "BEZEICHNUNG"
                                    Case Else
                                        dcolumn.FetchStyle = True
                                End Select
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next

                Try
                    ' Default layout used when no field list is configured. Column names are
                    ' looked up by name, so a missing column throws and skips every default after
                    ' it.
                    If colProfillisteFields.Count = 0 Then
                        ' Manufacturer and name cannot take focus, and editOnOff never unlocks
                        ' these two, so they can only change through the rename menu items.
                        grid.Splits(0).DisplayColumns("ProfilHersteller").Locked = True
                        grid.Splits(0).DisplayColumns("ProfilHersteller").Visible = True
                        grid.Splits(0).DisplayColumns("ProfilHersteller").AllowFocus = False
                        grid.Splits(0).DisplayColumns("ProfilName").Visible = True
                        grid.Splits(0).DisplayColumns("ProfilName").Locked = True
                        grid.Splits(0).DisplayColumns("ProfilName").AllowFocus = False

                        grid.Splits(0).DisplayColumns("Bezeichnung").Visible = True
                        grid.Splits(0).DisplayColumns("Bezeichnung").Locked = True
                        grid.Splits(0).DisplayColumns("Rohlaenge").Visible = True

                        grid.Splits(0).DisplayColumns("ProfilBreite").Visible = True
                        grid.Splits(0).DisplayColumns("ProfilHoehe").Visible = True
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            grid.Splits(0).Caption = ""
            ' Updating is allowed at grid level, but every column is locked at this point;
            ' editOnOff decides which columns are editable. Adding and deleting rows in the grid
            ' is off because new and deleted profiles go through the database and a reload.
            grid.AllowUpdate = True
            grid.AllowUpdateOnBlur = True
            grid.AllowAddNew = False
            grid.AllowColMove = False
            grid.AllowDelete = False
            grid.FetchRowStyles = True
        Catch ex As Exception
        End Try
        Try
            If flagProfilListeSuche > 0 Then
                ' Filter-bar mode: the bar shows a dash as watermark in each empty filter cell,
                ' and the menu search box is hidden because mnuTextSuche_TextChanged only filters
                ' when flagProfilListeSuche is 0.
                grid.Splits(0).FilterBar = True
                Try
                    For Each dcolumn As C1.Win.C1TrueDBGrid.C1DataColumn In grid.Columns
                        dcolumn.FilterWatermark = " - "
                    Next
                Catch ex As Exception
                End Try
                mnuSuche.Visible = False
                mnuTextSuche.Visible = False
            Else
            End If
        Catch ex As Exception
        End Try
        Try
            ' DataView.Count counts only rows passing RowFilter, so after a filter leaving 12 of
            ' 300 rows the caption starts with "12 ".
            grid.Caption = CStr(gridViewListe.Count) & " " & resG.GetCaptionText("Profile")
        Catch ex As Exception
        End Try

        Try
            ' Needed because the column loop above locked every column; editOnOff unlocks them
            ' again according to the edit toggle and user rights.
            Call editOnOff()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Escape hides the form only when flagLeaveMenuEsc is set and no cell is being edited, so the
    ''' first Escape can end an edit without leaving. Enter commits the edit; while editing it moves
    ''' one cell to the right, otherwise it opens the machining form for the current row.
    ''' </summary>
    Private Sub frmNetProd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                If flagLeaveMenuEsc > 0 Then
                    If grid.EditActive = False Then
                        Call Me.Hide()
                        Call editDone()
                        e.Handled = True
                    End If
                End If
            End If
            If e.KeyCode = Keys.Enter Then
                If grid.EditActive Then
                    grid.Update()
                    grid.UpdateData()
                    ' SendKeys sends a Right-arrow key press so the cursor moves to the next cell
                    ' after the edit has been committed.
                    SendKeys.Send("{RIGHT}")
                Else
                    grid.Update()
                    grid.UpdateData()
                    showBearb()
                End If
                e.Handled = True
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub frmNetProd_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Public way for other code to rebuild the layout and helpers; exceptions from refreshFrm are
    ''' swallowed.
    ''' </summary>
    Public Sub rebind()
        Try
            refreshFrm()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub frmNetProd_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Try
        Catch ex As Exception
        End Try
    End Sub
    Private Sub frmNetProd_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            Try
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shows resF status messages in lblSPS with the colours from the event. A non-empty bereich
    ''' gives "bereich =&gt; meldetext", e.g. "Import =&gt; 3 rows"; with no bereich the label shows
    ''' the bare text, and an empty text hides it.
    ''' </summary>
    Private Sub resF_errLine(e As clsFormRes.evErrLineArgs) Handles resF.errLine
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
    Private Sub mnuExit_Click(ByVal S As Object, ByVal E As System.EventArgs) Handles mnuExit.Click
        Try
            Call ende()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Common way out, used by the Exit menu, the F12 function and refreshFormAfterEdit: modal
    ''' sibling forms are closed before this form hides.
    ''' </summary>
    Private Sub ende()
        Try
            Call closeModaleForms()
            Call Me.Hide()
            Call editDone()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Styles a cell like a button: centred content, the given colour fading to white, and a border
    ''' of kantenstaerke pixels on all four sides. A background image is set only when img is not
    ''' Nothing, and the gradient mode is copied from the grid style.
    ''' </summary>
    Private Sub showButton(e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs, cellColor As Color, img As Image)
        Dim kantenstaerke As Integer = 2
        Try
            e.CellStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
            e.CellStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
            e.CellStyle.Trimming = StringTrimming.EllipsisPath
            e.CellStyle.Borders.BorderType = CType(6, C1.Win.C1TrueDBGrid.BorderTypeEnum)
            e.CellStyle.BackColor = cellColor
            e.CellStyle.BackColor2 = Color.White
            e.CellStyle.Borders.Left = kantenstaerke
            e.CellStyle.Borders.Right = kantenstaerke
            e.CellStyle.Borders.Bottom = kantenstaerke
            e.CellStyle.Borders.Top = kantenstaerke
            e.CellStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
            If img IsNot Nothing Then
                e.CellStyle.BackgroundImage = img
                e.CellStyle.BackgroundPictureDrawMode = CType(5, C1.Win.C1TrueDBGrid.BackgroundPictureDrawModeEnum)
            End If
            e.CellStyle.GradientMode = grid.Style.GradientMode
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reached from the Save menu and F11. It commits any pending cell edit, stores the grid
    ''' layout, saves formulas with cFormel.save(True, False) and runs editDone. Each step has its
    ''' own Try so a failure does not block the others.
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
            If cFormel IsNot Nothing Then Call cFormel.save(True, False)
        Catch ex As Exception
        End Try
        Try
            Call editDone()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuSave.Click
        Try
            Call save()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Opens the header-data form for the current profile. The hidden IDProfilname column fills the
    ''' shared idProfil and currentRow is stored before this form hides, so showListe can return to
    ''' the same row.
    ''' </summary>
    Private Sub showKopf()
        Try
            Call closeModaleForms()
        Catch ex As Exception
        End Try
        Try
            idProfil = grid.Columns("IDProfilname").Text
            currentRow = grid.Row
            Call editDone()
            fKopfdaten.showKopf("")
            Call Me.Hide()
            Call editDone()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Opens the machining form. With editProfil given, it first clears both filters and moves to
    ''' that profile's row; copy handlers use this to jump to the target profile.
    ''' </summary>
    Private Sub showBearb(Optional ByVal editProfil As String = "")
        Try
            ' A cell still in edit mode is committed first, so its value is written before another
            ' form takes over.
            If grid.EditActive Then
                grid.Update()
                grid.UpdateData()
            End If
        Catch ex As Exception
        End Try
        Try
            Call closeModaleForms()
        Catch ex As Exception
        End Try
        Try
            If (editProfil <> "") Then
                Try
                    ' Apostrophes are doubled for the DataTable.Select literal, e.g. O'Neil
                    ' becomes ProfilName='O''Neil'.
                    Dim rows() As DataRow = dsProfilListe.Tables(sProfilListe).Select("ProfilName='" & editProfil.Replace("'", "''") & "'")
                    If rows.Count > 0 Then
                        ' DataView.Find needs one key per sort column in sort order. With
                        ' sortProfilListe "ProfilHersteller, Profilname" the array becomes
                        ' {row("ProfilHersteller"), row("Profilname")}, each name trimmed of the
                        ' space after the comma.
                        Dim ids(1) As Object
                        Dim idx As Integer = 0
                        Dim arrColumnNames() As String = sortProfilListe.Split(CChar(","))
                        ReDim ids(arrColumnNames.Count - 1)
                        idx = 0
                        For idx = 0 To arrColumnNames.Count - 1 Step 1
                            ids(idx) = rows(0)(arrColumnNames(idx).ToString.Trim)
                        Next
                        ' Find only sees rows that pass the current RowFilter, and its index
                        ' counts positions in the filtered view, so both filters are cleared
                        ' first.
                        mnuTextSuche.Text = ""
                        gridViewListe.RowFilter = ""
                        idx = gridViewListe.Find(ids)
                        ' Find returns -1 when no row matches, and the grid then stays on its
                        ' current row.
                        If idx >= 0 Then grid.Row = idx
                    End If
                Catch ex As Exception
                    app.msgBoxComm(ex, "Error finding Profile!")
                End Try
            End If
        Catch ex As Exception
        End Try
        Try
            ' idProfil and currentRow are set from whatever row is current after the optional jump
            ' above.
            idProfil = grid.Columns("IDProfilname").Text
            currentRow = grid.Row
            Call editDone()
            Call fBearbeitungen.showBearb("")
            Call Me.Hide()
            Call editDone()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Opens the colour correction form for the current profile and manufacturer. A table without a
    ''' Hersteller column makes that lookup throw, and an empty manufacturer is passed instead.
    ''' </summary>
    Private Sub showFarben()
        Dim hersteller As String = ""
        Try
            Call closeModaleForms()
        Catch ex As Exception
        End Try
        Try
            idProfil = grid.Columns("IDProfilname").Text
            Try
                hersteller = grid.Columns("Hersteller").Text
            Catch ex As Exception
                hersteller = ""
            End Try
            currentRow = grid.Row
            Call editDone()
            Call fFarbKorr.showFarbKorrektur(grid.Columns("Profilname").Text, hersteller)
            Call Me.Hide()
            Call editDone()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same path as showFarben, but opens the steel correction form; the steel menu itself is shown
    ''' only when flagStahldaten is set.
    ''' </summary>
    Private Sub showStahl()
        Dim hersteller As String = ""
        Try
            Call closeModaleForms()
        Catch ex As Exception
        End Try
        Try
            idProfil = grid.Columns("IDProfilname").Text
            Try
                hersteller = grid.Columns("Hersteller").Text
            Catch ex As Exception
                hersteller = ""
            End Try
            currentRow = grid.Row
            Call editDone()
            Call fStahlKorr.showStahlKorrektur(grid.Columns("Profilname").Text, hersteller)
            Call Me.Hide()
            Call editDone()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Main entry for showing the list. It rebuilds the layout only when needed, rebinds the sorted
    ''' unfiltered view, shows the form, restores the remembered row, refreshes the picture, caption
    ''' and lock state, and finally re-finds the previously current profile by name if the rows
    ''' moved.
    ''' </summary>
    Public Sub showListe()
        Dim profilName As String = ""
        Try
            Call closeModaleForms()
        Catch ex As Exception
        End Try
        Try
            ' A rebuild happens when the helpers are missing, when resF reports changes or when
            ' settingsChanged was raised; otherwise the existing layout is reused.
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
            ' When valEditOnOff is set, the edit toggle follows the shared flagEditOnOff;
            ' editOnOff below applies it to the columns.
            If valEditOnOff > 0 Then mnuEditOnOff.Checked = flagEditOnOff
        Catch ex As Exception
        End Try
        Try
            Try
                ' The current profile name is taken before rebinding, because after a reload the
                ' same row index may hold another profile.
                profilName = grid.Columns("Profilname").Text
            Catch ex As Exception

            End Try
            gridViewListe = dsProfilListe.Tables(sProfilListe).DefaultView
            Try
                gridViewListe.Sort = sortProfilListe
            Catch ex As Exception
                gridViewListe.Sort = "Profilname"
            End Try
            mnuTextSuche.Text = ""
            gridViewListe.RowFilter = ""
            grid.DataSource = gridViewListe
            grid.DataMember = ""
            Me.Show()
            ' Setting TopMost on and straight off brings the form in front of other windows
            ' without keeping it above them.
            Me.TopMost = True
            Me.TopMost = False
            ' The row is restored by index, which matches only while the view has the same order
            ' and rows as when it was stored; the name check at the end handles the other case.
            If currentRow >= 0 Then
                grid.Row = currentRow
            End If
            ' Reset so a later showListe that does not come back from an editor does not jump to a
            ' stale row.
            currentRow = -1
        Catch ex As Exception
        End Try
        Try
            Call editOnOff()
        Catch ex As Exception
        End Try
        Try
            Call showProfilPic()
        Catch ex As Exception
        End Try
        Try
            Call grid.Focus()
        Catch ex As Exception
        End Try

        Try
            grid.Caption = CStr(gridViewListe.Count) & " " & resG.GetCaptionText("Profile")
        Catch ex As Exception
        End Try
        Try
            resG.deleteSort(grid)
        Catch ex As Exception
        End Try
        Try
            If profilName <> "" Then
                ' Example: "P100" was current, but restored row 5 now shows "P200"; then P100 is
                ' looked up through its sort keys and the grid moves to it.
                If profilName <> grid.Columns("Profilname").Text Then
                    Try
                        Dim rows() As DataRow = dsProfilListe.Tables(sProfilListe).Select("ProfilName='" & profilName.Replace("'", "''") & "'")
                        If rows.Count > 0 Then
                            Dim ids(1) As Object
                            Dim idx As Integer = 0
                            Dim arrColumnNames() As String = sortProfilListe.Split(CChar(","))
                            ReDim ids(arrColumnNames.Count - 1)
                            idx = 0
                            For idx = 0 To arrColumnNames.Count - 1 Step 1
                                ids(idx) = rows(0)(arrColumnNames(idx).ToString.Trim)
                            Next
                            mnuTextSuche.Text = ""
                            gridViewListe.RowFilter = ""
                            idx = gridViewListe.Find(ids)
                            If idx >= 0 Then grid.Row = idx
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            ' Called last, so the stored form size is applied after the form is visible and
            ' filled.
            app.resizeFrm(Me)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuKopfdaten_Click(ByVal S As Object, ByVal E As System.EventArgs) Handles mnuKopfdaten.Click
        Try
            Call showKopf()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuBearbeitungen_Click(ByVal S As Object, ByVal E As System.EventArgs) Handles mnuBearbeitungen.Click
        Try
            Call showBearb()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Colours header cells by formula state when flagFormelCellColor is on. The status is fetched
    ''' only with formula editing enabled and cFormel present; otherwise fs stays none and the cell
    ''' keeps its normal style.
    ''' </summary>
    Private Sub setKopfCellImage(e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs)
        If flagFormelCellColor = False Then Exit Sub
        Dim fs As clsProfilFormeln.enumFormelStatus = clsProfilFormeln.enumFormelStatus.none
        Try
            Try
                If flagFormelEdit > 0 Then
                    If cFormel IsNot Nothing Then
                        Dim ri As Integer = e.Row
                        Dim ci As Integer = e.Col
                        ' FetchCellStyle can report negative indices; those cells are left
                        ' uncoloured.
                        If ri >= 0 And ci >= 0 Then
                            ' Header cells are identified to the formula engine by the table type
                            ' "Kopfdatum" with block number and index both "0", plus field name,
                            ' profile name and displayed text.
                            Dim tabtyp As String = "Kopfdatum"
                            Dim bnr As String = "0"
                            Dim idx As String = "0"
                            Dim feldName As String = grid.Columns(ci).DataField
                            Dim feldValue As String = grid.Columns(ci).CellText(ri)
                            Dim Profilname As String = grid.Columns("Profilname").CellText(ri)
                            fs = cFormel.getFormelStatus(tabtyp, bnr, idx, feldName, Profilname, feldValue)
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception
        End Try
        Try
            ' Errors and missing formulas are red, mismatching values orange, matching values lime
            ' green and values matching in every case light green; every case also picks a
            ' readable foreground colour.
            Select Case fs
                ' Listed so that profiles without a formula for this field keep the grid's default
                ' style.
                Case clsProfilFormeln.enumFormelStatus.nonFormelDefined
                Case clsProfilFormeln.enumFormelStatus.formelDefindedWithError
                    e.CellStyle.BackColor = Color.Red
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                Case clsProfilFormeln.enumFormelStatus.formelDefindedValueNotEquel
                    e.CellStyle.BackColor = Color.Orange
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                Case clsProfilFormeln.enumFormelStatus.formelDefindedValueNotEquelAll
                    e.CellStyle.BackColor = Color.Orange
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                Case clsProfilFormeln.enumFormelStatus.formelDefindedValueEquel
                    e.CellStyle.BackColor = Color.LimeGreen
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                Case clsProfilFormeln.enumFormelStatus.formelDefindedValueEquelAll
                    e.CellStyle.BackColor = Color.LightGreen
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
                Case clsProfilFormeln.enumFormelStatus.formelDefindedNotFound
                    e.CellStyle.BackColor = Color.Red
                    e.CellStyle.ForeColor = app.ContrastForeColor(e.CellStyle.BackColor)
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Raised only for columns whose FetchStyle was set in refreshFrm.
    ''' </summary>
    Private Sub grid_FetchCellStyle(sender As Object, e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles grid.FetchCellStyle
        Try
            Call setKopfCellImage(e)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' ColContaining and RowContaining give -1 outside the data cells, so double-clicks on headers
    ''' or empty space do nothing; a hit on a cell selects its row and opens the machining form.
    ''' </summary>
    Private Sub grid_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles grid.MouseDoubleClick
        Try
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                Dim colContain As Integer = grid.ColContaining(e.X)
                Dim rowContain As Integer = grid.RowContaining(e.Y)
                If colContain >= 0 And rowContain >= 0 Then
                    grid.Row = rowContain
                    Call showBearb()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes an edited header cell to the database. The static b keeps the handler from running
    ''' again while it is still busy, for example while the refresh triggered at the end reloads the
    ''' grid.
    ''' </summary>
    Private Sub grid_AfterColEdit(sender As Object, e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit
        Static b As Boolean = False
        Try
            ' A nested call during the write is ignored.
            If b Then Exit Sub
        Catch ex As Exception
        End Try
        b = True
        Try
            If grid.Visible = False Then
                ' b has to be cleared before leaving, otherwise every later edit would return at
                ' the check above.
                b = False
                Return
            End If
        Catch ex As Exception
        End Try
        Try
            ' The edited profile's name goes into the shared downlProfil before the write.
            downlProfil = grid.Columns("Profilname").Text()
        Catch ex As Exception
        End Try
        Try
            ' Formelberechnung
            Dim ri As Integer = grid.Row
            Dim id As String = grid.Columns("IDProfilname").Text
            Dim feldName As String = e.Column.DataColumn.DataField
            ' The value is read back from the grid as text after the edit, so what is written is
            ' what the cell now holds.
            Dim feldValue As String = grid(ri, feldName).ToString
            Dim profilName As String = downlProfil
            ' Alle Formeln die daraus ableiten löschen
            Try
                Dim tabtyp As String = "Kopfdatum"
                Dim bnr As String = "0"
                Dim idx As String = "0"
                ' Formulas derived from this field are removed with status updateFormelAfterEdit
                ' before the new value is stored.
                If cFormel IsNot Nothing Then Call cFormel.deleteFormel(tabtyp, bnr, idx, feldName, profilName, feldValue, clsProfilFormeln.enumFormelDelStatus.updateFormelAfterEdit)
            Catch ex As Exception
            End Try

            ' The row is addressed by its numeric id, e.g. id "42" gives the condition
            ' IDProfilName=42. When updateAccess returns False, the refresh handler reloads the
            ' list from the database.
            If updateAccess(connProf, "ProfilListe", "IDProfilName=" & id, feldName, feldValue, profilName) = False Then
                Call mnuRefresh.PerformClick()
            End If
        Catch ex As Exception
        End Try
        ' Cleared at the end so the next edit is handled again.
        b = False
    End Sub
    ''' <summary>
    ''' Same write path as grid_AfterColEdit for values entered through resG's touch input. The grid
    ''' is moved to the given cell first so the Columns(...).Text lookups read that row.
    ''' </summary>
    Private Sub updateGrid(row As Integer, col As Integer)
        Try
            grid.Row = row
            grid.Col = col
            ' Formelberechnung
            Dim id As String = grid.Columns("IDProfilname").Text
            Dim feldName As String = grid.Columns(col).DataField
            Dim feldValue As String = grid(row, col).ToString
            Dim profilName As String = grid(row, "ProfilName").ToString
            ' Alle Formeln die daraus ableiten löschen
            Try
                Dim tabtyp As String = "Kopfdatum"
                Dim bnr As String = "0"
                Dim idx As String = "0"
                If cFormel IsNot Nothing Then Call cFormel.deleteFormel(tabtyp, bnr, idx, feldName, profilName, feldValue, clsProfilFormeln.enumFormelDelStatus.updateFormelAfterEdit)
            Catch ex As Exception
            End Try
            If updateAccess(connProf, "ProfilListe", "IDProfilName=" & id, feldName, feldValue, profilName) = False Then
                Call mnuRefresh.PerformClick()
            End If
        Catch ex As Exception
        End Try
        Try
            ' Here downlProfil is set after the write, read from the row selected above.
            downlProfil = grid.Columns("Profilname").Text()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Points the slide control at the current profile's picture. flagProfilPic chooses the folder:
    ''' 4 per manufacturer under externApp, 3 and 2 one folder per profile under externApp or
    ''' appPath\Bilder, 1 all pictures in appPath\Bilder\Profile. Any other value leaves picName
    ''' empty, so FileName becomes profilExt alone.
    ''' </summary>
    Private Sub showProfilPic()
        Try
            Dim path As String
            Dim picName As String = ""
            If flagProfilPic = 4 Then
                path = externApp & "\Profile\" & grid(grid.Row, "ProfilHersteller").ToString
                ' Err.Clear only resets the legacy Err object; exceptions here are still handled
                ' by the Try of this method.
                Call Err.Clear()
                picName = path & "\" & grid(grid.Row, "ProfilName").ToString
            End If
            If flagProfilPic = 3 Then
                path = externApp & "\Profile\" & grid(grid.Row, "ProfilName").ToString
                Call Err.Clear()
                picName = path & "\" & grid(grid.Row, "ProfilName").ToString
            End If
            If flagProfilPic = 2 Then
                path = appPath & "\Bilder\Profile\" & grid(grid.Row, "ProfilName").ToString
                Call Err.Clear()
                picName = path & "\" & grid(grid.Row, "ProfilName").ToString
            End If
            ' Example: mode 1 with profile "P70" gives appPath & "\Bilder\Profile\P70" &
            ' profilExt.
            If flagProfilPic = 1 Then
                path = appPath & "\Bilder\Profile"
                picName = path & "\" & grid(grid.Row, "ProfilName").ToString
            End If
            CtrlNetSlide1.FileName = picName & profilExt
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The picture follows the selection on every row or column change.
    ''' </summary>
    Private Sub grid_RowColChange(sender As Object, e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles grid.RowColChange
        Try
            Call showProfilPic()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Creates a profile: the manufacturer dialog starts with the current row's manufacturer and
    ''' returns its choice in getHerstellerStr. A non-zero result from insHersteller ends the
    ''' handler before the name prompt.
    ''' </summary>
    Private Sub mnuNeuesProfil_Click(sender As Object, e As EventArgs) Handles mnuNeuesProfil.Click
        ' neues Profil anlegen
        Try
            Dim hersteller As String = grid(grid.Row, "ProfilHersteller").ToString
            Dim profilname As String = grid(grid.Row, "Profilname").ToString
            Call fGetHersteller.showGetHersteller(Me, hersteller)
            hersteller = getHerstellerStr
            If hersteller <> "" Then
                If insHersteller(hersteller, 0, False) <> 0 Then Exit Sub
                profilname = myInputBox(Me, app.resStr("Neues Profil:", "NeuesProfil"), "")
                If profilname <> "" Then
                    Call insProfil(hersteller, profilname, 0, 0)
                End If
            End If
            ' Runs even after a cancelled dialog; profilname then still holds the current row's
            ' name, so the reload lands on the same row.
            Call updateProfilListe(profilname)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the profile shown at the given grid row, identified by its name.
    ''' </summary>
    Private Sub deleteProfil(row As Integer)
        Try
            Dim profilname As String = grid(row, "Profilname").ToString
            Call delProfil(profilname)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' With more than one selected row, it deletes all of them after one confirmation; otherwise it
    ''' deletes the current profile through a prompt. Afterwards the list is reloaded on a
    ''' neighbouring profile.
    ''' </summary>
    Private Sub mnuLöscheProfil_Click(sender As Object, e As EventArgs) Handles mnuLöscheProfil.Click
        Dim btn As MsgBoxResult
        Dim newRow As String
        Dim row As Integer

        Try
            If grid.SelectedRows.Count > 1 Then
                btn = MsgBox(app.resStr("Lösche selektierte Profile?", "LoescheSelektierteProfile"), MsgBoxStyle.SystemModal Or MsgBoxStyle.OkCancel)
                Try
                    If btn = vbOK Then
                        ' SelectedRows holds grid row indexes, each turned into a profile name by
                        ' deleteProfil.
                        For Each row In grid.SelectedRows
                            Call deleteProfil(row)
                        Next
                        grid.SelectedRows.Clear()
                        Try
                            If grid.Row > 0 Then
                                ' The neighbour's name is read before the reload, while the grid
                                ' still shows the old rows: deleting row 5 reselects the name at
                                ' row 4, deleting row 0 the name at row 1. A missing neighbour
                                ' gives "" and a reload with no selection.
                                newRow = grid(grid.Row - 1, "Profilname").ToString
                            Else
                                newRow = grid(grid.Row + 1, "Profilname").ToString
                            End If
                        Catch ex As Exception
                            newRow = ""
                        End Try
                        Try
                            Call updateProfilListe(newRow)
                        Catch ex As Exception
                        End Try
                    Else
                        ' On Cancel the selection is dropped and nothing is deleted.
                        grid.SelectedRows.Clear()
                        grid.Refresh()
                    End If
                Catch ex As Exception
                End Try
                ' The multi-selection path ends here, so the single-profile prompt below is never
                ' reached for it.
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            Dim profilname As String = grid(grid.Row, "Profilname").ToString
            Dim mybtn As String
            ' The prompt is prefilled with the profile name; whatever text it returns is passed to
            ' delProfil, and an empty result deletes nothing.
            mybtn = myInputBox(Me, app.resStr("Lösche Profil:", "LoescheProfil"), profilname)
            If mybtn <> "" Then
                Call delProfil(mybtn)
                Try
                    If grid.Row > 0 Then
                        newRow = grid(grid.Row - 1, "Profilname").ToString
                    Else
                        newRow = grid(grid.Row + 1, "Profilname").ToString
                    End If
                Catch ex As Exception
                    newRow = ""
                End Try
                Call updateProfilListe(newRow)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick another manufacturer for the current profile and passes the existing
    ''' profile name with that manufacturer to insProfil. An empty name or any exception shows a
    ''' selection message.
    ''' </summary>
    Private Sub mnuRenameHersteller_Click(sender As Object, e As EventArgs) Handles mnuRenameHersteller.Click
        ' neues Profil anlegen
        Try
            Dim hersteller As String = grid(grid.Row, "ProfilHersteller").ToString
            Dim profilname As String = grid(grid.Row, "ProfilName").ToString
            If profilname <> "" Then
                Call fGetHersteller.showGetHersteller(Me, hersteller)
                hersteller = getHerstellerStr
                If hersteller <> "" Then
                    If insHersteller(hersteller, 0, False) <> 0 Then Exit Sub
                    Call insProfil(hersteller, profilname, 0, 0)
                End If
                Call updateProfilListe(profilname)
            Else
                app.msgBoxComm("Wrong Selection !")
            End If
        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try

    End Sub
    ''' <summary>
    ''' Friend entry used to reload and select a profile without taking focus; updateProfilListe is
    ''' called with focus False.
    ''' </summary>
    Friend Sub setCurrendProfile(prof As String)
        ' springe zuletzt angeklickte Position an !
        Try
            Call updateProfilListe(prof, False)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Central reload: reopens connProf, refills the list and every related dataset, rebinds the
    ''' unfiltered view and selects prof by its sort keys, then refreshes the picture, caption,
    ''' standard parameters, sort and lock state. prof empty reloads without selecting.
    ''' </summary>
    Private Sub updateProfilListe(prof As String, Optional focus As Boolean = True)
        ' Profilliste neu zeichnen
        Try
            ' An open connection is closed and opened again; a failure here is shown, and the
            ' method still goes on with the next block.
            If connProf.State = ConnectionState.Open Then connProf.Close()
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            ' The dataset is cleared first so Fill does not add the fresh rows beside the old
            ' ones.
            dsProfilListe.Clear()
            adapProfilListe.Fill(dsProfilListe, sProfilListe)
            gridViewListe = dsProfilListe.Tables(sProfilListe).DefaultView
            Try
                gridViewListe.Sort = sortProfilListe
            Catch ex As Exception
                gridViewListe.Sort = "Profilname"
            End Try
            mnuTextSuche.Text = ""
            gridViewListe.RowFilter = ""
            grid.DataSource = gridViewListe
            grid.DataMember = ""
            grid.Refresh()
            If prof <> "" Then
                Try
                    Dim rows() As DataRow = dsProfilListe.Tables(sProfilListe).Select("ProfilName='" & prof.Replace("'", "''") & "'")
                    If rows.Count > 0 Then
                        Dim ids(1) As Object
                        Dim idx As Integer = 0
                        Dim arrColumnNames() As String = sortProfilListe.Split(CChar(","))
                        ReDim ids(arrColumnNames.Count - 1)
                        idx = 0
                        For idx = 0 To arrColumnNames.Count - 1 Step 1
                            ids(idx) = rows(0)(arrColumnNames(idx).ToString.Trim)
                        Next
                        mnuTextSuche.Text = ""
                        gridViewListe.RowFilter = ""
                        ' The filters were cleared just above, so the index returned by Find
                        ' refers to the full view.
                        idx = gridViewListe.Find(ids)
                        If idx >= 0 Then grid.Row = idx
                    End If
                Catch ex As Exception
                    app.msgBoxComm(ex, "Error finding Profile!")
                End Try
            End If
            ' The three shared ref flags are raised together with the refills of the related
            ' datasets below.
            refKopf = True
            refBearb = True
            refListe = True
            dsProfPara.Clear()
            adapProfPara.Fill(dsProfPara, qProfPara)
            dsProfBearb.Clear()
            adapProfBearb.Fill(dsProfBearb, qProfBearb)
            dsFarbKorr.Clear()
            adapFarbKorr.Fill(dsFarbKorr, qFarbKorr)
            ' The steel table is refilled only when steel data is enabled, the same flag that
            ' shows or hides the steel menu in editOnOff.
            If flagStahldaten > 0 Then
                dsStahlKorr.Clear()
                adapStahlKorr.Fill(dsStahlKorr, qStahlKorr)
            End If
            ' The grids of the header and machining forms are redrawn so they show the refilled
            ' data.
            fKopfdaten.grid.Refresh()
            fBearbeitungen.grid.Refresh()
        Catch ex As Exception
        End Try

        Try
            Call showProfilPic()
        Catch ex As Exception
        End Try
        Try
            Try
                grid.Caption = CStr(gridViewListe.Count) & " " & resG.GetCaptionText("Profile")
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

        Try
            Call loadStdPara()
        Catch ex As Exception
        End Try
        Try
            resG.deleteSort(grid)
        Catch ex As Exception
        End Try
        Try
            Call editOnOff()
        Catch ex As Exception
        End Try

        Try
            ' Focus is skipped when setCurrendProfile calls this from another form.
            If focus Then Call grid.Focus()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Exports header and machining data of several profiles. After the export dialog returns, a
    ''' non-empty exportFile and the names in colExport decide what is written; each name is passed
    ''' as both source and target, and writeUTF runs once after all profiles.
    ''' </summary>
    Private Sub mnuExportKopfBearb_Click(sender As Object, e As EventArgs) Handles mnuExportKopfBearb.Click
        Dim id As String
        Dim id1 As String
        Try
            id = grid(grid.Row, "ProfilName").ToString
            Call fExport.showExport(Me, grid(grid.Row, "ProfilName").ToString, enumCopyExportKind.MultiExport, enumCopyExportValueKinds.KomplettesProfil, False, "", grid)
            If exportFile <> "" Then
                Try
                    ' The status display is shown while writing and cleared after the reload
                    ' below.
                    Call showStatus(Me, "Export", True)
                    If colExport.Count > 0 Then
                        For Each id1 In colExport
                            Call cExport.writeKopfToFile(Me, exportFile, id1, id1)
                            Call cExport.writeBearbToFile(Me, exportFile, id1, id1, 0, 0)
                        Next
                        cExport.writeUTF(exportFile)
                    End If
                    Try
                        Call updateProfilListe(id)
                    Catch ex As Exception
                    End Try
                    Call showStatus(Me, "", False)
                Catch ex As Exception
                End Try

            End If
            Try
                Call updateProfilListe(id)
            Catch ex As Exception
            End Try
        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub
    ''' <summary>
    ''' Header-only export; same flow as the combined export but only writeKopfToFile is called per
    ''' name, and the list is reloaded on the original profile once a file was chosen.
    ''' </summary>
    Private Sub mnuExportKopf_Click(sender As Object, e As EventArgs) Handles mnuExportKopf.Click
        Dim id As String
        Dim id1 As String
        Try
            id = grid(grid.Row, "ProfilName").ToString
            Call fExport.showExport(Me, grid(grid.Row, "ProfilName").ToString, enumCopyExportKind.MultiExport, enumCopyExportValueKinds.AlleKopfwerte, False, "", grid)
            If exportFile <> "" Then
                Try
                    Call showStatus(Me, "Export", True)
                    If colExport.Count > 0 Then
                        For Each id1 In colExport
                            Call cExport.writeKopfToFile(Me, exportFile, id1, id1)
                        Next
                        cExport.writeUTF(exportFile)
                    End If
                    Call showStatus(Me, "", False)
                Catch ex As Exception
                End Try
                Try
                    Call updateProfilListe(id)
                Catch ex As Exception
                End Try

            End If
        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub
    ''' <summary>
    ''' Imports profiles from an XML file. The dialog starts in app.importExportPath; a cancelled
    ''' dialog leaves FileName empty, so nothing is loaded. After loadXML the list is reloaded on
    ''' the current profile. Using disposes the dialog.
    ''' </summary>
    Private Sub mnuImport_Click(sender As Object, e As EventArgs) Handles mnuImport.Click
        Dim prof As String
        Try
            Using fDialog As New OpenFileDialog
            fDialog.FileName = ""
            fDialog.Filter = "*.xml|*.xml"
            fDialog.InitialDirectory = app.importExportPath
            fDialog.ShowDialog(Me)
            If fDialog.FileName <> "" Then
                Call loadXML(Me, fDialog.FileName)
                ' reload List
                Try
                    prof = grid.Columns("ProfilName").Value.ToString
                    Call updateProfilListe(prof)
                Catch ex As Exception
                End Try
            End If
            End Using
        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try

    End Sub
    ''' <summary>
    ''' Machining-only export; same flow as the combined export with writeBearbToFile per name.
    ''' </summary>
    Private Sub mnuExportBearb_Click(sender As Object, e As EventArgs) Handles mnuExportBearb.Click
        Dim id As String
        Dim id1 As String
        Try
            id = grid(grid.Row, "ProfilName").ToString
            Call fExport.showExport(Me, grid(grid.Row, "ProfilName").ToString, enumCopyExportKind.MultiExport, enumCopyExportValueKinds.AlleBearbeitungen, False, "", grid)
            If exportFile <> "" Then
                Try
                    Call showStatus(Me, "Export", True)
                    If colExport.Count > 0 Then
                        For Each id1 In colExport
                            Call cExport.writeBearbToFile(Me, exportFile, id1, id1, 0, 0)
                        Next
                        cExport.writeUTF(exportFile)
                    End If
                    Try
                        Call updateProfilListe(id)
                    Catch ex As Exception
                    End Try
                    Call showStatus(Me, "", False)
                Catch ex As Exception
                End Try
                Try
                    Call updateProfilListe(id)
                Catch ex As Exception
                End Try

            End If
        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try
    End Sub
    ''' <summary>
    ''' The current profile name is read before the macro editor opens, and the list is reloaded on
    ''' that name once showMacroEditor returns.
    ''' </summary>
    Private Sub MacroeditorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuMacroeditor.Click
        Dim profil As String = ""
        Try
            profil = grid(grid.Row, "ProfilName").ToString
        Catch ex As Exception
        End Try
        Try
            Call fMacroEditor.showMacroEditor(Me)
            Call updateProfilListe(profil)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Dispatches function-key and user-function events from resF. Only the button-up event acts,
    ''' so one key press runs a function once. The saw correction forms are created on first use and
    ''' kept in their shared variables.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static c As New Collection
        Try
            If e.buttonUp = False Then Exit Sub
        Catch ex As Exception
        End Try
        Try
            If e.fktName = "Profildaten" Then
                Select Case e.subFktName
                    Case "Show"
                        Call showListe()
                End Select
            End If
            If e.fktName = "Profilliste" Then
                Select Case e.subFktName
                    Case "Show"
                        Call showListe()
                    Case "EditBearb"
                        Call showBearb()
                    Case "EditFarben"
                        Call showFarben()
                    Case "EditStahldaten"
                        Call showStahl()
                    Case "EditKopfdaten"
                        Call showKopf()
                    Case "EditSaegeKorrektur"
                        If fSaegeKorr Is Nothing Then fSaegeKorr = New frmSaegeKorr
                        Call fSaegeKorr.showSaegeKorr()
                    Case "EditSaegeAnKorrektur"
                        If fSaegeAnKorr Is Nothing Then fSaegeAnKorr = New frmSaegeAnKorr
                        Call fSaegeAnKorr.showKonvertData()
                    Case "Exit"
                        Call ende()
                    Case "Save"
                        Call save()
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' After resG refreshes the grid, column locks and menu state are applied again.
    ''' </summary>
    Private Sub resG_refreshGridAfterEdit() Handles resG.refreshGridAfterEdit
        Try
            Call editOnOff()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Touch input from resG reports the edited cell, which updateGrid writes to the database.
    ''' </summary>
    Private Sub resG_updateAfterTouchInput(row As Integer, col As Integer) Handles resG.updateAfterTouchInput
        Try
            Call updateGrid(row, col)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The registry reload check runs only while the list is visible; the download hint check runs
    ''' on every tick.
    ''' </summary>
    Private Sub tmrRefresh_Tick(sender As Object, e As EventArgs) Handles tmrRefresh.Tick
        '     auto Refresh 
        Try
            If Me.Visible Then
                Call registryRefresh()
            End If
            ' hinweis Download
            Call cProf.hintDownloadNeeded()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Another process can request a reload by writing a positive number to RunOnceProfil. The
    ''' value is set back to "0" before reloading so the next tick does not reload again. Under On
    ''' Error Resume Next, a non-numeric value leaves runv at 0 and nothing happens.
    ''' </summary>
    Private Sub registryRefresh()
        ' Refresh by Registry
        On Error Resume Next
        Dim v As String = ""
        v = app.readAppRegistry("XML-Server\Optionen", "RunOnceProfil")
        If v <> "" Then
            Dim runv As Integer = CInt(v)
            If runv > 0 Then
                Call app.writeAppRegistry("XML-Server\Optionen", "RunOnceProfil", "0")
                Dim id As String = grid.Columns("ProfilName").Value.ToString
                Call updateProfilListe(id)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Also triggered through PerformClick by the edit handlers when updateAccess fails; it reloads
    ''' and stays on the current profile.
    ''' </summary>
    Private Sub mnuRefresh_Click(sender As Object, e As EventArgs) Handles mnuRefresh.Click
        Try
            Dim id As String = grid.Columns("ProfilName").Value.ToString
            updateProfilListe(id)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuEditFarben_Click(sender As Object, e As EventArgs) Handles mnuEditFarben.Click
        Try
            Call showFarben()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuStahlkorrektur_Click(sender As Object, e As EventArgs) Handles mnuStahlkorrektur.Click
        Try
            Call showStahl()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Copies header values from the current profile to the target profiles chosen in the dialog:
    ''' each write gets the source id and one target id1, unlike the export handlers, which pass the
    ''' same name twice. The file is then read back with loadXML.
    ''' </summary>
    Private Sub mnuCopyKopf_Click(sender As Object, e As EventArgs) Handles mnuCopyKopf.Click
        Dim id As String
        Dim id1 As String
        Try
            id = grid(grid.Row, "ProfilName").ToString
            Call fExport.showExport(Me, grid(grid.Row, "ProfilName").ToString, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.AlleKopfwerte, True, "", Nothing)
            If exportFile <> "" Then
                Try
                    Call showStatus(Me, "Copy", True)
                    If colExport.Count > 0 Then
                        For Each id1 In colExport
                            Call cExport.writeKopfToFile(Me, exportFile, id, id1)
                        Next
                        cExport.writeUTF(exportFile)
                        Call loadXML(Me, exportFile)
                        Try
                            Call updateProfilListe(id)
                        Catch ex As Exception
                        End Try

                    End If
                    Call showStatus(Me, "", False)
                Catch ex As Exception
                End Try
                Try
                    ' When the dialog asked to edit the new profile, the machining form opens
                    ' directly on fExport.zielProfil.
                    If fExport.flagEditNew Then
                        Call showBearb(fExport.zielProfil)
                    End If
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same copy flow as mnuCopyKopf_Click, but copies the machining data of the source to each
    ''' target.
    ''' </summary>
    Private Sub mnuCopyBearb_Click(sender As Object, e As EventArgs) Handles mnuCopyBearb.Click
        Dim id As String
        Dim id1 As String
        Try
            id = grid(grid.Row, "ProfilName").ToString
            Call fExport.showExport(Me, grid(grid.Row, "ProfilName").ToString, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.AlleBearbeitungen, True, "", Nothing)
            If exportFile <> "" Then
                Try
                    Call showStatus(Me, "Copy", True)
                    If colExport.Count > 0 Then
                        For Each id1 In colExport
                            Call cExport.writeBearbToFile(Me, exportFile, id, id1, 0, 0)
                        Next
                        cExport.writeUTF(exportFile)
                        Call loadXML(Me, exportFile)
                        Try
                            Call updateProfilListe(id)
                        Catch ex As Exception
                        End Try

                    End If
                    Call showStatus(Me, "", False)
                Catch ex As Exception
                End Try
                Try
                    If fExport.flagEditNew Then
                        Call showBearb(fExport.zielProfil)
                    End If
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same copy flow, writing both header and machining data for each target before loading the
    ''' file back.
    ''' </summary>
    Private Sub mnuCopyKopfBearb_Click(sender As Object, e As EventArgs) Handles mnuCopyKopfBearb.Click
        Dim id As String
        Dim id1 As String
        Try
            id = grid(grid.Row, "ProfilName").ToString
            Call fExport.showExport(Me, grid(grid.Row, "ProfilName").ToString, enumCopyExportKind.Kopiere, enumCopyExportValueKinds.KomplettesProfil, True, "", Nothing)
            If exportFile <> "" Then
                Try
                    Call showStatus(Me, "Copy", True)
                    If colExport.Count > 0 Then
                        For Each id1 In colExport
                            Call cExport.writeKopfToFile(Me, exportFile, id, id1)
                            Call cExport.writeBearbToFile(Me, exportFile, id, id1, 0, 0)
                        Next
                        cExport.writeUTF(exportFile)
                        Call loadXML(Me, exportFile)
                        Try
                            Call updateProfilListe(id)
                        Catch ex As Exception
                        End Try

                    End If
                    Call showStatus(Me, "", False)
                Catch ex As Exception
                End Try
                Try
                    If fExport.flagEditNew Then
                        Call showBearb(fExport.zielProfil)
                    End If
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Recalculates header and profile formulas for the current profile flagFormelRuns times. The
    ''' count is checked after decrementing, so at least one pass always runs: runs 3 gives three
    ''' passes, runs 0 or less gives one.
    ''' </summary>
    Private Sub mnuFormelCalcProfil_Click(sender As Object, e As EventArgs) Handles mnuFormelCalcProfil.Click
        Try
            If cFormel IsNot Nothing Then
                Dim profil As String = grid.Columns("Profilname").Text
                Dim flag As Boolean = False
                Dim runs As Integer = flagFormelRuns
                If profil <> "" Then
Loop_1:
                    flag = cFormel.calcKopf(profil)
                    flag = flag Or cFormel.calcProfil(profil)
                    runs -= 1
                    If runs > 0 Then GoTo Loop_1
                    Try
                        Dim id As String = grid.Columns("ProfilName").Value.ToString
                        updateProfilListe(id)
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same repeated calculation for all profiles, signalled to cFormel by an empty profile name;
    ''' the list is then reloaded on the current profile.
    ''' </summary>
    Private Sub mnuFormelCalcAlleProfile_Click(sender As Object, e As EventArgs) Handles mnuFormelCalcAlleProfile.Click
        Try
            If cFormel IsNot Nothing Then
                Dim flag As Boolean = False
                Dim runs As Integer = flagFormelRuns
Loop_1:
                flag = cFormel.calcKopf("")
                flag = flag Or cFormel.calcProfil("")
                runs -= 1
                If runs > 0 Then GoTo Loop_1
                Try
                    Dim id As String = grid.Columns("ProfilName").Value.ToString
                    updateProfilListe(id)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs on both show and hide, so afterFormClosing and cFormel.save(False, False) happen at
    ''' each visibility change.
    ''' </summary>
    Private Sub frmProfilListe_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        Try
            Call afterFormClosing()
        Catch ex As Exception
        End Try
        Try
            If cFormel IsNot Nothing Then Call cFormel.save(False, False)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' When resF signals a refresh after editing, the form leaves through ende.
    ''' </summary>
    Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
        Try
            Call ende()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Opens the formula organizer for this form, then reloads the list on the current profile so
    ''' changed values show.
    ''' </summary>
    Private Sub mnuFormelOrganizeProfil_Click(sender As Object, e As EventArgs) Handles mnuFormelOrganizeProfil.Click
        Try
            If cFormel IsNot Nothing Then
                Call cFormel.orgFormel(Me)
                Try
                    Dim id As String = grid.Columns("ProfilName").Value.ToString
                    updateProfilListe(id)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' mnuEditOnOff.Checked is the single source of the edit state; it is mirrored to the popup
    ''' item and the check images. With editing on, each visible column except name and manufacturer
    ''' whose user rights are not locked is unlocked and made focusable; hidden columns stay locked.
    ''' </summary>
    Private Sub editOnOff()
        Dim eonof As Boolean = mnuEditOnOff.Checked
        Try
            mnuEditOnOff.Checked = eonof
            mnuPopUpEditOnOff.Checked = eonof
            If eonof Then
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
            grid.ContextMenuStrip = mnuGridContext
        Catch ex As Exception
        End Try

        Dim dcolumn As C1.Win.C1TrueDBGrid.C1DisplayColumn
        Try
            For Each dcolumn In grid.Splits(0).DisplayColumns
                dcolumn.Locked = True
                If dcolumn.Visible Then
                    Select Case dcolumn.DataColumn.DataField.ToUpper
                        Case "PROFILNAME"
                        Case "PROFILHERSTELLER"
                        Case Else
                            ' Example: editing on, visible column Rohlaenge, rights not locked, so
                            ' the column is unlocked and focusable; with editing off the same
                            ' column becomes locked. AllowFocus is never set back to False here.
                            If resG.getLockedUserRights(dcolumn.DataColumn.DataField, True) = False Then
                                dcolumn.Locked = Not eonof
                                If dcolumn.Locked = False Then dcolumn.AllowFocus = True
                            End If
                    End Select
                End If
            Next
        Catch ex As Exception
        End Try
        Try
            ' The steel correction menu follows flagStahldaten, the same flag that controls the
            ' steel dataset refill.
            If flagStahldaten > 0 Then
                mnuStahlkorrektur.Visible = True
            Else
                mnuStahlkorrektur.Visible = False
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Menu and popup toggles both flip the same mnuEditOnOff state, so the two stay in step.
    ''' </summary>
    Private Sub mnuEditOnOff_Click(sender As Object, e As EventArgs) Handles mnuEditOnOff.Click
        Try
            mnuEditOnOff.Checked = Not mnuEditOnOff.Checked
            Call editOnOff()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Renames the current profile. The new name is first checked against ProfilListe; an existing
    ''' name only shows a message. Otherwise the name is updated by id, the list reloads on the new
    ''' name and formulas are renamed. An unchanged or empty name skips the database and just
    ''' reloads.
    ''' </summary>
    Private Sub mnuRenameProfil_Click(sender As Object, e As EventArgs) Handles mnuRenameProfil.Click
        Try
            Dim id As Integer = grid(grid.Row, "IDProfilname")
            Dim profilname As String = grid(grid.Row, "Profilname").ToString
            Dim newName As String = myInputBox(Me, app.resStr("Neuer Profilename für Profil (" & profilname & "):"), profilname)
            If newName <> profilname And newName <> "" Then
                Call openProf()
                sql = "Select * from ProfilListe where Profilname=?"
                cTmp = New OleDb.OleDbCommand(sql, connProf)
                cTmp.Parameters.AddWithValue("Profilname", newName)
                ' Values go to OleDb as positional ? parameters; the name added with AddWithValue
                ' fills the single placeholder.
                rTmp = cTmp.ExecuteReader
                If rTmp.HasRows Then
                    Call app.msgBoxComm(app.resStr("Profil existiert bereits! " & newName))
                Else
                    ' The reader is closed before the update, because an ADO.NET connection cannot
                    ' run another command while a reader is open on it.
                    rTmp.Close()
                    sql = "Update ProfilListe Set Profilname=? where IDProfilname=" & CStr(id)
                    cTmp = New OleDb.OleDbCommand(sql, connProf)
                    cTmp.Parameters.AddWithValue("Profilname", newName)
                    cTmp.ExecuteNonQuery()
                    Call updateProfilListe(newName)
                    If cFormel IsNot Nothing Then Call cFormel.renameProfil(profilname, newName)
                    ' After a successful rename the final reload below uses the new name.
                    profilname = newName
                End If
                rTmp.Close()
            End If
            Call updateProfilListe(profilname)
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
    ''' The formula submenu appears only when a formula engine exists and formula editing is
    ''' enabled; the check runs each time the context menu opens.
    ''' </summary>
    Private Sub mnuGridContext_Opened(sender As Object, e As EventArgs) Handles mnuGridContext.Opened
        Try
            If cFormel Is Nothing OrElse flagFormelEdit = 0 Then
                mnuFormel.Visible = False
            Else
                mnuFormel.Visible = True
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sets the grid tooltip to the formula description of the hovered header cell. An empty text
    ''' removes all tooltips; a text equal to the current one is cleared and set again instead of
    ''' being left as is.
    ''' </summary>
    Private Sub setKopfToolTip(rowKopf As Integer, colkopf As Integer)
        Try
            Dim tip As String = ""
            Try
                If flagFormelEdit > 0 Then
                    If cFormel IsNot Nothing Then
                        If rowKopf >= 0 And colkopf >= 0 Then
                            Dim tabtyp As String = "Kopfdatum"
                            Dim bnr As String = "0"
                            Dim idx As String = "0"
                            Dim feldName As String = grid.Columns(colkopf).DataField
                            Dim feldValue As String = grid.Columns(colkopf).CellText(rowKopf)
                            Dim Profilname As String = grid.Columns("Profilname").CellText(rowKopf)
                            tip = cFormel.getToolTip(tabtyp, bnr, idx, feldName, Profilname, feldValue)
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
            If tip = "" Then
                ToolTip1.RemoveAll()
            ElseIf tip <> ToolTip1.GetToolTip(grid) Then
                ToolTip1.SetToolTip(grid, tip)
            Else
                ToolTip1.SetToolTip(grid, "")
                ToolTip1.SetToolTip(grid, tip)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The static lastRow and lastCol mean the tooltip is recomputed only when the pointer enters
    ''' another cell, not on every mouse move; CellContaining returns -1 outside the cells.
    ''' </summary>
    Private Sub grid_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles grid.MouseMove
        If flagFormelToolTip = False Then Exit Sub
        Try
            Static lastRow As Integer = -1
            Static lastCol As Integer = -1
            Dim col As Integer = -1
            Dim row As Integer = -1
            grid.CellContaining(e.X, e.Y, row, col)
            If lastCol <> col Or lastRow <> row Then
                lastCol = col
                lastRow = row
                Call setKopfToolTip(row, col)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Text search, active only when the filter bar is off. A leading * searches anywhere in the
    ''' name, so "*40" gives Profilname like '%40%'; otherwise it matches the start, so "P4" gives
    ''' Profilname like 'P4%'. Empty text clears the filter.
    ''' </summary>
    Private Sub mnuTextSuche_TextChanged(sender As Object, e As EventArgs) Handles mnuTextSuche.TextChanged
        Try
            If flagProfilListeSuche = 0 Then
                Dim filter As String = ""
                If mnuTextSuche.Text <> "" Then
                    If mnuTextSuche.Text.StartsWith("*") Then
                        filter = "Profilname like '%" & mnuTextSuche.Text.Substring(1).Replace("'", "''") & "%'"
                    Else
                        filter = "Profilname like '" & mnuTextSuche.Text.Replace("'", "''") & "%'"
                    End If
                End If
                gridViewListe.RowFilter = filter
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears every filter while keeping the current profile selected: the name is taken first,
    ''' then the filters are cleared and the row is found again through its sort keys.
    ''' </summary>
    Private Sub mnuLoescheFilter_Click(sender As Object, e As EventArgs) Handles mnuLoescheFilter.Click
        Dim profilName As String = ""
        Try
            profilName = grid.Columns("Profilname").Text
        Catch ex As Exception

        End Try
        Try
            Call delFilter()
        Catch ex As Exception

        End Try
        Try
            mnuTextSuche.Text = ""
            gridViewListe.RowFilter = ""
            If profilName <> "" Then
                Try
                    Dim rows() As DataRow = dsProfilListe.Tables(sProfilListe).Select("ProfilName='" & profilName.Replace("'", "''") & "'")
                    If rows.Count > 0 Then
                        Dim ids(1) As Object
                        Dim idx As Integer = 0
                        Dim arrColumnNames() As String = sortProfilListe.Split(CChar(","))
                        ReDim ids(arrColumnNames.Count - 1)
                        idx = 0
                        For idx = 0 To arrColumnNames.Count - 1 Step 1
                            ids(idx) = rows(0)(arrColumnNames(idx).ToString.Trim)
                        Next
                        idx = gridViewListe.Find(ids)
                        If idx >= 0 Then grid.Row = idx
                    End If
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds gridViewListe.RowFilter from the filter bar, joining one condition per non-empty
    ''' filter cell with "and". Example: ProfilName "P1" and Rohlaenge "60" give ProfilName Like
    ''' 'P1%' and Convert(Rohlaenge, 'System.String') Like '60%'.
    ''' </summary>
    Private Sub grid_FilterChange(sender As Object, e As EventArgs) Handles grid.FilterChange
        Try
            If flagProfilListeSuche > 0 Then
                Dim dcol As C1.Win.C1TrueDBGrid.C1DataColumn
                Dim filt As String
                Dim op2 As String = ""
                If flagDelFilter Then Exit Sub
                ' The grid's own filtering is turned off so the filter text is applied only
                ' through the RowFilter set below.
                grid.AllowFilter = False
                For Each dcol In grid.Columns
                    filt = ""
                    filt = dcol.FilterText
                    filt = filt.Replace("'", "''")
                    If filt <> "" Then
                        If op2 <> "" Then op2 = op2 & " and "
                        If dcol.DataType.Name = "String" Then
                            ' A numeric text in a string column matches anywhere in the value,
                            ' with the field name in brackets; other text matches at the start.
                            If IsNumeric(filt) Then
                                op2 = op2 & "[" & dcol.DataField & "]" & " Like '%" & filt & "%'"
                            Else
                                op2 = op2 & dcol.DataField & " Like '" & filt & "%'"
                            End If
                        Else
                            ' Non-string columns are converted to text so the same prefix Like can
                            ' be used on numbers.
                            op2 = op2 & "Convert(" & dcol.DataField & _
                                 ", 'System.String') Like '" & filt & "%'"
                        End If
                    End If
                Next
                gridViewListe.RowFilter = op2
            End If
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Public way to clear the filter bar; it acts only in filter-bar mode. flagDelFilter is held
    ''' while the column filter texts are blanked so grid_FilterChange does not rebuild the filter
    ''' in between, then the grid goes to row 0.
    ''' </summary>
    Public Sub delFilter()
        Dim dcol As C1.Win.C1TrueDBGrid.C1DataColumn
        Try
            If flagProfilListeSuche > 0 Then
                flagDelFilter = True
                grid.Editor.ResetText()
                For Each dcol In grid.Columns
                    dcol.FilterText = ""
                Next
                gridViewListe.RowFilter = ""
                grid.Row = 0
                flagDelFilter = False
                grid.Refresh()
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
