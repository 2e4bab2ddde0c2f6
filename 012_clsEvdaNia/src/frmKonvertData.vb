' Shows the Konvert table of an OLE DB database in a grid and lets the user filter, edit single
' cells, insert and delete rows, and open two related forms. A call to showKonvertData runs
' initFrm, which opens a new connection and calls refreshFrm; refreshFrm rebuilds clsFormRes and
' then calls refreshData, which fills dsProdListe, binds dsProdListView to the grid and wraps the
' grid in clsGridRes. The edit, insert and delete handlers reuse the shared conn, adapProd and
' dsProdListe that refreshData sets, refilling the same data set after each change. showActive and
' setFiler work together on the Aktiv column to choose between a locked view of active rows only
' and an editable view of all rows. Closing the form by the user only hides it, so the same
' instance is shown again later.
Imports System.Data.OleDb
Imports c1.win.c1truedbgrid
Imports ProjNetMain

Partial Friend Class frmKonvertData
    ''' <summary>
    ''' Used as the resource name for clsFormRes and clsGridRes and also compared with e.fktName in
    ''' resF_evUserFkt, so the F12 "Ende" button is recognised only while these match.
    ''' </summary>
    Private Const RESName As String = "KonvertProdData"
    ''' <summary>
    ''' Applied to the view after every fill; refreshData applies it only when an ID column exists
    ''' and otherwise adds that column first.
    ''' </summary>
    Private Const konvertsort As String = "ID ASC"
    ''' <summary>
    ''' Table name handed to updateAccess for cell edits; the SQL elsewhere in this form names
    ''' [Konvert] literally.
    ''' </summary>
    Private Const sTabelle As String = "Konvert"
    ''' <summary>
    ''' Name of the DataTable inside dsProdListe; FillSchema, Fill and every Tables(...) lookup use
    ''' it, so they must all agree.
    ''' </summary>
    Private qProdListe As String = "Konvertdaten"
    ''' <summary>
    ''' Stays empty until initFrm first runs and sets it to system\konvert.mdb under appPath; the
    ''' path is then kept for later calls.
    ''' </summary>
    Dim prodFile As String = ""
    ''' <summary>
    ''' Declared WithEvents so the errLine and evUserFkt handlers below are connected; refreshFrm
    ''' replaces it on each refresh.
    ''' </summary>
    Private WithEvents resF As clsFormRes
    Private resG As clsGridRes
    ' data-definitions
    Dim conn As OleDbConnection
    ' Dataset
    Dim dsProdListe As DataSet
    ''' <summary>
    ''' The grid is bound to this view rather than to the table, so the RowFilter from setFiler and
    ''' the ID sort decide what is displayed.
    ''' </summary>
    Dim dsProdListView As DataView
    ''' <summary>
    ''' Kept after refreshData so that the edit, insert and delete handlers can refill the data set
    ''' with the same select.
    ''' </summary>
    Dim adapProd As OleDbDataAdapter
    Dim cmdbuildProd As OleDbCommandBuilder


    ''' <summary>
    ''' Watermark text placed in every empty filter-bar cell.
    ''' </summary>
    Private sFilterMark As String = " - "


    ''' <summary>
    ''' Created once in the constructor; mnuMacroliste_Click shows this same instance each time.
    ''' </summary>
    Dim fKonvertMacros As frmKonvertMacros

    Dim fKonvertFormeln As frmKonvertFormeln

    ''' <summary>
    ''' Initialisierung Form
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        Try
            ' A failure here is swallowed and leaves the field Nothing, so the later menu call
            ' throws and is reported by the handler's Catch.
            fKonvertFormeln = New frmKonvertFormeln()
        Catch ex As Exception

        End Try

        Try
            fKonvertMacros = New frmKonvertMacros()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmData_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' A user close is cancelled and turned into Hide, which keeps the connection and data
            ' alive for the next showKonvertData; other close reasons fall through and release
            ' conn, resG and resF.
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Me.Hide()
                Return
            End If
        Catch ex As Exception

        End Try
        Try
            ' conn is Nothing if initFrm never ran; the exception is swallowed so that resG and
            ' resF are still closed.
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
            ' Hides the form just like a user close, keeping the connection open.
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each step has its own Try so that a failure, such as a broken connection, still lets the
    ''' form appear; showActive runs after Show to reapply the Aktiv filter and column locks to the
    ''' freshly loaded view.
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
            Call cBuild.resizeFrm(Me)

            Exit Sub
        Catch ex As Exception

        End Try
    End Sub

    Public Sub initFrm()
        Try
            ' Runs before the connection is built; any error from it is ignored.
            writeEditKonvert()
        Catch ex As Exception

        End Try
        Try
            If prodFile = "" Then
                prodFile = appPath & "\system\konvert.mdb"
            End If

            ' Connection 
            If Not conn Is Nothing Then conn.Close()
            ' Any earlier connection is closed and replaced, so repeated calls to showKonvertData
            ' do not leave connections open; the string comes from getConString for the file path.
            conn = New OleDbConnection
            conn.ConnectionString = getConString(prodFile)

        Catch ex As Exception
            Call cBuild.msgBoxComm(ex)
        End Try


        Try
            refreshFrm()
        Catch ex As Exception
            Call cBuild.msgBoxComm(ex)
        End Try

        Try
            Exit Sub
        Catch ex As Exception
            Call cBuild.msgBoxComm(ex)
        End Try

    End Sub

    ''' <summary>
    ''' resF must exist before refreshData runs, because clsGridRes is constructed with resF.
    ''' </summary>
    Private Sub refreshFrm()
        ' Define Function- and Navigation-Buttons
        Try
            ' The previous instance is closed and released before a new one is bound to Panel1
            ' under RESName.
            If Not resF Is Nothing Then
                resF.Close()
                resF = Nothing
            End If
            resF = New clsFormRes(Me, RESName, _
                    "DRE", _
                    Panel1, _
                    Nothing, _
                    False, _
                    Nothing, _
                    "", _
                    True, _
                    0)

            ' Registers F12 as "Ende" under RESName; a button-up on it reaches resF_evUserFkt with
            ' subFktName "Ende" and closes the form.
            resF.setFktButtonText(Keys.F12, ENABLE.AKTIV, "Ende", ImageList3.Images("Exit"), RESName, "Ende", False)

        Catch ex As Exception
            Call cBuild.msgBoxComm(ex)
        End Try

        Try
            ' Refresh Data
            refreshData()
        Catch ex As Exception
            Call cBuild.msgBoxComm(ex)
        End Try
        Try
            ' Reapplies the Aktiv filter, column visibility and locks to the view just created by
            ' refreshData.
            showActive()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub refreshData()
        ' The loop normally runs once and leaves through Exit Do at its end; only Continue Do
        ' after adding a missing ID column runs the whole load again, so the grid picks up the new
        ' column.
        Do ' Reset Grid-Parameters

            ' Parameters
            Dim sSQL As String

            ' exception
            Try
                Dim keys(0) As DataColumn
                If Not resG Is Nothing Then
                    resG.close()
                    resG = Nothing
                End If
                ' The grid is disabled and unbound while the data set is replaced, so it does not
                ' keep working on the old view.
                grid.Enabled = False
                grid.DataSource = Nothing
                dsProdListView = Nothing

                ' Open Connection
                If conn.State <> ConnectionState.Open Then conn.Open()

                ' Clear existing DataSets
                If Not dsProdListe Is Nothing Then dsProdListe.Clear()

                ' Create New DataSets
                dsProdListe = New DataSet()

                sSQL = "Select * from Konvert"
                adapProd = New OleDbDataAdapter(sSQL, conn)

                Try
                    ' FillSchema runs before Fill so the DataTable takes its column types and key
                    ' from the database; a failure is reported and loading goes on.
                    adapProd.FillSchema(dsProdListe, SchemaType.Mapped, qProdListe)

                Catch ex As Exception
                    Call cBuild.msgBoxComm(ex, "Error Schema mapping !")
                End Try

                Try
                    adapProd.Fill(dsProdListe, qProdListe)
                Catch ex As Exception
                    Call cBuild.msgBoxComm(ex, "Error fill dataset!")
                End Try

                dsProdListView = dsProdListe.Tables(qProdListe).DefaultView
                ' The sort is set only when ID exists, because sorting on a missing column would
                ' throw.
                If dsProdListe.Tables(qProdListe).Columns.Contains("ID") Then dsProdListView.Sort = konvertsort

                grid.DataSource = dsProdListView
                grid.DataMember = ""
                grid.Refresh()


                Try
                    ' Any failure to create the grid wrapper is ignored and resG stays Nothing.
                    resG = New clsGridRes(resF, Me, grid, RESName, "DRE", True, True)

                Catch ex As Exception
                End Try

                ' The filter bar is shown now, but filtering stays off until the grid settings
                ' further down turn AllowFilter on again.
                grid.Splits(0).FilterBar = True

                grid.AllowFilter = False

                grid.Splits(0).FilterBarStyle.BackColor = Color.Yellow
                grid.Splits(0).FilterWatermarkStyle.BackColor = Color.Yellow

                Try
                    For Each objColumn In grid.Columns

                        objColumn.FilterWatermark = sFilterMark
                    Next
                Catch ex As Exception

                End Try

                Try


                    ' 20.10.09
                    ' Add ID column if missing (old structure)
                    If grid.Columns.IndexOf("ID") = -1 Then
                        ' Adds an autoincrement primary key ID to a table that lacks one, shows a
                        ' message and then reloads through Continue Do; if the ALTER throws, the
                        ' Catch reports it and loading goes on without ID, so the loop cannot
                        ' repeat.
                        Dim strSql = "ALTER TABLE [Konvert] ADD [ID] AUTOINCREMENT PRIMARY KEY"
                        Dim cmd As OleDbCommand = New OleDbCommand(strSql, conn)
                        cmd.ExecuteNonQuery()
                        cApp.msgBoxComm("Column ID is missing!")
                        Continue Do
                    End If

                Catch ex As Exception
                    Call cBuild.msgBoxComm(ex, "Error add ID !")
                End Try

                ' New and deleted rows cannot be made in the grid itself; they go only through the
                ' popup menu handlers below.
                grid.Enabled = False
                grid.Visible = True
                grid.AllowFilter = True
                grid.AllowAddNew = False
                grid.AllowDelete = False
                grid.Enabled = True

                Try
                    ' Moves ID to the first column; when there is no ID column the exception is
                    ' ignored.
                    dsProdListView.Table.Columns("ID").SetOrdinal(0)


                Catch ex As Exception

                End Try


                Try


                Catch ex As Exception

                End Try


            Catch ex As Exception
                Call cBuild.msgBoxComm(ex, "Error Refresh DB-Data!")
            End Try

            Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' With bereich "A" and meldetext "B" the label reads "A =&gt; B"; with an empty bereich it
    ''' shows meldetext alone, and it is hidden when both are empty.
    ''' </summary>
    Private Sub resF_errLine(ByVal e As clsFormRes.evErrLineArgs) Handles resF.errLine
        Try
            lblSPS.BackColor = e.backColor
            lblSPS.ForeColor = e.foreColor
        Catch ex As Exception

        End Try
        Try ' SPS message


            ' Line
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

    ' Close Form
    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static c As New Collection
        Try
            ' Acts only on button-up, so one press triggers the action once.
            If Not e.buttonUp Then Exit Sub
        Catch ex As Exception
            Call cBuild.msgBoxComm(ex)
        End Try
        '      sub action and dropdown menuaction
        Try


            If e.fktName = RESName Then
                Select Case e.subFktName

                    Case "Ende"
                        ' Close passes through frmData_FormClosing, which decides between hiding
                        ' and releasing.
                        Me.Close()
                        Return
                End Select
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    '''  Set Filter for grid
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setFiler()
        ' Builds one RowFilter from every column's filter-bar text joined with "and"; the Aktiv
        ' column is skipped because showActive controls it through the menu.
        Dim sFilter As String = ""
        Dim sFilterCol As String
        Dim objColumn1 As C1DataColumn

        Try
            sFilter = ""
            For Each objColumn1 In grid.Columns


                If (objColumn1.DataField.ToUpper <> "AKTIV") Then
                    sFilterCol = ""

                    sFilterCol = escapeLikeValue(objColumn1.FilterText)


                    ' Quotes, brackets and wildcards in the filter text are escaped, so they are
                    ' matched as typed.
                    If sFilterCol <> "" Then
                        If sFilter <> "" Then
                            sFilter &= " and "
                        End If
                        ' With "ab" typed under Bezeichnung and "7" under ID the result is
                        ' "Bezeichnung Like '%ab%' and Convert(ID, 'System.String') Like '%7%'";
                        ' non-string columns are compared as text, so 7 also matches 17 and 70.
                        If objColumn1.DataType.Name = "String" Then
                            ' The field name is wrapped in brackets only when the filter text is
                            ' numeric.
                            If IsNumeric(sFilterCol) Then
                                sFilter &= "[" & objColumn1.DataField & "] Like '%" & sFilterCol & "%'"
                            Else
                                sFilter &= objColumn1.DataField & " Like '%" & sFilterCol & "%'"
                            End If
                        Else
                            sFilter &= "Convert(" & _
                            objColumn1.DataField & _
                            ", 'System.String') Like '%" & _
                            sFilterCol & "%'"
                        End If
                    End If
                End If

            Next


            Try
                ' The column indexer returns Nothing for a missing name, so reading ColumnName
                ' throws when there is no Aktiv column, and the Aktiv=1 clause is skipped.
                Dim colName = dsProdListView.Table.Columns("Aktiv").ColumnName

                ' With the menu unchecked only rows with Aktiv=1 are displayed.
                If Not mnuAktivOnOff.Checked Then
                    If sFilter = "" Then
                        sFilter = "Aktiv=1"
                    Else
                        sFilter &= " and Aktiv=1"
                    End If
                End If

            Catch ex As Exception

            End Try

            ' An invalid expression throws here and is reported together with the filter text.
            dsProdListView.RowFilter = sFilter
        Catch ex As Exception
            cApp.msgBoxComm(ex, "Filter Error! =>" & sFilter)
        End Try
    End Sub

    ' Events
    Private Sub grid_FilterChange(sender As Object, e As EventArgs) Handles grid.FilterChange
        Try
            setFiler()
        Catch ex As Exception

        End Try
    End Sub

    ' Events
    Private Sub grid_AfterColEdit(sender As Object, e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit
        ' Writes the one edited cell straight to the database through updateAccess instead of
        ' through the adapter.
        Try


            Dim prodID As Integer = 0
            Dim gridRow As Integer = grid.Row
            Dim sWhere As String = ""
            ' CellText is converted to Integer implicitly; a non-numeric value throws and is
            ' reported by the outer Catch.
            prodID = grid.Columns("ID").CellText(gridRow)

            ' When the ID cell itself was edited, the row is found by Bezeichnung instead, with
            ' quotes doubled, so a'b becomes 'a''b'.
            If e.Column.DataColumn.DataField.ToUpper = "ID" Then
                sWhere = "Bezeichnung='" & Replace(grid.Columns("Bezeichnung").CellText(gridRow), "'", "''") & "'"
            Else
                sWhere = "ID=" & CStr(prodID)
            End If
            ' Rows with an ID of 0 or less are never written.
            If prodID > 0 Then
                ' Only a False result from updateAccess refills the data set and rebinds the grid
                ' with the ID sort.
                If updateAccess(conn, sTabelle, sWhere, e.Column.DataColumn.DataField, e.Column.DataColumn.Value.ToString) = False Then


                    Try


                        Try
                            dsProdListe.Clear()
                            adapProd.Fill(dsProdListe, qProdListe)
                        Catch ex As Exception
                            Call cBuild.msgBoxComm(ex, "Error fill dataset!")
                        End Try

                        dsProdListView = dsProdListe.Tables(qProdListe).DefaultView

                        grid.DataSource = dsProdListView
                        dsProdListView.Sort = konvertsort
                        grid.DataMember = ""
                        grid.Refresh()

                    Catch ex As Exception

                    End Try

                Else

                End If

            End If

            ' Set Filter
            Try
                ' Editing Aktiv runs the filter again, so a row set to inactive disappears at once
                ' while only active rows are shown.
                If e.Column.DataColumn.DataField.ToUpper = "AKTIV" Then
                    Call setFiler()
                End If

            Catch ex As Exception

            End Try

        Catch ex As Exception
            cApp.msgBoxComm(ex, "Error update !")
        End Try

        Return

    End Sub

    ''' <summary>
    ''' Rejects a duplicate Bezeichnung, picks MAX(ID)+1 as the new ID and inserts; the grid is
    ''' reloaded in every case, even when the input is cancelled.
    ''' </summary>
    Private Sub mnuPopUpInsertLine_Click(sender As Object, e As EventArgs) Handles mnuPopUpInsertLine.Click
        Try
            Dim prodBez As String

            If grid.Columns.IndexOf("Bezeichnung") <> -1 Then


                prodBez = InputBox("New Description:", , "")
                If prodBez <> "" Then


                    Dim sSql As String = ""
                    ' Stays 1 only if the MAX query returns no row; on an empty table MAX returns
                    ' NULL, CInt throws, 0 plus 1 gives 1, and with MAX 41 the new ID is 42.
                    Dim insertId As Integer = 1
                    Dim cmd As OleDb.OleDbCommand
                    Dim dr As OleDb.OleDbDataReader

                    sSql = "Select * from [Konvert]" & _
                    " where Bezeichnung=?"

                    cmd = New OleDb.OleDbCommand(sSql, conn)
                    ' OLE DB binds ? placeholders by position, so the order of AddWithValue calls
                    ' must match the order in the SQL; the parameter names are not used for
                    ' matching.
                    cmd.Parameters.AddWithValue("@Bezeichnung", prodBez)
                    dr = cmd.ExecuteReader
                    If dr.HasRows = True Then
                        dr.Close()
                        cBuild.msgBoxComm("Description " & prodBez & " already declared!")
                        Return
                    End If
                    dr.Close()

                    sSql = "Select MAX(ID) as MID from [Konvert] "
                    cmd = New OleDb.OleDbCommand(sSql, conn)
                    dr = cmd.ExecuteReader

                    If dr.HasRows = True AndAlso _
                        dr.Read Then
                        Try
                            insertId = CInt(dr("MID"))
                        Catch ex As Exception
                            insertId = 0
                        End Try
                        insertId += 1
                    End If
                    dr.Close()

                    sSql = "Insert into [Konvert] (ID,Bezeichnung)" & _
                    " VALUES (?,?)"

                    Try
                        cmd = New OleDb.OleDbCommand(sSql, conn)
                        cmd.Parameters.AddWithValue("@ID", insertId)
                        cmd.Parameters.AddWithValue("@Bezeichnung", prodBez)
                        cmd.ExecuteNonQuery()
                    Catch ex As Exception
                        ' When the insert with an explicit ID throws, the row is inserted with
                        ' Bezeichnung only and the database sets the ID.
                        Try

                            sSql = "Insert into [Konvert] (Bezeichnung)" & _
                            " VALUES (?)"
                            cmd = New OleDb.OleDbCommand(sSql, conn)
                            cmd.Parameters.AddWithValue("@Bezeichnung", prodBez)
                            cmd.ExecuteNonQuery()

                        Catch ex1 As Exception
                            cApp.msgBoxComm(ex1, "Error create !")
                        End Try
                    End Try


                End If

            End If

        Catch ex As Exception
            cApp.msgBoxComm(ex, "Error create !")
        End Try
        Try

            Try
                dsProdListe.Clear()
                adapProd.Fill(dsProdListe, qProdListe)


            Catch ex As Exception
                Call cBuild.msgBoxComm(ex, "Error fill dataset!")
            End Try

            dsProdListView = dsProdListe.Tables(qProdListe).DefaultView

            grid.DataSource = dsProdListView
            dsProdListView.Sort = konvertsort
            grid.DataMember = ""
            grid.Refresh()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Asks for a system-modal OK/Cancel confirmation, deletes the row by ID and reloads the grid
    ''' whether or not anything was deleted.
    ''' </summary>
    Private Sub mnuPopUpDeleteLine_Click(sender As Object, e As EventArgs) Handles mnuPopUpDeleteLine.Click
        Try
            If grid.Columns.IndexOf("Bezeichnung") <> -1 Then

                Dim prodNr As Integer = 0
                Dim gridRow As Integer = grid.Row

                ' Converted implicitly to Integer, so the value placed in the SQL below can only
                ' be digits.
                prodNr = grid.Columns("ID").CellText(gridRow)
                If prodNr > 0 Then

                    Dim answer As MsgBoxResult = MsgBox("Delete ID=" & CStr(prodNr) & " ?", _
                           MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
                    If answer = MsgBoxResult.Ok Then


                        Try

                            Dim sSql As String

                            sSql = "Delete * from [Konvert]" & _
                            " where [ID]=" & CStr(prodNr)

                            Dim cmd As OleDb.OleDbCommand


                            cmd = New OleDb.OleDbCommand(sSql, conn)
                            cmd.ExecuteNonQuery()

                        Catch ex As Exception
                            cBuild.msgBoxComm(ex, "Error delete ID ! " & prodNr)
                        End Try

                    End If


                End If
            End If
        Catch ex As Exception

        End Try
        ' The refill keeps the same DataTable, then rebinds its view and restores the ID sort.
        Try

            Try
                dsProdListe.Clear()
                adapProd.Fill(dsProdListe, qProdListe)

            Catch ex As Exception
                Call cBuild.msgBoxComm(ex, "Error fill dataset!")
            End Try

            dsProdListView = dsProdListe.Tables(qProdListe).DefaultView

            grid.DataSource = dsProdListView
            dsProdListView.Sort = konvertsort
            grid.DataMember = ""

            grid.Refresh()

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Opens the instance made in the constructor; if that construction failed, the Catch here
    ''' reports the error.
    ''' </summary>
    Private Sub mnuFormeln_Click(sender As Object, e As EventArgs) Handles mnuFormeln.Click
        Try
            fKonvertFormeln.showKonvertData()
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub mnuMacroliste_Click(sender As Object, e As EventArgs) Handles mnuMacroliste.Click
        Try
            fKonvertMacros.showKonvertData()
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub mnuAktivOnOff_Click(sender As Object, e As EventArgs) Handles mnuAktivOnOff.Click
        Try
            ' Passing True flips the menu check before the view is updated.
            showActive(True)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Checked means all rows, a visible Aktiv column and unlocked columns; unchecked means active
    ''' rows only, a hidden Aktiv column and every column locked, so cells can be edited only in the
    ''' show-all mode.
    ''' </summary>
    Public Sub showActive(Optional change As Boolean = False)
        Try

            Try
                If change Then
                    mnuAktivOnOff.Checked = Not mnuAktivOnOff.Checked
                End If
            Catch ex As Exception

            End Try

            Try
                If mnuAktivOnOff.Checked Then
                    mnuAktivOnOff.Image = ImageList3.Images("OK")
                Else
                    mnuAktivOnOff.Image = ImageList3.Images("NOK")
                End If
            Catch ex As Exception

            End Try
            Try
                Call setFiler()
            Catch ex As Exception

            End Try

            Try
                ' Uses the same missing-column lookup as setFiler, so when there is no Aktiv
                ' column the visibility change is skipped.
                Dim colName = dsProdListView.Table.Columns("Aktiv").ColumnName
                If mnuAktivOnOff.Checked Then
                    grid.Splits(0).DisplayColumns("Aktiv").Visible = True
                Else
                    grid.Splits(0).DisplayColumns("Aktiv").Visible = False
                End If
            Catch ex As Exception

            End Try
            Try
                For Each objColumn As C1DisplayColumn In grid.Splits(0).DisplayColumns

                    ' Applied to every display column, including ID and Aktiv.
                    objColumn.Locked = Not mnuAktivOnOff.Checked
                Next
            Catch ex As Exception

            End Try


        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmKonvertData_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ' Enter commits the pending grid edit to the bound view.
                grid.UpdateData()
                grid.UpdateData()


            End If


        Catch ex As Exception

        End Try
    End Sub
End Class
