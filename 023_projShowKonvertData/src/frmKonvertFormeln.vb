' Shows the Formeln table of the konvert.mdb database in a grid and lets the user filter, edit,
' insert and delete rows. showKonvertData runs initFrm, which builds the connection, then
' refreshFrm, which builds the form resources, then refreshData, which loads the schema and rows
' into dsProdListe and binds its DefaultView to the grid. Filter-bar text is turned into a
' RowFilter on that view, so the database is not queried again. Cell edits, inserts and deletes go
' straight to the database through conn, keyed by Formelname, and the dataset is then refilled
' through adapProd. A user close only hides the form unless flagEnde is set.
Imports projNetMain
Imports System.Data.OleDb
Imports C1.Win.C1TrueDBGrid
Imports projStyleIcons

Friend Class frmKonvertFormeln
    ''' <summary>
    ''' RESName serves as the resource name, as the DataSet table name through qProdListe, and as
    ''' the fktName matched in resF_evUserFkt.
    ''' </summary>
    Private Const RESName As String = "KonvertFormeln"
    ''' <summary>
    ''' Only updateAccess receives sTabelle; the SELECT, INSERT and DELETE statements name Formeln
    ''' directly.
    ''' </summary>
    Private Const sTabelle As String = "Formeln"
    '
    Private qProdListe As String = RESName
    ''' <summary>
    ''' Empty until the first initFrm, which sets it to appPath\system\konvert.mdb and keeps it for
    ''' later calls.
    ''' </summary>
    Private prodFile As String = ""
    '
    Private WithEvents resF As clsFormRes
    Private resG As clsGridRes
    '
    Private conn As OleDbConnection
    Private dsProdListe As DataSet
    Private dsProdListView As DataView
    Private adapProd As OleDbDataAdapter
    Private cmdbuildProd As OleDbCommandBuilder

    '
    Private sFilterMark As String = " - "
    ''' <summary>
    ''' Formelname of the row as it was before the current cell edit, so an edit of the key column
    ''' can still find the record by its old value.
    ''' </summary>
    Private sEditKey As String = ""
    '

    Private Sub frmData_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' While flagEnde is False, a user close is cancelled and the form is only hidden, so
            ' the form object and its connection remain for the next showKonvertData.
            If Not flagEnde Then
                If e.CloseReason = CloseReason.UserClosing Then
                    e.Cancel = True
                    Me.Hide()
                    Exit Sub
                End If
            End If
        Catch ex As Exception

        End Try
        '
        Try
            ' On a real close, the connection, grid resources and form resources are released,
            ' each in its own Try so that one failure does not skip the rest.
            conn.Close()
        Catch ex As Exception

        End Try
        '
        Try
            Try
                ' resG was built with resF as an argument, so it is closed first, in reverse order
                ' of creation.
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
            ' Exit hides the form in the same way a user close does.
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub showKonvertData()
        Try
            ' Each step has its own Try, so the form is still shown and resized if initialisation
            ' fails.
            initFrm()
        Catch ex As Exception

        End Try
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
        ' edit konvert
        Try
            writeEditKonvert()
        Catch ex As Exception

        End Try

        Try
            If prodFile = "" Then
                ' Default database path, used when no file has been set.
                prodFile = appPath & "\system\konvert.mdb"
            End If
            If Not conn Is Nothing Then
                ' Any connection from an earlier show is disposed before a new one replaces it;
                ' the new one is only configured here and is opened later in refreshData.
                conn.Dispose()
            End If
            conn = New OleDbConnection
            '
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
        ' controls
        Try
            If Not resF Is Nothing Then
                resF.close()
                resF = Nothing
            End If
            ' The previous clsFormRes is closed before a new one is made, so repeated shows do not
            ' stack resource handlers.
            resF = New clsFormRes(Me, RESName, "KonvertData", Panel1, Nothing, False, Nothing, "", True, 0)
            ' F12 is mapped to the Ende subfunction under RESName, which resF_evUserFkt answers by
            ' closing the form.
            resF.setFktButtonText(Keys.F12, 0, "Ende", StyleIcons.DefIconNames.Exit, RESName, "Ende", False)
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try

        Try
            ' input !
            refreshData()
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try

    End Sub

    Private Sub refreshData()
        ' grid
        Try
            Dim tableKeys(0) As DataColumn
            '
            If Not resG Is Nothing Then
                ' Grid resources are released and the grid is unbound before the dataset it shows
                ' is replaced.
                resG.close()
                resG = Nothing
            End If
            grid.Enabled = False
            grid.DataSource = Nothing
            dsProdListView = Nothing
            '
            '
            If conn.State <> ConnectionState.Open Then
                ' Opened only if not already open; it then stays open, which the ExecuteNonQuery
                ' calls in the insert and delete handlers need.
                conn.Open()
            End If
            '
            If Not dsProdListe Is Nothing Then
                dsProdListe.Clear()
            End If
            '
            dsProdListe = New DataSet
            '
            Dim sqlwork As String
            sqlwork = "Select * from Formeln"
            ' 
            adapProd = New OleDbDataAdapter(sqlwork, conn)
            '
            Try
                ' FillSchema runs before Fill so the table takes the column types and keys of
                ' Formeln; a failure in either step is reported and loading continues.
                adapProd.FillSchema(dsProdListe, SchemaType.Mapped, qProdListe)
            Catch ex As Exception
                cBuild.msgBoxComm(ex, "Error Schema mapping !")
            End Try
            '
            Try
                adapProd.Fill(dsProdListe, qProdListe)
            Catch ex As Exception
                cBuild.msgBoxComm(ex, "Error fill dataset!")
            End Try
            '
            dsProdListView = dsProdListe.Tables(qProdListe).DefaultView
            '
            grid.DataSource = dsProdListView
            grid.DataMember = ""
            grid.Refresh()
            '
            Try
                ' Created after binding so that it works on the grid's actual columns.
                resG = New clsGridRes(resF, Me, grid, RESName, "KonvertData", True, True)
            Catch ex As Exception
            End Try
            '
            ' set filter-marks for all colums
            grid.Splits.Item(0).FilterBar = True
            ' With AllowFilter off, the grid does not filter by itself; grid_FilterChange builds
            ' the filter instead.
            grid.AllowFilter = False
            grid.Splits.Item(0).FilterBarStyle.BackColor = Color.Yellow
            grid.Splits.Item(0).FilterWatermarkStyle.BackColor = Color.Yellow


            Try
                Dim c As Object
                For Each c In grid.Columns
                    ' Every filter cell shows sFilterMark as its watermark; c is late-bound as
                    ' Object.
                    c.FilterWatermark = sFilterMark
                Next
            Catch ex As Exception

            End Try

            ' The grid stays disabled while it is reconfigured and is enabled at the end; rows can
            ' be added or removed only through the popup menu.
            grid.Enabled = False
            grid.Visible = True

            grid.AllowFilter = False
            grid.AllowAddNew = False
            grid.AllowDelete = False
            grid.Enabled = True
        Catch ex As Exception
            cBuild.msgBoxComm(ex, "Error Refresh DB-Data!")
        End Try
    End Sub

    Private Sub resF_errLine(ByVal e As projNetMain.clsFormRes.evErrLineArgs) Handles resF.errLine
        Try
            lblSPS.BackColor = e.backColor
            lblSPS.ForeColor = e.foreColor
        Catch ex As Exception

        End Try

        Try
            If e.bereich <> "" Then
                ' With an area set, the label shows for example "DB => failed"; with neither area
                ' nor text, the label is hidden.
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

    Private Sub resF_evUserFkt(ByRef e As projNetMain.clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static col As New Collection
        '
        '
        Try

            ' Only the button release acts, so one press does not fire twice.
            If Not e.buttonUp Then
                Exit Sub
            End If

        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try

        Try
            If e.fktName = RESName Then
                Select Case e.subFktName
                    Case "Ende"
                        ' Close goes through frmData_FormClosing, which hides the form unless
                        ' flagEnde is set.
                        Me.Close()

                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub grid_FilterChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles grid.FilterChange
        Try
            Dim s, u As String
            Dim c As C1DataColumn
            '
            s = ""
            For Each c In grid.Columns
                u = ""
                ' The conditions of all columns with filter text are joined with "and". For
                ' example, text "ab" in a String column X gives "X Like '%ab%'", and "5" in an
                ' Integer column Y gives "Convert(Y, 'System.String') Like '%5%'".
                u = escapeLikeValue(c.FilterText)
                '
                If u <> "" Then
                    If s <> "" Then
                        s = s & " and "
                    End If
                    If c.DataType.Name = "String" Then
                        If IsNumeric(u) Then
                            ' A String column whose filter text is numeric has its name wrapped in
                            ' brackets.
                            s = s & "[" & c.DataField & "] Like '%" & u & "%'"
                        Else
                            s = s & c.DataField & " Like '%" & u & "%'"
                        End If
                    Else
                        s = s & "Convert(" & c.DataField & ", 'System.String') Like '%" & u & "%'"
                    End If
                End If
            Next
            ' An empty string clears the filter, so the view shows all rows again.
            dsProdListView.RowFilter = s
            '
        Catch ex As Exception
            cApp.msgBoxComm(ex, "Filter Error!")
        End Try
    End Sub

    Private Sub grid_BeforeColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColEditEventArgs) Handles grid.BeforeColEdit
        Try
            ' Saves the key before the edit so grid_AfterColEdit can still find the record when
            ' Formelname itself is changed.
            sEditKey = grid.Columns("Formelname").CellText(grid.Row)
        Catch ex As Exception
            sEditKey = ""
        End Try
    End Sub

    Private Sub grid_AfterColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit
        Static beforeCall As Boolean = False
        '
        Try
            ' beforeCall blocks a nested call while an update and refill are running; it is reset
            ' at the end, because the inner Try catches all errors.
            If beforeCall Then
                Exit Sub
            End If
            '
        Catch ex As Exception

        End Try

        beforeCall = True
        Try
            '
            Dim sKey As String = ""
            Dim bm As Integer = grid.Row
            sKey = grid.Columns("Formelname").CellText(bm)
            If e.Column.DataColumn.DataField = "Formelname" Then
                ' When Formelname itself was edited, its cell already holds the new value, so the
                ' key saved before the edit is used.
                sKey = sEditKey
            End If
            If sKey <> "" Then
                ' Single quotes are doubled for the SQL literal, so O'Neil becomes 'O''Neil'. If
                ' updateAccess returns False, the dataset is refilled so the grid shows the stored
                ' values again.
                If Not updateAccess(conn, sTabelle, "Formelname='" & sKey.Replace("'", "''") & "'", e.Column.DataColumn.DataField, e.Column.DataColumn.Value.ToString) Then
                    Try
                        Try
                            dsProdListe.Clear()
                            adapProd.Fill(dsProdListe, qProdListe)
                        Catch ex As Exception
                            cBuild.msgBoxComm(ex, "Error fill dataset!")
                        End Try
                        dsProdListView = dsProdListe.Tables(qProdListe).DefaultView
                        grid.DataSource = dsProdListView
                        grid.DataMember = ""
                        grid.Refresh()
                    Catch ex As Exception

                    End Try
                End If
            End If
            '
        Catch ex As Exception
            cApp.msgBoxComm(ex, "Error update !")
        End Try

        beforeCall = False
    End Sub


    Private Sub mnuPopUpInsertLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpInsertLine.Click
        Try
            ' Acts only when the bound table has a Formelname column.
            If Not grid.Columns.IndexOf("Formelname") = -1 Then
                Dim s, sql As String
                Dim cmd As OleDbCommand
                '
                s = InputBox(cApp.resStr("New Formula:"))
                ' InputBox returns an empty string on Cancel, so nothing is inserted then.
                If s <> "" Then
                    '
                    s = Trim(s)
                    ' The ? placeholder is filled by position from the added parameter.
                    sql = "Insert into [Formeln] (Formelname) VALUES (?)"
                    cmd = New OleDbCommand(sql, conn)
                    cmd.Parameters.AddWithValue("Formelname", s)
                    cmd.ExecuteNonQuery()
                    '
                End If
            End If
        Catch ex As Exception
            cApp.msgBoxComm(ex, "Error create !")
        End Try
        '
        Try
            ' anzeige
            Try
                ' Clear and Fill reuse the existing table, so the schema from FillSchema is kept;
                ' this refill runs even if nothing was inserted.
                dsProdListe.Clear()
                ' neu einlesen
                adapProd.Fill(dsProdListe, qProdListe)
            Catch ex As Exception
                cBuild.msgBoxComm(ex, "Error fill dataset!")
            End Try
            '
            dsProdListView = dsProdListe.Tables(qProdListe).DefaultView
            '
            grid.DataSource = dsProdListView
            grid.DataMember = ""
            grid.Refresh()
            '
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpDeleteLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpDeleteLine.Click
        Try
            If Not grid.Columns.IndexOf("Formelname") = -1 Then
                Dim s, sql As String
                Dim cmd As OleDbCommand
                '
                s = ""
                Dim bm As Integer = grid.Row
                ' The key is taken from the current grid row; an empty key skips the delete.
                s = grid.Columns("Formelname").CellText(bm)
                If s <> "" Then
                    Dim sFra As MsgBoxResult
                    ' SystemModal keeps the confirmation in front; only Ok deletes.
                    sFra = MsgBox("Delete Formel=" & s & " ?", MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal)
                    If sFra = MsgBoxResult.Ok Then
                        ' delete
                        Try
                            '
                            sql = "Delete * from [Formeln] where [Formelname]=?"
                            cmd = New OleDbCommand(sql, conn)
                            cmd.Parameters.AddWithValue("Formelname", s)
                            cmd.ExecuteNonQuery()
                            '
                        Catch ex As Exception
                            cBuild.msgBoxComm(ex, "Error delete Formel ! " & s)
                        End Try
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        '
        Try
            ' anzeige
            Try
                ' Refills and rebinds after every delete attempt, including a cancel.
                dsProdListe.Clear()
                ' neu einlesen
                adapProd.Fill(dsProdListe, qProdListe)
            Catch ex As Exception
                cBuild.msgBoxComm(ex, "Error fill dataset!")
            End Try
            '
            dsProdListView = dsProdListe.Tables(qProdListe).DefaultView
            '
            grid.DataSource = dsProdListView
            grid.DataMember = ""
            grid.Refresh()
            '
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmKonvertFormeln_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Keyhandler for menu
        Try
            ' Enter commits the grid's pending cell edit to the bound view, which raises
            ' AfterColEdit and so writes the value to the database.
            If e.KeyCode = Keys.Enter Then
                ' speichere update ??
                grid.UpdateData()
                grid.UpdateData()
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
