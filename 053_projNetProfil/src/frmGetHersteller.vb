' Presents the rows of the Herstellerliste table in a grid so the user can pick one manufacturer
' name, and hands the pick back through the shared variable getHerstellerStr. Callers use
' showGetHersteller. It hides the form, rebuilds data and grid through refreshFrm, shows the form,
' then pumps messages until some handler hides it again. Save, Enter, cancel, Escape and menu exit
' all end in Me.Hide, and only save and Enter leave a name in getHerstellerStr. Cell edits go
' straight to the database through updateAccess, keyed on IDHersteller; new names go through
' insHersteller; deleting also removes the manufacturer's Profilliste rows. The shared dsInsHerst,
' adapInsHerst and connProf are replaced on each reload.
Imports System.Data.OleDb

Friend Class frmGetHersteller

    ''' <summary>
    ''' Form helper, created anew in every refreshFrm; its refreshFormAfterEdit event closes the
    ''' dialog through ende.
    ''' </summary>
    Private WithEvents resF As ProjNetMain.clsFormRes
    ''' <summary>
    ''' Grid helper bound to grid; it supplies the caption and the per-column rights checks, and its
    ''' refreshGridAfterEdit event reapplies editOnOff. refreshFrm sets it to Nothing before
    ''' building a new one.
    ''' </summary>
    Private WithEvents resG As ProjNetMain.clsGridRes
    ''' <summary>
    ''' Sorted view the grid binds to; Find on it depends on the sort on ProfilHersteller set in
    ''' refreshFrm.
    ''' </summary>
    Private gridViewHerst As DataView

    ''' <summary>
    ''' A user close is cancelled and turned into a hide, so the same instance can be shown again by
    ''' showGetHersteller; grid settings are saved first. Other close reasons fall through and
    ''' release both helpers.
    ''' </summary>
    Private Sub frmInsParam_FormClosing(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.FormClosingEventArgs)

        Try
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                'FORM WILL BE CLOSED BY INTERN CMD!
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

    Private Sub frmInsParam_Load(ByVal sender As System.Object, _
    ByVal e As System.EventArgs)

        Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With refresh True it reopens connProf and refills dsInsHerst from Herstellerliste; with
    ''' False it only rebinds the dataset already loaded. It then rebuilds both helpers, styles the
    ''' grid, applies the edit state and, if defHerst is given, moves to that row and picks it. Each
    ''' stage has its own Try, so a failing stage does not stop the later ones.
    ''' </summary>
    Private Sub refreshFrm(Optional ByVal refresh As Boolean = False, _
    Optional ByVal defHerst As String = "")

        Try

            If resG IsNot Nothing Then resG.close() : resG = Nothing

        Catch ex As Exception

        End Try

        Try
            If refresh Then
                Try
                    ' A reload starts with no pick; only a defHerst found further down sets the
                    ' result again.
                    getHerstellerStr = ""
                    Try
                        ' Opening an OleDbConnection that is already open throws, so an open
                        ' connection is closed first and then reopened.
                        If connProf.State = ConnectionState.Open Then
                            connProf.Close()
                        End If
                        connProf.Open()

                    Catch ex As Exception
                        app.msgBoxComm(ex)
                    End Try

                    Try

                        Dim qHerstellerSql As String = "SELECT * FROM [Herstellerliste];"

                        adapInsHerst = New OleDb.OleDbDataAdapter(qHerstellerSql, connProf)

                        adapInsHerst.AcceptChangesDuringUpdate = True
                        adapInsHerst.AcceptChangesDuringFill = True

                        ' The dataset and its table are both named by qInsHerst, the key that
                        ' every later Tables lookup in this form uses.
                        dsInsHerst = New DataSet(qInsHerst)

                        adapInsHerst.Fill(dsInsHerst, qInsHerst)

                    Catch ex As Exception

                    End Try

                Catch ex As Exception

                End Try
            End If


        Catch ex As Exception

        End Try

        Try

            gridViewHerst = dsInsHerst.Tables(qInsHerst).DefaultView
            ' The sort on ProfilHersteller is what lets gridViewHerst.Find below look a row up by
            ' its name.
            gridViewHerst.Sort = "ProfilHersteller"
            gridViewHerst.RowFilter = "" 'keine spezielle Selektion
            grid.DataSource = gridViewHerst
            grid.DataMember = ""
            grid.Rebind(False)	'False => NOT Reset columns width!

        Catch ex As Exception

            app.msgBoxComm(ex)

        End Try
        Try
            grid.MultiLineExtendColumns()

            grid.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Custom
            Me.grid.BackColor = Color.FloralWhite	'256 common case: DB-Grid background color property
            'Style(0).BackColor2 is fadeColor if GradientMode is used (256 System.Drawing.Color)
            grid.Style.BackColor = Color.WhiteSmoke
            grid.Style.BackColor2 = Color.White
            grid.Style.Trimming = StringTrimming.EllipsisCharacter
            grid.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.WordWrap

            If resF IsNot Nothing Then
                resF.close() : resF = Nothing
            End If

            ' resF is created first because resG takes it as its first argument.
            resF = New ProjNetMain.clsFormRes(Me, "GetHersteller", "Profildaten", Nothing, Nothing, False, Nothing, "", False, 0)
            resG = New ProjNetMain.clsGridRes(Me.resF, Me, grid, "GetParameter", "Profildaten", True, _
                                              True)

            Try
                ' The caption is the grid helper's resource text for ProfilHersteller; if that
                ' fails the caption stays as it was.
                grid.Caption = resG.GetCaptionText("ProfilHersteller")
            Catch ex As Exception
                
            End Try
            ' Every display column is hidden first, then only ProfilHersteller is shown, locked
            ' and given FetchStyle so grid_FetchCellStyle paints it. A table without that column
            ' leaves all columns hidden.
            Try
                'Format 1 column (Muss nur für das 1. !! Kind sein!!!
                'zB nur die Grid-Children index 0 machen!

                For Each dpkol As C1.Win.C1TrueDBGrid.C1DisplayColumn In grid.Splits(0).DisplayColumns
                    dpkol.Style.Trimming = StringTrimming.EllipsisCharacter
                    dpkol.Style.Wrap = C1.Win.C1TrueDBGrid.TextWrapping.WordWrap
                    dpkol.Visible = False
                Next

                Try
                    grid.Splits(0).DisplayColumns("ProfilHersteller").FetchStyle = True
                    grid.Splits(0).DisplayColumns("ProfilHersteller").Locked = True
                    grid.Splits(0).DisplayColumns("ProfilHersteller").Visible = True
                Catch ex As Exception
                    
                End Try

            Catch ex As Exception

            End Try

            ' Editing is allowed at grid level, but whether a cell can really be edited is decided
            ' by the per-column Locked flags set in editOnOff. Adding, deleting and column moves
            ' stay off, so rows are created and removed only by the menu handlers.
            grid.AllowUpdate = True
            grid.AllowUpdateOnBlur = True
            grid.AllowAddNew = False
            grid.AllowColMove = False
            grid.AllowDelete = False
            grid.FetchRowStyles = True

        Catch ex As Exception

        End Try

        Try

            ' When valEditOnOff is above zero both menus start from the shared flagEditOnOff;
            ' otherwise they keep their current check state.
            If valEditOnOff > 0 Then
                mnuEditOnOff.Checked = flagEditOnOff
                mnuPopUpEditOnOff.Checked = flagEditOnOff
            End If

        Catch ex As Exception

        End Try
        Try
            ' editOnOff reads mnuEditOnOff.Checked, so it has to run after the menus are set
            ' above.
            editOnOff()
        Catch ex As Exception

        End Try

        Try

            ' The DataTable query first confirms the name exists; doubling quotes keeps a name
            ' such as D'Art from breaking the filter expression. Find on the sorted view then
            ' gives the row's position in display order, which is what grid.Row expects.
            If defHerst <> "" Then

                Dim row As Integer = 0
                Dim rows() As DataRow
                rows = dsInsHerst.Tables(qInsHerst).Select( _
                    "ProfilHersteller='" & defHerst.Replace("'", "''") & "'")
                If rows.Count > 0 Then

                    Dim rowKey(0) As Object
                    rowKey(0) = CStr(rows(0).Item("ProfilHersteller"))
                    ' With the filter cleared, view positions match the full sorted list the grid
                    ' shows.
                    gridViewHerst.RowFilter = ""
                    row = gridViewHerst.Find(rowKey)
                    ' Find returns -1 for an absent key; then neither the current row nor the
                    ' result changes.
                    If row >= 0 Then
                        grid.Row = row
                        selectit()
                    End If
                End If
            End If
        Catch ex As Exception
            app.msgBoxComm(ex, "Error finding Profile!")
        End Try

    End Sub


    ''' <summary>
    ''' Blocks the caller without ShowDialog: after Show it loops on DoEvents until a handler hides
    ''' the form, and the caller then reads getHerstellerStr. defHerst preselects a row; with an
    ''' empty defHerst the result stays empty until the user picks.
    ''' </summary>
    Public Sub showGetHersteller(ByVal owner As Form, _
    ByVal defHerst As String)

        Try
            ' A form still visible from an earlier call is hidden first, which also lets that
            ' call's wait loop end.
            If Me.Visible = True Then
                Me.Visible = False
                While Me.Visible = True
                    Application.DoEvents()
                End While
            End If
        Catch ex As Exception

        End Try

        Try
            refreshFrm(True, defHerst)
        Catch ex As Exception

        End Try
        Try
            grid.Focus()
        Catch ex As Exception

        End Try

        Try
            Me.Show()
            While Me.Visible = True
                Application.DoEvents()
            End While

        Catch ex As Exception

            ' On failure the form is shown and hidden once, so the caller goes on with whatever
            ' getHerstellerStr holds.
            app.msgBoxComm(ex, "Error showGetHersteller Owner :" & owner.Name, False, False)
            Me.Show()
            Me.Hide()
        End Try
    End Sub


    ''' <summary>
    ''' Called without refresh, refreshFrm only binds what dsInsHerst holds and builds the helpers;
    ''' fresh data is loaded when showGetHersteller calls it with refresh True.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        refreshFrm()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    ''' <summary>
    ''' Clearing the result before hiding ends the wait in showGetHersteller with no selection.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles btnCancel.Click

        Try
            getHerstellerStr = ""
            Me.Hide()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Pending cell edits are committed first. An earlier pick is kept; only when nothing was
    ''' picked does the current row's name become the result.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles btnSave.Click

        Try
            grid.Update()
            grid.UpdateData()
        Catch ex As Exception

        End Try

        Try
            If getHerstellerStr = "" Then
                getHerstellerStr = grid(grid.Row, "ProfilHersteller").ToString
            End If
            Me.Hide()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Copies the current row's name into getHerstellerStr; an empty name keeps the previous pick.
    ''' The refresh makes FetchCellStyle run again, so setBorder highlights the new pick.
    ''' </summary>
    Private Sub selectit()
        Try

            Dim tmpstr As String

            tmpstr = ""
            tmpstr = grid(grid.Row, "ProfilHersteller").ToString
            If tmpstr <> "" Then
                getHerstellerStr = tmpstr
            End If

        Catch ex As Exception

        End Try
        Try
            grid.Refresh()
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Writes one edited cell straight to Herstellerliste, keyed by the row's IDHersteller, then
    ''' switches edit mode off, so every further edit needs the menu switched on again. The static
    ''' doEvent flag drops re-entrant calls while an edit is being handled.
    ''' </summary>
    Private Sub grid_AfterColEdit(ByVal sender As Object, _
    ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit

        Static doEvent As Boolean = False

        Dim tmpID As Integer ' ID-HERSTELLER!!
        Dim tmpField As String = ""
        Dim tmpValue As String = ""

        Try
            If doEvent Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        doEvent = True
        Try
            tmpField = e.Column.DataColumn.DataField
            tmpValue = grid(grid.Row, e.ColIndex).ToString
            ' A missing or non-numeric ID gives -1, and only IDs above zero are written, so a row
            ' without an ID is never sent to updateAccess.
            tmpID = CInt(grid(grid.Row, "IDHersteller"))

        Catch ex As Exception
            tmpID = -1
        End Try

        Try

            If tmpID > 0 Then updateAccess(connProf, "[Herstellerliste]", _
            "(IDHersteller=" & tmpID & ")", _
            tmpField, tmpValue, "")

        Catch ex As Exception

        End Try
        Try
            ' Unchecking here makes the following editOnOff lock every column.
            mnuEditOnOff.CheckState = CheckState.Unchecked
            mnuEditOnOff.Image = getImageDef("unchecked")
            editOnOff()
        Catch ex As Exception

        End Try

        Try
            grid.Refresh()
        Catch ex As Exception

        End Try

        doEvent = False

    End Sub

    Private Sub grid_FetchCellStyle(ByVal sender As Object, _
    ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles grid.FetchCellStyle

        Try
            ' Each fetched cell is styled from its row's name and the current pick.
            setBorder(e)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Enter clears the result, picks the current row and confirms through btnSave, so Enter always
    ''' returns the focused row even if another row was picked before; Space only picks.
    ''' </summary>
    Private Sub grid_KeyUp(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) Handles grid.KeyUp


        Try
            If e.KeyCode = Keys.Return Then
                getHerstellerStr = ""
                selectit()
                btnSave.PerformClick()
                e.Handled = True
            End If
            If e.KeyCode = Keys.Space Then
                selectit()
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub grid_MouseUp(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs) Handles grid.MouseUp

        Try

            Dim tmpGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = CType(sender, C1.Win.C1TrueDBGrid.C1TrueDBGrid)
            Dim tmpCol, tmpRow As Integer

            tmpCol = tmpGrid.ColContaining(e.X)
            tmpRow = tmpGrid.RowContaining(e.Y)
            ' RowContaining gives a negative value outside the data rows, so such clicks change
            ' nothing; a click in column index 0 also picks the row.
            If tmpRow >= 0 Then
                grid.Row = tmpRow
                If tmpCol = 0 Then
                    selectit()
                End If
            End If


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The row whose name equals getHerstellerStr gets a raised border and a Tomato fill; all other
    ''' rows get a bevel and the split's colours. Border width and colour are the same for every
    ''' row, and an empty name never counts as picked.
    ''' </summary>
    Public Sub setBorder(ByRef e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs)

        Try

            Dim aktiv As Boolean = False
            Dim tmpProfFree As String = ""

            tmpProfFree = grid(e.Row, "ProfilHersteller").ToString
            If tmpProfFree <> "" Then
                If getHerstellerStr = tmpProfFree Then
                    aktiv = True
                End If
            End If

            'align 
            e.CellStyle.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
            e.CellStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
            e.CellStyle.Trimming = StringTrimming.EllipsisPath 'braucht es überhaupt  nicht!!, da nur 1 Zeile!

            'STATE:

            If aktiv Then

                e.CellStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.Raised

                e.CellStyle.BackColor = Color.Tomato 
                e.CellStyle.BackColor2 = Color.White

            Else

                e.CellStyle.Borders.BorderType = C1.Win.C1TrueDBGrid.BorderTypeEnum.RaisedBevel

                e.CellStyle.BackColor = Me.grid.Splits(0).Style.BackColor
                'hat immer den Wert derjewweils setzbaren Zelle (vorläufig immer [32])
                e.CellStyle.BackColor2 = Me.grid.Splits(0).Style.BackColor2

            End If

            'shape
            Dim borderTickness As Integer = 2

            e.CellStyle.Borders.Color = Color.FromArgb(-1052689)
            e.CellStyle.Borders.Left = borderTickness
            e.CellStyle.Borders.Right = borderTickness
            e.CellStyle.Borders.Bottom = borderTickness
            e.CellStyle.Borders.Top = borderTickness
            'Also eine lücke zwischen Borders
            e.CellStyle.VerticalAlignment = C1.Win.C1TrueDBGrid.AlignVertEnum.Center
            'effekt mit Fades einstellen:
            e.CellStyle.GradientMode = Me.grid.Style.GradientMode

        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuNeuerHersteller_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles mnuNeuerHersteller.Click

        Try
            Dim ret As String = ""

            ' An empty input ends here without change.
            ret = myInputBox(Me, app.resStr("Hersteller:", "Hersteller"), "")
            If ret = "" Then
                Exit Sub
            End If
            Dim tmpNEW As Long = 0

            Call insHersteller(ret, tmpNEW, True)

            'Reload Grid
            refreshFrm(True, ret)


        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuExit_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles mnuExit.Click

        Try
            ende()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Closes the dialog with no selection, the same way as cancel.
    ''' </summary>
    Private Sub ende()

        Try
            getHerstellerStr = ""
            Me.Hide()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmGetHersteller_KeyUp(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        Try

            ' Escape acts like cancel: the result is cleared before hiding.
            If e.KeyCode = Keys.Escape Then
                Try
                    e.Handled = True
                    getHerstellerStr = ""
                    Me.Hide()
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Toggles edit mode; editOnOff then reads the new check state and applies it to both menus and
    ''' to the columns.
    ''' </summary>
    Private Sub mnuEditOnOff_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles mnuEditOnOff.Click

        Try
            'kann nur click sein!!
            mnuEditOnOff.Checked = Not mnuEditOnOff.Checked

            editOnOff()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies mnuEditOnOff's check state to the popup menu and both icons, then locks every display
    ''' column. With the flag on, each visible column except BEZEICHNUNG is unlocked unless the grid
    ''' helper reports a rights lock for it; with the flag off, Not flag is True, so every column
    ''' stays locked.
    ''' </summary>
    Private Sub editOnOff()

        Dim flag As Boolean = mnuEditOnOff.Checked


        Try
            mnuEditOnOff.Checked = flag
            mnuPopUpEditOnOff.Checked = flag
            If flag = True Then
                mnuEditOnOff.Image = getImageDef("checked")
                mnuPopUpEditOnOff.Image = getImageDef("checked")
            Else
                mnuEditOnOff.Image = getImageDef("unchecked")
                mnuPopUpEditOnOff.Image = getImageDef("unchecked")
            End If

        Catch ex As Exception

        End Try

        'wie bei resG.setEditOnOFF:
        'Grid: alle Zellen lock = true = readonly
        'lock = true = readonly
        'setzbar machen
        'ACHTUNG: Efekte immer von DisplayColmns ausgehend aus rufen!
        Try
            For Each dpkol As C1.Win.C1TrueDBGrid.C1DisplayColumn _
            In grid.Splits(0).DisplayColumns
                dpkol.Locked = True
                If dpkol.Visible = True Then
                    Select Case dpkol.DataColumn.DataField.ToUpper
                        Case "BEZEICHNUNG"
                        Case Else
                            ' A True from getLockedUserRights keeps the column locked even while
                            ' editing is on.
                            If resG.getLockedUserRights(dpkol.DataColumn.DataField, True) = False Then
                                dpkol.Locked = Not flag
                            End If
                            If dpkol.Locked = False Then
                                dpkol.AllowFocus = True 'WICHTIG!
                            End If
                    End Select
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Deletes the current manufacturer after confirmation. Its Profilliste rows are offered one at
    ''' a time, and the manufacturer row is deleted only if every profile was confirmed or it had
    ''' none. The grid is reloaded on both the success and the error path.
    ''' </summary>
    Private Sub mnuDeleteHersteller_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeleteHersteller.Click

        Dim IDHersteller As Integer = -1
        Dim myDeleteAll As Boolean = True
        Dim Hersteller As String
        Dim myMsgRes As MsgBoxResult
        Try
            Hersteller = grid(grid.Row, "ProfilHersteller").tostring

        Catch ex As Exception
            Hersteller = ""
        End Try

        If Hersteller = "" Then
            Exit Sub
        End If

        Dim objOleDbCommand As OleDbCommand
        Dim objOleDBDataReader As OleDbDataReader = Nothing

        Try

            myMsgRes = MsgBox("Delete Hersteller " & Hersteller & "?", vbOKCancel + vbSystemModal)
            If myMsgRes = MsgBoxResult.Cancel Then
                Exit Sub
            End If

        Catch ex As Exception

        End Try


        Try

            ' A missing or non-numeric ID gives -1, which skips all deletes and only reloads.
            IDHersteller = CInt(grid(grid.Row, "IDHersteller"))

        Catch ex As Exception
            IDHersteller = -1
        End Try

         Try
             If IDHersteller > 0 Then
                 'erste alle Profil "where IDHersteller=" &  IDHersteller 

                 Dim tmpItemsDeleted As Integer = 0
                 Dim tmpstr As String = "Select IDProfilname, Profilname from Profilliste where IDHersteller=" & IDHersteller

                 objOleDbCommand = New OleDbCommand(tmpstr, connProf)
                 objOleDBDataReader = objOleDbCommand.ExecuteReader
                 If objOleDBDataReader.HasRows Then
                     While objOleDBDataReader.Read
                         myMsgRes = MsgBox("Delete Profil:" & objOleDBDataReader("Profilname").tostring & "?", vbOKCancel + vbSystemModal)
                         If myMsgRes = MsgBoxResult.Ok Then
                             tmpstr = "Delete * from Profilliste where IDProfilname=?"
                             objOleDbCommand = New OleDbCommand(tmpstr, connProf)
                             objOleDbCommand.Parameters.AddWithValue("@IDProfilname", objOleDBDataReader("IDProfilname"))

                             objOleDbCommand.ExecuteNonQuery()

                         Else
                             ' One declined profile keeps the manufacturer row, so profiles that
                             ' are kept still have their IDHersteller row.
                             myDeleteAll = False
                         End If

                     End While
                     If myDeleteAll = True Then
                         tmpstr = "Delete * from Herstellerliste where IDHersteller=" & IDHersteller
                         objOleDbCommand = New OleDbCommand(tmpstr, connProf)

                         objOleDbCommand.ExecuteNonQuery()
                     End If
                 Else
                     tmpstr = "Delete * from Herstellerliste where IDHersteller=" & IDHersteller
                     objOleDbCommand = New OleDbCommand(tmpstr, connProf)

                     objOleDbCommand.ExecuteNonQuery()
                 End If


                 objOleDBDataReader.Close()

            End If 

            refreshFrm(True)
        Catch ex As Exception
            ' Closes the reader if the error came while it was open, then reports and reloads like
            ' the success path.
            If objOleDBDataReader IsNot Nothing AndAlso Not objOleDBDataReader.IsClosed Then objOleDBDataReader.Close()
            app.msgBoxComm(ex)
            refreshFrm(True)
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
    ''' The form helper's event closes the dialog through ende, with no selection.
    ''' </summary>
    Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
        Try
            ende()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Popup entries forward to the main menu items through PerformClick, so both menus share one
    ''' handler each.
    ''' </summary>
    Private Sub mnuPopUpNeuerHersteller_Click(sender As System.Object, e As System.EventArgs) Handles mnuPopUpNeuerHersteller.Click
        Try
            mnuNeuerHersteller.PerformClick()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuPopUpDeleteHersteller_Click(sender As System.Object, e As System.EventArgs) Handles mnuPopUpDeleteHersteller.Click
        Try
            mnuDeleteHersteller.PerformClick()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuPopUpEditOnOff_Click(sender As System.Object, e As System.EventArgs) Handles mnuPopUpEditOnOff.Click
        Try
            mnuEditOnOff.PerformClick()
        Catch ex As Exception

        End Try

    End Sub
End Class
