''' <summary>
''' Shows the rows of the MacroKonverter table from an Access database file in a grid, and lets the
''' user filter, edit, insert and delete them. showKonvertData calls initFrm, which builds the
''' connection and then refreshFrm. refreshFrm creates the form resource object and calls
''' refreshData, which loads schema and rows into a DataSet and binds the grid to its default view.
''' Cell edits, inserts and deletes go straight to the database through the one shared connection;
''' inserts, deletes and failed edits then reload the DataSet with the same adapter. A close by the
''' user only hides the form, so the connection and resource objects stay alive until the form
''' closes for another reason.
''' </summary>
Friend Class frmKonvertMacros
    Private Const RESName As String = "KonvertMacros"
    Private Const sTabelle As String = "MacroKonverter"
    ''' <summary>
    ''' Name of the DataTable inside dsProdListe. FillSchema, Fill and every Tables(qProdListe)
    ''' lookup must use this same name.
    ''' </summary>
    Private qProdListe As String = RESName
    ''' <summary>
    ''' Left empty, it is set on the first initFrm to konvert.mdb in the application's system folder
    ''' and kept after that.
    ''' </summary>
    Private prodFile As String = ""

    Private WithEvents resF As ProjNetMain.clsFormRes
    Private resG As ProjNetMain.clsGridRes

    Private conn As OleDb.OleDbConnection

    Private dsProdListe As DataSet
    Private dsProdListView As DataView
    Private adapProd As OleDb.OleDbDataAdapter
    Private cmdbuildProd As OleDb.OleDbCommandBuilder

    ''' <summary>
    ''' Watermark text that refreshData puts into every filter-bar cell.
    ''' </summary>
    Private sFilterMark As String = " - "

    Private Sub frmData_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' A close by the user is turned into a hide, so showKonvertData can show the form
            ' again later. Only other close reasons reach the cleanup below.
            If (e.CloseReason = CloseReason.UserClosing) Then
                e.Cancel = True
                Me.Hide()
                Return
            End If
        Catch ex As Exception

        End Try

        Try
            ' The connection and each resource object are closed in separate Try blocks, so one
            ' failure does not skip the rest. For example, conn is still Nothing if initFrm never
            ' ran.
            conn.Close()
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

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            ' Hides the form rather than closing it, the same as a close by the user.
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub showKonvertData()
        'create frm
        Try
            ' initFrm runs on every show, so each show rebuilds the connection and reloads the
            ' grid from the file.
            initFrm()
        Catch ex As Exception

        End Try

        'show frm
        Try
            Me.Show()
        Catch ex As Exception

        End Try
        Try
            cBuild.resizeFrm(Me)
        Catch ex As Exception

        End Try

    End Sub

    Public Sub initFrm()
        Try
            ' Runs before the connection is built, and any failure is ignored.
            writeEditKonvert()
        Catch ex As Exception

        End Try

        Try
            If (prodFile = "") Then
                prodFile = appPath & "\system\konvert.mdb"
            End If
            ' The old connection is closed before it is replaced, because initFrm can run many
            ' times. The new connection is not opened here; refreshData opens it.
            If Not (conn Is Nothing) Then
                conn.Close()
            End If
            conn = New System.Data.OleDb.OleDbConnection
            conn.ConnectionString = getConString(prodFile)
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try


        Try
            refreshFrm()
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try
        Try

        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub refreshFrm()
        Try
            ' refreshFrm runs on every initFrm, so any earlier resource object is closed before a
            ' new one is made.
            If Not (resF Is Nothing) Then
                resF.close()
                resF = Nothing
            End If
            resF = New ProjNetMain.clsFormRes(Me, RESName, "DRE", Panel1, Nothing, False, Nothing, "", True, 0)
            ' Registers F12 under function name RESName with sub-function "Ende". resF_evUserFkt
            ' matches this pair and closes the form.
            resF.setFktButtonText(System.Windows.Forms.Keys.F12, 0, "Ende", ImageList3.Images("Exit"), RESName, "Ende", False)

        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try

        Try
            ' Runs after resF exists, because refreshData passes resF to the grid resource
            ' constructor.
            refreshData()
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try

    End Sub

    Private Sub refreshData()
        ' The loop normally runs once and leaves at the Exit While. It repeats only after the ID
        ' column has been added, so the table is reloaded with that new column.
        While True
            Dim qCreate As String
            Dim aPrimaryKey(0) As DataColumn
            Try
                If Not (resG Is Nothing) Then
                    resG.close()
                    resG = Nothing
                End If

                'delete dataset
                grid.Enabled = False
                ' The grid is detached from the old view before the DataSet behind it is replaced.
                grid.DataSource = Nothing
                dsProdListView = Nothing
                ' The connection is opened here and left open. The insert, delete and edit
                ' handlers run their commands on it and never open it themselves.
                If (conn.State <> ConnectionState.Open) Then
                    conn.Open()
                End If
                If Not (dsProdListe Is Nothing) Then
                    dsProdListe.Clear()
                End If
                'create table
                dsProdListe = New DataSet
                qCreate = "Select * from MacroKonverter"
                adapProd = New OleDb.OleDbDataAdapter(qCreate, conn)


                Try
                    ' FillSchema runs before Fill so the DataTable takes its column types and key
                    ' from the database. Errors are shown, but loading goes on.
                    adapProd.FillSchema(dsProdListe, SchemaType.Mapped, qProdListe)
                Catch ex As Exception
                    cBuild.msgBoxComm(ex, "Error Schema mapping !")
                End Try
                Try
                    adapProd.Fill(dsProdListe, qProdListe)
                Catch ex As Exception
                    cBuild.msgBoxComm(ex, "Error fill dataset!")
                End Try

                ' If both FillSchema and Fill failed, this lookup fails and the outer catch
                ' reports it.
                dsProdListView = dsProdListe.Tables(qProdListe).DefaultView
                grid.DataSource = dsProdListView
                grid.DataMember = ""
                grid.Refresh()

                Try
                    resG = New ProjNetMain.clsGridRes(resF, Me, grid, RESName, "DRE", True, True)
                Catch ex As Exception

                End Try

                ' The filter bar is made visible, but filtering stays off until the ID check below
                ' has passed.
                grid.Splits.Item(0).FilterBar = True
                grid.AllowFilter = False
                grid.Splits.Item(0).FilterBarStyle.BackColor = Color.Yellow
                grid.Splits.Item(0).FilterWatermarkStyle.BackColor = Color.Yellow

                Try
                    For Each col In grid.Columns
                        col.FilterWatermark = sFilterMark
                    Next col
                Catch ex As Exception

                End Try

                Try
                    ' If the table has no ID column, one is added as an autoincrement primary key,
                    ' the user is told, and the loop starts again to reload. The edit, insert and
                    ' delete code all depend on ID.
                    If grid.Columns.IndexOf("ID") = -1 Then
                        Dim qUpdate As String = "ALTER TABLE [MacroKonverter] ADD [ID] AUTOINCREMENT PRIMARY KEY"
                        Dim commandUpd As New OleDb.OleDbCommand(qUpdate, conn)
                        commandUpd.ExecuteNonQuery()
                        cApp.msgBoxComm("Column ID is missing!")
                        Continue While
                    End If
                Catch ex As Exception
                    cBuild.msgBoxComm(ex, "Error add ID !")
                End Try


                grid.Enabled = False
                grid.Visible = True
                grid.AllowFilter = True
                grid.AllowAddNew = False
                grid.AllowDelete = False


                grid.Enabled = True

                Try
                    ' Moves ID to the first column. Errors are ignored.
                    dsProdListView.Table.Columns("ID").SetOrdinal(0)
                Catch ex As Exception

                End Try
                Try

                Catch ex As Exception

                End Try

            Catch ex As Exception
                cBuild.msgBoxComm(ex, "Error Refresh DB-Data!")
            End Try
            Exit While
        End While

    End Sub

    ''' <summary>
    ''' Shows the resource object's status messages in lblSPS using the colours from the event. A
    ''' non-empty bereich is put in front as "bereich =&gt; meldetext". The label is hidden when
    ''' both are empty.
    ''' </summary>
    Private Sub resF_errLine(ByVal e As ProjNetMain.clsFormRes.evErrLineArgs) Handles resF.errLine
        Try
            lblSPS.BackColor = e.backColor
            lblSPS.ForeColor = e.foreColor
        Catch ex As Exception

        End Try

        Try
            If (e.bereich <> "") Then
                lblSPS.Text = e.bereich & " => " & e.meldetext
                lblSPS.Visible = True
            Else
                If (e.meldetext = "") Then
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
        Static lFktAction As New Collection
        Try
            ' Press events return early, so a function key acts only when it is released.
            If Not (e.buttonUp) Then Return
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try

        Try
            If (e.fktName = RESName) Then
                Select Case e.subFktName
                    Case "Ende"
                        Me.Close()

                    Case Else
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds a RowFilter from the filter-bar cells, joining the non-empty ones with "and". Each
    ''' cell matches as a substring through Like '%text%'. Non-string columns are first converted to
    ''' strings. For example, "ab" on Macro plus "3" on ID gives "Macro Like '%ab%' and Convert(ID,
    ''' 'System.String') Like '%3%'", so the ID filter matches 3, 13 and 30.
    ''' </summary>
    Private Sub grid_FilterChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles grid.FilterChange

        Dim sFilter As String

        Try
            Dim f As String

            sFilter = ""
            'create filter
            Dim col As C1.Win.C1TrueDBGrid.C1DataColumn

            For Each col In grid.Columns
                f = ""
                f = col.FilterText
                If (f <> "") Then
                    If (sFilter <> "") Then
                        sFilter = sFilter & " and "
                    End If
                    ' On string columns, a numeric filter text puts the field name in brackets;
                    ' other text uses the bare field name.
                    If (col.DataType.Name = "String") Then
                        If IsNumeric(f) Then
                            sFilter = sFilter & "[" & col.DataField & "] Like '%" & escapeLikeValue(f) & "%'"
                        Else
                            sFilter = sFilter & "" & col.DataField & " Like '%" & escapeLikeValue(f) & "%'"
                        End If
                    Else
                        sFilter = sFilter & "Convert(" & col.DataField & ", 'System.String') Like '%" & escapeLikeValue(f) & "%'"
                    End If
                End If
            Next col
            ' An empty filter shows all rows again.
            dsProdListView.RowFilter = sFilter

        Catch ex As Exception
            cApp.msgBoxComm(ex, "Filter Error!")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the edited cell back to the database by itself, finding the row by the ID shown in
    ''' the grid's current row.
    ''' </summary>
    Private Sub grid_AfterColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit

        Try
            Dim id As Integer = 0
            Dim iCurr As Integer = grid.Row
            ' CellText is converted to Integer here. Empty or non-numeric text throws, and the
            ' outer catch reports it.
            id = grid.Columns("ID").CellText(iCurr)

            If (id > 0) Then

                ' The DataSet is reloaded only when updateAccess returns False, so the grid then
                ' shows the stored data again instead of the edit.
                If (updateAccess(conn, sTabelle, "ID=" & id, e.Column.DataColumn.DataField, e.Column.DataColumn.Value.ToString) = False) Then
                    Try
                        Try
                            dsProdListe.Clear()
                            adapProd.Fill(dsProdListe, qProdListe)
                        Catch ex As Exception
                            cBuild.msgBoxComm(ex, "Error fill dataset!")
                        End Try

                        dsProdListView = dsProdListe.Tables(qProdListe).DefaultView
                        grid.DataSource = dsProdListView
                        ' After a reload the rows are sorted by ID descending, newest first,
                        ' unlike the unsorted first load.
                        dsProdListView.Sort = "ID DESC"
                        grid.DataMember = ""
                        grid.Refresh()
                    Catch ex As Exception

                    End Try

                End If
            End If

        Catch ex As Exception
            cApp.msgBoxComm(ex, "Error update !")
        End Try

    End Sub

    Private Sub mnuPopUpInsertLine_Click(sender As Object, e As EventArgs) Handles mnuPopUpInsertLine.Click
        Try
            ' Needs a Macro column. InputBox returns "" on Cancel, and that also ends the insert.
            If (grid.Columns.IndexOf("Macro") = -1) Then
                Exit Try
            End If
            Dim macro As String = InputBox("New Macro:")
            If (macro = "") Then
                Exit Try
            End If

            Dim qInsert As String = ""
            ' The next ID is MAX(ID)+1. On an empty table MAX gives DBNull, the conversion throws,
            ' id becomes 0 and then 1. With a highest ID of 41, the new row gets 42.
            Dim id As Integer = 1
            qInsert = "Select MAX(ID) as MID from [MacroKonverter] "
            Dim commandId As New OleDb.OleDbCommand(qInsert, conn)
            Dim readerId As OleDb.OleDbDataReader = commandId.ExecuteReader
            If (readerId.HasRows) Then
                If (readerId.Read()) Then
                    Try
                        id = readerId("MID")
                    Catch ex As Exception
                        id = 0
                    End Try
                    id += 1
                End If
            End If
            readerId.Close()

            ' First tries to insert with an explicit ID. If the database rejects it, the insert is
            ' repeated without ID so the database assigns one. The macro text always goes in as a
            ' parameter.
            qInsert = "Insert into [MacroKonverter] (ID,Macro) VALUES (" & id & ",?)"
            Try
                Dim commandIns As New OleDb.OleDbCommand(qInsert, conn)
                commandIns.Parameters.AddWithValue("@Macro", macro)
                commandIns.ExecuteNonQuery()
            Catch ex As Exception
                Try ' Insert auto increment ID
                    qInsert = "Insert into [MacroKonverter] (Macro) VALUES (?)"
                    Dim commandIns As New OleDb.OleDbCommand(qInsert, conn)
                    commandIns.Parameters.AddWithValue("@Macro", macro)
                    commandIns.ExecuteNonQuery()
                Catch ex1 As Exception
                    cApp.msgBoxComm(ex1, "Error create !")
                End Try
            End Try
        Catch ex As Exception
            cApp.msgBoxComm(ex, "Error create !")
        End Try

        Try

            ' The reload runs whether the insert worked or not, so the new row shows at the top
            ' under the descending sort.
            Try
                dsProdListe.Clear()
                adapProd.Fill(dsProdListe, qProdListe)
            Catch ex As Exception
                cBuild.msgBoxComm(ex, "Error fill dataset!")
            End Try

            dsProdListView = dsProdListe.Tables(qProdListe).DefaultView
            grid.DataSource = dsProdListView
            dsProdListView.Sort = "ID DESC"
            grid.DataMember = ""
            grid.Refresh()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuPopUpDeleteLine_Click(sender As Object, e As EventArgs) Handles mnuPopUpDeleteLine.Click
        Try
            ' Delete checks for a Bezeichnung column, not Macro, before doing anything.
            If (grid.Columns.IndexOf("Bezeichnung") = -1) Then
                Exit Try
            End If
            Dim iCurr As Integer = grid.Row

            Dim id As Integer = 0
            id = grid.Columns("ID").CellText(iCurr)
            If (id > 0) Then
                ' Asks for confirmation in a system-modal box; only OK deletes the row.
                If MsgBox("Delete ID=" & id & " ?", vbSystemModal + vbOKCancel) = vbOK Then

                    Try
                        Dim qDelete As String = "Delete * from [MacroKonverter] where [ID]=" & id
                        Dim commandDelete As New OleDb.OleDbCommand(qDelete, conn)
                        commandDelete.ExecuteNonQuery()
                    Catch ex As Exception
                        cBuild.msgBoxComm(ex, "Error delete ID ! " & id)
                    End Try
                End If
            End If
        Catch ex As Exception

        End Try

        Try

            Try
                ' The reload runs after any delete attempt, including a cancelled one.
                dsProdListe.Clear()
                adapProd.Fill(dsProdListe, qProdListe)
            Catch ex As Exception
                cBuild.msgBoxComm(ex, "Error fill dataset!")
            End Try

            dsProdListView = dsProdListe.Tables(qProdListe).DefaultView
            grid.DataSource = dsProdListView
            dsProdListView.Sort = "ID DESC"
            grid.DataMember = ""
            grid.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmKonvertMacros_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' Pressing Return pushes the grid's pending cell edit into the bound data.
            If (e.KeyCode = Keys.Return) Then
                grid.UpdateData()
                grid.UpdateData()

            End If
        Catch ex As Exception

        End Try

    End Sub
End Class
