' Lists the tables, linked tables, views and UNION procedures of an Access database in an object
' grid, loads the chosen object into a data grid for editing, and writes each edited cell back
' with its own UPDATE statement. Load calls initFrm, which builds the connection. It then calls
' refreshFrm, which sets up the function buttons and calls refreshData to fill both grids. Later
' picks by click, the Return key or the refresh button call refreshData with a name. A committed
' cell edit goes from grid_AfterColEdit to updateMDB, which finds the base table and the row's
' identifying values from the schema and the current grid row. An object's schema description does
' double duty: unless all objects are shown, only described objects are listed, and its
' '#'-separated parts name up to four columns that getFilter turns into filter boxes, which
' getRowFilter combines into the DataView's row filter.
Imports C1.Win.C1TrueDBGrid
Imports projStyleIcons
Imports projTpyParser
Imports ADODB
Imports System.IO

Partial Friend Class frmAccessData
    Private maxLblTop As Integer
    Private maxLblRight As Integer
    Private maxLblLeft As Integer
    Private maxTeilePos As Integer
    Private colLblTopCap As Collection
    Private colLblTopText As Collection
    Private colLblRight As Collection
    Private colLblLeft As Collection
    Private colTeilePosLbl As Collection
    Private colTeilePosBtn As Collection
    Private WithEvents projSettings As clsMySettings
    ''' <summary>
    ''' Object name for the current load. refreshData fills it from its argument or, when that is
    ''' empty, from the first listed object, and grid edits pass it to updateMDB as the table or
    ''' view being changed.
    ''' </summary>
    Private tab As String
    ''' <summary>
    ''' Form-level function buttons and status line. refreshFrm rebuilds it, and its evUserFkt and
    ''' errLine events drive refresh, close and the lblSPS message.
    ''' </summary>
    Private WithEvents resF As clsFormRes
    ''' <summary>
    ''' Created in initFrm but left closed. refreshData and updateMDB open it on demand, and only
    ''' FormClosing closes it.
    ''' </summary>
    Private conn As OleDb.OleDbConnection
    ''' <summary>
    ''' Path of the database file. initFrm replaces an empty value with system\storage.mdb under
    ''' appPath.
    ''' </summary>
    Private prodFile As String = ""
    ''' <summary>
    ''' Rebuilt on every load with one table named after tab. Its DefaultView, held in
    ''' dsProdListView, is the grid's source and the target of the filter boxes.
    ''' </summary>
    Private dsProdListe As DataSet
    Private dsProdListView As DataView
    Private adapProd As OleDb.OleDbDataAdapter
    Private cmdbuildProd As OleDb.OleDbCommandBuilder
    Private dsList As DataSet
    ''' <summary>
    ''' Grid helpers for the data grid and the object list. refreshData closes and recreates each
    ''' one after binding, and FormClosing closes them.
    ''' </summary>
    Private resG As clsGridRes
    Private resGList As clsGridRes
    Private resGChild1 As clsGridRes
    Private resGChild2 As clsGridRes
    Private resGChild3 As clsGridRes
    ''' <summary>
    ''' False while refreshData and getFilter reset the filter boxes, so the TextChanged handlers do
    ''' not filter a view that is being replaced. getFilter sets it True at its end, even after an
    ''' error.
    ''' </summary>
    Private flagSelect As Boolean
    Private currentRow As Integer = -1
    Private objPara(0) As Object
    Private dsChild1 As DataSet
    Private adapChild1 As OleDb.OleDbDataAdapter
    Private dsChild2 As DataSet
    Private adapChild2 As OleDb.OleDbDataAdapter
    Private dsChild3 As DataSet
    Private adapChild3 As OleDb.OleDbDataAdapter
    ''' <summary>
    ''' True until the first showStorage call. Later calls reload the current object before showing
    ''' the form.
    ''' </summary>
    Private firstTime As Boolean = True
    ''' <summary>
    ''' Name of the object actually loaded. The Return key and the refresh button compare or reuse
    ''' it, and it is cleared when building the object list fails.
    ''' </summary>
    Private aktTab As String
    ''' <summary>
    ''' Set from the constructor. True lists every qualifying table, link, view and UNION procedure;
    ''' False lists only those with a non-empty schema description.
    ''' </summary>
    Private showAll As Boolean = False
    ''' <summary>
    ''' Only stores its arguments; nothing touches the database until Load calls initFrm. A
    ''' showAllTabs of zero hides undescribed objects, and any other value, including the default 1,
    ''' shows them all.
    ''' </summary>
    Public Sub New(ByVal mdbFileName As String, Optional ByVal showAllTabs As Short = 1)

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        prodFile = mdbFileName
        showAll = (showAllTabs <> 0)
    End Sub
    ''' <summary>
    ''' Closes the connection and the helper objects in separate handlers, so a failure in one step
    ''' does not stop the form from closing. Errors here are swallowed.
    ''' </summary>
    Private Sub frmStorageData_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            conn.Close()

        Catch ex As Exception

        End Try
        Try
            Try
                resG.close()
                resGList.close()
            Catch exres As Exception

            End Try
            Try
                resF.close()
            Catch exres As Exception

            End Try


            If Not resGChild1 Is Nothing Then
                resGChild1.close()
            End If
            If Not resGChild2 Is Nothing Then
                resGChild2.close()
            End If
            If Not resGChild3 Is Nothing Then
                resGChild3.close()
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Builds the connection from prodFile through getConnString, then sets up buttons and data via
    ''' refreshFrm. The two steps have separate handlers, so refreshFrm still runs when the first
    ''' fails; refreshData then reports its own error on the missing connection.
    ''' </summary>
    Public Sub initFrm()
        Try
            If prodFile = "" Then
                prodFile = appPath & "\system\storage.mdb"
            End If

            conn = New OleDb.OleDbConnection

            conn.ConnectionString = getConnString(prodFile)
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try
        Try
            refreshFrm()
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Return commits the edit in progress. If the row selected in the object list names a
    ''' different object than aktTab, that object is then loaded. Escape is only marked handled.
    ''' </summary>
    Private Sub frmStorageData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            If (e.KeyCode = Keys.Escape) Then
                e.Handled = True
            End If
            If (e.KeyCode = Keys.Return) Then
                If (e.KeyCode = Keys.Return) Then
                    Try
                        ' Pushes the pending cell edit into the bound row before any reload, so it
                        ' is not lost when refreshData rebinds the grid.
                        Me.grid.Update()
                        Me.grid.UpdateData()

                    Catch exup As Exception

                    End Try
                    Try
                        Dim aktT As String = ""
                        Try
                            aktT = gridList.Columns("Name").CellText(gridList.Row)
                            If aktT <> aktTab Then
                                refreshData(aktT)
                            End If
                        Catch eerr As Exception
                            cBuild.msgBoxComm(eerr)
                        End Try
                    Catch exref As Exception

                    End Try

                End If
                e.Handled = True

            End If
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Loads one object into the data grid. With an empty name it first rebuilds the object list
    ''' from the schema and picks the first listed object; with a name it keeps the list and loads
    ''' that object. Order matters: the old grid helper is closed and the grid unbound before new
    ''' data arrive, the helpers are created after binding, and getFilter runs last so the filter
    ''' boxes match the loaded object.
    ''' </summary>
    Private Sub refreshData(Optional ByVal tabName As String = "")

        Try
            Dim dc As DataColumn()
            ReDim dc(0)

            Dim dr As DataRow
            Dim dreturn As DataRow
            Dim dt As DataTable
            Dim sql As String = ""
            Dim tabN As String = ""
            Dim firstTab As String = ""


            If Not resG Is Nothing Then
                resG.close()
                resG = Nothing
            End If
            ' Cleared here, before getFilter empties the text boxes, so that clearing them cannot
            ' apply a filter to the outgoing view.
            flagSelect = False
            child1.Visible = False
            child2.Visible = False
            child3.Visible = False
            grid.Enabled = False
            grid.DataSource = Nothing
            If conn.State <> ConnectionState.Open Then
                conn.Open()
            End If
            tab = tabName
            Try
                TabProd.Text = Path.GetFileNameWithoutExtension(prodFile)

            Catch ex As Exception

            End Try
            ' Only a call without a name rebuilds the object list. Selecting from the list passes
            ' a name and leaves the list as it is.
            If tab = "" Then
                Try   'specific dataOverview 
                    If Not resGList Is Nothing Then
                        resGList.close()
                        resGList = Nothing
                    End If
                    dsList = New DataSet
                    dt = dsList.Tables.Add("Liste")

                    ' Name is the primary key, so a name seen twice across the passes below makes
                    ' Rows.Add throw. The catch then clears tab and aktTab, and the load that
                    ' follows has no name to query.
                    dc(0) = dt.Columns.Add("Name") 'wird key
                    dt.Columns.Add("SQL")
                    dt.PrimaryKey = dc

                    Dim tableTyp As DataTable
                    Dim typ As String
                    Dim longDes As String
                    ' First pass: local tables. A row is listed when it has a description or
                    ' showAll is set, and the first listed row of any pass becomes tab.
                    tableTyp = conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

                    For Each dr In tableTyp.Rows

                        typ = dr("TABLE_TYPE").ToString
                        typ = typ.ToUpper
                        tabN = dr("TABLE_NAME").ToString
                        Try
                            longDes = dr("DESCRIPTION").ToString
                        Catch dcerr As Exception
                            longDes = ""
                        End Try


                        If longDes <> "" Or showAll Then
                            dreturn = dt.NewRow
                            dreturn("Name") = tabN
                            dreturn("SQL") = ""
                            dt.Rows.Add(dreturn)
                            If tab = "" Then

                                tab = tabN
                            End If
                        End If
                        ' The first local table, described or not, is kept as the fallback used
                        ' below when nothing is listed.
                        If firstTab = "" Then
                            firstTab = tabN

                        End If

                    Next
                    ' Second pass: linked tables, listed by the same rule.
                    tableTyp = conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "LINK"})
                    For Each dr In tableTyp.Rows

                        typ = dr("TABLE_TYPE").ToString
                        typ = typ.ToUpper
                        tabN = dr("TABLE_NAME").ToString

                        Try
                            longDes = dr("DESCRIPTION").ToString
                        Catch dcerr As Exception
                            longDes = ""
                        End Try

                        If longDes <> "" Or showAll Then
                            dreturn = dt.NewRow
                            dreturn("Name") = tabN
                            dreturn("SQL") = ""
                            dt.Rows.Add(dreturn)
                            If tab = "" Then

                                tab = tabN
                            End If
                        End If

                    Next
                    ' Third pass: views. A view also needs a non-empty definition, which goes into
                    ' the hidden SQL column.
                    tableTyp = conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Views, Nothing)

                    For Each dr In tableTyp.Rows
                        tabN = dr("TABLE_NAME").ToString
                        Try
                            longDes = dr("DESCRIPTION").ToString
                        Catch dcerr As Exception
                            longDes = ""
                        End Try
                        Try
                            sql = dr("VIEW_DEFINITION").ToString
                        Catch dcerr As Exception
                            sql = ""
                        End Try
                        If (longDes <> "" Or showAll) And sql <> "" Then
                            dreturn = dt.NewRow
                            dreturn("Name") = tabN
                            dreturn("SQL") = sql
                            dt.Rows.Add(dreturn)
                            If tab = "" Then

                                tab = tabN
                            End If
                        End If
                    Next
                    ' Fourth pass: procedures. One is listed only when its name does not start
                    ' with ~SQ_, its type code is "2", its definition contains UNION and the
                    ' description rule holds. For example, a described type "2" procedure with the
                    ' text SELECT A FROM T UNION SELECT A FROM U is listed, but the same text with
                    ' type "1" is not.
                    tableTyp = conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Procedures, Nothing)
                    For Each dr In tableTyp.Rows
                        typ = dr("PROCEDURE_TYPE").ToString
                        tabN = dr("PROCEDURE_NAME").ToString


                        Try
                            longDes = dr("DESCRIPTION").ToString
                        Catch dcerr As Exception
                            longDes = ""
                        End Try

                        Try
                            sql = dr("PROCEDURE_DEFINITION").ToString
                        Catch dcerr As Exception
                            sql = ""
                        End Try
                        If Not tabN.ToUpper.StartsWith("~SQ_") Then
                            If typ = "2" Then
                                If sql.ToUpper.Contains("UNION") Then
                                    If (longDes <> "" Or showAll) And sql <> "" Then

                                        dreturn = dt.NewRow

                                        dreturn("Name") = tabN
                                        dreturn("SQL") = sql
                                        dt.Rows.Add(dreturn)
                                        If tab = "" Then
                                            tab = tabN
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next

                    ' When no object qualifies, the first local table is listed and loaded anyway,
                    ' with a hint to add descriptions in Access.
                    If tab = "" Then

                        dreturn = dt.NewRow
                        dreturn("Name") = firstTab
                        dreturn("SQL") = ""
                        dt.Rows.Add(dreturn)
                        tab = firstTab
                        cLog.msgBoxComm("Only tables and views with discription are visible!" & vbCrLf & "Please edit with Access!")
                    End If
                    gridList.DataSource = dsList.Tables("Liste")
                    gridList.DataMember = ""
                    gridList.Rebind(False)
                    gridList.Refresh()

                    ' The helper is built after Rebind so the bound columns exist. The column
                    ' settings below are applied after it.
                    resGList = New clsGridRes(resF, Me, gridList, "AccessListTree", "System", True, True)


                    gridList.Splits(0).DisplayColumns("Name").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Near
                    gridList.Splits(0).DisplayColumns("Name").AllowFocus = True
                    gridList.Splits(0).DisplayColumns("Name").Locked = True
                    gridList.Splits(0).DisplayColumns("SQL").Visible = False
                    gridList.Enabled = True
                    gridList.Visible = True
                Catch ex As Exception
                    tab = ""
                    aktTab = ""
                    cBuild.msgBoxComm(ex, "Error generate DB-Listing!")
                End Try


            End If
            ' Recorded before loading, so aktTab names the object even if the fill below fails.
            aktTab = tab
            ' The old dataset is emptied before a new one replaces it; the grid was already
            ' unbound above.
            If Not dsProdListe Is Nothing Then
                dsProdListe.Clear()

            End If


            dsProdListe = New DataSet

            ' Brackets allow names with spaces. Every column is fetched, so updateMDB can use all
            ' of them to find the row.
            sql = "SELECT * from [" & tab & "]"
            adapProd = New OleDb.OleDbDataAdapter(sql, conn)

            Try
                ' FillSchema adds column types and key information before Fill. Each step reports
                ' its own error, and the code goes on to bind whatever table exists.
                adapProd.FillSchema(dsProdListe, SchemaType.Mapped, tab)

            Catch ex As Exception
                cBuild.msgBoxComm(ex, "Error Schema mapping !")
            End Try
            Try
                adapProd.Fill(dsProdListe, tab)
            Catch ex As Exception
                cBuild.msgBoxComm(ex, "Error fill dataset!")
            End Try

            ' Binding to DefaultView rather than the table lets the filter boxes narrow the rows
            ' through RowFilter without changing the data.
            dsProdListView = dsProdListe.Tables(tab).DefaultView
            Me.grid.DataSource = dsProdListView
            Me.grid.DataMember = ""
            Me.grid.Rebind(False)
            Me.grid.Refresh()
            ' Kept disabled until all column settings and the grid helper are in place.
            Me.grid.Enabled = False

            Me.grid.Caption = "Produktionsdaten"

            Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn
            Dim colCap As C1.Win.C1TrueDBGrid.C1DataColumn
            Try
                Dim tp As Type
                For Each colCap In Me.grid.Columns
                    tp = colCap.DataType
                    ' Date columns get no date picker, and their display formatting is handed to
                    ' the grid's FormatText event.
                    If tp.Name = "DateTime" Then
                        colCap.EnableDateTimeEditor = False
                        colCap.NumberFormat = "FormatText Event"
                    End If
                Next
                For Each col In Me.grid.Splits(0).DisplayColumns
                    ' A column whose field starts with ID or contains .ID, such as ID, IDOrder or
                    ' T.ID, is hidden, and every other column is shown. All columns are unlocked
                    ' because edits are written cell by cell through AfterColEdit.
                    If col.DataColumn.DataField.StartsWith("ID") Or col.DataColumn.DataField.Contains(".ID") Then
                        col.Visible = False
                    Else
                        col.Visible = True
                    End If
                    col.Locked = False
                Next
            Catch ex As Exception
                cBuild.msgBoxComm(ex, "Error set Date-Format!")
            End Try

            ' Only in-place edits are allowed, with no new or deleted rows, since the write-back
            ' in updateMDB issues UPDATE statements only.
            Me.grid.AllowAddNew = False
            Me.grid.FetchRowStyles = True
            Me.grid.AllowDelete = False
            Me.grid.AllowUpdate = True

            ' The helper key includes the object name, so each table or view gets its own helper
            ' key.
            resG = New clsGridRes(resF, Me, grid, "AccessList-" & tab, "System", True, True)

            ' ID columns are hidden a second time after the helper is created, so they stay hidden
            ' whatever it applied to the columns.
            For Each col In Me.grid.Splits(0).DisplayColumns
                If col.DataColumn.DataField.StartsWith("ID") Or col.DataColumn.DataField.Contains(".ID") Then
                    col.Visible = False

                End If

            Next
            Me.grid.Enabled = True


            ' Runs last because it needs conn and the new tab, and it re-enables filtering through
            ' flagSelect.
            getFilter(tab)
        Catch ex As Exception
            cBuild.msgBoxComm(ex, "Error Refresh DB-Data!")
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the form-level helper with the F12 close button and the refresh function, and
    ''' reduces the tab control to TabProd. It then reloads with an empty name, which also rebuilds
    ''' the object list.
    ''' </summary>
    Private Sub refreshFrm()
        Try

            If Not resF Is Nothing Then
                resF.close()
                resF = Nothing
            End If

            resF = New clsFormRes(Me, "AccessList", "System", Panel1, Nothing, False, Nothing, "", True, 0)

            resF.setFktButtonText(Keys.F12, 0, "Ende", getImageDef("mnuEnde", ""), "AccessList", "Ende", False)
            resF.addUserFkt("AccessList", "RefreshCurrentData", False, StyleIcons.DefIconNames.arrowTurnCcwGreen)

            Me.TabMain.TabPages.Clear()
            Me.TabMain.TabPages.Add(Me.TabProd)


            Me.TabMain.TabPages(0).BackColor = MainBackColor
            Me.TabProd.BackColor = MainBackColor
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try
        Try
            ' A separate handler, so a failure in the button set-up does not prevent the data from
            ' loading.
            refreshData()

        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try


    End Sub
    ''' <summary>
    ''' Public entry for a full reload; it does the same as refreshFrm.
    ''' </summary>
    Public Sub rebind()
        Try
            refreshFrm()
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the status message from resF in lblSPS, in its colours. With an area set, the text
    ''' reads area =&gt; message, for example A =&gt; B. Without an area, an empty message hides the
    ''' label.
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

    ''' <summary>
    ''' Handles the user functions registered in refreshFrm. Only events with buttonUp set are acted
    ''' on.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static ff As New Collection

        Try
            If Not e.buttonUp Then
                Exit Sub
            End If
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try



        Try
            If e.fktName = "AccessList" Then
                Select Case e.subFktName
                    ' Commits the pending edit, then reloads the same object, which re-reads its
                    ' rows from the database and resets the filter boxes. Nothing happens while no
                    ' object is loaded.
                    Case "RefreshCurrentData"
                        If aktTab <> "" Then
                            Try
                                Me.grid.Update()
                                Me.grid.UpdateData()

                            Catch exup As Exception

                            End Try
                            Try

                                refreshData(aktTab)
                            Catch ex As Exception

                            End Try
                        End If
                    Case "Ende"
                        Me.Close()
                End Select

            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuEnde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnde.Click
        Try
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Keeps the data grid filling PanelGrid.
    ''' </summary>
    Private Sub PanelGrid_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelGrid.Resize
        Try
            grid.Left = 0
            grid.Top = 0
            grid.Width = PanelGrid.Width
            grid.Height = PanelGrid.Height

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes each finished cell edit straight to the database through updateMDB, passing the
    ''' object name, the column's data field and the cell value as text; a DBNull cell arrives as an
    ''' empty string. The result is ignored, since updateMDB reports its own errors.
    ''' </summary>
    Private Sub grid_AfterColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit
        ' Re-entrancy guard: any AfterColEdit raised while updateMDB runs returns at once, so one
        ' edit leads to at most one UPDATE.
        Static ignor As Boolean = False
        Try
            If ignor Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        ignor = True
        Try
            If updateMDB(conn, grid, tab, e.Column.DataColumn.DataField, e.Column.DataColumn.Value.ToString) <> 0 Then

            End If
        Catch ex As Exception
        End Try
        ignor = False
    End Sub
    ''' <summary>
    ''' Writes one edited cell straight to the database with a hand-built UPDATE. It returns 0 only
    ''' when an UPDATE statement was run, and 1 in every other case, including errors that are
    ''' caught and reported below.
    ''' </summary>
    Public Function updateMDB(ByVal conn As OleDb.OleDbConnection, ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, _
                              ByVal tab As String, ByVal col As String, ByVal val As String) As Long
        ' Holds the other columns of the row, keyed by their grid name, with their current values.
        ' These become the WHERE conditions that pick the row.
        Dim colsSQL As New Collection

        Dim retVal As Long = 1
        Try
            Dim dr As System.Data.DataRow
            Dim schema As System.Data.DataTable
            Dim tabDB As String = ""
            ' Compared in upper case against schema names. For a view it is later replaced with
            ' the base table of the edited column.
            Dim resultTab As String = tab.ToUpper
            Dim resultSQL As String = ""
            Dim resultAttr As String = ""
            ' Upper-cased to match the upper-cased column names taken from the schema and the view
            ' text.
            col = col.ToUpper

            Dim icol As Integer
            Dim tabPoint As String
            Dim aktSQLCOls As clsSQLCols = Nothing


            If Not conn.State = ConnectionState.Open Then
                conn.Open()
            End If

            ' Decides whether the object is a view. A name match loads its definition, and
            ' resultTab stays empty until the view text yields the base table.
            schema = conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Views, Nothing)


            For Each dr In schema.Rows
                If dr("TABLE_NAME").ToString.ToUpper = resultTab Then

                    resultSQL = dr("VIEW_DEFINITION").ToString
                    resultTab = ""
                    Exit For
                End If
            Next
            Dim sqlO As String
            ' View case: the column list of the SELECT is parsed to map each grid column to a base
            ' table and column.
            If resultSQL <> "" Then

                resultSQL = resultSQL.ToUpper
                resultSQL = resultSQL.Trim
                resultTab = ""
                If resultSQL.StartsWith("SELECT") Then
                    ' Drops SELECT and the following character, then cuts at the first FROM.
                    ' Example: SELECT T.A, T.B AS X FROM T becomes "T.A, T.B AS X ".
                    resultSQL = resultSQL.Substring(7, Len(resultSQL) - 7)
                    icol = resultSQL.IndexOf("FROM")
                    If icol > 0 Then
                        resultSQL = resultSQL.Substring(0, icol)
                    End If

                    ' Each comma-separated item is one output column. Continuing the example, the
                    ' items are "T.A" and " T.B AS X ".
                    Dim sqlD() As String = resultSQL.Split(",")
                    For i As Integer = 0 To sqlD.GetUpperBound(0)
                        Dim sqlDef As New clsSQLCols

                        ' With an alias, asCol is the trimmed alias and the item keeps only the
                        ' source, so " T.B AS X " gives asCol X and " T.B".
                        icol = sqlD(i).IndexOf(" AS ")
                        If icol > 0 Then

                            tabPoint = sqlD(i).Substring(icol + 4, Len(sqlD(i)) - (icol + 4))
                            sqlDef.asCol = tabPoint.Trim
                            sqlD(i) = sqlD(i).Substring(0, icol)
                        Else
                            ' Without an alias, asCol is the whole item as it stands, for example
                            ' "T.A".
                            sqlDef.asCol = sqlD(i)
                        End If

                        ' Only items of the form table.column are used, so " T.B" gives tab T and
                        ' col B after trimming. Any item with no dot or more than one dot is
                        ' reported and skipped.
                        Dim sqlParts() As String = sqlD(i).Split(".")
                        If sqlParts.GetUpperBound(0) = 1 Then

                            sqlDef.tab = sqlParts(0).Trim
                            sqlDef.col = sqlParts(1).Trim

                            Try
                                ' The current value is read from the grid by alias first and by
                                ' bare column name if that fails, so the grid column can carry
                                ' either name.
                                sqlO = grid.Columns(sqlDef.asCol).Value.ToString
                                sqlDef.val = sqlO
                                ' The edited column is kept apart in aktSQLCOls, and every other
                                ' column joins colsSQL to help identify the row.
                                If col = sqlDef.asCol.ToUpper Then
                                    aktSQLCOls = sqlDef
                                Else
                                    colsSQL.Add(sqlDef, sqlDef.asCol)  'name aus sql-select 
                                End If
                            Catch ex As Exception
                                Try
                                    sqlO = grid.Columns(sqlDef.col).Value.ToString
                                    sqlDef.val = sqlO
                                    If col = sqlDef.col.ToUpper Then
                                        aktSQLCOls = sqlDef
                                    Else
                                        colsSQL.Add(sqlDef, sqlDef.col)
                                    End If
                                Catch ex2 As Exception
                                    cBuild.msgBoxComm(ex2, "Error Spit SQL:" & resultSQL)
                                End Try
                            End Try
                        Else
                            cBuild.msgBoxComm("Error Spit SQL:" & resultSQL)
                        End If

                    Next
                End If
                ' No view column matched the edited one, so no update is made.
                If aktSQLCOls Is Nothing Then
                    Exit Try
                End If
                ' From here on the base table of the edited column is the update target, so an
                ' edit in a view changes that one table only.
                resultTab = aktSQLCOls.tab
            End If


            ' Confirms the target is a local table of type TABLE and takes its name with its
            ' stored casing. A linked table, for example, is not found here, and nothing is
            ' written.
            schema = conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
            For Each dr In schema.Rows


                If dr("TABLE_NAME").ToString.ToUpper = resultTab Then

                    tabDB = dr("TABLE_NAME").ToString
                    Exit For
                End If
            Next
            If tabDB = "" Then
                Exit Try
            End If
            ' Plain table case: every column of the table becomes a candidate, its value read from
            ' the grid under its own name.
            If resultSQL = "" Then

                schema = conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tabDB, Nothing})
                For Each dr In schema.Rows

                    Dim sqlDef As New clsSQLCols
                    sqlDef.tab = resultTab
                    sqlDef.col = dr("COLUMN_NAME").ToString.ToUpper

                    Try
                        sqlO = grid.Columns(sqlDef.asCol).Value.ToString
                        sqlDef.val = sqlO

                        If col = sqlDef.asCol Then
                            aktSQLCOls = sqlDef
                        Else
                            colsSQL.Add(sqlDef, sqlDef.asCol)
                        End If
                    Catch ex As Exception
                        Try
                            sqlO = grid.Columns(sqlDef.col).Value.ToString
                            sqlDef.val = sqlO
                            If col = sqlDef.col Then
                                aktSQLCOls = sqlDef
                            Else
                                colsSQL.Add(sqlDef, sqlDef.col)
                            End If
                        Catch ex2 As Exception
                            cBuild.msgBoxComm(ex2, "Error Spit SQL:" & resultSQL)
                        End Try
                    End Try


                Next
                ' No table column matched the edited field, so nothing is written.
                If aktSQLCOls Is Nothing Then
                    Exit Try
                End If
                resultTab = aktSQLCOls.tab


            End If
            ' Second pass over the target table's columns. Columns found in colsSQL add WHERE
            ' terms, the edited column yields the SET part, and columns in neither are ignored.
            resultAttr = ""
            resultSQL = ""
            schema = conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tabDB, Nothing})

            For Each dr In schema.Rows
                Dim col1 As String = dr("COLUMN_NAME").ToString.ToUpper
                Dim iscol As Boolean = False
                Dim sqlDefCol As clsSQLCols = Nothing
                ' After Exit For, sqlDefCol still holds the matching entry, which the code below
                ' uses.
                For Each sqlDefCol In colsSQL
                    If sqlDefCol.tab = resultTab And col1 = sqlDefCol.col Then
                        iscol = True
                        Exit For
                    End If
                Next
                If iscol Then
                    ' DATA_TYPE is the OLE DB type code. It is compared against the ADODB enum
                    ' values for the date type and the text types; every other type goes through
                    ' formatSqlLiteral.
                    Select Case CInt(dr("DATA_TYPE"))   'System.Data.OleDb.OleDbType
                        Case ADODB.DataTypeEnum.adDate
                            ' Empty values add no term, so a column that is empty in the grid does
                            ' not restrict the row. Text is quoted with apostrophes doubled, and
                            ' dates use the Access #yyyy-MM-dd HH:mm:ss# form.
                            If sqlDefCol.val <> "" Then
                                Dim rr As DateTime = DateTime.Parse(sqlDefCol.val)
                                Dim actVal As String = Format(rr, "#yyyy-MM-dd HH:mm:ss#")
                                sqlDefCol.where = " " & sqlDefCol.tab & "." & sqlDefCol.col & "=" & actVal
                            End If

                        Case ADODB.DataTypeEnum.adBSTR
                            If sqlDefCol.val <> "" Then
                                sqlDefCol.where = " " & sqlDefCol.tab & "." & sqlDefCol.col & "='" & Replace(sqlDefCol.val, "'", "''") & "'"
                            End If

                        Case ADODB.DataTypeEnum.adChar
                            If sqlDefCol.val <> "" Then
                                sqlDefCol.where = " " & sqlDefCol.tab & "." & sqlDefCol.col & "='" & Replace(sqlDefCol.val, "'", "''") & "'"
                            End If

                        Case ADODB.DataTypeEnum.adWChar
                            If sqlDefCol.val <> "" Then

                                sqlDefCol.where = " " & sqlDefCol.tab & "." & sqlDefCol.col & "='" & Replace(sqlDefCol.val, "'", "''") & "'"
                            End If

                        Case Else
                            If sqlDefCol.val <> "" Then
                                ' formatSqlLiteral throws for text that is neither numeric nor
                                ' boolean. The outer handler reports this, and no update
                                ' runs.
                                sqlDefCol.where = " " & sqlDefCol.tab & "." & sqlDefCol.col & "=" & formatSqlLiteral(sqlDefCol.val) & ""
                            End If
                    End Select
                    If sqlDefCol.where <> "" Then
                        If resultAttr = "" Then
                            resultAttr = sqlDefCol.where
                        Else
                            resultAttr = resultAttr & " and " & sqlDefCol.where
                        End If
                    End If
                Else

                    ' The edited column builds the SET part by the same type rules. An empty date
                    ' becomes null and an empty text writes an empty string, while an empty value
                    ' of another type makes formatSqlLiteral throw, so nothing is written.
                    If aktSQLCOls.col = col1 Then
                        Select Case CInt(dr("DATA_TYPE"))   'System.Data.OleDb.OleDbType
                            Case ADODB.DataTypeEnum.adDate
                                If aktSQLCOls.val = "" Then
                                    resultSQL = "Update " & resultTab & " Set " & aktSQLCOls.tab & "." & aktSQLCOls.col & "=null"
                                Else
                                    Dim rr As DateTime = DateTime.Parse(aktSQLCOls.val)

                                    resultSQL = Format(rr, "#yyyy-MM-dd HH:mm:ss#")
                                    resultSQL = "Update " & resultTab & " Set " & aktSQLCOls.tab & "." & aktSQLCOls.col & "=" & resultSQL & ""
                                End If
                            Case ADODB.DataTypeEnum.adBSTR
                                resultSQL = "Update " & resultTab & " Set " & aktSQLCOls.tab & "." & aktSQLCOls.col & "='" & Replace(aktSQLCOls.val, "'", "''") & "'"


                            Case ADODB.DataTypeEnum.adChar
                                resultSQL = "Update " & resultTab & " Set " & aktSQLCOls.tab & "." & aktSQLCOls.col & "='" & Replace(aktSQLCOls.val, "'", "''") & "'"


                            Case ADODB.DataTypeEnum.adWChar
                                resultSQL = "Update " & resultTab & " Set " & aktSQLCOls.tab & "." & aktSQLCOls.col & "='" & Replace(aktSQLCOls.val, "'", "''") & "'"

                            Case Else
                                resultSQL = "Update " & resultTab & " Set " & aktSQLCOls.tab & "." & aktSQLCOls.col & "=" & formatSqlLiteral(aktSQLCOls.val) & ""


                        End Select

                    End If


                End If


            Next

            ' The statement runs only when both a SET part and at least one WHERE term exist.
            ' Example: table T with ID 7, Name O'Neil and Qty edited to 5 gives Update T Set
            ' T.QTY=5 Where T.ID=7 and T.NAME='O''Neil'. Every row equal in those values is
            ' changed.
            Try
                If resultSQL <> "" And resultAttr <> "" Then
                    resultSQL = resultSQL & " Where " & resultAttr
                    Dim cmd As New OleDb.OleDbCommand(resultSQL, conn)
                    cmd.ExecuteNonQuery()
                    retVal = 0


                End If


            Catch ex As Exception
                cBuild.msgBoxComm(ex, "Error Update SQL:" & resultSQL)


            End Try
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try


        Return retVal
    End Function
    ''' <summary>
    ''' Moves the grid's current cell to the one under the pointer as the button goes down.
    ''' Positions outside any cell give negative indexes and are ignored.
    ''' </summary>
    Private Sub grid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grid.MouseDown
        Try
            Dim colN As Integer
            Dim rowN As Integer
            colN = grid.ColContaining(e.X)
            rowN = grid.RowContaining(e.Y)

            If colN >= 0 And rowN >= 0 Then
                grid.Row = rowN ' an dieser Stelle wird der Datensatz in der grid geändert
                grid.Col = colN ' an dieser Stelle wird die Spalte angezeigt
            End If

        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Opening the form connects to the database and loads the data.
    ''' </summary>
    Private Sub frmStorageData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            initFrm()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shows the form. From the second call on, the current object is reloaded first so the rows
    ''' reflect the database; the first call needs no reload because Load runs initFrm. firstTime is
    ''' cleared even if the reload fails.
    ''' </summary>
    Public Sub showStorage()
        Try
            If firstTime Then
                Me.Show()
            Else
                refreshData(tab)

                Me.Show()

            End If
        Catch ex As Exception

        End Try
        firstTime = False

    End Sub
    ''' <summary>
    ''' Releasing the button over a non-empty cell of the object list commits any pending edit in
    ''' the data grid and loads the named object. The list itself is not rebuilt.
    ''' </summary>
    Private Sub gridList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridList.MouseUp
        Try
            Try

                Dim colN As Integer
                Dim rowN As Integer
                colN = gridList.ColContaining(e.X)
                rowN = gridList.RowContaining(e.Y)

                If colN >= 0 And rowN >= 0 Then
                    gridList.Row = rowN ' an dieser Stelle wird der Datensatz in der gridList geändert
                    gridList.Col = colN ' an dieser Stelle wird die Spalte angezeigt
                    Dim NN As String = ""
                    ' With SQL hidden, the visible cell clicked is the Name column.
                    NN = gridList.Item(rowN, colN).ToString
                    If NN <> "" Then
                        Try
                            Me.grid.Update()
                            Me.grid.UpdateData()
                        Catch exup As Exception

                        End Try
                        Try

                            refreshData(NN)
                        Catch ex As Exception

                        End Try

                    End If

                End If

            Catch ex As Exception
                cBuild.msgBoxComm(ex)
            End Try
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Each filter box rebuilds the whole filter from all four boxes, so the boxes combine with and
    ''' in whatever order they are typed in.
    ''' </summary>
    Private Sub txtFilter1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilter1.TextChanged
        Try
            If flagSelect = True Then
                dsProdListView.RowFilter = getRowFilter()
            End If
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub txtFilter2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilter2.TextChanged
        Try
            If flagSelect = True Then
                dsProdListView.RowFilter = getRowFilter()
            End If
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub txtFilter3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilter3.TextChanged
        Try
            If flagSelect = True Then
                dsProdListView.RowFilter = getRowFilter()
            End If
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub txtFilter4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilter4.TextChanged

        Try
            If flagSelect = True Then
                dsProdListView.RowFilter = getRowFilter()
            End If
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Appends one column condition to fltr, which is passed ByRef and is the value callers use,
    ''' and returns the same text. Text columns get a prefix match, so Ab on Name becomes Name like
    ''' 'Ab*'.
    ''' </summary>
    Private Function getRowFilterString(ByRef fltr As String, ByVal col As String, ByVal val As String) As String
        getRowFilterString = fltr
        Dim dcol As C1.Win.C1TrueDBGrid.C1DataColumn
        Dim oneVal() As String
        Dim dt1 As DateTime
        Dim dt2 As DateTime

        Try
            dcol = Me.grid.Columns(col)

            If dcol.DataType.Name = "String" Then
                If getRowFilterString <> "" Then
                    getRowFilterString = getRowFilterString & " and  " & col & " like '" & val & "*' "
                Else
                    getRowFilterString = getRowFilterString & col & " like '" & val & "*' "
                End If

            Else
                ' Date columns take one date or two separated by a space. One date covers that
                ' whole day, from the date up to but not including the next day. Two dates cover
                ' the first through the end of the second. An unreadable first date adds nothing,
                ' and an unreadable second date falls back to the single-day form.
                If dcol.DataType.Name = "DateTime" Then
                    oneVal = Split(val, " ")
                    Dim fromOK, toOK As Boolean
                    Try
                        fromOK = True
                        dt1 = Convert.ToDateTime(oneVal(0))
                    Catch ex As Exception
                        fromOK = False
                    End Try
                    Try
                        toOK = False
                        If oneVal.Length > 1 Then
                            If oneVal(1) <> "" Then
                                toOK = True
                                dt2 = Convert.ToDateTime(oneVal(1))
                            End If
                        End If
                    Catch ex As Exception
                        toOK = False
                    End Try
                    If fromOK And Not toOK Then
                        If getRowFilterString <> "" Then
                            getRowFilterString = getRowFilterString & " and (" & col & " >='" & dt1.ToString & "' and " & col & "<'" & dt1.AddDays(1).ToString & "') "
                        Else
                            getRowFilterString = getRowFilterString & " (" & col & " >='" & dt1.ToString & "' and " & col & "<'" & dt1.AddDays(1).ToString & "') "
                        End If
                    End If
                    If fromOK And toOK Then
                        If getRowFilterString <> "" Then
                            getRowFilterString = getRowFilterString & " and (" & col & " >='" & dt1.ToString & "' and " & col & "<'" & dt2.AddDays(1).ToString & "') "
                        Else
                            getRowFilterString = getRowFilterString & " (" & col & " >='" & dt1.ToString & "' and " & col & "<'" & dt2.AddDays(1).ToString & "') "
                        End If
                    End If

                Else
                    ' Other types: with an existing filter, the term is built by a call with an
                    ' empty filter and appended after and. One value gives col=value, and two
                    ' values separated by a space give an inclusive range, so 10 20 on Qty gives
                    ' (Qty>=10 and Qty<=20).
                    If getRowFilterString <> "" Then
                        getRowFilterString = getRowFilterString & " and  " & getRowFilterString("", col, val)
                    Else
                        oneVal = Split(val, " ")
                        If oneVal.Length > 1 Then
                            ' A trailing space leaves an empty second part, so "10 " still counts
                            ' as a single value.
                            If oneVal(1) = "" Then
                                getRowFilterString = getRowFilterString & col & "=" & val & " "
                            Else
                                getRowFilterString = getRowFilterString & "(" & col & ">=" & oneVal(0) & " and " & col & "<=" & oneVal(1) & ") "

                            End If


                        Else
                            getRowFilterString = getRowFilterString & col & "=" & val & " "
                        End If

                    End If
                End If
            End If
            ' fltr changes only when the whole term was built. On an error it keeps its old value
            ' and the error is reported.
            fltr = getRowFilterString
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
            getRowFilterString = fltr
        End Try
        getRowFilterString = fltr
    End Function

    ''' <summary>
    ''' Combines the four filter boxes in order. A box counts only when its label is visible and its
    ''' text is not empty, and the label's Tag holds the column name. On any error the filter is
    ''' empty, which shows all rows.
    ''' </summary>
    Private Function getRowFilter() As String
        getRowFilter = ""
        Try
            Dim fltr As String = ""
            If lblFilter1.Visible And txtFilter1.Text <> "" Then
                getRowFilterString(fltr, lblFilter1.Tag.ToString, txtFilter1.Text)
            End If
            If lblFilter2.Visible And txtFilter2.Text <> "" Then
                getRowFilterString(fltr, lblFilter2.Tag.ToString, txtFilter2.Text)
            End If
            If lblFilter3.Visible And txtFilter3.Text <> "" Then
                getRowFilterString(fltr, lblFilter3.Tag.ToString, txtFilter3.Text)
            End If
            If lblFilter4.Visible And txtFilter4.Text <> "" Then
                getRowFilterString(fltr, lblFilter4.Tag.ToString, txtFilter4.Text)
            End If
            getRowFilter = fltr

        Catch ex As Exception
            getRowFilter = ""
            cBuild.msgBoxComm(ex)
        End Try
        Return getRowFilter
    End Function

    ''' <summary>
    ''' Sets up the filter boxes for object tab. All four are first hidden and cleared. The object's
    ''' schema description is then split at '#', and each non-empty part, taken as a column name,
    ''' fills the next box. Example: #Name#Datum# shows Name: in box 1 and Datum: in box 2; parts
    ''' beyond the fourth are ignored.
    ''' </summary>
    Private Sub getFilter(ByVal tab As String)

        Try
            Me.lblFilter1.Visible = False
            Me.txtFilter1.Visible = False
            Me.lblFilter1.Tag = ""
            Me.lblFilter1.Text = ""
            Me.txtFilter1.Text = ""
            Me.lblFilter2.Visible = False
            Me.txtFilter2.Visible = False
            Me.lblFilter2.Tag = ""
            Me.lblFilter2.Text = ""
            Me.txtFilter2.Text = ""
            Me.lblFilter3.Visible = False
            Me.txtFilter3.Visible = False
            Me.lblFilter3.Tag = ""
            Me.lblFilter3.Text = ""
            Me.txtFilter3.Text = ""
            Me.lblFilter4.Visible = False
            Me.txtFilter4.Visible = False
            Me.lblFilter4.Tag = ""
            Me.lblFilter4.Text = ""
            Me.txtFilter4.Text = ""

        Catch ex3 As Exception

        End Try
        Try
            Dim fCount As Int16 = 1
            Dim filterC As String
            Dim lblText() As String
            Dim ds As DataTable
            Dim dr As DataRow

            ' The unrestricted Tables schema, searched by name without regard to case.
            ds = GetDBObjects(conn)
            If Not ds Is Nothing Then
                If ds.Rows.Count > 0 Then
                    For Each dr In ds.Rows
                        filterC = ""

                        filterC = dr("TABLE_NAME").ToString

                        If filterC.ToUpper = tab.ToUpper Then
                            filterC = ""

                            filterC = dr("DESCRIPTION").ToString

                            lblText = filterC.Split("#"c)
                            For Each filterC In lblText
                                If filterC <> "" Then
                                    Select Case fCount
                                        Case 1
                                            Me.lblFilter1.Visible = True
                                            Me.txtFilter1.Visible = True
                                            Me.lblFilter1.Tag = filterC
                                            Me.lblFilter1.Text = filterC & ":"
                                            Me.txtFilter1.Text = ""

                                        Case 2
                                            Me.lblFilter2.Visible = True
                                            Me.txtFilter2.Visible = True
                                            Me.lblFilter2.Tag = filterC
                                            Me.lblFilter2.Text = filterC & ":"
                                            Me.txtFilter2.Text = ""

                                        Case 3
                                            Me.lblFilter3.Visible = True
                                            Me.txtFilter3.Visible = True
                                            Me.lblFilter3.Tag = filterC
                                            Me.lblFilter3.Text = filterC & ":"
                                            Me.txtFilter3.Text = ""
                                        Case 4
                                            Me.lblFilter4.Visible = True
                                            Me.txtFilter4.Visible = True
                                            Me.lblFilter4.Tag = filterC
                                            Me.lblFilter4.Text = filterC & ":"
                                            Me.txtFilter4.Text = ""

                                    End Select
                                    fCount = fCount + 1S


                                End If

                            Next


                        End If
                    Next
                End If

            End If
        Catch ex As Exception
            cBuild.msgBoxComm(ex, "Error Set Filter!")
        End Try

        ' Re-enables filtering in every case. The boxes are empty at this point, so no filter
        ' applies yet.
        flagSelect = True
    End Sub

    ''' <summary>
    ''' Local tables of type TABLE only, as in the first pass of refreshData.
    ''' </summary>
    Public Function GetTables(ByVal conn As OleDb.OleDbConnection) As DataTable

        GetTables = conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

    End Function

    ''' <summary>
    ''' All views, with the first three restrictions empty.
    ''' </summary>
    Public Function GetQuerys(ByVal conn As OleDb.OleDbConnection) As DataTable

        GetQuerys = conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Views, New Object() {Nothing, Nothing, Nothing})

    End Function

    ''' <summary>
    ''' Tables schema with an empty three-element restriction array, so no row is filtered out;
    ''' getFilter reads DESCRIPTION from it.
    ''' </summary>
    Public Function GetDBObjects(ByVal conn As OleDb.OleDbConnection) As DataTable

        GetDBObjects = conn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object(2) {})

    End Function

    ''' <summary>
    ''' Builds an UPDATE text with one ? per column in the SET part and again in the WHERE part, and
    ''' adds matching parameters to DBAdap.UpdateCommand, which must already exist. OLE DB
    ''' parameters bind by position, so the SET parameters, holding current row values, are added
    ''' before the WHERE ones, which read original values. The returned text is not assigned to the
    ''' command here.
    ''' </summary>
    Public Function getUpdateCommand(ByRef DBAdap As OleDb.OleDbDataAdapter, ByVal DbDataSet As DataSet _
                                                 , ByVal DBTable As String) As String
        Dim cmdText As String = ""
        Dim firstPara As Boolean
        Dim DCol As DataColumn
        Dim param As OleDb.OleDbParameter

        ' Example: columns A and B give Update [T] Set A=?, B=? Where A=?  And B=?, with
        ' parameters A and B for current values followed by A and B for original values.
        cmdText = "Update [" & DBTable & "] Set "
        firstPara = True
        For Each DCol In DbDataSet.Tables(DBTable).Columns


            If firstPara Then
                cmdText = cmdText & DCol.ColumnName & "=?"
            Else
                cmdText = cmdText & ", " & DCol.ColumnName & "=?"
            End If
            firstPara = False
        Next

        cmdText = cmdText & " Where "
        firstPara = True
        For Each DCol In DbDataSet.Tables(DBTable).Columns


            If firstPara Then
                cmdText = cmdText & DCol.ColumnName & "=? "
            Else
                cmdText = cmdText & " And " & DCol.ColumnName & "=? "
            End If
            firstPara = False
        Next
        For Each DCol In DbDataSet.Tables(DBTable).Columns
            param = New OleDb.OleDbParameter()
            param.ParameterName = "@" & DCol.ColumnName
            param.SourceColumn = DCol.ColumnName
            param.SourceColumnNullMapping = False
            param.OleDbType = GetOleDbType(DCol.DataType)
            DBAdap.UpdateCommand.Parameters.Add(param)

        Next DCol

        For Each DCol In DbDataSet.Tables(DBTable).Columns
            param = New OleDb.OleDbParameter()
            param.ParameterName = "@" & DCol.ColumnName
            param.SourceColumn = DCol.ColumnName
            param.SourceColumnNullMapping = False
            param.OleDbType = GetOleDbType(DCol.DataType)
            param.SourceVersion = DataRowVersion.Original
            DBAdap.UpdateCommand.Parameters.Add(param)
        Next DCol

        getUpdateCommand = cmdText
    End Function
    Private Function formatSqlLiteral(ByVal val As String) As String
        Dim num As Double
        Dim flag As Boolean
        ' Numbers in invariant format are returned trimmed, so "1.5" passes. Numbers in the current
        ' culture's format are returned in invariant format. Booleans become True/False. Anything
        ' else throws.
        If Double.TryParse(val, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, num) Then
            Return val.Trim
        End If
        ' Example: under a culture with a decimal comma, 1,5 fails the invariant parse but passes
        ' here and is returned as 1.5.
        If Double.TryParse(val, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.CurrentCulture, num) Then
            Return num.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
        End If
        If Boolean.TryParse(val, flag) Then
            Return If(flag, "True", "False")
        End If
        Throw New FormatException("Invalid value: " & val)
    End Function
    ''' <summary>
    ''' Maps a .NET column type to the OleDbType used by getUpdateCommand. Types not in the list,
    ''' Int64 for example, yield OleDbType.Error and a report.
    ''' </summary>
    Private Function GetOleDbType(ByVal sysType As Type) As OleDb.OleDbType
        GetOleDbType = OleDb.OleDbType.Error

        If sysType Is GetType(String) Then
            GetOleDbType = Data.OleDb.OleDbType.VarChar
        ElseIf sysType Is GetType(Integer) Then
            GetOleDbType = Data.OleDb.OleDbType.Integer
        ElseIf sysType Is GetType(Boolean) Then
            GetOleDbType = Data.OleDb.OleDbType.Boolean
        ElseIf sysType Is GetType(DateTime) Then
            GetOleDbType = Data.OleDb.OleDbType.Date
        ElseIf sysType Is GetType(Char) Then
            GetOleDbType = Data.OleDb.OleDbType.Char
        ElseIf sysType Is GetType(Decimal) Then
            GetOleDbType = Data.OleDb.OleDbType.Decimal
        ElseIf sysType Is GetType(Double) Then
            GetOleDbType = Data.OleDb.OleDbType.Double
        ElseIf sysType Is GetType(Single) Then
            GetOleDbType = Data.OleDb.OleDbType.Single
        ElseIf sysType Is GetType(Byte()) Then
            GetOleDbType = Data.OleDb.OleDbType.Binary
        ElseIf sysType Is GetType(Guid) Then
            GetOleDbType = Data.OleDb.OleDbType.Guid
        ElseIf sysType Is GetType(Int16) Then
            GetOleDbType = Data.OleDb.OleDbType.SmallInt
        ElseIf sysType Is GetType(DateTime) Then
            GetOleDbType = Data.OleDb.OleDbType.DBDate
        Else
            cBuild.msgBoxComm("SytemType " & sysType.FullName & " not converted !")
        End If
    End Function

    ''' <summary>
    ''' One column of the row being updated, filled in by updateMDB.
    ''' </summary>
    Public Class clsSQLCols
        ''' <summary>
        ''' Base column name, in upper case.
        ''' </summary>
        Public col As String
        ''' <summary>
        ''' Base table name, taken from the view text or from the table itself; compared with
        ''' resultTab.
        ''' </summary>
        Public tab As String
        ''' <summary>
        ''' Grid column name: the view alias, or the raw select item when there is no alias.
        ''' </summary>
        Public asCol As String
        ''' <summary>
        ''' Current grid value as text; empty for null cells.
        ''' </summary>
        Public val As String
        ''' <summary>
        ''' WHERE term built from val and the column type; stays unset when val is empty.
        ''' </summary>
        Public where As String
    End Class

End Class
