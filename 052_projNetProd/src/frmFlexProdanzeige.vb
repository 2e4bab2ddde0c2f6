' Shows production data (lot, bar, part, count of parts and tool data) from an OLE DB database as
' a tree in a FlexGrid, with count subtotals per group. The constructor registers the three user
' functions Show, ShowAndRefresh and ShowWhereClause, and resF_evUserFkt routes each one to its
' public show method. The show methods call initFrm to open the shared connection and load the
' query text, then refreshFrm to rebuild the resF function-key object, then refreshData to fill,
' bind and lay out the grid. The fields whereClause, dsProdListView and treeLevel are shared
' between these calls, and a dsProdListView of Nothing means the data must be loaded again.
Imports ProjNetMain
Imports ProjNetMain.clsFormRes
Imports C1.Win.C1TrueDBGrid
Imports Microsoft.VisualBasic

Friend Class frmFlexProdanzeige

#Region "Class vars"

    ''' <summary>
    ''' This query is used when no stored query text was loaded. It counts the parts for each
    ''' combination of lot, bar, part and tool, and the LEFT JOIN keeps parts that have no tool
    ''' rows. The ORDER BY keeps equal lot, bar and part values next to each other, which the grid's
    ''' Subtotal grouping needs.
    ''' </summary>
    Const defQueryText As String = "SELECT LosNamen.LosName, StabDaten.StabNr, TeileDaten.TeileNr, Count(TeileDaten.TeileNr) AS Anzahl, WerkzeugDaten.WerkzNr, WerkzeugDaten.BearbNr, WerkzeugDaten.WerkzPos, WerkzeugDaten.UPR, WerkzeugDaten.Bezeichnung FROM ((LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName) INNER JOIN TeileDaten ON (StabDaten.StabNr = TeileDaten.StabNr) AND (StabDaten.LosName = TeileDaten.LosName)) LEFT JOIN WerkzeugDaten ON (TeileDaten.TeileNr = WerkzeugDaten.TeileNr) AND (TeileDaten.StabNr = WerkzeugDaten.StabNr) AND (TeileDaten.LosName = WerkzeugDaten.LosName) GROUP BY LosNamen.LosName, StabDaten.StabNr, TeileDaten.TeileNr, WerkzeugDaten.WerkzNr, WerkzeugDaten.BearbNr, WerkzeugDaten.WerkzPos, WerkzeugDaten.UPR, WerkzeugDaten.Bezeichnung ORDER BY LosNamen.LosName , StabDaten.StabNr, TeileDaten.TeileNr, WerkzeugDaten.WerkzNr;"

    ''' <summary>
    ''' The same name groups the user functions registered with app.addUserFkt, the clsFormRes
    ''' instance, and the fktName checked in resF_evUserFkt.
    ''' </summary>
    Const RESName As String = "ProdFlexData"
    Const QueryName As String = "FlexProdData"
    Private WithEvents resF As clsFormRes

    ''' <summary>
    ''' initFrm loads this text, and refreshData falls back to defQueryText while it is empty.
    ''' </summary>
    Dim sQuery As String = ""
    ''' <summary>
    ''' A non-empty value makes refreshData add it as a filter and open three tree levels, and it
    ''' sends mnuRefresh down the full reload path.
    ''' </summary>
    Dim whereClause As String = ""

    ''' <summary>
    ''' This is the DataSet table name used for both Fill and the Tables lookup, in refreshData and
    ''' in mnuRefresh_Click.
    ''' </summary>
    Dim qProdListe As String = "Produktionsdaten"

    Dim dsProdListe As DataSet

    ''' <summary>
    ''' Nothing works as the "not loaded" flag: showProdData reloads only then, and the lot filter
    ''' does nothing until a view exists.
    ''' </summary>
    Dim dsProdListView As DataView = Nothing
    Dim adapProd As OleDb.OleDbDataAdapter
    Dim cmdbuildProd As OleDb.OleDbCommandBuilder

    ''' <summary>
    ''' This is the outline level passed to grid.Tree.Show. The node buttons keep it at 0, 2, 3 or
    ''' 4, and a where clause sets it to 3.
    ''' </summary>
    Dim treeLevel As Short = 0

#End Region

#Region "Class Functions"

    ''' <summary>
    ''' Initialize Grid
    ''' </summary>
    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        Try

            ' resF_evUserFkt maps these three sub-function names to showProdData,
            ' showRefreshProdData and showWhereClauseProdData.
            app.addUserFkt(RESName, "Show")
            app.addUserFkt(RESName, "ShowAndRefresh")
            app.addUserFkt(RESName, "ShowWhereClause")

            resF = New clsFormRes(Me, RESName, "Proddaten", Me.Panel1)
            ' F12 raises the "Ende" sub-function, which resF_evUserFkt handles by closing the
            ' form.
            resF.setFktButtonText(Keys.F12, 0, "Ende", app.getImageDef("Exit", ""), RESName, "Ende")

        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmData_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try

            ' A close by the user only hides the form, so the loaded data survives and
            ' showProdData can show it again without reloading. Other close reasons fall through
            ' and release resF.
            If e.CloseReason = CloseReason.UserClosing Then

                e.Cancel = True
                Me.Hide()

                Exit Sub

            End If

        Catch ex As Exception

        End Try

        Try

            Try


            Catch ex As Exception

            End Try


            Try

                resF.close()

            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles mnuExit.Click


        Try

            ' Menu exit hides the form in the same way as a user close.
            Me.Hide()

        Catch ex As Exception

        End Try

    End Sub

    Public Sub showProdData(Optional ByVal losFilter As String = "")

        Try

            ' A view built with a where clause is discarded here, so the unfiltered data is loaded
            ' below.
            If whereClause <> "" Then
                whereClause = ""
                dsProdListView = Nothing
            End If

        Catch ex As Exception

        End Try


        Try

            ' initFrm and refreshFrm run only when no view is cached, so showing the form again
            ' reuses the earlier data.
            If dsProdListView Is Nothing Then

                Try

                    initFrm()

                Catch ex As Exception

                End Try


                Try

                    refreshFrm()

                Catch ex As Exception
                    app.msgBoxComm(ex)
                End Try


            End If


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

        Try

            ' The data load follows Me.Show and app.resizeFrm, and it is skipped when the cached
            ' view still exists.
            If dsProdListView Is Nothing Then

                Try

                    refreshData()

                Catch ex As Exception
                    app.msgBoxComm(ex)
                End Try

            End If

        Catch ex As Exception

        End Try

        Try

            ' Setting the text fires mnuJobFilter_TextChanged, which applies the lot-name prefix
            ' filter. An empty losFilter keeps whatever filter text is already there.
            If losFilter <> "" Then

                Me.mnuJobFilter.Text = losFilter

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Initialize Grid
    ''' </summary>
    Public Sub showRefreshProdData(Optional ByVal losFilter As String = "")

        ' Unlike showProdData, this method always reruns initFrm, refreshFrm and refreshData, so
        ' the data is read again even when a view is cached.
        Try

            If whereClause <> "" Then
                whereClause = ""
                dsProdListView = Nothing
            End If

        Catch ex As Exception

        End Try


        Try

            initFrm()

        Catch ex As Exception

        End Try


        Try

            refreshFrm()

        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

        Try

            Me.Show()

        Catch ex As Exception

        End Try

        Try

            app.resizeFrm(Me)

        Catch ex As Exception

        End Try

        Try

            refreshData()

        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

        Try

            If losFilter <> "" Then

                Me.mnuJobFilter.Text = losFilter

            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Initialize Grid
    ''' </summary>
    Public Sub showWhereClauseProdData(ByVal where As String)

        Try

            ' The new clause is stored and the view cleared only when the clause changes, but the
            ' reload below runs either way.
            If whereClause <> where Then
                whereClause = where
                dsProdListView = Nothing
            End If

        Catch ex As Exception

        End Try

        Try

            initFrm()

        Catch ex As Exception

        End Try


        Try

            refreshFrm()

        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

        Try

            Me.Show()

        Catch ex As Exception

        End Try


        Try

            app.resizeFrm(Me)

        Catch ex As Exception

        End Try


        Try

            refreshData()

        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try


        Try

            ' The lot filter text is cleared, so the TextChanged handler resets RowFilter and the
            ' where-clause result is shown without a lot-prefix restriction.
            Me.mnuJobFilter.Text = ""

        Catch ex As Exception

        End Try

    End Sub

    Public Sub initFrm()

        Try

            ' The shared connection is created only once. When no prodFile is set it points at
            ' system\prog.mdb under appPath, and later calls only reopen it.
            If conn Is Nothing Then
                conn = New OleDb.OleDbConnection

                If prodFile = "" Then
                    prodFile = appPath & "\system\prog.mdb"
                End If

                conn.ConnectionString = getConString(prodFile)
            End If

            If conn.State <> ConnectionState.Open Then conn.Open()

        Catch ex As Exception
            app.msgBoxComm(ex, "Error open prog.mdb!")
        End Try


        Try
            ' getQueryText takes ProjNetMain's own OleDbConnection class, so a connection of that
            ' class is opened on the same file.
            Dim connMain As Object = Activator.CreateInstance(GetType(ProjNetMain.clsAppData).Assembly.GetType("System.Data.OleDb.OleDbConnection"), conn.ConnectionString)
            connMain.Open()
            ' sQuery gets the text that getQueryText returns for QueryName, with defQueryText
            ' passed as the fallback. If this step fails, sQuery keeps its earlier value.
            sQuery = app.getQueryText(connMain, QueryName, defQueryText)
            connMain.Close()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub refreshFrm()

        ' resF is declared WithEvents, so assigning the new instance moves the errLine and
        ' evUserFkt handlers to it.
        Try

            If Not (resF Is Nothing) Then
                resF.close()
                resF = Nothing
            End If

            resF = New clsFormRes(Me, RESName, "Proddaten", Me.Panel1)
            resF.setFktButtonText(Keys.F12, 0, "Ende", app.getImageDef("Exit", ""), RESName, "Ende")

        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

    End Sub

    Private Sub refreshData()

        Try

            app.WaitCursor(True)

        Catch ex As Exception

        End Try

        Try

            Dim sSelect As String
            Dim parentCol As DataColumn() = New DataColumn(0) {}
            Me.grid.Visible = False

            Dim orgTable As String = Me.qProdListe
            Me.grid.Enabled = False
            Me.grid.DataSource = Nothing
            Me.dsProdListView = Nothing

            ' The grid is unbound and hidden before the reload, and it is made visible again in
            ' its own Try, so it is shown even if loading fails.
            If conn.State <> ConnectionState.Open Then conn.Open()

            If Not (Me.dsProdListe Is Nothing) Then Me.dsProdListe.Clear()
            ' Each load gets a fresh DataSet, and the earlier one is cleared first.
            Me.dsProdListe = New DataSet()

            sSelect = defQueryText
            If sQuery <> "" Then sSelect = sQuery

            If whereClause <> "" Then

                ' Example: "LosName = 'a' and TeileNr = 7" becomes "losnamen.losname = 'a' and
                ' teiledaten.teilenr = 7". The bare column names are qualified here before the
                ' filter is merged into the select by app.sqlGetString.
                Dim queryFilter As String = whereClause.Trim.ToLower

                If queryFilter.StartsWith("losname") Then queryFilter = "losnamen." & queryFilter
                If queryFilter.Contains(" losname") Then queryFilter = queryFilter.Replace(" losname", " losnamen.losname")
                If queryFilter.Contains(" teilenr") Then queryFilter = queryFilter.Replace(" teilenr", " teiledaten.teilenr")

                sSelect = app.sqlGetString(sSelect, queryFilter)

                treeLevel = 3
            End If

            Me.adapProd = New OleDb.OleDbDataAdapter(sSelect, conn)

            Try

            Catch ex As Exception
                app.msgBoxComm(ex, "Error Schema mapping !")
            End Try

            Try

                ' A Fill failure is reported but does not stop this method. If the table was never
                ' created, the Tables lookup below throws and the outer handler reports "Error
                ' Refresh DB-Data!".
                Me.adapProd.Fill(Me.dsProdListe, orgTable)

            Catch ex As Exception
                app.msgBoxComm(ex, "Error fill dataset!")
            End Try


            ' The grid is bound to the table's DefaultView, the same view whose RowFilter the lot
            ' filter changes.
            Me.dsProdListView = Me.dsProdListe.Tables(orgTable).DefaultView

            Me.grid.DataSource = Me.dsProdListView

            grid.DataMember = ""
            grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.MultiColumn

            grid.Refresh()
            grid.Enabled = False

            grid.AllowAddNew = False
            grid.AllowDelete = False
            grid.Enabled = True

            Try

                ' Column widths are measured from at most rows 1 to 30. For example, 200 rows
                ' measure rows 1 to 30, and 12 rows measure rows 1 to 11.
                If grid.Rows.Count > 30 Then

                    grid.AutoSizeCols(1, 1, 30, grid.Cols.Count - 1, 30)

                Else

                    grid.AutoSizeCols(1, 1, grid.Rows.Count - 1, grid.Cols.Count - 1, 30)

                End If

            Catch ex As Exception
                app.msgBoxComm(ex)
            End Try

            Try

                grid.Tree.Show(treeLevel)
            Catch ex As Exception

            End Try

        Catch ex As Exception
            app.msgBoxComm(ex, "Error Refresh DB-Data!")

        End Try

        Try

            grid.Visible = True

        Catch ex As Exception

        End Try

        Try

            app.WaitCursor(False)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub grid_AfterDataRefresh(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) _
        Handles grid.AfterDataRefresh

        Try

            ' Each rebind sets the tree to column 1 and adds Count subtotal nodes over the Anzahl
            ' column: level 0 groups on column 1 and level 2 groups on column 3. No level 1 nodes
            ' are made, which matches the node buttons skipping level 1. If the Anzahl column is
            ' missing, no subtotals are added.
            grid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Simple
            grid.Tree.Column = 1
            grid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly

            Try

                Dim colAnzahl As Integer = grid.Cols("Anzahl").SafeIndex

                grid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Count, 0, 1, colAnzahl)
                grid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Count, 2, 3, colAnzahl)

            Catch ex As Exception

            End Try


        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuJobFilter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles mnuJobFilter.TextChanged

        Try
            ' Before the first load there is no view to filter.
            If Me.dsProdListView Is Nothing Then Exit Sub
        Catch ex As Exception

        End Try

        Try

            grid.Enabled = False
            grid.Visible = False

            If mnuJobFilter.Text <> "" Then

                ' The match is on the lot-name prefix, and quotes are doubled. For example, the
                ' text A'1 gives "LosName Like 'A''1*'".
                dsProdListView.RowFilter = "LosName Like '" & mnuJobFilter.Text.Replace("'", "''") & "*'"

            Else

                dsProdListView.RowFilter = ""

            End If

            ' The grid stays hidden and disabled until the next timer tick shows it again and
            ' reapplies treeLevel.
            Me.tmrShowLevel.Enabled = True

        Catch ex As Exception

        End Try


    End Sub

    Private Sub tmrShowLevel_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles tmrShowLevel.Tick

        Try

            Me.grid.Enabled = True
            Me.grid.Visible = True
            Me.grid.Tree.Show(treeLevel)
            ' The timer switches itself off, so it acts only once for each filter change.
            Me.tmrShowLevel.Enabled = False

        Catch ex As Exception

        End Try

    End Sub

    Private Sub resF_errLine(ByVal e As clsFormRes.evErrLineArgs) Handles resF.errLine

        Try

            ' A message with an area shows the area and the text in the colour the event supplies.
            ' An empty message clears the label to light grey, and a bare message turns it beige.
            If e.bereich <> "" Then
                lblErr.Text = e.bereich & " => " & e.meldetext
                lblErr.BackColor = e.backColor
            Else
                If e.meldetext = "" Then
                    lblErr.Text = ""
                    lblErr.BackColor = Color.FromArgb(255, 244, 244, 244)
                Else
                    lblErr.Text = e.meldetext
                    lblErr.BackColor = Color.Beige
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub resF_evUserFkt(ByRef e As evUserFktArgs) Handles resF.evUserFkt

        Try
            ' The function is handled only on button release, and only for this form's RESName
            ' group.
            If Not e.buttonUp Then Exit Sub
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

        Try
            If e.fktName = RESName Then

                Dim path As String = ""

                Select Case e.subFktName

                    Case "Show"

                        If e.path <> "" Then
                            path = e.path
                        End If


                        ' A non-empty parameter overrides the path. For example, path "X" with
                        ' parameter "Y" passes "Y". For ShowWhereClause this value is the where
                        ' clause.
                        If e.parameter <> "" Then
                            path = e.parameter
                        End If

                        Me.showProdData(path)


                    Case "ShowAndRefresh"

                        If e.path <> "" Then
                            path = e.path
                        End If

                        If e.parameter <> "" Then
                            path = e.parameter
                        End If

                        Me.showRefreshProdData(path)

                    Case "ShowWhereClause"

                        If e.path <> "" Then
                            path = e.path
                        End If

                        If e.parameter <> "" Then
                            path = e.parameter
                        End If

                        Me.showWhereClauseProdData(path)

                    Case "Ende"

                        Me.Close()

                End Select

            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
           Handles mnuRefresh.Click

        Try

            app.WaitCursor(True)

        Catch ex As Exception

        End Try

        Try

            Me.grid.Visible = False


            ' With a where clause set, the clause is dropped and refreshData reruns without it,
            ' keeping treeLevel as it was. Otherwise the existing adapter refills the same table
            ' in place.
            If Me.whereClause <> "" Then
                whereClause = ""
                refreshData()
            Else

                Try

                    ' This path relies on adapProd and dsProdListe from an earlier refreshData.
                    Me.dsProdListe.Clear()
                    Me.adapProd.Fill(Me.dsProdListe, Me.qProdListe)

                Catch ex As Exception
                    app.msgBoxComm(ex, "Error fill dataset!")
                End Try


                Me.dsProdListView = Me.dsProdListe.Tables(Me.qProdListe).DefaultView

                Me.grid.DataSource = Me.dsProdListView

                grid.DataMember = ""
                grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.MultiColumn

                grid.Refresh()

                Try

                    If Me.grid.Rows.Count > 30 Then

                        grid.AutoSizeCols(1, 1, 30, grid.Cols.Count - 1, 30)

                    Else

                        grid.AutoSizeCols(1, 1, grid.Rows.Count - 1, grid.Cols.Count - 1, 30)

                    End If

                Catch ex As Exception
                    app.msgBoxComm(ex)
                End Try


                Me.grid.Tree.Show(treeLevel)

            End If

        Catch ex As Exception

        End Try

        Try

            Me.grid.Visible = True

        Catch ex As Exception

        End Try

        Try

            app.WaitCursor(False)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuNodePlus_Click(ByVal sender As Object, ByVal e As EventArgs) _
         Handles mnuNodePlus.Click

        Try

            ' Level 1 is skipped, so the steps go 0, 2, 3, 4. For example, from 0 the level
            ' becomes 1 and is then raised to 2, and at 4 it stays at 4.
            treeLevel += 1
            If treeLevel = 1 Then treeLevel = 2
            If treeLevel > 4 Then treeLevel = 4
            Me.grid.Tree.Show(treeLevel)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuNodeMinus_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles mnuNodeMinus.Click

        Try
            ' This mirrors the plus button: from 2 the level becomes 1 and then 0, and at 0 it
            ' stays at 0.
            treeLevel -= 1
            If treeLevel = 1 Then treeLevel = 0
            If treeLevel < 0 Then treeLevel = 0
            Me.grid.Tree.Show(treeLevel)

        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
