' Lets the user pick target profiles from a grid of every manufacturer/profile row, then confirm a
' copy or export of one source profile's values. showExport stores the mode and reloads the grid
' through refreshFrm. It then seeds the shared colExport selection and shows the form, spinning a
' DoEvents loop until the form hides. Afterwards it copies the checkbox choices into shared export
' flags. While the form is open, selectit toggles names, showSel rebuilds the summary label, and
' setBorder colours selected cells. btnSave trims the selection to the filtered view, asks for
' confirmation and sets exportFile either to a fixed file or to a path chosen in a save dialog.
Imports System.Data.OleDb
Imports ProjNetMain
Imports System.Object
Imports C1.Win.C1TrueDBGrid
Imports System.Text
Friend Class frmExport
    ''' <summary>
    ''' Form and grid helpers that refreshFrm closes and recreates on every call; events raised by
    ''' resF arrive in resF_refreshFormAfterEdit.
    ''' </summary>
    Dim WithEvents resF As clsFormRes
    Dim resG As clsGridRes
    ''' <summary>
    ''' Taken from the Kopieren argument of showExport. When True, btnSave skips the save dialog and
    ''' points exportFile at a fixed file under appPath.
    ''' </summary>
    Dim flagCopy As Boolean

    ''' <summary>
    ''' Sorted and filtered view bound to the grid. btnSave uses it to drop selected names that the
    ''' current filter hides.
    ''' </summary>
    Dim gridViewExport As DataView
    ''' <summary>
    ''' Anchor row for Shift range selection. -1 means there is no anchor, and selectit then ignores
    ''' Shift.
    ''' </summary>
    Dim lastSelect As Integer = -1
    ''' <summary>
    ''' Shift state from the form key events, read by selectit. It is reset whenever the form hides,
    ''' so a stale value cannot start a range on the next show.
    ''' </summary>
    Dim shift As Boolean = False

    ''' <summary>
    ''' Source profile, mode and value kinds are stored by showExport. refreshFrm, selectit, showSel
    ''' and setBorder all branch on them.
    ''' </summary>
    Dim vProfile As String
    Dim vkind As enumCopyExportKind
    Dim vValKinds As enumCopyExportValueKinds
    ''' <summary>
    ''' Extra text appended to every confirmation message in btnSave.
    ''' </summary>
    Dim vExp As String = ""

    ''' <summary>
    ''' Set only by btnSaveEdit and cleared by each refreshFrm. zielProfil gets the first selected
    ''' name when btnSave runs.
    ''' </summary>
    Friend flagEditNew As Boolean
    Friend zielProfil As String

    ''' <summary>
    ''' A user close is cancelled and turned into: save the grid layout, hide, call editDone. This
    ''' keeps the instance and its state for the next showExport. Any other close reason falls
    ''' through and closes both helpers.
    ''' </summary>
    Private Sub frmExport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        shift = False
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
            resG.close()
            resF.close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmExport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            shift = e.Shift
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Escape hides the form only when flagLeaveMenuEsc is positive and no cell is being edited, so
    ''' Escape during a cell edit does not close the form.
    ''' </summary>
    Private Sub frmExport_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            shift = e.Shift
        Catch ex As Exception
        End Try

        Try
            If e.KeyCode = Keys.Escape Then
                If flagLeaveMenuEsc > 0 Then
                    If Not grid.EditActive Then
                        e.Handled = True
                        Try
                            shift = False
                            Me.Hide()
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub
    Private Sub frmExport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            shift = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' With refresh True the data is reloaded from the database first; with False, whatever
    ''' dsExport already holds is rebound. In both cases the grid layout, helpers, menus, checkboxes
    ''' and filter are rebuilt from vkind and vValKinds, so those fields must be set before calling.
    ''' Most failures are swallowed silently.
    ''' </summary>
    Private Sub refreshFrm(Optional ByVal refresh As Boolean = False)
        Try
            CtrlNetSlideBearb.profilLage = flagProfilLagePvc
        Catch ex As Exception

        End Try
        Try
            If refresh Then
                Try
                    ' The connection is closed first if open, so every reload reopens it.
                    If connProf.State = ConnectionState.Open Then connProf.Close()
                    connProf.Open()
                Catch ex As Exception
                    app.msgBoxComm(ex)
                End Try
                Try
                    Try
                        Dim select0 As String = _
                        "SELECT * FROM HerstellerListe INNER JOIN ProfilListe ON HerstellerListe.IDHersteller=ProfilListe.IDHersteller;"
                        ' Adapter and dataset are replaced on each reload. The inner join yields
                        ' one row per profile that has a matching manufacturer.
                        adapExport = New OleDbDataAdapter(select0, connProf)
                        adapExport.AcceptChangesDuringUpdate = True
                        adapExport.AcceptChangesDuringFill = True
                        dsExport = New DataSet(qExport)
                        adapExport.Fill(dsExport, qExport)
                        grid.Refresh()
                    Catch ex1 As Exception
                    End Try
                Catch ex As Exception
                End Try

            End If
        Catch ex As Exception

        End Try
        Try
            ' Sorting on Profilname is what lets gridViewExport.Find(name) in showExport and
            ' mnuNeuesProfil locate a profile, because DataView.Find searches the sort key.
            gridViewExport = dsExport.Tables(qExport).DefaultView
            gridViewExport.Sort = "Profilname"

            grid.DataSource = gridViewExport
            grid.DataMember = ""
            grid.Rebind(False)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            grid.MultiLineExtendColumns()
            grid.VisualStyle = VisualStyle.Custom

            grid.BackColor = Color.FloralWhite
            grid.Style.BackColor = Color.WhiteSmoke
            grid.Style.BackColor2 = Color.White
            grid.Style.Trimming = StringTrimming.EllipsisCharacter
            grid.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.NoWrap

            ' Existing helpers are closed before new ones are made, so each refresh leaves a
            ' single resF/resG pair.
            If resG IsNot Nothing Then
                resG.close()
                resG = Nothing
            End If
            If resF IsNot Nothing Then
                resF.close()
                resF = Nothing
            End If
            resF = New clsFormRes(Me, "Export", "Profildaten", Nothing, Nothing, False, Nothing, "", True, 0)
            resG = New clsGridRes(resF, Me, grid, "Export", "Profildaten", True, True)

            Try
                ' Every column is hidden, then only three are shown and locked. A missing column
                ' name throws and skips the rest of the inner block. FetchStyle on
                ' ProfilHersteller makes that column's cells raise FetchCellStyle, which is where
                ' setBorder paints the selection.
                For Each dcAll As C1.Win.C1TrueDBGrid.C1DisplayColumn In grid.Splits(0).DisplayColumns
                    dcAll.Visible = False
                Next
                Try
                    grid.Splits(0).DisplayColumns("ProfilHersteller").FetchStyle = True
                    grid.Splits(0).DisplayColumns("ProfilHersteller").Locked = True
                    grid.Splits(0).DisplayColumns("ProfilHersteller").Visible = True

                    grid.Splits(0).DisplayColumns("ProfilName").Visible = True
                    grid.Splits(0).DisplayColumns("ProfilName").Locked = True

                    grid.Splits(0).DisplayColumns("Bezeichnung").Visible = True
                    grid.Splits(0).DisplayColumns("Bezeichnung").Locked = True

                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try

            ' Updating is allowed, but every visible column is locked, so the grid is used only
            ' for choosing rows.
            grid.AllowUpdate = True
            grid.AllowUpdateOnBlur = True
            grid.AllowAddNew = False
            grid.AllowColMove = False
            grid.AllowDelete = False

            grid.FetchRowStyles = True


        Catch ex As Exception
        End Try
        Try
            Try
                ' The title gets the "Kopieren:" prefix only in copy mode; Export and MultiExport
                ' both get "Export:".
                Dim t As String = app.resStr("Bitte Ziel(e) auswählen und Speichern...", "~frm.txt.Export~frmExport")
                If vkind = enumCopyExportKind.Kopiere Then
                    t = app.resStr("Kopieren:") & " " & t
                Else
                    t = app.resStr("Export:") & " " & t
                End If
                Me.Text = t
                ' Single Export has a fixed target, so selection, search and new-profile entries
                ' are hidden and Save moves into Cancel's place. MultiExport keeps selection and
                ' search but not new-profile. Copy mode shows everything, with Save at x=6 beside
                ' btnSaveEdit.
                If vkind = enumCopyExportKind.Export Then
                    mnuNeuesProfil.Visible = False
                    mnuSelectAll.Visible = False
                    mnuDeselectAll.Visible = False
                    mnuSuche.Visible = False
                    mnuTextSuche.Visible = False
                    btnSaveEdit.Visible = False
                    btnSave.Left = btnCancel.Left
                Else
                    If vkind = enumCopyExportKind.MultiExport Then
                        mnuNeuesProfil.Visible = False
                        btnSaveEdit.Visible = False
                        btnSave.Left = btnCancel.Left
                    Else
                        mnuNeuesProfil.Visible = True
                        btnSaveEdit.Visible = True
                        btnSave.Left = 6
                    End If
                    mnuSelectAll.Visible = True
                    mnuDeselectAll.Visible = True
                    mnuSuche.Visible = True
                    mnuTextSuche.Visible = True
                End If
                ' Colour and steel options apply only to whole-header or complete-profile exports,
                ' and steel also needs flagStahldaten > 0. showExport reads these boxes back under
                ' the same condition.
                If vValKinds = enumCopyExportValueKinds.AlleKopfwerte Or _
                vValKinds = enumCopyExportValueKinds.KomplettesProfil Then
                    If flagStahldaten > 0 Then
                        chkExpStahl.Visible = True
                    Else
                        chkExpStahl.Visible = False
                    End If
                    chkExpFarbe.Visible = True
                Else
                    chkExpStahl.Visible = False
                    chkExpFarbe.Visible = False
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try
        Try
            setFilter()
        Catch ex As Exception
        End Try
        ' Reset on every refresh. btnSaveEdit and btnSave set them again later.
        flagEditNew = False
        zielProfil = ""
    End Sub


    ''' <summary>
    ''' Parameter grid is the caller's grid and shadows the form's own grid field inside this
    ''' method, so the form's grid is reached through Me.grid. The call blocks until the form hides,
    ''' then leaves the result in colExport, exportFile, zielProfil and the export flags.
    ''' </summary>
    Public Sub showExport(ByVal owner As Form, ByVal profile As String, ByVal kind As enumCopyExportKind, ByVal valKinds As enumCopyExportValueKinds, _
                   Optional ByVal Kopieren As Boolean = False, Optional ByVal sExp As String = "", _
                   Optional ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Nothing)
        Try
            ' A form still visible from an earlier call is hidden first, with messages pumped
            ' until it is gone.
            If Me.Visible Then
                Me.Visible = False
                While Me.Visible
                    Application.DoEvents()
                End While
            End If
        Catch ex As Exception
        End Try
        ' Cleared here so the result stays empty unless btnSave sets a file.
        exportFile = ""
        vExp = sExp
        flagCopy = Kopieren
        Try
            shift = False
        Catch ex As Exception
        End Try
        Try
            vProfile = profile
            vkind = kind
            vValKinds = valKinds
        Catch ex As Exception
        End Try
        Try
            ' Must run after vkind and vValKinds are stored, because refreshFrm configures menus
            ' and checkboxes from them.
            refreshFrm(True)

        Catch ex As Exception
        End Try
        Try
            If vkind = enumCopyExportKind.MultiExport Then
                lblInfo.Text = vkind.ToString() & vbNewLine & _
                         vValKinds.ToString()
            Else
                lblInfo.Text = "Profil:" & vbNewLine & vProfile & vbNewLine & _
                         vkind.ToString() & vbNewLine & vValKinds.ToString()
            End If
        Catch ex As Exception

        End Try
        Try
            chkExpBearb.Checked = True
            ' Without cFormel, all formula and edit checkboxes are hidden and unchecked. With it,
            ' the calc-formula box is still hidden while the formula-export and edit boxes show.
            If (cFormel Is Nothing) Then
                chkCalcFormel.Visible = False
                chkExpFormel.Visible = False
                chkCalcFormel.Checked = False
                chkExpFormel.Checked = False
                chkExpBearb.Visible = False
            Else
                chkCalcFormel.Visible = False
                chkExpFormel.Visible = True
                chkExpBearb.Visible = True
                cFormel.initExport()
            End If
        Catch ex As Exception
        End Try
        Try

            ' Defaults for the shared export flags before the form shows. They are overwritten
            ' from the checkboxes once the form hides.
            exportCalcFormel = True
            exportExpFormel = False
            exportExpFarbe = False
            exportExpStahl = False
            exportExpFormelAll = False
            exportExpBearb = True
        Catch ex As Exception
        End Try
        Try
            ' Export and MultiExport start with the source profile selected; copy mode starts
            ' empty. For MultiExport with more than one row selected in the caller's grid, each
            ' non-empty, not yet present name is added. Example: source A, caller rows named A and
            ' B gives {A, B}.
            colExport.Clear()
            If kind = enumCopyExportKind.Export Or kind = enumCopyExportKind.MultiExport Then
                colExport.Add(profile, profile)
                If kind = enumCopyExportKind.MultiExport Then
                    If grid IsNot Nothing Then
                        If grid.SelectedRows.Count > 1 Then
                            Try
                                For Each selR As Integer In grid.SelectedRows
                                    Dim selP As String = grid.Item(selR, "ProfilName").ToString
                                    If selP <> "" Then
                                        If Not colExport.Contains(selP) Then colExport.Add(selP, selP)
                                    End If
                                Next
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                End If
            End If
            Try
                ' Me.grid is needed here because the parameter named grid hides the field.
                Me.grid.Refresh()
            Catch ex As Exception
            End Try
            showSel()
        Catch ex As Exception
        End Try
        Try
            ' Find returns -1 when the source is not in the view, and the current row is then left
            ' as it is.
            Dim f As Integer = gridViewExport.Find(vProfile)
            If f >= 0 Then
                Me.grid.Row = f
            End If
        Catch ex As Exception
        End Try
        ' Export mode filters the grid to exactly the source profile through the "=" prefix
        ' understood by setFilter.
        If kind = enumCopyExportKind.Export Then
            Try
                mnuTextSuche.Text = "=" & profile
            Catch ex As Exception
            End Try
        Else
            Try
                mnuTextSuche.Text = ""
            Catch ex As Exception
            End Try
        End If
        Try
            ' setFilter is called explicitly because assigning an unchanged text raises no
            ' TextChanged.
            setFilter()
            showPic()
        Catch ex As Exception
        End Try
        Try
            Me.grid.Focus()
        Catch ex As Exception
        End Try
        Try
            ' Show(owner) is modeless. The loop keeps this method from returning until the form
            ' hides through Save, Cancel, Escape, the menu or a user close, so the code below sees
            ' the final checkbox states.
            Show(owner)
            While Me.Visible
                Application.DoEvents()
            End While
        Catch ex As Exception
            app.msgBoxComm(ex, "Error showExport Owner :" & owner.Name, False, False)
            MyBase.Show()
            Close()
        End Try
        ' A checkbox in the Indeterminate state still reports Checked = True. An indeterminate
        ' formula box therefore sets both exportExpFormel and exportExpFormelAll.
        Try
            exportExpFormelAll = False
            If Not cFormel Is Nothing Then
                exportCalcFormel = True
                exportExpFormel = chkExpFormel.Checked
                If chkExpFormel.CheckState = Windows.Forms.CheckState.Indeterminate Then exportExpFormelAll = True
                exportExpBearb = chkExpBearb.Checked
            Else
                exportExpBearb = True
                exportCalcFormel = True
                exportExpFormel = False
            End If
            ' For other value kinds, colour and steel keep the False defaults set before the form
            ' was shown. Steel is forced off again when flagStahldaten is 0.
            If vValKinds = enumCopyExportValueKinds.AlleKopfwerte Or _
               vValKinds = enumCopyExportValueKinds.KomplettesProfil Then
                exportExpFarbe = chkExpFarbe.Checked
                exportExpStahl = chkExpStahl.Checked
                If flagStahldaten = 0 Then exportExpStahl = False
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Binds without reloading. showExport performs the real reload later.
        refreshFrm(False)
    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            shift = False
            Me.Hide()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs for Save, for Enter in the grid when something is selected, and for btnSaveEdit. It
    ''' hides the form only when the selection ends up empty, in copy-file mode, or after a file
    ''' name is chosen.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            Dim SaveFileDialog1 As New SaveFileDialog
            Dim s As String
            Dim col As New Collection
            ' Collects the names visible under the current filter; selected names missing from it
            ' are then removed. Example: colExport {A, B} with a filter showing only A leaves {A}.
            ' Duplicate names make col.Add throw, and the catch skips them.
            For i As Integer = 0 To gridViewExport.Count - 1
                Try
                    s = gridViewExport(i)("Profilname").ToString
                    col.Add(s, s)
                Catch ex As Exception
                End Try
            Next
            For Each s In colExport
                If Not col.Contains(s) Then
                    colExport.Remove(s)
                End If
            Next
            col.Clear()
            ' With nothing selected, the current grid row becomes the single target.
            If colExport.Count = 0 Then
                s = grid.Item(grid.Row, "Profilname").ToString
                colExport.Add(s, s)
            End If
            If colExport.Count > 0 Then
                Dim sb As StringBuilder = New StringBuilder
                ' Names go four to a line in the message. With A, B, C, D, E the text becomes "A
                ' B   C   D", a newline, then "E   ".
                Dim cc As Short = 0
                sb.AppendLine("")
                Try
                    ' Collection items are 1-based, so this is the first selected name.
                    zielProfil = colExport.Item(1).ToString
                Catch ex As Exception
                End Try
                For Each s In colExport
                    If cc >= 3 Then
                        cc = 0
                        sb.AppendLine(s)
                    Else
                        sb.Append(s & "   ")
                        cc += 1
                    End If
                Next
                showSel()
                Try
                    Select Case vkind

                        Case enumCopyExportKind.Kopiere
                            Try
                                Dim mr As MsgBoxResult = MsgBox(app.resStr("Achtung Werte von Profil") & " " & _
                                                                "(" & vProfile & ") " & _
                                                                app.resStr("werden in folgende Profile kopiert:") & sb.ToString & vExp, _
                                                                MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
                                ' Cancel clears both the selection and exportFile, and the form
                                ' then hides just below.
                                If mr = MsgBoxResult.Cancel Then
                                    exportFile = ""
                                    colExport.Clear()
                                End If
                            Catch ex As Exception
                            End Try
                        Case enumCopyExportKind.Export
                            Try
                                Dim mr As MsgBoxResult = MsgBox(app.resStr("Export von Profilwerten") & _
                                                                " " & _
                                                                "(" & vProfile & ")" & _
                                                                " ? " & _
                                                                vExp, _
                                                                MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
                                If mr = MsgBoxResult.Cancel Then
                                    exportFile = ""
                                    colExport.Clear()
                                Else
                                    ' Confirming a single export replaces whatever was selected
                                    ' with the source profile alone.
                                    colExport.Clear()
                                    colExport.Add(vProfile, vProfile)
                                End If
                            Catch ex As Exception
                            End Try
                        Case enumCopyExportKind.MultiExport
                            Try
                                Dim mr As MsgBoxResult = MsgBox(app.resStr("Export von Profil(en)") & _
                                                                sb.ToString & vExp, _
                                                                MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
                                If mr = MsgBoxResult.Cancel Then
                                    exportFile = ""
                                    colExport.Clear()
                                End If
                            Catch ex As Exception
                            End Try
                    End Select
                Catch ex As Exception
                End Try
            End If
            ' An empty selection here means the user cancelled, so the form hides. In copy-file
            ' mode the fixed file is deleted beforehand and the form hides without any dialog.
            If colExport.Count = 0 Then
                Me.Hide()
                Exit Sub
            ElseIf flagCopy Then
                exportFile = appPath & "\~ProfilCopy.xml"
                Try
                    System.IO.File.Delete(exportFile)
                Catch ex As Exception
                End Try
                shift = False
                Me.Hide()
                Exit Sub
            End If
            SaveFileDialog1.FileName = ""
            exportFile = ""
            SaveFileDialog1.Filter = "*.xml|*.xml"
            SaveFileDialog1.InitialDirectory = app.importExportPath()
            SaveFileDialog1.AddExtension = True
            SaveFileDialog1.AutoUpgradeEnabled = True
            SaveFileDialog1.CheckFileExists = False
            SaveFileDialog1.CheckPathExists = True
            ' The dialog's own overwrite prompt is off because an existing file is handled by the
            ' three-way question below.
            SaveFileDialog1.OverwritePrompt = False
            SaveFileDialog1.DefaultExt = ".xml"

            SaveFileDialog1.ValidateNames = True

            showSel()

            SaveFileDialog1.ShowDialog(Me)

            ' A cancelled dialog leaves FileName empty, and the form then stays open with
            ' exportFile empty.
            If (SaveFileDialog1.FileName <> "") Then
                exportFile = SaveFileDialog1.FileName
                If System.IO.File.Exists(exportFile) Then
                    ' A result of Ok deletes the existing file before the export. Abort or Cancel
                    ' clear exportFile and return with the form still open. Any other result keeps
                    ' the existing file and the chosen path.
                    Using fq As New frmQuestMsg
                    fq.prompt = app.resStr("Exportfile existiert!") & vbNewLine & _
                    app.resStr("Daten überschreiben?")
                    fq.title = app.resStr("Export")
                    fq.OKButtonText = app.resStr("Überschreiben")
                    fq.NOButtonText = app.resStr("Anfügen")
                    fq.CANCELButtonText = app.resStr("Abbruch")
                    fq.ShowDialog()
                    If fq.ret = MsgBoxResult.Abort Then
                        exportFile = ""
                        Exit Sub
                    ElseIf fq.ret = MsgBoxResult.Cancel Then
                        exportFile = ""
                        Exit Sub
                    ElseIf fq.ret = MsgBoxResult.Ok Then
                        Try
                            System.IO.File.Delete(exportFile)
                        Catch ex As Exception
                        End Try

                    End If
                    End Using
                End If
                shift = False
                Me.Hide()
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' In single Export mode only the label is refreshed. Otherwise the search is cleared and every
    ''' name in the whole table is selected, not just the rows in the view, except the source in
    ''' copy mode.
    ''' </summary>
    Private Sub SelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles mnuSelectAll.Click
        Try
            If vkind = enumCopyExportKind.Export Then
                showSel()
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            mnuTextSuche.Text = ""
            Try
                setFilter()
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

        Try
            colExport.Clear()
            Dim rowColl As DataRowCollection = dsExport.Tables(qExport).Rows
            Dim qRow As DataRow
            Dim p As String
            For Each qRow In rowColl
                p = qRow("Profilname").ToString
                If p <> "" Then
                    If Not colExport.Contains(p) Then colExport.Add(p, p)
                    Try
                        If vkind = enumCopyExportKind.Kopiere Then
                            If p = vProfile Then
                                If colExport.Contains(vProfile) Then colExport.Remove(vProfile)
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                End If
            Next
            ' The anchor is dropped so a following Shift click does not extend from an old row.
            lastSelect = -1
            showSel()

        Catch ex As Exception
        End Try
        Try
            grid.Refresh()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Clears the search and the whole selection, then repaints. Single Export mode only refreshes
    ''' the label and returns at once.
    ''' </summary>
    Private Sub DeselectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles mnuDeselectAll.Click
        Try
            If vkind = enumCopyExportKind.Export Then
                showSel()
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            If vkind = enumCopyExportKind.Export Then
                Try
                    mnuTextSuche.Text = "=" & vProfile
                Catch ex As Exception
                End Try
            Else
                Try
                    mnuTextSuche.Text = ""
                Catch ex As Exception
                End Try
            End If
            Try
                setFilter()
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        Try
            lastSelect = -1
            colExport.Clear()
        Catch ex As Exception
        End Try
        Try
            If vkind = enumCopyExportKind.Export Then
                colExport.Add(vProfile, vProfile)
            End If
        Catch ex As Exception
        End Try
        Try
            showSel()
        Catch ex As Exception
        End Try
        Try
            grid.Refresh()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' With profil given, that name is toggled and the anchor is left alone. Otherwise, without
    ''' Shift, the current row's name is toggled and that row becomes the anchor. In copy mode the
    ''' source is always removed again after a toggle.
    ''' </summary>
    Private Sub selectit(Optional ByVal profil As String = "")

        Try
            If vkind = enumCopyExportKind.Export Then
                showSel()
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            ' Without an anchor, a held Shift is treated as a plain toggle.
            If lastSelect = -1 Then shift = False
            Dim s As String
            If Not shift Then
                s = ""
                If profil <> "" Then
                    s = profil
                Else
                    s = grid.Item(grid.Row, "Profilname").ToString
                    lastSelect = grid.Row
                End If
                If s <> "" Then
                    If Not colExport.Contains(s) Then
                        colExport.Add(s, s)
                    Else
                        colExport.Remove(s)
                    End If
                    Try
                        If vkind = enumCopyExportKind.Kopiere Then
                            If s = vProfile Then
                                If colExport.Contains(vProfile) Then colExport.Remove(vProfile)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
                Try
                    Dim row As Integer = grid.Row
                    ' RefetchRow makes the grid raise FetchCellStyle again, so setBorder repaints
                    ' the toggled row.
                    If (row >= 0) Then grid.RefetchRow(row)
                Catch ex As Exception
                End Try
            Else
                ' The range runs from the anchor toward the current row but excludes the anchor
                ' row. Anchor 2 and click on 5 covers rows 3–5; anchor 2 and click on 0 covers
                ' rows 0–1. The anchor itself is not moved.
                Dim last As Integer
                Dim mark As Boolean
                Dim rowFrom As Integer
                Dim rowTo As Integer
                If lastSelect >= grid.Row Then
                    rowFrom = grid.Row
                    rowTo = lastSelect - 1
                Else
                    rowFrom = lastSelect + 1
                    rowTo = grid.Row
                End If
                ' The first row of the range decides the action: if its name is unselected the
                ' whole range is added, otherwise the whole range is removed. An empty first name
                ' leaves mark False, so the range is removed.
                s = grid.Item(rowFrom, "Profilname").ToString
                If s <> "" Then
                    If Not colExport.Contains(s) Then mark = True Else mark = False
                End If
                For last = rowFrom To rowTo
                    s = grid.Item(last, "Profilname").ToString
                    If s <> "" Then
                        If mark Then
                            If Not colExport.Contains(s) Then colExport.Add(s, s)
                        Else
                            If colExport.Contains(s) Then colExport.Remove(s)
                        End If
                        Try
                            If vkind = enumCopyExportKind.Kopiere Then
                                If s = vProfile Then
                                    If colExport.Contains(vProfile) Then colExport.Remove(vProfile)
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    grid.RefetchRow(last)
                Next
            End If
        Catch ex As Exception
        End Try
        Try
            showSel()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub grid_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles grid.FetchCellStyle
        Try
            setBorder(e)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Enter with nothing selected toggles the current row; with a selection it runs Save. Space
    ''' always toggles.
    ''' </summary>
    Private Sub grid_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles grid.KeyUp
        Try
            If e.KeyCode = Keys.Enter Then
                If colExport.Count = 0 Then
                    selectit()
                Else
                    btnSave.PerformClick()
                    e.Handled = True
                End If
            End If
            If e.KeyCode = Keys.Space Then selectit()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' A click on any row moves the current row, but only a click in column 0 toggles its
    ''' selection.
    ''' </summary>
    Private Sub grid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles grid.MouseUp
        Dim colCol As Integer = -1
        Dim colRow As Integer = -1
        Try
            Dim tg As C1.Win.C1TrueDBGrid.C1TrueDBGrid = sender
            colCol = tg.ColContaining(e.X)
            colRow = tg.RowContaining(e.Y)
            If colRow >= 0 Then
                grid.Row = colRow
                If colCol = 0 Then selectit()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Selected names are painted raised and tomato-coloured. In copy mode the source row is
    ''' painted yellow; showSel keeps it out of the selection, so this is the only colour it can
    ''' get. All other rows use the split's default colours. Border width and colour are the same in
    ''' every case.
    ''' </summary>
    Public Sub setBorder(ByRef e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs)
        Try
            Dim flagSel As Boolean = False
            Dim s As String = ""
            s = grid.Item(e.Row, "Profilname").ToString
            If s <> "" Then
                If colExport.Contains(s) Then flagSel = True
            End If
            e.CellStyle.HorizontalAlignment = AlignHorzEnum.Center
            e.CellStyle.VerticalAlignment = AlignVertEnum.Center
            e.CellStyle.Trimming = StringTrimming.EllipsisPath

            If flagSel Then
                e.CellStyle.Borders.BorderType = BorderTypeEnum.Raised
                e.CellStyle.BackColor = Color.Tomato
                e.CellStyle.BackColor2 = Color.White
            Else
                If s = vProfile And vkind = enumCopyExportKind.Kopiere Then
                    e.CellStyle.Borders.BorderType = BorderTypeEnum.None
                    e.CellStyle.BackColor = Color.Yellow
                    e.CellStyle.BackColor2 = Color.White
                Else
                    e.CellStyle.Borders.BorderType = BorderTypeEnum.RaisedBevel
                    e.CellStyle.BackColor = grid.Splits(0).Style.BackColor
                    e.CellStyle.BackColor2 = grid.Splits(0).Style.BackColor2
                End If
            End If
            Dim bw As Int32 = 2
            e.CellStyle.Borders.Color = Color.FromArgb(255, 239, 239, 239)
            e.CellStyle.Borders.Left = bw
            e.CellStyle.Borders.Right = bw
            e.CellStyle.Borders.Bottom = bw
            e.CellStyle.Borders.Top = bw
            e.CellStyle.VerticalAlignment = AlignVertEnum.Center
            e.CellStyle.GradientMode = grid.Style.GradientMode
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' An empty search clears the filter. A leading "=" asks for an exact match, and any other text
    ''' asks for a substring match. Single quotes are doubled for RowFilter syntax, so "=A1" becomes
    ''' Profilname='A1' and O'K becomes Profilname like '%O''K%'.
    ''' </summary>
    Private Sub setFilter()
        Try
            Dim s As String = ""
            If mnuTextSuche.Text <> "" Then
                If mnuTextSuche.Text.StartsWith("=") Then
                    s = "Profilname='" & mnuTextSuche.Text.Substring(1).Replace("'", "''") & "'"
                Else
                    s = "Profilname like '%" & mnuTextSuche.Text.Replace("'", "''") & "%'"
                End If
            End If
            gridViewExport.RowFilter = s
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuTextSuche_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles mnuTextSuche.TextChanged
        Try
            setFilter()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears the selection and asks for a manufacturer, starting from the current row's. If
    ''' insHersteller returns True the method stops there. Otherwise the user is asked for a profile
    ''' name, which is inserted and selected. Because colExport is keyed by name, the selection
    ''' survives the reload by refreshFrm(True), and the grid is then filtered to the new name.
    ''' </summary>
    Private Sub mnuNeuesProfil_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles mnuNeuesProfil.Click
        Try
            colExport.Clear()
            showSel()
        Catch ex As Exception
        End Try
        Try
            Dim hersteller As String = grid.Item(grid.Row, "ProfilHersteller").ToString
            Dim sP As String = grid.Item(grid.Row, "Profilname").ToString
            fGetHersteller.showGetHersteller(Me, hersteller)
            hersteller = getHerstellerStr

            If hersteller <> "" Then
                If insHersteller(hersteller, 0, False) Then
                    Exit Sub
                End If
                sP = myInputBox(Me, app.resStr("Neues Profil:", "NeuesProfil"), "")
                If sP <> "" Then
                    insProfil(hersteller, sP, 0, 0)
                    Try
                        fProfListe.setCurrendProfile(sP)
                    Catch ex As Exception
                    End Try
                    Try
                        selectit(sP)
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        fProfListe.setCurrendProfile(sP)
                    Catch ex As Exception
                    End Try
                End If
                refreshFrm(True)

                If sP <> "" Then
                    Dim f As Integer = gridViewExport.Find(sP)
                    If f >= 0 Then
                        grid.Row = f
                    End If
                    mnuTextSuche.Text = "=" & sP
                Else
                    mnuTextSuche.Text = ""
                End If

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Called after every selection change. It enforces the copy-mode rule that the source never
    ''' sits in colExport, then rebuilds lblSel with the count and the names.
    ''' </summary>
    Private Sub showSel()
        Try
            If vkind = enumCopyExportKind.Kopiere Then
                If colExport.Contains(vProfile) Then colExport.Remove(vProfile)
            End If
        Catch ex As Exception
        End Try
        Try
            Dim sb As StringBuilder = New StringBuilder
            If vkind = enumCopyExportKind.MultiExport Then
                sb.AppendLine(app.resStr("Exportprofile(e)") & " (" & colExport.Count & "):")
                Dim sp As String
                For Each sp In colExport
                    sb.AppendLine(sp)
                Next
            Else
                sb.AppendLine(app.resStr("Quellprofil") & " =" & vProfile & "")
                sb.AppendLine(app.resStr("Zielprofile(e)") & " (" & colExport.Count & "):")
                Dim sp As String
                For Each sp In colExport
                    sb.AppendLine(sp)
                Next
            End If
            lblSel.Text = sb.ToString
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Clears the search filter, except in single Export mode, where the filter stays fixed on the
    ''' source.
    ''' </summary>
    Private Sub mnuSuche_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles mnuSuche.Click
        Try
            If vkind = enumCopyExportKind.Export Then
                showSel()
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            mnuTextSuche.Text = ""
        Catch ex As Exception
        End Try
        Try
            setFilter()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' flagProfilPic values 1 to 4 choose the base folder; any other value leaves the base path
    ''' empty. Mode 4 uses aktHersteller, not the manufacturer of the row. Example: mode 1 with
    ''' profile X checks appPath\Bilder\Profile\X plus profilExt. A missing file hands an empty name
    ''' to the preview.
    ''' </summary>
    Public Sub showPic(Optional ByVal profil As String = "")
        Dim pic As String = ""
        Dim appP As String = ""
        Try
            If profil = "" Then
                profil = grid.Item(grid.Row, "ProfilName").ToString
            End If
        Catch ex As Exception
        End Try
        Try
            pic = ""
            appP = ""
            Dim appPic As String = ""
            If flagProfilPic = 4 Then
                appP = externApp & "\Profile" & "\" & aktHersteller
                appPic = appP & "\" & profil
            End If
            If flagProfilPic = 3 Then
                appP = externApp & "\Profile\" & profil
                appPic = appP & "\" & profil
            End If
            If flagProfilPic = 2 Then
                appP = appPath & "\Bilder\Profile\" & profil
                appPic = appP & "\" & profil
            End If
            If flagProfilPic = 1 Then
                appP = appPath & "\Bilder\Profile"
                appPic = appP & "\" & profil
            End If
            pic = appPic & profilExt
            If Not System.IO.File.Exists(pic) Then pic = ""
        Catch ex As Exception
            pic = ""
        End Try
        Try
            CtrlNetSlideBearb.FileName = pic
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the preview picture in step with the current row.
    ''' </summary>
    Private Sub grid_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) _
    Handles grid.RowColChange
        Try
            showPic()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles mnuExit.Click
        Try
            ende()
        Catch ex As Exception
        End Try
        Exit Sub
    End Sub
    ''' <summary>
    ''' Shared hide path for the menu exit and the resF event; clearing shift keeps a held key from
    ''' leaking into the next show.
    ''' </summary>
    Private Sub ende()
        Try
            shift = False
            Me.Hide()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs the normal save path with flagEditNew set, and the flag stays True until the next
    ''' refreshFrm.
    ''' </summary>
    Private Sub btnSaveEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveEdit.Click
        Try
            flagEditNew = True
            btnSave.PerformClick()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
        Try
            ende()
        Catch ex As Exception
        End Try
    End Sub
End Class
