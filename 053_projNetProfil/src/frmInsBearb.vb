' Shows the rows of the [NC-ProgrammeListe] table in a grid, lets the user mark rows by clicking
' their Bezeichnung cell, and on save returns the marked rows as clsBearbeitung objects in
' colInsBearb. A caller enters through showInsBearb, which resets the flags and collections,
' reloads and lays out the grid through refreshFrm(True), then shows the form and pumps messages
' until the form is hidden, so the call blocks until save, cancel, Escape or close. Afterwards the
' caller reads flagInsBearb to tell a save from a cancel, and reads colInsBearb for the result.
' Cell edits are written straight back to the database in grid_AfterColEdit. Row changes run
' viewPic and showNCPic to choose the image shown in CtrlNetSlideBearb.
Imports ProjNetMain
Imports C1.Win.C1TrueDBGrid
Friend Class frmInsBearb
    ''' <summary>
    ''' Both helpers are closed and recreated on every refreshFrm, and their events are handled in
    ''' resF_refreshFormAfterEdit and resG_refreshGridAfterEdit.
    ''' </summary>
    Private WithEvents resF As clsFormRes
    Private WithEvents resG As clsGridRes
    ''' <summary>
    ''' The grid is bound to this view sorted by IDBearbeitung, so grid row indices follow view
    ''' order, including the text filter, not DataTable order; btnSave and gridview.Find rely on
    ''' this.
    ''' </summary>
    Private gridview As DataView
    ''' <summary>
    ''' sBearb is shown in lblBearb by editOnOff; sProfil is copied into each returned
    ''' clsBearbeitung and is used to build image paths.
    ''' </summary>
    Private sBearb As String
    Private sProfil As String
    ''' <summary>
    ''' Grid column indexes of Visible and Bezeichnung, or -1 when the lookup failed; colB decides
    ''' whether a click or current cell toggles the selection.
    ''' </summary>
    Private colVis As Integer
    Private colB As Integer
    ''' <summary>
    ''' When True, btnSave accepts a marked row only if both Wkz and BNr read as positive numbers,
    ''' and shows a prompt for each value it cannot read.
    ''' </summary>
    Private flagCheckTool As Boolean
    ''' <summary>
    ''' Single mode: Wkz and BNr are hidden, the tool check is switched off, and the selection
    ''' follows the current row so at most one row is marked.
    ''' </summary>
    Private flagInsSingleKontur As Boolean
    ''' <summary>
    ''' Value of the cell before the last commit, captured in grid_BeforeColUpdate, so an edit of
    ''' the key column can still address the row by its old key.
    ''' </summary>
    Private oldVal As Object
    ''' <summary>
    ''' Reset to False by every showInsBearb and set True only at the end of a completed btnSave,
    ''' which lets the caller tell a save from any other way of hiding.
    ''' </summary>
    Friend flagInsBearb As Boolean
    ''' <summary>
    ''' Keyed by the Bezeichnung text, with the key equal to the value, so membership is tested by
    ''' string; rows that share the same Bezeichnung share one selection state.
    ''' </summary>
    Friend colInsBearbSel As Collection
    ''' <summary>
    ''' Result of the last save, cleared and rebuilt on each btnSave run.
    ''' </summary>
    Friend colInsBearb As Collection


    ''' <summary>
    ''' Resource name passed from the constructor to each new clsFormRes.
    ''' </summary>
    Private resName As String

    ''' <summary>
    ''' A close by the user is cancelled and turned into a hide after the grid layout is saved, so
    ''' the instance is reused by later showInsBearb calls and the waiting loop there ends. Any
    ''' other close reason skips that branch and releases both resource helpers.
    ''' </summary>
    Private Sub frmInsBearb_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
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
    ''' <summary>
    ''' Escape hides the form only while flagLeaveMenuEsc is positive; otherwise the key is ignored
    ''' here.
    ''' </summary>
    Private Sub frmInsBearb_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            If e.KeyCode = Keys.Escape Then
                If flagLeaveMenuEsc > 0 Then
                    Try
                        e.Handled = True
                        Me.Hide()
                    Catch ex As Exception

                    End Try
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmInsBearb_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' With refresh True the table is queried again; with False, as in the constructor, whatever
    ''' dsInsBearb already holds is only rebound. The steps then run in order: bind the view, add
    ''' missing columns, rebuild the resource helpers, set column locks, apply edit mode, show the
    ''' image and set the caption with the row count.
    ''' </summary>
    Private Sub refreshFrm(refresh As Boolean)
        ' Indexes are reset so that a failed lookup below leaves -1 instead of a stale index from
        ' an earlier layout.
        colVis = -1
        colB = -1
        Try
            CtrlNetSlideBearb.profilLage = flagProfilLagePvc
        Catch ex As Exception

        End Try
        ' The old helpers are released before new ones are created further down, so only one pair
        ' is wired to this form's events at a time.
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

            If refresh Then
                Try
                    ' The connection is reopened on every reload; an error here is reported, but
                    ' the query below is still attempted.
                    If connProf.State = ConnectionState.Open Then connProf.Close()
                    connProf.Open()
                Catch ex As Exception
                    app.msgBoxComm(ex)
                End Try
                Dim cmd As String = ""
                ' In show-all mode every row is loaded; otherwise only rows with Visible=True. The
                ' menu state read here is the one set by showVisible before it calls this method.
                If mnuVisibleOnOff.Checked Then
                    cmd = "SELECT * FROM [NC-ProgrammeListe];"
                Else
                    cmd = "SELECT * FROM [NC-ProgrammeListe] Where Visible=True;"
                End If
                ' A new adapter and a new DataSet are built on each reload, so any earlier view
                ' over the old table no longer reflects the data once it is rebound below.
                adapInsBearb = New OleDb.OleDbDataAdapter(cmd, connProf)
                adapInsBearb.AcceptChangesDuringUpdate = True
                adapInsBearb.AcceptChangesDuringFill = True
                dsInsBearb = New DataSet(qInsBearb)
                adapInsBearb.Fill(dsInsBearb, qInsBearb)
            End If
        Catch ex As Exception

        End Try
        Try
            'Lade Default-Parameter
            loadStdPara()
        Catch ex As Exception

        End Try
        Try


            ' The view is sorted by IDBearbeitung because gridview.Find in
            ' mnuEditBearbeitungsmacro_Click searches by the sort key.
            gridview = dsInsBearb.Tables(qInsBearb).DefaultView
            gridview.Sort = "IDBearbeitung"
            grid.DataSource = gridview
            grid.DataMember = ""
            Try


                ' Wkz and BNr are added to the in-memory table when the query does not return
                ' them, so the grid has editable cells that btnSave and viewPic can read.
                If Not dsInsBearb.Tables(qInsBearb).Columns.Contains("Wkz") Then
                    dsInsBearb.Tables(qInsBearb).Columns.Add("Wkz")
                End If
                If Not dsInsBearb.Tables(qInsBearb).Columns.Contains("BNr") Then
                    dsInsBearb.Tables(qInsBearb).Columns.Add("BNr")
                End If


            Catch ex As Exception

            End Try

            ' Rebind(False) does not hold the existing column layout, so the grid's columns follow
            ' the table, including the two columns just added.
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
            grid.Style.Wrap = TextWrapping.NoWrap
            grid.ContextMenuStrip = mnuContextGrid
            '
            'resF
            '
            resF = New clsFormRes(Me, resName, "Profildaten", Nothing, Nothing, False, Nothing, "", False, 0)
            ' The grid resource helper is built on the new form helper; the caption text and the
            ' user-rights lookups in editOnOff come from it.
            resG = New clsGridRes(resF, Me, grid, "InsBearbeitungen", "Profildaten", gridHandleLangColAutom, True)
            Try
                grid.Caption = resG.GetCaptionText("Bearbeitungen")
            Catch ex As Exception

            End Try
            ' Row styles are fetched through grid_FetchRowStyle; the per-cell styling in setBorder
            ' runs only for columns whose FetchStyle is set, which here is Bezeichnung.
            grid.FetchRowStyles = True
            Try
                Dim di As C1DisplayColumn

                For Each di In grid.Splits.Item(0).DisplayColumns
                    di.Style.Trimming = StringTrimming.EllipsisCharacter
                    di.Style.Wrap = TextWrapping.NoWrap
                    Try

                    Catch ex As Exception

                    End Try
                Next
                ' If the table has no Visible column, the indexer throws; the catch then adds a
                ' BIT column to the database table, sets it True on every row and reloads only
                ' visible rows into a new DataSet, which the grid picks up on its next bind.
                Try
                    colVis = -1
                    grid.Splits.Item(0).DisplayColumns("Visible").Visible = False
                    colVis = grid.Columns.IndexOf("Visible")
                Catch ex As Exception

                    Try
                        Dim sql As String = "ALTER TABLE [NC-ProgrammeListe] ADD COLUMN Visible BIT"
                        Dim cmd As New OleDb.OleDbCommand(sql, connProf)
                        cmd.ExecuteNonQuery()
                        sql = "Update [NC-ProgrammeListe] Set Visible=True"
                        cmd = New OleDb.OleDbCommand(sql, connProf)
                        cmd.ExecuteNonQuery()
                        refresh = True
                        Dim qs As String = "SELECT * FROM [NC-ProgrammeListe] Where Visible=True;"
                        adapInsBearb = New OleDb.OleDbDataAdapter(qs, connProf)
                        adapInsBearb.AcceptChangesDuringUpdate = True
                        adapInsBearb.AcceptChangesDuringFill = True
                        dsInsBearb = New DataSet(qInsBearb)
                        adapInsBearb.Fill(dsInsBearb, qInsBearb)
                    Catch ex1 As Exception

                    End Try

                End Try
                ' IDBearbeitung and Bezeichnung start locked and unfocusable; editOnOff, called
                ' further down, later decides whether Bezeichnung may take focus, which selectit
                ' requires.
                Try
                    grid.Splits.Item(0).DisplayColumns("IDBearbeitung").Locked = True
                    grid.Splits.Item(0).DisplayColumns("IDBearbeitung").AllowFocus = False
                    grid.Splits.Item(0).DisplayColumns("Bezeichnung").FetchStyle = True
                    grid.Splits.Item(0).DisplayColumns("Bezeichnung").Locked = True
                    grid.Splits.Item(0).DisplayColumns("Bezeichnung").Visible = True
                    grid.Splits.Item(0).DisplayColumns("Bezeichnung").AllowFocus = False
                    colB = grid.Columns.IndexOf("Bezeichnung")

                    grid.Splits.Item(0).DisplayColumns("Upr").Locked = False

                    grid.Splits.Item(0).DisplayColumns("Wkz").Visible = True
                    grid.Splits.Item(0).DisplayColumns("Wkz").Locked = False

                    grid.Splits.Item(0).DisplayColumns("BNr").Visible = True
                    grid.Splits.Item(0).DisplayColumns("BNr").Locked = False

                    ' Beschreibung is optional, so its lock is changed only when the column
                    ' exists, which avoids the exception the name indexer would throw.
                    Dim colIndexDesc As Integer = grid.Columns.IndexOf("Beschreibung")
                    If colIndexDesc >= 0 Then
                        grid.Splits.Item(0).DisplayColumns("Beschreibung").Locked = False
                    End If
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
            Try
                ' Single mode overrides the caller's checkTool argument and forces edit mode on.
                If flagInsSingleKontur Then
                    'Single Konturen 
                    grid.Splits.Item(0).DisplayColumns("Wkz").Visible = False
                    grid.Splits.Item(0).DisplayColumns("Wkz").Locked = False

                    grid.Splits.Item(0).DisplayColumns("BNr").Visible = False
                    grid.Splits.Item(0).DisplayColumns("BNr").Locked = False
                    mnuEditOnOff.Checked = True
                    flagCheckTool = False
                End If
            Catch ex As Exception

            End Try

            ' Cells may be edited, but rows cannot be added or deleted and columns cannot be
            ' moved.
            grid.AllowUpdate = True
            grid.AllowUpdateOnBlur = True
            grid.AllowAddNew = False
            grid.AllowColMove = False
            grid.AllowDelete = False

            grid.FetchRowStyles = True
        Catch ex As Exception

        End Try
        Try
            ' The show-all menu is reset to unchecked on every refresh; showVisible sets it
            ' checked again afterwards when show-all mode is wanted.
            mnuVisibleOnOff.CheckState = CheckState.Unchecked
            mnuVisibleOnOff.Image = getImageDef("unchecked")
            editOnOff()
        Catch ex As Exception

        End Try
        Try
            viewPic()
        Catch ex As Exception

        End Try
        Try

            ' The caption shows the number of rows in the view, so it counts only the rows that
            ' pass the current filter.
            Me.grid.Caption = gridview.Count & " " & resG.GetCaptionText("Bearbeitungen")
            grid.Focus()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' This blocks until the form is hidden. If the form is already visible, it is hidden first and
    ''' the loop waits for that. State is then reset, the data is reloaded, and the form is shown
    ''' modeless to the owner while DoEvents keeps the application responsive.
    ''' </summary>
    Public Sub showInsBearb(owner As System.Windows.Forms.Form, profil As String, bearb As String, Optional refresh As Boolean = False, Optional checkTool As Boolean = True, Optional insSingleKontur As Boolean = False)
        Try
            If Me.Visible Then
                Me.Visible = False
                While Me.Visible
                    Application.DoEvents()
                End While
            End If
        Catch ex As Exception

        End Try
        flagInsBearb = False
        flagCheckTool = checkTool
        flagInsSingleKontur = insSingleKontur
        ' New collections per call, so each session starts with nothing marked and an empty
        ' result.
        colInsBearb = New Collection
        colInsBearbSel = New Collection
        colInsBearb.Clear()
        colInsBearbSel.Clear()
        sBearb = bearb
        sProfil = profil
        Try
            mnuEditOnOff.Checked = flagEditOnOff
        Catch ex As Exception

        End Try
        Try
            refreshFrm(True)
        Catch ex As Exception

        End Try
        Try

            ' Enter does not move the current cell, so the row under the cursor stays the one that
            ' save and the image display use.
            grid.DirectionAfterEnter = DirectionAfterEnterEnum.MoveNone
            grid.Focus()
        Catch ex As Exception

        End Try
        Try

            Me.Show(owner)
            ' The loop runs until a save, a cancel, Escape, a close or the exit menu hides the
            ' form.
            While Me.Visible

                Application.DoEvents()
            End While
        Catch ex As Exception
            ' On failure the error is shown together with the owner's name, and the form is
            ' closed.
            app.msgBoxComm(ex, "Error showInsBearb Owner :" & owner.Name, False, False)
            Me.Show()
            Me.Close()
        End Try

    End Sub
    ''' <summary>
    ''' The constructor only binds and lays out existing data; any error is swallowed, so a failed
    ''' first layout is rebuilt by the refreshFrm(True) in showInsBearb.
    ''' </summary>
    Public Sub New(resourceName As String)
        InitializeComponent()
        Try
            resName = resourceName
            refreshFrm(False)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The handler walks view indices 0 to gridview.Count-1 and reads each cell from the grid,
    ''' collecting the rows whose Bezeichnung is marked. An unreadable IDBearbeitung aborts the
    ''' whole save, leaving the form open and flagInsBearb False. Unreadable Wkz or BNr values
    ''' become 0.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As System.EventArgs) Handles btnSave.Click
        Try
            Dim di As DataRow
            Dim bnr As Long
            Dim wkz As Long
            Dim idBearb As Long
            Dim bez As String
            Dim i As Integer
            colInsBearb.Clear()

            i = 0

            ' The loop over table rows serves only as a counter; values come from the grid by view
            ' index, so rows hidden by the filter are never collected.
            For Each di In dsInsBearb.Tables(qInsBearb).Rows
                If i >= gridview.Count Then Exit For
                bez = grid.Item(i, "Bezeichnung").ToString
                If colInsBearbSel.Contains(bez) Then
                    Try
                        idBearb = CLng(grid.Item(i, "IDBearbeitung"))
                        Try
                            wkz = CLng(grid.Item(i, "Wkz"))
                        Catch ex As Exception
                            wkz = 0
                            If flagCheckTool Then
                                app.msgBoxComm(app.resStr("Bitte Werkzeug und Bearbeitungsnummer angeben !", "BitteWkzUndBnrEingeben"))
                            End If
                        End Try
                        Try
                            bnr = CLng(grid.Item(i, "BNr"))
                        Catch ex As Exception
                            bnr = 0
                            If flagCheckTool Then
                                app.msgBoxComm(app.resStr("Bitte Werkzeug und Bearbeitungsnummer angeben !", "BitteWkzUndBnrEingeben"))
                            End If
                        End Try


                    Catch ex As Exception
                        idBearb = 0
                        If flagCheckTool Then
                            app.msgBoxComm(app.resStr("Bitte Werkzeug und Bearbeitungsnummer angeben !", "BitteWkzUndBnrEingeben"))
                        End If
                        Exit Sub
                    End Try
                    ' With the tool check on, a marked row with Wkz 12 and BNr empty gets bnr 0,
                    ' triggers the prompt and is skipped, while the loop goes on to the other
                    ' marked rows.
                    If (wkz > 0 And bnr > 0) Or Not flagCheckTool Then
                        Dim bear As New clsBearbeitung
                        bear.Bezeichnung = bez
                        bear.BNr = bnr
                        bear.Wkz = wkz
                        bear.idBearb = idBearb
                        bear.profil = sProfil
                        colInsBearb.Add(bear)
                    End If
                End If


                i = i + 1

            Next
            ' In single mode with nothing collected, the current row is returned, using the wkz
            ' and bnr values last assigned in the loop, or 0 when no marked row was read.
            If flagInsSingleKontur Then
                If colInsBearb.Count = 0 Then
                    Dim bear As New clsBearbeitung
                    idBearb = CLng(grid.Item(grid.Row, "IDBearbeitung"))
                    bez = grid.Item(grid.Row, "Bezeichnung").ToString
                    bear.Bezeichnung = bez
                    bear.BNr = bnr
                    bear.Wkz = wkz
                    bear.idBearb = idBearb
                    bear.profil = sProfil
                    colInsBearb.Add(bear)
                End If
            End If

            flagInsBearb = True

            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clearing the set and repainting the grid removes every highlight drawn by setBorder; the
    ''' info label is then updated.
    ''' </summary>
    Private Sub DeselectAll_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeselectAll.Click
        Try
            colInsBearbSel.Clear()
            grid.Refresh()


        Catch ex As Exception

        End Try
        Try
            'Anzahlmarkierter
            showSel()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Toggles the current row's Bezeichnung in the selection, but only when the current column is
    ''' Bezeichnung, its text is not empty and that column allows focus, which editOnOff controls.
    ''' In single mode, adding a row first clears all others. The row is then refetched so its style
    ''' repaints.
    ''' </summary>
    Private Sub selectit()
        Dim rrow As Integer
        Try

            If grid.Col = colB Then
                Dim sel As String = ""
                sel = grid.Item(grid.Row, "Bezeichnung").ToString
                If sel <> "" Then
                    If grid.Splits.Item(0).DisplayColumns("Bezeichnung").AllowFocus Then
                        If Not colInsBearbSel.Contains(sel) Then
                            If flagInsSingleKontur Then
                                'alles andere löschen
                                If colInsBearbSel.Count > 0 Then
                                    colInsBearbSel.Clear()
                                    grid.Refresh()
                                End If
                            End If
                            ' The text serves as both item and key, which is what Contains and
                            ' Remove look up.
                            colInsBearbSel.Add(sel, sel)
                        Else
                            colInsBearbSel.Remove(sel)
                        End If
                    End If
                End If
            End If


        Catch ex As Exception

        End Try
        Try
            rrow = grid.Row
            If rrow >= 0 Then
                grid.RefetchRow(rrow)

            End If
        Catch ex As Exception

        End Try
        Try
            'Anzahlmarkierter
            showSel()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes each edited cell straight to the database, addressing the row by IDBearbeitung. The
    ''' static flag blocks re-entry while refreshFrm below rebinds the grid and may raise grid
    ''' events.
    ''' </summary>
    Private Sub grid_AfterColEdit(sender As Object, e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit
        Static bInsert As Boolean = False
        Dim accessColumnName As String = ""
        Dim val As String = ""
        Dim accessId As Integer
        Try
            If bInsert Then Exit Sub
        Catch ex As Exception

        End Try
        bInsert = True
        Try
            accessColumnName = e.Column.DataColumn.DataField
            val = grid.Item(grid.Row, e.ColIndex).ToString
            accessId = CInt(grid.Item(grid.Row, "IDBearbeitung"))

        Catch ex As Exception
            ' If the column name, value or key cannot be read, -1 suppresses the database write
            ' below.
            accessId = -1
        End Try

        Try
            ' When the key itself was edited, the row is addressed by its old key: changing 15 to
            ' 16 gives oldVal 15, so the update runs with the condition IDBearbeitung=15 and value
            ' "16", and the whole table is then reloaded so the view's sort and keys match the
            ' database.
            If accessColumnName.ToUpper = "IDBEARBEITUNG" Then
                accessId = CInt(oldVal)
            End If

            If accessId >= 0 Then
                updateAccess(connProf, "[NC-ProgrammeListe]", "(IDBearbeitung=" & accessId & ")", accessColumnName, val, "")
            End If

            If accessColumnName.ToUpper = "IDBEARBEITUNG" Then
                refreshFrm(True)
            End If
        Catch ex As Exception

        End Try
        bInsert = False
    End Sub

    ''' <summary>
    ''' Runs before the edit is committed, which is the last point where the previous cell value is
    ''' available for grid_AfterColEdit.
    ''' </summary>
    Private Sub grid_BeforeColUpdate(sender As Object, e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles grid.BeforeColUpdate
        Try
            oldVal = e.OldValue
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A double-click saves and hides, just like the save button.
    ''' </summary>
    Private Sub grid_DoubleClick(sender As Object, e As System.EventArgs) Handles grid.DoubleClick
        Try

            btnSave.PerformClick()

        Catch ex As Exception

        End Try
    End Sub
    Private Sub grid_FetchCellStyle(sender As Object, e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles grid.FetchCellStyle
        Try
            setBorder(e)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Rows whose IDBearbeitung has no match in dvStdPara are painted yellow. Rows with a match, or
    ''' with a key of 0 or less or that cannot be read, get the default background.
    ''' </summary>
    Private Sub grid_FetchRowStyle(sender As Object, e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles grid.FetchRowStyle
        Dim idBearb As Integer
        Try
            idBearb = CInt(grid.Item(e.Row, "IDBearbeitung"))
        Catch ex As Exception
            idBearb = -1
        End Try
        Try

            Dim row As Integer
            If idBearb > 0 Then
                Dim sortstr As String = "IDBearbeitung"
                Try

                    ' DataView.Find searches by the sort key, so the sort is set to IDBearbeitung
                    ' here, and only when it differs, because changing it rebuilds the view's
                    ' index.
                    If dvStdPara.Sort <> sortstr Then
                        dvStdPara.Sort = sortstr
                    End If
                Catch ex As Exception

                End Try

                row = dvStdPara.Find(idBearb)
                If row >= 0 Then
                    e.CellStyle.ResetBackColor()
                Else
                    e.CellStyle.BackColor = Color.Yellow
                End If
            Else
                e.CellStyle.ResetBackColor()
            End If
        Catch ex1 As Exception

        End Try

    End Sub
    Private Sub grid_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles grid.KeyUp

    End Sub
    ''' <summary>
    ''' The clicked row becomes current; a click that lands in the Bezeichnung column also toggles
    ''' that row's selection. Clicks outside any row give -1 and are ignored.
    ''' </summary>
    Private Sub grid_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles grid.MouseUp
        Try
            Dim gr As C1.Win.C1TrueDBGrid.C1TrueDBGrid
            Dim col, row As Integer
            gr = CType(sender, C1.Win.C1TrueDBGrid.C1TrueDBGrid)
            col = gr.ColContaining(e.X)
            row = gr.RowContaining(e.Y)
            If row >= 0 Then
                grid.Row = row

                If col = colB Then
                    selectit()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Called for each Bezeichnung cell. Marked rows get a raised bevel with a tomato-to-white
    ''' fill, and the others get an inset bevel in the split's colours. Every cell gets a 2-pixel
    ''' light border, right alignment and a path ellipsis for long text.
    ''' </summary>
    Public Sub setBorder(ByRef e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs)
        Try
            Dim selct As Boolean = False
            Dim sel As String

            sel = ""
            sel = grid.Item(e.Row, "Bezeichnung").ToString
            If sel <> "" Then
                If colInsBearbSel.Contains(sel) Then
                    selct = True
                End If
            End If

            e.CellStyle.HorizontalAlignment = AlignHorzEnum.Far
            e.CellStyle.VerticalAlignment = AlignVertEnum.Center
            e.CellStyle.Trimming = StringTrimming.EllipsisPath
            If selct Then
                e.CellStyle.Borders.BorderType = BorderTypeEnum.RaisedBevel
                e.CellStyle.BackColor = Color.Tomato
                e.CellStyle.BackColor2 = Color.White
            Else
                e.CellStyle.Borders.BorderType = BorderTypeEnum.InsetBevel
                e.CellStyle.BackColor = grid.Splits(0).Style.BackColor
                e.CellStyle.BackColor2 = grid.Splits(0).Style.BackColor2


            End If
            Dim iWidth As Integer = 2
            e.CellStyle.Borders.Color = Color.FromArgb(239, 239, 239)
            e.CellStyle.Borders.Left = iWidth
            e.CellStyle.Borders.Right = iWidth
            e.CellStyle.Borders.Bottom = iWidth
            e.CellStyle.Borders.Top = iWidth
            e.CellStyle.VerticalAlignment = AlignVertEnum.Center
            e.CellStyle.GradientMode = grid.Style.GradientMode
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' An empty box clears the filter; otherwise it matches any Bezeichnung containing the text.
    ''' Single quotes are doubled so the filter expression stays valid: typing a'b gives Bezeichnung
    ''' like '%a''b%'.
    ''' </summary>
    Private Sub mnuTextSuche_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTextSuche.TextChanged
        Try
            Dim gr_neu As String = ""
            If mnuTextSuche.Text <> "" Then
                gr_neu = "Bezeichnung like '%" & mnuTextSuche.Text.Replace("'", "''") & "%'"
            End If
            gridview.RowFilter = gr_neu
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Opens the parameter editor for the current row. A column that is missing or cannot be read
    ''' yields -1 or an empty text. The grid is repainted afterwards so that row colours based on
    ''' dvStdPara are fetched again.
    ''' </summary>
    Private Sub mnuEditParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditStdParam.Click
        Try
            Dim bez As String

            Dim pidPara As Long
            Dim pidBearb As Long

            Try
                pidPara = CLng(grid.Item(grid.Row, "IDParameter"))
            Catch ex As Exception
                pidPara = -1
            End Try

            Try
                pidBearb = CLng(grid.Item(grid.Row, "IDBearbeitung"))
            Catch ex As Exception
                pidBearb = -1
            End Try
            Try
                bez = grid.Item(grid.Row, "Bezeichnung").ToString
            Catch ex As Exception
                bez = ""
            End Try

            fInsParamInsBearb.showInsParam(Me, bez, CtrlNetSlideBearb.FileName, pidPara, pidBearb, frmInsParam.insParamBefehle.insParam)
            grid.Refresh()

        Catch ex As Exception
            app.msgBoxComm("Wrong Selection !")
        End Try

    End Sub
    ''' <summary>
    ''' Builds up to three image candidates and shows the first one found, in the order NC image,
    ''' tool image, profile image; with none found the slide file name is cleared. The profile image
    ''' path depends on flagProfilPic and is checked on disk. The other two are looked up through
    ''' cDirData.find, which yields an empty string when nothing matches.
    ''' </summary>
    Public Sub showNCPic(profil As String, idPara As Integer, wkz As Integer, bnr As Integer, Optional bez As String = "", Optional upr As String = "")
        Dim pic1 As String = ""
        Dim pic2 As String = ""
        Dim pic3 As String = ""
        Try
            pic1 = ""
            Dim path1 As String = ""
            Dim pic As String = ""
            If flagProfilPic = 4 Then
                path1 = externApp & "\Profile\" & aktHersteller
                pic = path1 & "\" & profil
            End If
            If flagProfilPic = 3 Then
                path1 = externApp & "\Profile\" & profil
                pic = path1 & "\" & profil
            End If
            If flagProfilPic = 2 Then
                path1 = appPath & "\Bilder\Profile\" & profil
                pic = path1 & "\" & profil
            End If
            If flagProfilPic = 1 Then
                path1 = appPath & "\Bilder\Profile"
                pic = path1 & "\" & profil
            End If
            pic1 = pic & profilExt
            If Not IO.File.Exists(pic1) Then pic1 = ""

        Catch
            pic1 = ""
        End Try
        Try
            ' Without cDirData the method returns before changing CtrlNetSlideBearb.FileName, so
            ' the previous image stays visible.
            If cDirData Is Nothing Then Exit Sub
        Catch
        End Try
        pic2 = ""
        Try

            Dim path2 As String = ""
            Dim pic As String = ""
            Dim pic_image As String = ""
            If flagToolPic > 0 Then

                ' A tool image is searched only when both Wkz and BNr are positive; in case 1 the
                ' numbers are zero-padded, so Wkz 7 and BNr 12 give toolchar & "007" & "0012".
                If wkz > 0 And bnr > 0 Then
                    Select Case flagToolPic
                        Case 1
                            path2 = appPath & "\Bilder\Profile\" & profil
                            pic = path2 & "\" & toolchar & Format(wkz, "000") & Format(bnr, "0000")
                        Case 2
                            path2 = appPath & "\Bilder\Profile\WkzBearb"
                            pic = path2 & "\" & toolchar & bnr
                        Case 3
                            path2 = appPath & "\Bilder\Profile\WkzBearb"
                            pic = path2 & "\" & toolchar & wkz
                        Case Else
                            path2 = appPath & "\Bilder\Profile\WkzBearb"
                            pic = path2 & "\" & toolchar & bnr
                    End Select
                    pic_image = cDirData.find(pic)
                    If pic_image <> "" Then
                        pic2 = pic_image
                    End If
                End If
            End If
        Catch
        End Try

        Try
            'NC-Bearbeitungen
            pic3 = ""
            ' For flagNCPic 1 the path is built from Bezeichnung; any other positive value tries
            ' Upr first, and only values of 3 or more fall back to Bezeichnung when no Upr image
            ' is found.
            If flagNCPic > 0 Then
                If Not flagNCPic = 1 Then GoTo eh1
eh0:
                Err.Clear()
                If Len(bez) > 0 Then
                    If Err.Number = 0 Then
                        Dim path3 As String = appPath & "\Bilder\Profile\NC-Bearbeitungen"
                        Dim pic As String = path3 & "\" & bez
                        ' With a positive idPara, the name Bezeichnung-idPara is tried before the
                        ' plain Bezeichnung name; viewPic always passes -1, so from there only the
                        ' plain name is searched.
                        If idPara > 0 Then
                            pic = path3 & "\" & bez & "-" & idPara
                            Dim pic_image As String = cDirData.find(pic)
                            If pic_image <> "" Then
                                pic3 = pic_image
                            Else
                                pic = path3 & "\" & bez
                                pic_image = cDirData.find(pic)
                                If pic_image <> "" Then
                                    pic3 = pic_image
                                End If
                            End If
                        Else
                            Dim pic_image As String = cDirData.find(pic)
                            If pic_image <> "" Then
                                pic3 = pic_image
                            End If
                        End If
                    End If

                End If
                GoTo eh2
eh1:
                Err.Clear()
                If Len(upr) > 0 Then
                    If Err.Number = 0 Then
                        Dim path3 As String = appPath & "\Bilder\Profile\NC-Bearbeitungen"
                        Dim pic As String = path3 & "\" & upr
                        Dim pic_image As String = cDirData.find(pic)
                        If pic_image <> "" Then
                            pic3 = pic_image
                        Else
                            If flagNCPic >= 3 Then GoTo eh0
                        End If
                    End If
                End If
eh2:

            End If
        Catch ex As Exception

        End Try

        ' The candidates are tried in that order, so an NC image overrides a tool image, which
        ' overrides a profile image.
        If pic3 <> "" Then
            CtrlNetSlideBearb.FileName = pic3
        ElseIf pic2 <> "" Then

            CtrlNetSlideBearb.FileName = pic2
        ElseIf pic1 <> "" Then

            CtrlNetSlideBearb.FileName = pic1
        Else

            CtrlNetSlideBearb.FileName = ""
        End If

    End Sub

    ''' <summary>
    ''' In single mode the selection is cleared and rebuilt from the new current cell, so it holds
    ''' at most the current row, and only when the cursor is in the Bezeichnung column. The image
    ''' and the info label are then refreshed.
    ''' </summary>
    Private Sub grid_RowColChange(sender As Object, e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles grid.RowColChange
        Try
            If flagInsSingleKontur Then
                Try
                    colInsBearbSel.Clear()
                    selectit()
                    grid.Refresh()
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try
        Try

            viewPic()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Reads the current row's IDBearbeitung, Wkz, BNr, Upr and Bezeichnung, defaulting to -1, 0 or
    ''' an empty string when a column is missing or a value cannot be read. It then passes them to
    ''' showNCPic and updates the selection label.
    ''' </summary>
    Private Sub viewPic()


        Try
            Dim bez As String = ""
            Dim idPara As Integer
            Dim idBearb As Integer
            Dim wkz As Integer = 0
            Dim bnr As Integer = 0
            Dim upr As String = ""
            Dim colIdx As Integer
            Try
                idPara = -1
            Catch ex As Exception
                idPara = -1
            End Try

            Try
                idBearb = CInt(grid.Item(grid.Row, "IDBearbeitung"))
            Catch ex As Exception
                idBearb = -1
            End Try
            Try
                colIdx = grid.Columns.IndexOf("Wkz")
                If Not colIdx < 0 Then
                    wkz = CInt(grid.Item(grid.Row, "Wkz"))
                End If
            Catch ex As Exception
                wkz = 0
            End Try
            Try
                colIdx = grid.Columns.IndexOf("BNr")
                If Not colIdx < 0 Then
                    bnr = CInt(grid.Item(grid.Row, "BNr"))
                End If
            Catch ex As Exception
                bnr = 0
            End Try
            Try
                colIdx = grid.Columns.IndexOf("Upr")
                If Not colIdx < 0 Then
                    upr = grid.Item(grid.Row, "Upr").ToString
                End If
            Catch ex As Exception
                upr = ""
            End Try
            Try
                colIdx = grid.Columns.IndexOf("Bezeichnung")
                If Not colIdx < 0 Then
                    bez = grid.Item(grid.Row, "Bezeichnung").ToString
                End If
            Catch ex As Exception
                bez = ""
            End Try

            showNCPic(sProfil, idPara, wkz, bnr, bez, upr)

        Catch ex As Exception

        End Try
        Try
            showSel()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Switching edit mode off also leaves show-all mode, which reloads with only visible rows,
    ''' before the column locks are reapplied.
    ''' </summary>
    Private Sub mnuEditOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditOnOff.Click
        Try
            mnuEditOnOff.Checked = Not mnuEditOnOff.Checked
            If Not mnuEditOnOff.Checked Then
                If mnuVisibleOnOff.Checked Then
                    showVisible(False)
                End If
            End If
            editOnOff()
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
    ''' Hiding ends the waiting loop in showInsBearb without touching flagInsBearb, so the caller
    ''' treats this as not saved unless a save already ran.
    ''' </summary>
    Private Sub ende()
        Try
            Me.Hide()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The label shows a header, the count in brackets and then each marked Bezeichnung on its own
    ''' line; before any session the count shows as 0.
    ''' </summary>
    Private Sub showSel()
        Try
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine(app.resStr("Bearbeitungen(e)"))
            If colInsBearbSel Is Nothing Then
                sb.AppendLine(" (0):")
            Else
                sb.AppendLine(" (" & colInsBearbSel.Count & "):")

                For Each s As String In colInsBearbSel
                    sb.AppendLine(s)
                Next
            End If

            lblInfo.Text = sb.ToString
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The menu check is set before refreshFrm because the reload query reads it. refreshFrm
    ''' rebuilds the columns and resets the menu to unchecked, so the Visible column and both menu
    ''' states are applied again afterwards. Turning show-all on also checks edit mode.
    ''' </summary>
    Public Sub showVisible(b As Boolean)
        Try
            grid.Splits.Item(0).DisplayColumns("Visible").Visible = b
        Catch ex As Exception

        End Try
        Try

            mnuVisibleOnOff.Checked = b
        Catch ex As Exception

        End Try
        Try
            refreshFrm(True)
        Catch ex As Exception

        End Try
        Try
            grid.Splits.Item(0).DisplayColumns("Visible").Visible = b
        Catch ex As Exception

        End Try
        Try
            If b Then
                mnuVisibleOnOff.CheckState = CheckState.Checked
                mnuVisibleOnOff.Image = getImageDef("checked")
                mnuEditOnOff.CheckState = CheckState.Checked
                mnuEditOnOff.Image = getImageDef("checked")
            Else
                mnuVisibleOnOff.CheckState = CheckState.Unchecked
                mnuVisibleOnOff.Image = getImageDef("unchecked")
            End If
        Catch ex As Exception

        End Try
        Try
            editOnOff()
        Catch ex As Exception

        End Try

    End Sub
    Private Sub mnuVisibleOnOff_Click(sender As System.Object, e As System.EventArgs) Handles mnuVisibleOnOff.Click
        Try
            showVisible(Not mnuVisibleOnOff.Checked)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Every column is first locked. Columns are visible either all, in show-all mode, or per user
    ''' rights. Bezeichnung stays locked but may take focus when edit mode is on, or per rights when
    ''' it is off, which selectit needs. Other visible columns not locked by rights open for editing
    ''' only in edit mode.
    ''' </summary>
    Private Sub editOnOff()
        Dim b As Boolean = mnuEditOnOff.Checked
        Dim di As C1DisplayColumn
        Try
            lblBearb.Text = sBearb
            ' The show-all, edit and macro menu items are offered only to admin users.
            mnuVisibleOnOff.Visible = app.isAdmin()
            mnuEditOnOff.Visible = app.isAdmin()
            mnuEditBearbeitungsmacro.Visible = app.isAdmin()
            grid.ContextMenuStrip = mnuContextGrid
        Catch ex As Exception

        End Try
        Try
        Catch ex As Exception

        End Try

        Try
            mnuEditOnOff.Checked = b
            mnuPopUpEditOnOff.Checked = b
            If b Then
                mnuEditOnOff.Image = getImageDef("checked")
                mnuPopUpEditOnOff.Image = getImageDef("checked")
            Else
                mnuEditOnOff.Image = getImageDef("unchecked")
                mnuPopUpEditOnOff.Image = getImageDef("unchecked")
            End If


        Catch ex As Exception

        End Try
        Try
            For Each di In grid.Splits.Item(0).DisplayColumns

                di.Locked = True
                If mnuVisibleOnOff.Checked Then
                    di.Visible = True
                Else
                    di.Visible = resG.getVisibleUserRights(di.DataColumn.DataField, True)
                End If
                If di.Visible Then
                    Select Case di.DataColumn.DataField.ToUpper
                        Case "BEZEICHNUNG"
                            di.Locked = True
                            If Not b Then
                                di.AllowFocus = Not resG.getLockedUserRights(di.DataColumn.DataField, True)
                            Else
                                di.AllowFocus = True
                            End If
                        Case Else
                            If Not resG.getLockedUserRights(di.DataColumn.DataField, True) Then
                                di.Locked = Not b
                                If Not di.Locked Then di.AllowFocus = True
                            End If
                    End Select
                End If
            Next
            ' After the loop, the Visible column is shown only in show-all mode, single mode hides
            ' Wkz and BNr, and IDBearbeitung is always locked and unfocusable whatever the rights
            ' say.
            Try
                grid.Splits.Item(0).DisplayColumns("Visible").Visible = mnuVisibleOnOff.Checked
            Catch
            End Try
            Try
                If flagInsSingleKontur Then
                    grid.Splits.Item(0).DisplayColumns("Wkz").Visible = False
                    grid.Splits.Item(0).DisplayColumns("BNr").Visible = False
                End If
            Catch
            End Try
            grid.Splits.Item(0).DisplayColumns("IDBearbeitung").AllowFocus = False
            grid.Splits.Item(0).DisplayColumns("IDBearbeitung").Locked = True

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' After the grid helper changes layout or rights, the locks and visibility are recomputed from
    ''' the current menu states.
    ''' </summary>
    Private Sub resG_refreshGridAfterEdit() Handles resG.refreshGridAfterEdit
        Try

            editOnOff()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens the shared macro editor for the current row and creates it on first use. The data is
    ''' then reloaded and the cursor is put back on the same record: gridview.Find returns the view
    ''' index of the key, so ID 42 at index 5 sets grid.Row to 5. The variable idBearb is reused to
    ''' hold that index.
    ''' </summary>
    Private Sub mnuEditBearbeitungsmacro_Click(sender As System.Object, e As System.EventArgs) Handles mnuEditBearbeitungsmacro.Click
        Try
            Dim f As frmEditUpr

            Dim idBearb As Integer
            Dim bez As String
            Dim ubez As String
            Try
                idBearb = CInt(grid.Item(grid.Row, "IDBearbeitung"))
            Catch ex As Exception
                idBearb = -1
            End Try
            Try
                bez = grid.Item(grid.Row, "Bezeichnung").ToString
            Catch ex As Exception
                bez = ""
            End Try
            Try
                ubez = grid.Item(grid.Row, "Upr").ToString
            Catch ex As Exception
                ubez = ""
            End Try


            If fEditUpr Is Nothing Then
                fEditUpr = New frmEditUpr
            End If
            f = fEditUpr
            f.showEditUpr(Me, bez, ubez, idBearb)

            refreshFrm(True)
            If Not idBearb < 0 Then
                idBearb = gridview.Find(idBearb)
                If Not idBearb < 0 Then
                    grid.Row = idBearb
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same toggle as the main menu's edit item, for the context menu.
    ''' </summary>
    Private Sub mnuPopUpEditOnOff_Click(sender As System.Object, e As System.EventArgs) Handles mnuPopUpEditOnOff.Click
        Try
            mnuEditOnOff.Checked = Not mnuEditOnOff.Checked
            If Not mnuEditOnOff.Checked Then
                If mnuVisibleOnOff.Checked Then
                    showVisible(False)
                End If
            End If
            editOnOff()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' When the form helper reports an edit, the form is hidden, which returns control to the
    ''' caller of showInsBearb.
    ''' </summary>
    Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
        Try
            ende()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Plain record returned through colInsBearb: Bezeichnung and idBearb come from the grid, Wkz
    ''' and BNr are 0 when not entered and the tool check is off, and profil is the profile passed
    ''' to showInsBearb.
    ''' </summary>
    Friend Class clsBearbeitung

        Friend Bezeichnung As String = ""
        Friend Wkz As Long = 0
        Friend BNr As Long = 0
        Friend idBearb As Long = 0
        Friend profil As String = ""
    End Class
End Class
