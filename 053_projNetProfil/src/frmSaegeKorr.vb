' Shows the rows of the SaegeKorrektur table in a C1 TrueDBGrid and writes changes straight back
' to the database. refreshData fills a DataSet through an OleDb adapter and binds the grid to the
' table's DefaultView. Cell edits, context-menu inserts and deletes all run their own SQL commands
' on connProf, then refill the same DataSet through the stored adapter and rebind it, so
' refreshData must have run first (showSaegeKorr, then initFrm). Filter-bar text becomes a
' RowFilter on the view. A user close only hides the form, so the instance and its state are
' reused on the next show.
Imports C1.Win.C1TrueDBGrid
Imports ProjNetMain
Imports System.Data.OleDb

Friend Class frmSaegeKorr
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Key passed to clsFormRes and clsGridRes; the F12 button is registered under it, so
    ''' resF_evUserFkt only matches "Ende" when e.fktName equals this value.
    ''' </summary>
    Private Const RESName As String = "SaegeKorr"
    ''' <summary>
    ''' The reloads after edit, insert and delete apply this sort without first checking for an ID
    ''' column, unlike refreshData.
    ''' </summary>
    Private Const konvertsort As String = "ID ASC"
    Const sTabelle As String = "SaegeKorrektur"
    ''' <summary>
    ''' The adapter built from this query is kept and reused for every later refill, so all reloads
    ''' return every column in this order before the view sort is applied.
    ''' </summary>
    Const sSql As String = "Select * from " & sTabelle & " order by Gehrung, WkzNr, BearbNr, FolgeGehrung, FolgeWkzNr, FolgeBearbNr"
    ''' <summary>
    ''' Name of the DataTable inside dsSaegeKorrektur; FillSchema, Fill and every Tables(...) lookup
    ''' must use the same name or the lookup finds no table.
    ''' </summary>
    Private sTableSaegeKorrektur As String = sTabelle

    Private WithEvents resF As clsFormRes
    Private resG As clsGridRes
    Private dsSaegeKorrektur As DataSet
    ''' <summary>
    ''' The grid is bound to this view, and Sort and RowFilter are set on it, not on the table.
    ''' </summary>
    Private dsSaegeKorr As DataView
    ''' <summary>
    ''' Created in refreshData and reused by every handler that refills; those handlers fail if it
    ''' is still Nothing.
    ''' </summary>
    Private adapSaegeKorr As OleDbDataAdapter
    Private sFilterMark As String = " - "

    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' When the user closes the form, the close is cancelled and the form is hidden, so resF and
    ''' resG stay alive. For any other close reason, the grid resource object is closed before the
    ''' form one, each in its own Try so a failure in the first still lets the second run.
    ''' </summary>
    Private Sub frmData_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If (e.CloseReason = CloseReason.UserClosing) Then
                e.Cancel = True ' this cancels the close event.
                Me.Hide()
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try
            Try
                resG.close()
            Catch ex As Exception

            End Try
            Try
                resF.close()
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

    End Sub
    Private Sub mnuExit_Click(sender As System.Object, e As System.EventArgs) Handles mnuExit.Click
        Try
            Me.Hide()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the resource objects and data before Show, then resizes. Each step has its own Try,
    ''' so the form is still shown if the initialisation throws.
    ''' </summary>
    Public Sub showSaegeKorr()
        Try
            initFrm()
        Catch ex As Exception
        End Try
        Try
            Me.Show()
        Catch ex As Exception
        End Try
        Try
            app.resizeFrm(Me)
        Catch ex As Exception
        End Try
    End Sub
    Public Sub initFrm()
        Try
            refreshFrm()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The old clsFormRes is closed before a new one is assigned; because resF is WithEvents, the
    ''' assignment moves the errLine and evUserFkt handlers to the new object. refreshData still
    ''' runs if this part fails, but clsGridRes is then built with whatever resF holds.
    ''' </summary>
    Private Sub refreshFrm()
        Try
            If Not resF Is Nothing Then
                resF.close()
                resF = Nothing
            End If

            resF = New projNetMain.clsFormRes(Me, RESName, "Profilliste", Panel1, Nothing, False, Nothing, "", True, 0)
            ' Registers F12 with the sub-function "Ende", which resF_evUserFkt turns into
            ' Me.Close.
            resF.setFktButtonText(Keys.F12, 0, "Ende", app.getImageDef("Exit", ""), RESName, "Ende", False)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            refreshData()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub
    Private Sub refreshData()
        ' The loop body normally runs once and leaves at Exit While. Only Continue While, after an
        ' ID column has been added to the database table, runs it again. Example: the table lacks
        ' ID, so the first pass alters the table and loops, and the second pass finds ID and
        ' exits. If ALTER TABLE throws, the error is reported and the loop does not repeat.
        While True
            Try
                Dim telCol(0) As DataColumn
                Dim sTable As String

                If Not resG Is Nothing Then
                    resG.close()
                    resG = Nothing
                End If

                ' The grid stays disabled while it is unbound and rebound; it is enabled again
                ' only after the ID check.
                grid.Enabled = False

                grid.DataSource = Nothing
                dsSaegeKorr = Nothing
                ' connProf is opened on demand and left open for the later commands in this form.
                If connProf.State <> ConnectionState.Open Then
                    connProf.Open()
                End If

                If Not dsSaegeKorrektur Is Nothing Then
                    dsSaegeKorrektur.Clear()
                End If
                dsSaegeKorrektur = New DataSet


                sTable = sSql

                adapSaegeKorr = New OleDbDataAdapter(sTable, connProf)
                Try
                    ' Loads the column definitions and key into the named table before the rows
                    ' arrive. A failure here is only reported, and Fill is still attempted.
                    adapSaegeKorr.FillSchema(dsSaegeKorrektur, SchemaType.Mapped, sTableSaegeKorrektur)
                Catch ex As Exception
                    app.msgBoxComm(ex, "Error Schema mapping !")
                End Try

                Try
                    adapSaegeKorr.Fill(dsSaegeKorrektur, sTableSaegeKorrektur)
                Catch ex As Exception
                    app.msgBoxComm(ex, "Error fill dataset!")
                End Try

                ' If both schema and fill failed, the table may not exist; the resulting exception
                ' goes to the outer Catch, which reports it and leaves the loop.
                dsSaegeKorr = dsSaegeKorrektur.Tables(sTableSaegeKorrektur).DefaultView

                ' When the table has ID, the view is sorted by ID no matter what ORDER BY sSql uses.
                If dsSaegeKorr.Table.Columns.Contains("ID") Then
                    dsSaegeKorr.Sort = konvertsort
                End If
                grid.DataSource = dsSaegeKorr
                ' DataMember stays empty because the DataSource is a single DataView, not a
                ' DataSet.
                grid.DataMember = ""
                grid.Refresh()
                Try
                    ' Created after binding so that it sees the grid's columns; a failure here is
                    ' ignored.
                    resG = New clsGridRes(resF, Me, grid, RESName, "Profilliste", True, True)
                Catch ex As Exception
                End Try

                grid.Splits(0).FilterBar = True
                ' Filtering stays off until the ID check has passed; it is switched on further
                ' down.
                grid.AllowFilter = False

                grid.Splits.Item(0).FilterBarStyle.BackColor = Color.Yellow
                grid.Splits.Item(0).FilterWatermarkStyle.BackColor = Color.Yellow

                Try
                    For Each C1Col In grid.Columns
                        C1Col.FilterWatermark = sFilterMark
                    Next
                Catch ex As Exception

                End Try
                Try
                    ' Checks the grid's bound columns, not the DataTable. If there is no ID, an
                    ' autoincrement primary key is added to the database table and the whole load
                    ' repeats.
                    If grid.Columns.IndexOf("ID") = -1 Then
                        Dim sql As String = "ALTER TABLE [SaegeKorrektur] ADD [ID] AUTOINCREMENT PRIMARY KEY"

                        Dim cmd As OleDbCommand = New OleDbCommand(sql, connProf)
                        cmd.ExecuteNonQuery()
                        ' Shown after the column has been added, as a notice before the reload.
                        ProjNetProfil.app.msgBoxComm("Column ID is missing!")
                        Continue While
                    End If

                Catch ex As Exception
                    ProjNetProfil.app.msgBoxComm(ex, "Error add ID !")
                End Try

                grid.Enabled = False
                grid.Visible = True
                grid.AllowFilter = True
                grid.AllowAddNew = False
                grid.AllowDelete = False

                grid.Enabled = True
                Try
                    ' Moves ID to the first column of the DataTable; if there is no ID column, the
                    ' error is ignored.
                    dsSaegeKorr.Table.Columns("ID").SetOrdinal(0)

                Catch ex As Exception

                End Try
                Try
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ProjNetProfil.app.msgBoxComm(ex, "Error Refresh DB-Data!")
            End Try
            Exit While
        End While
    End Sub

    ''' <summary>
    ''' Mirrors resF status messages in lblSPS. The colours are always copied. With a non-empty
    ''' bereich, the label shows "bereich =&gt; meldetext", even when meldetext is empty. Otherwise
    ''' it shows meldetext alone, or is hidden when both are empty.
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

    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static formsDieGeoeffnetSindNachReiter As New Collection
        Try
            ' Acts only on button release. If reading buttonUp throws, the error is reported and
            ' the Select still runs.
            If Not e.buttonUp Then Exit Sub
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            If e.fktName = RESName Then
                Select Case e.subFktName

                    Case "Ende"
                        ' Goes through frmData_FormClosing, where the close reason decides between
                        ' hiding the form and closing the resource objects.
                        Me.Close()
                        Exit Sub

                    Case Else
                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Builds one RowFilter from every column's filter-bar text, skipping the AKTIV column, and
    ''' joins the parts with " and ". String columns get a Like '%text%' test. Other types are
    ''' compared as text via Convert(..., 'System.String'). Example: "12" in Bezeichnung and "3" in
    ''' integer WkzNr gives "[Bezeichnung] Like '%12%' and Convert(WkzNr, 'System.String') Like
    ''' '%3%'". With no filter text at all, sFltr stays empty and the filter is removed.
    ''' </summary>
    Private Sub setFiler()
        Dim sFltr As String = ""

        Try
            sFltr = ""
            For Each C1Col As C1DataColumn In grid.Columns
                Dim sTxt As String
                If C1Col.DataField.ToUpper <> "AKTIV" Then
                    sTxt = ""
                    sTxt = C1Col.FilterText

                    If sTxt <> "" Then
                        If sFltr <> "" Then
                            sFltr = sFltr & " and "
                        End If

                        If C1Col.DataType.Name = "String" Then
                            If IsNumeric(sTxt) Then
                                sFltr = sFltr & "[" & C1Col.DataField & "] Like '%" & escapeLikeValue(sTxt) & "%'"
                            Else
                                sFltr = sFltr & C1Col.DataField & " Like '%" & escapeLikeValue(sTxt) & "%'"
                            End If
                        Else
                            sFltr = sFltr & "Convert(" & C1Col.DataField & ", 'System.String') Like '%" & escapeLikeValue(sTxt) & "%'"
                        End If
                    End If
                End If
            Next

            dsSaegeKorr.RowFilter = sFltr
        Catch ex As Exception
            ' The message includes the filter string that was built, so the failing expression is
            ' visible.
            app.msgBoxComm(ex, "Filter Error! =>" + sFltr)
        End Try

    End Sub

    Private Sub grid_FilterChange(sender As Object, e As EventArgs) Handles grid.FilterChange
        Try
            setFiler()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes a single edited cell straight to the database. The static flag makes any AfterColEdit
    ''' raised while an update or refill is running return at once. It is reset after the outer
    ''' Catch, so an exception does not leave it set.
    ''' </summary>
    Private Sub grid_AfterColEdit(sender As Object, e As ColEventArgs) Handles grid.AfterColEdit
        Static bInsertRunning As Boolean = False
        Try
            If bInsertRunning Then Exit Sub
        Catch ex As Exception

        End Try

        bInsertRunning = True
        Try
            Dim lId As Integer = 0
            Dim row As Integer = grid.Row
            Dim sWhere As String = ""

            ' CellText is converted to Integer implicitly; empty or non-numeric text throws, and
            ' the outer Catch reports it as an update error.
            lId = grid.Columns("ID").CellText(row)
            ' When ID itself was edited, the row is located by its Bezeichnung instead of by ID.
            ' Example: editing WkzNr to 5 in the row with ID 7 calls updateAccess with "ID=7",
            ' "WkzNr" and "5".
            If e.Column.DataColumn.DataField.ToUpper = "ID" Then
                sWhere = "Bezeichnung='" & grid.Columns("Bezeichnung").CellText(row).Replace("'", "''") & "'"
            Else
                sWhere = "ID=" & lId
            End If

            If lId > 0 Then
                ' If the update fails, the DataSet is refilled so the grid shows the stored value
                ' instead of the rejected edit. Rows with ID 0 or less are never written.
                If Not updateAccess(connProf, sTabelle, sWhere, e.Column.DataColumn.DataField, e.Column.DataColumn.Value.ToString) Then
                    Try
                        Try
                            dsSaegeKorrektur.Clear()
                            adapSaegeKorr.Fill(dsSaegeKorrektur, sTableSaegeKorrektur)
                        Catch ex As Exception
                            app.msgBoxComm(ex, "Error fill dataset!")
                        End Try

                        dsSaegeKorr = dsSaegeKorrektur.Tables(sTableSaegeKorrektur).DefaultView
                        grid.DataSource = dsSaegeKorr


                        dsSaegeKorr.Sort = konvertsort
                        grid.DataMember = ""
                        grid.Refresh()

                    Catch ex As Exception

                    End Try
                Else

                End If

            End If

        Catch ex As Exception
            app.msgBoxComm(ex, "Error update !")
        End Try
        bInsertRunning = False

    End Sub

    ''' <summary>
    ''' Asks for a new description, stops on a duplicate, then inserts it with ID = MAX(ID)+1.
    ''' Example: IDs 1, 2 and 5 give 6. On an empty table, MAX returns no usable value, the cast
    ''' throws, and the ID becomes 0+1 = 1. If the insert with an explicit ID throws, a second
    ''' insert leaves out ID. A cancelled or empty input inserts nothing, but the grid is still
    ''' reloaded.
    ''' </summary>
    Private Sub mnuPopUpInsertLine_Click(sender As System.Object, e As System.EventArgs) Handles mnuPopUpInsertLine.Click
        Try
            If grid.Columns.IndexOf("Bezeichnung") <> -1 Then
                Dim sBez As String = InputBox(app.resStr("New Description:"), "")
                If sBez <> "" Then
                    Dim sqlDB As String = ""

                    Dim iNewID As Integer = 1
                    sqlDB = "Select * from [SaegeKorrektur] where Bezeichnung=?"
                    Dim commandDB As OleDbCommand = New OleDbCommand(sqlDB, connProf)
                    commandDB.Parameters.AddWithValue("@Bezeichnung", sBez)
                    Dim readerDB As OleDbDataReader = commandDB.ExecuteReader
                    ' The duplicate path closes the reader and leaves before the reload.
                    If readerDB.HasRows Then
                        readerDB.Close()
                        app.msgBoxComm("Description " & sBez & " already declared!")
                        Exit Sub
                    End If
                    readerDB.Close()

                    sqlDB = "Select MAX(ID) as MID from [SaegeKorrektur] "
                    commandDB = New OleDbCommand(sqlDB, connProf)
                    readerDB = commandDB.ExecuteReader
                    If readerDB.HasRows Then
                        If readerDB.Read Then
                            Try
                                iNewID = CType(readerDB("MID"), Integer)
                            Catch ex As Exception
                                iNewID = 0
                            End Try
                            iNewID = iNewID + 1
                        End If
                    End If
                    readerDB.Close()

                    sqlDB = "Insert into [SaegeKorrektur] (ID,Bezeichnung) VALUES (" & iNewID & ",?)"
                    Try
                        commandDB = New OleDbCommand(sqlDB, connProf)
                        commandDB.Parameters.AddWithValue("@Bezeichnung", sBez)
                        commandDB.ExecuteNonQuery()
                    Catch ex1 As Exception
                        Try
                            sqlDB = "Insert into [SaegeKorrektur] (Bezeichnung) VALUES (?)"
                            commandDB = New OleDbCommand(sqlDB, connProf)
                            commandDB.Parameters.AddWithValue("@Bezeichnung", sBez)
                            commandDB.ExecuteNonQuery()
                        Catch ex As Exception
                            app.msgBoxComm(ex, "Error create !")
                        End Try

                    End Try

                End If
            End If

        Catch ex As Exception
            app.msgBoxComm(ex, "Error create !")
        End Try

        ' Reloads from the database through the stored adapter and rebinds the view so the grid
        ' shows the new row.
        Try
            Try
                dsSaegeKorrektur.Clear()
                adapSaegeKorr.Fill(dsSaegeKorrektur, sTableSaegeKorrektur)
            Catch ex As Exception
                app.msgBoxComm(ex, "Error fill dataset!")
            End Try

            dsSaegeKorr = dsSaegeKorrektur.Tables(sTableSaegeKorrektur).DefaultView
            grid.DataSource = dsSaegeKorr


            dsSaegeKorr.Sort = konvertsort
            grid.DataMember = ""
            grid.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deletes the database row whose ID is in the current grid row, after an OK confirmation; an
    ''' ID of 0 or less does nothing. The reload below runs in every case, including cancel.
    ''' </summary>
    Private Sub mnuPopUpDeleteLine_Click(sender As System.Object, e As System.EventArgs) Handles mnuPopUpDeleteLine.Click
        Try
            If grid.Columns.IndexOf("Bezeichnung") <> -1 Then
                Dim iId As Integer = 0
                Dim row As Integer = grid.Row


                iId = grid.Columns("ID").CellText(row)
                If iId > 0 Then
                    Dim msgRes As Microsoft.VisualBasic.MsgBoxResult = MsgBox("Delete ID=" & iId & " ?", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
                    If msgRes = MsgBoxResult.Ok Then
                        Dim sql As String
                        Try
                            sql = "Delete * from [SaegeKorrektur] where [ID]=" & iId
                            Dim cmd As OleDbCommand = New OleDbCommand(sql, connProf)
                            cmd.ExecuteNonQuery()
                        Catch ex As Exception
                            app.msgBoxComm(ex, "Error delete ID ! " & iId)
                        End Try

                    End If
                End If

            End If
        Catch ex As Exception

        End Try

        Try
            Try
                dsSaegeKorrektur.Clear()
                adapSaegeKorr.Fill(dsSaegeKorrektur, sTableSaegeKorrektur)
            Catch ex As Exception
                app.msgBoxComm(ex, "Error fill dataset!")
            End Try

            dsSaegeKorr = dsSaegeKorrektur.Tables(sTableSaegeKorrektur).DefaultView
            grid.DataSource = dsSaegeKorr


            dsSaegeKorr.Sort = konvertsort
            grid.DataMember = ""
            grid.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmKonvertData_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Pressing Enter here commits the grid's pending edit, which the grid reports through
            ' AfterColEdit.
            If e.KeyCode = Keys.Enter Then
                grid.UpdateData()
                grid.UpdateData()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sends a single-column UPDATE with the value as a parameter; the table name and WHERE text
    ''' are inserted as given. If the first attempt, which sends the value as a string, throws, the
    ''' attempt is repeated with typedValue's conversion; for example, "45" is then sent as the
    ''' Double 45. Returns True if either ExecuteNonQuery completes, even when no row matched,
    ''' because iAnz is not checked.
    ''' </summary>
    Friend Function updateAccess(conn As OleDbConnection, table As String, ByVal where As String, Column As String, val As String) As Boolean
        Dim bRet As Boolean = False
        Dim cmd As OleDbCommand
        Dim sUpd As String
        Dim iAnz As Integer

        Try
            ' An open failure here is reported, and the connection is checked again before each
            ' attempt below.
            If conn.State <> ConnectionState.Open Then
                conn.Open()
            End If
        Catch ex As Exception
            ProjNetProfil.app.msgBoxComm(ex, "Error update Table:" & table & "   Column:" & Column & "  Where:" & where)
        End Try
        sUpd = "Update " & table & " Set [" & Column & "]=? Where " & where
        Try
            If conn.State <> ConnectionState.Open Then
                conn.Open()
            End If
            cmd = New OleDbCommand(sUpd, conn)
            cmd.Parameters.AddWithValue("@val", val)
            iAnz = cmd.ExecuteNonQuery()
            bRet = True
        Catch ex As Exception
            Try
                If conn.State <> ConnectionState.Open Then
                    conn.Open()
                End If
                cmd = New OleDbCommand(sUpd, conn)
                cmd.Parameters.AddWithValue("@val", typedValue(val))
                iAnz = cmd.ExecuteNonQuery()
                bRet = True
            Catch ex2 As Exception
                ProjNetProfil.app.msgBoxComm(ex2, "Error update Table:" & table & "   Column:" & Column & "  Where:" & where)
            End Try

        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Converts edit text for the second update attempt. Text that parses as a Boolean ("true",
    ''' "False") becomes a Boolean, numeric text becomes a Double ("12" gives 12.0), and anything
    ''' else stays a string.
    ''' </summary>
    Private Function typedValue(val As String) As Object
        Dim bVal As Boolean
        If Boolean.TryParse(val, bVal) Then Return bVal
        If IsNumeric(val) Then Return CDbl(val)
        Return val
    End Function
End Class
