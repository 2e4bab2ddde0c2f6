' Edits the Konvert table of an Access database through OleDb, shown in a C1 TrueDBGrid with a
' yellow filter bar. showKonvertData runs initFrm to build the connection, then refreshFrm to
' create the form resources, then refreshData to load the table, then showActive to apply the
' active-only filter and column locking. refreshData keeps the DataSet, its view and the adapter
' in fields. Cell edits, inserts and deletes then write straight to the database with commands and
' refill that same DataSet through the stored adapter. The checked state of mnuAktivOnOff drives
' both the row filter and whether the grid can be edited.
Option Explicit On
Imports ProjNetMain
Imports System.Data.OleDb

Friend Class frmSaegeAnKorr
    ''' <summary>
    ''' Used as the resource key for both resource objects, and compared with fktName in
    ''' resF_evUserFkt to pick out this form's function keys.
    ''' </summary>
    Private Const RESName As String = "KonvertProdData"
    Private Const konvertsort As String = "ID ASC"
    ''' <summary>
    ''' Database table that the ALTER, INSERT, DELETE and UPDATE statements target;
    ''' sTableKonvertdaten is only the DataTable name inside the DataSet.
    ''' </summary>
    Private Const sTabelle As String = "Konvert"
    Dim sTableKonvertdaten As String = "Konvertdaten"
    ''' <summary>
    ''' Empty until initFrm sets the default path; later calls keep whatever path is already stored.
    ''' </summary>
    Dim prodFile As String = ""
    Private WithEvents resF As ProjNetMain.clsFormRes
    Private resG As ProjNetMain.clsGridRes
    
    Private conn As OleDbConnection
    Private dsKovertdaten As DataSet
    Private dsKovertdatenView As DataView
    Private adaptKovertdaten As OleDbDataAdapter
   
    ''' <summary>
    ''' Watermark shown in every empty filter cell of the grid.
    ''' </summary>
    Dim sFilterMark As String = " - "
    ''' <summary>
    ''' When the user closes the window, the close is cancelled and the form is only hidden, so
    ''' showKonvertData can show it again with its state intact. For any other close reason it falls
    ''' through and closes the connection, then resG, then resF, each in its own Try so that one
    ''' failure does not skip the others.
    ''' </summary>
    Private Sub frmData_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Me.Hide()
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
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
    ''' <summary>
    ''' Hides the form, the same as the user-close path, so nothing is released.
    ''' </summary>
    Private Sub mnuExit_Click(sender As System.Object, e As System.EventArgs) Handles mnuExit.Click
        Try
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Public entry point. Each step has its own Try, so the form is still shown and sized even if
    ''' loading fails. showActive already runs inside initFrm, and runs again here once the form is
    ''' visible.
    ''' </summary>
    Public Sub showKonvertData()
        Try
            initFrm()
        Catch ex As Exception
        End Try
        Try
            Me.Show()
        Catch ex As Exception
        End Try
        Try
            showActive()
        Catch ex As Exception

        End Try
        Try
            app.resizeFrm(Me)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the connection on every call, closing any earlier one first. The new connection is
    ''' only configured here and is opened later, in refreshData.
    ''' </summary>
    Public Sub initFrm()
        Try

        Catch ex As Exception
        End Try
        Try
            ' The default database is konvert.mdb in the system folder under appPath.
            If (prodFile = "") Then
                prodFile = appPath & "\system\" & "konvert" & ".mdb"
            End If
            If (conn IsNot Nothing) Then
                conn.Close()
            End If
            conn = New OleDb.OleDbConnection
            conn.ConnectionString = getConnString(prodFile)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            refreshFrm()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try

        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub
    ''' <summary>
    ''' resF must be created before refreshData, because the grid resource object built there takes
    ''' resF as an argument. F12 is bound to the sub-function "Ende", which resF_evUserFkt handles
    ''' by closing the form.
    ''' </summary>
    Private Sub refreshFrm()
        Try

            If (resF IsNot Nothing) Then
                resF.close()
                resF = Nothing
            End If
            resF = New ProjNetMain.clsFormRes(Me, RESName, "Profilliste", Panel1)
            resF.setFktButtonText(Keys.F12, 0, "Ende", (app.getImageDef("Exit")), RESName, "Ende")
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            refreshData()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            ' Both menus start hidden and are shown only when GetTables lists a table of that
            ' name, compared in upper case. If the lookup throws, they stay hidden.
            mnuMacroliste.Visible = False
            mnuFormeln.Visible = False
            Dim table As DataTable
            Dim tablename As String
            table = modProfil.GetTables(conn)
            If (table IsNot Nothing) Then
                If (table.Rows.Count > 0) Then
                    For Each row As Object In table.Rows
                        tablename = row.Item("TABLE_NAME").ToString.ToUpper
                        If (tablename = "MACROKONVERTER") Then
                            mnuMacroliste.Visible = True
                        End If
                        If (tablename = "FORMELN") Then
                            mnuFormeln.Visible = True
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            showActive()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The While loop exists only so that Continue While can rerun the whole load after the ID
    ''' column has been added. The normal path leaves through Exit While after a single pass. The
    ''' grid is unbound and disabled while it reloads.
    ''' </summary>
    Private Sub refreshData()
        Dim kTable As String
        While (True)
            Try
                Dim keys(0) As DataColumn
                If (resG IsNot Nothing) Then
                    resG.close()
                    resG = Nothing
                End If
                grid.Enabled = False
                grid.DataSource = Nothing
                dsKovertdatenView = Nothing
                ' The connection opened here stays open, and the later commands in this form rely
                ' on it.
                If (conn.State <> ConnectionState.Open) Then
                    conn.Open()
                End If
                If (dsKovertdaten IsNot Nothing) Then
                    dsKovertdaten.Clear()
                End If


                ' A new DataSet is created on every load. FillSchema runs before Fill so that
                ' column types and keys come from the database. Each step has its own Try, so the
                ' fill is still tried if schema mapping fails.
                dsKovertdaten = New DataSet
                kTable = "Select * from Konvert"
                adaptKovertdaten = New OleDbDataAdapter(kTable, conn)
                Try
                    adaptKovertdaten.FillSchema(dsKovertdaten, SchemaType.Mapped, sTableKonvertdaten)
                Catch ex As Exception
                    app.msgBoxComm(ex, "Error Schema mapping !")
                End Try
                Try
                    adaptKovertdaten.Fill(dsKovertdaten, sTableKonvertdaten)
                Catch ex As Exception
                    app.msgBoxComm(ex, "Error fill dataset!")
                End Try

                ' Rows are sorted by ID ascending when the table has ID.
                dsKovertdatenView = dsKovertdaten.Tables(sTableKonvertdaten).DefaultView
                If dsKovertdatenView.Table.Columns.Contains("ID") Then
                    dsKovertdatenView.Sort = konvertsort
                End If

                grid.DataSource = dsKovertdatenView
                grid.DataMember = ""
                grid.Refresh()
                ' The grid resource object is created after binding so that it sees the loaded
                ' columns. If it fails, the error is ignored.
                Try
                    resG = New ProjNetMain.clsGridRes(resF, Me, grid, RESName, "KonvertData", True)
                Catch ex As Exception
                End Try

                ' The filter bar is shown here, but AllowFilter stays off until the ID check below
                ' has passed.
                grid.Splits(0).FilterBar = True
                grid.AllowFilter = False
                grid.Splits(0).FilterBarStyle.BackColor = Color.Yellow
                grid.Splits(0).FilterWatermarkStyle.BackColor = Color.Yellow
                Try
                    For Each colum As Object In grid.Columns
                        colum.FilterWatermark = sFilterMark
                    Next
                Catch ex As Exception
                End Try

                ' If the loaded table has no ID column, an autoincrement primary key ID is added
                ' to the database table, the user is told, and the loop reloads so the grid gets
                ' the new column. If the ALTER fails, the error is shown and loading goes on
                ' without a reload.
                Try
                    If (grid.Columns.IndexOf("ID") = -1) Then
                        Dim qry As String
                        Dim cmd As OleDbCommand
                        qry = "ALTER TABLE [" & sTabelle & "]" & " ADD [ID] AUTOINCREMENT PRIMARY KEY"
                        cmd = New OleDbCommand(qry, conn)
                        cmd.ExecuteNonQuery()
                        app.msgBoxComm("Column ID is missing!")
                        Continue While
                    End If
                Catch ex As Exception
                    app.msgBoxComm(ex, "Error add ID !")
                End Try
                ' Adding and deleting rows directly in the grid are turned off, so rows change
                ' only through the popup menu handlers.
                grid.Enabled = False
                grid.Visible = True
                grid.AllowFilter = True
                grid.AllowAddNew = False
                grid.AllowDelete = False
                grid.Enabled = True
                Try
                    ' Moves ID to the first column of the DataTable. A table without ID makes this
                    ' throw, and the error is ignored.
                    dsKovertdatenView.Table.Columns("ID").SetOrdinal(0)
                Catch ex As Exception
                End Try
                Try
                Catch ex As Exception
                End Try
            Catch ex As Exception
                app.msgBoxComm(ex, "Error Refresh DB-Data!")
            End Try
            Exit While
        End While
    End Sub

    ''' <summary>
    ''' The colours are always applied. The text becomes "bereich =&gt; meldetext" when bereich is
    ''' set; for example "DB" and "timeout" give "DB =&gt; timeout". When both are empty, the label
    ''' is hidden.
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

    ''' <summary>
    ''' Acts only when the button is released. Of this form's functions, only "Ende" is handled, and
    ''' it closes the form through Me.Close.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As ProjNetMain.clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static functions As Collection = New Collection
        Try
            If (Not e.buttonUp) Then Exit Sub
        Catch ex As Exception
            app.msgBoxComm(ex)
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
    ''' Builds the view's RowFilter from every grid column's filter text except AKTIV, joining the
    ''' parts with " and ". Each text goes through escapeLikeValue and is matched as a substring
    ''' with Like '%…%'. For string columns, numeric text puts the field name in brackets.
    ''' Non-string columns are converted to string first; for example, text 12 on an integer column
    ''' Menge gives "Convert(Menge, 'System.String') Like '%12%'".
    ''' </summary>
    Private Sub setFiler()
        Dim filter As String = ""
        Try
            filter = ""
            For Each col As C1.Win.C1TrueDBGrid.C1DataColumn In grid.Columns
                If (col.DataField.ToUpper <> "AKTIV") Then

                    Dim fText As String = ""
                    fText = col.FilterText
                    If (fText <> "") Then
                        If (filter <> "") Then
                            filter &= " and "
                        End If
                        fText = escapeLikeValue(fText)
                        If (col.DataType.Name = "String") Then
                            If (IsNumeric(fText)) Then
                                filter &= "[" & col.DataField & "] Like '%" & fText & "%'"
                            Else
                                filter &= col.DataField & " Like '%" & fText & "%'"
                            End If
                        Else
                            filter &= "Convert(" & col.DataField & ", 'System.String') Like '%" & fText & "%'"
                        End If
                    End If
                End If
            Next
          
            ' The Aktiv condition is added only when the table has an Aktiv column, because a
            ' missing column makes ColumnName throw and skips this block. With the menu unchecked,
            ' for example, "Bezeichnung Like '%ab%'" becomes "Bezeichnung Like '%ab%' and
            ' Aktiv=1".
            Try
                Dim colName As String = dsKovertdatenView.Table.Columns("Aktiv").ColumnName
                If (Not mnuAktivOnOff.Checked) Then
                    If (filter = "") Then
                        filter = "Aktiv=1"
                    Else
                        filter &= " and Aktiv=1"
                    End If
                End If
            Catch ex As Exception
            End Try
            ' An invalid expression throws here, and the message then shows the filter text that
            ' was built.
            dsKovertdatenView.RowFilter = filter
        Catch ex As Exception
            app.msgBoxComm(ex, "Filter Error! =>" & filter)
        End Try
    End Sub

    Private Sub grid_FilterChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles grid.FilterChange
        Try
            setFiler()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes each finished cell edit straight to the database. The static flag blocks re-entry
    ''' while an update runs, since the reload below rebinds the grid. If an ID cell was edited, the
    ''' row is found by its Bezeichnung, because the cell already holds the new ID; otherwise it is
    ''' found by ID. Empty ID text fails the Integer conversion and ends in the outer Catch. If
    ''' updateAccess fails, the DataSet is reloaded so the grid drops the rejected value.
    ''' </summary>
    Private Sub grid_AfterColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit
        Static err As Boolean = False
        Try
            If (err) Then Exit Sub
        Catch ex As Exception
        End Try
        ' Every exception below is caught, so the flag is always reset at the end.
        err = True
        Try
            Dim oneID As Integer = 0
            Dim akt As Integer = grid.Row
            Dim wCond As String = ""
            oneID = grid.Columns("ID").CellText(akt)
            If (e.Column.DataColumn.DataField.ToUpper = "ID") Then
                wCond = "Bezeichnung='" & Replace(grid.Columns("Bezeichnung").CellText(akt), "'", "''") & "'"
            Else
                wCond = "ID=" & oneID
            End If
            If (oneID > 0) Then

                If (Not updateAccess(conn, sTabelle, wCond, e.Column.DataColumn.DataField, e.Column.DataColumn.Value.ToString)) Then
                    Try

                        Try
                            dsKovertdaten.Clear()
                            adaptKovertdaten.Fill(dsKovertdaten, sTableKonvertdaten)
                        Catch ex As Exception
                            app.msgBoxComm(ex, "Error fill dataset!")
                        End Try

                        dsKovertdatenView = dsKovertdaten.Tables(sTableKonvertdaten).DefaultView
                        grid.DataSource = dsKovertdatenView
                        dsKovertdatenView.Sort = konvertsort
                        grid.DataMember = ""
                        grid.Refresh()
                    Catch ex As Exception

                    End Try
                End If
            End If
            Try
                If (e.Column.DataColumn.DataField.ToUpper = "AKTIV") Then
                    setFiler()
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            app.msgBoxComm(ex, "Error update !")
        End Try
        err = False
    End Sub

    ''' <summary>
    ''' Needs a Bezeichnung column. An empty or cancelled input writes nothing. A duplicate
    ''' description shows a message and exits before the refresh. The new ID is MAX(ID)+1, so a
    ''' maximum of 41 gives 42. In an empty table, MAX returns null, the conversion fails, newID
    ''' becomes 0 and then 1. If the insert with an explicit ID fails, it is retried without ID so
    ''' the database can assign one.
    ''' </summary>
    Private Sub mnuPopUpInsertLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpInsertLine.Click
        Try
            If (Not grid.Columns.IndexOf("Bezeichnung") = -1) Then
                Dim sBez As String = InputBox(app.resStr("New Description:"))
                If (sBez <> "") Then

                    Dim qry As String = ""
                    Dim newID As Integer = 1
                    Dim cmd As OleDbCommand
                    Dim reader As OleDbDataReader
                    qry = "Select * from [" & sTabelle & "] where Bezeichnung=?"
                    cmd = New OleDbCommand(qry, conn)
                    cmd.Parameters.AddWithValue("@Bezeichnung", sBez)
                    reader = cmd.ExecuteReader
                    If (reader.HasRows) Then
                        reader.Close()
                        app.msgBoxComm("Description " & sBez & " already declared!")
                        Exit Sub
                    End If
                    reader.Close()
                    qry = "Select MAX(ID) as MID from [" & sTabelle & "] "
                    cmd = New OleDbCommand(qry, conn)
                    reader = cmd.ExecuteReader

                    If (reader.HasRows) Then
                        If (reader.Read) Then
                            Try
                                newID = reader.Item("MID")
                            Catch ex As Exception
                                newID = 0
                            End Try
                            newID += 1
                        End If
                    End If
                    reader.Close()
                    qry = "Insert into [" & sTabelle & "] (ID,Bezeichnung) " & "VALUES (" & newID & ",?)"
                    Try
                        cmd = New OleDbCommand(qry, conn)
                        cmd.Parameters.AddWithValue("@Bezeichnung", sBez)
                        cmd.ExecuteNonQuery()
                    Catch ex As Exception
                        Try
                            qry = "Insert into [" & sTabelle & "] (Bezeichnung) " & "VALUES (?)"
                            cmd = New OleDbCommand(qry, conn)
                            cmd.Parameters.AddWithValue("@Bezeichnung", sBez)
                            cmd.ExecuteNonQuery()
                        Catch ex1 As Exception
                            app.msgBoxComm(ex1, "Error create !")
                        End Try
                    End Try

                End If
            End If
        Catch ex As Exception
            app.msgBoxComm(ex, "Error create !")
        End Try
        ' This refresh runs after every path except the duplicate exit. It clears the DataSet,
        ' refills it through the stored adapter, rebinds the grid and sorts again by ID. The
        ' delete handler and AfterColEdit use the same sequence.
        Try
            Try
                dsKovertdaten.Clear()
                adaptKovertdaten.Fill(dsKovertdaten, sTableKonvertdaten)
            Catch ex As Exception
                app.msgBoxComm(ex, "Error fill dataset!")
            End Try
            dsKovertdatenView = dsKovertdaten.Tables(sTableKonvertdaten).DefaultView
            grid.DataSource = dsKovertdatenView
            dsKovertdatenView.Sort = konvertsort
            grid.DataMember = ""
            grid.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the grid's current row by its ID, after an OK/Cancel confirmation. The IDs must be
    ''' positive. The data is reloaded afterwards whether or not anything was deleted.
    ''' </summary>
    Private Sub mnuPopUpDeleteLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpDeleteLine.Click
        Try
            If (Not grid.Columns.IndexOf("Bezeichnung") = -1) Then
                Dim oneID As Integer = 0
                Dim akt As Integer = grid.Row
                oneID = grid.Columns("ID").CellText(akt)
                If (oneID > 0) Then
                    Select Case MsgBox("Delete ID=" & oneID & " ?", MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal)
                        Case MsgBoxResult.Ok
                            Try
                                Dim qry As String
                                Dim cmd As OleDbCommand
                                qry = "Delete * from [" & sTabelle & "] where [ID]=" & oneID

                                cmd = New OleDbCommand(qry, conn)
                                cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                app.msgBoxComm(ex, "Error delete ID ! " & oneID)
                            End Try

                    End Select
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            Try
                dsKovertdaten.Clear()
                adaptKovertdaten.Fill(dsKovertdaten, sTableKonvertdaten)
            Catch ex As Exception
                app.msgBoxComm(ex, "Error fill dataset!")
            End Try
            dsKovertdatenView = dsKovertdaten.Tables(sTableKonvertdaten).DefaultView
            grid.DataSource = dsKovertdatenView
            dsKovertdatenView.Sort = konvertsort
            grid.DataMember = ""
            grid.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuAktivOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAktivOnOff.Click
        Try
            showActive(True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' With change set, the checked state is flipped first. The filter is then rebuilt from that
    ''' state. The Aktiv column is visible only when checked, and every display column is locked
    ''' when unchecked, so cells can be edited only in the show-all mode. Each step has its own Try,
    ''' so a missing Aktiv column skips only the visibility step.
    ''' </summary>
    Public Sub showActive(Optional ByVal change As Boolean = False)
        Try
            Try
                If (change) Then
                    mnuAktivOnOff.Checked = Not mnuAktivOnOff.Checked
                End If
            Catch ex As Exception
            End Try
            Try
                If (mnuAktivOnOff.Checked) Then
                    mnuAktivOnOff.Image = app.getImageDef("checked")
                Else
                    mnuAktivOnOff.Image = app.getImageDef("unchecked")
                End If
            Catch ex As Exception
            End Try
            Try
                setFiler()
            Catch ex As Exception
            End Try
            Try
                Dim sAktiv As String = dsKovertdatenView.Table.Columns("Aktiv").ColumnName
                If (mnuAktivOnOff.Checked) Then
                    grid.Splits(0).DisplayColumns("Aktiv").Visible = True
                Else
                    grid.Splits(0).DisplayColumns("Aktiv").Visible = False
                End If
            Catch ex As Exception
            End Try
            Try
                For Each col As C1.Win.C1TrueDBGrid.C1DisplayColumn In grid.Splits(0).DisplayColumns
                    col.Locked = Not mnuAktivOnOff.Checked
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enter pushes pending grid edits into the bound view.
    ''' </summary>
    Private Sub frmKonvertData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If (e.KeyCode = System.Windows.Forms.Keys.Enter) Then
                grid.UpdateData()
                grid.UpdateData()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Tries up to three forms of the UPDATE in turn and stops at the first that runs. These are a
    ''' single-quoted text literal, a parameter whose type comes from literalValue, and a
    ''' double-quoted literal. It returns True on that first success. Only when all three fail does
    ''' it show the error and return False. The table and where text are inserted as given; only the
    ''' column name is bracketed.
    ''' </summary>
    Friend Function updateAccess(ByVal conn As OleDbConnection, ByVal table As String, ByVal where As String, ByVal Column As String, ByVal val As String) As Boolean
        Dim result As Boolean = False
        Dim cmd As OleDbCommand
        Dim qry As String
        Dim affected As Integer
        Try
            If (conn.State <> ConnectionState.Open) Then
                conn.Open()
            End If
        Catch ex As Exception
            app.msgBoxComm(ex, "Error update Table:" & table & "   Column:" & Column & "  Where:" & where)
        End Try
        Try
            ' Single quotes are doubled, so O'Neil becomes 'O''Neil'. If the provider rejects a
            ' text literal for the column, the parameter form below is tried.
            qry = "Update " & table & " Set [" & Column & "]='" & Replace(val, "'", "''") & "' Where " & where
            If (conn.State <> ConnectionState.Open) Then
                conn.Open()
            End If
            cmd = New OleDbCommand(qry, conn)
            affected = cmd.ExecuteNonQuery()
            result = True
        Catch ex As Exception
            Try
                qry = "Update " & table & " Set [" & Column & "]=? Where " & where
                If (conn.State <> ConnectionState.Open) Then
                    conn.Open()
                End If
                cmd = New OleDbCommand(qry, conn)
                cmd.Parameters.AddWithValue("@val", literalValue(val))
                affected = cmd.ExecuteNonQuery()
                result = True
            Catch ex1 As Exception
                Try
                    ' Last attempt: embedded double quotes are doubled inside a double-quoted
                    ' literal.
                    qry = "Update " & table & " Set [" & Column & "]=""" & Replace(val, """", """""") & """ Where " & where
                    If (conn.State <> ConnectionState.Open) Then
                        conn.Open()
                    End If
                    cmd = New OleDbCommand(qry, conn)
                    affected = cmd.ExecuteNonQuery()
                    result = True
                Catch ex2 As Exception
                    app.msgBoxComm(ex2, "Error update Table:" & table & "   Column:" & Column & "  Where:" & where)
                End Try
            End Try
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Turns edit text into a typed parameter value. Numbers are tried first with the invariant
    ''' culture, so "3.5" becomes the Double 3.5 and "1" becomes 1.0 rather than True. "true"
    ''' becomes a Boolean. NumberStyles.Float allows no thousands separators, so "1,000" falls
    ''' through both parses and stays a string.
    ''' </summary>
    Private Function literalValue(ByVal val As String) As Object
        Dim d As Double
        Dim b As Boolean
        If (Double.TryParse(val, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d)) Then Return d
        If (Boolean.TryParse(val, b)) Then Return b
        Return val
    End Function
End Class
