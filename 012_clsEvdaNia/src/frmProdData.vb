' Shows production data from an Access database as a grouped tree grid, filtered by lot name.
' showProdData runs initFrm, which opens the OleDb connection and gets the query text from
' getQueryText, passing the built-in SQL as the default. It then runs refreshFrm, which rebuilds
' the form resource and its F12 button and calls refreshData to fill a DataSet and bind its
' default view to the grid. After each data refresh the grid handler turns the rows into a tree
' with count subtotals. Filter changes hide the grid until a timer shows it again, collapsed.
Imports ProjNetMain
Imports System.Data.OleDb
Imports C1.Win.C1FlexGrid

Class frmProdData
    ''' <summary>
    ''' Built-in SQL, used when no query text is loaded. The LEFT JOIN keeps parts that have no tool
    ''' rows, with their tool columns null. Grouping on every tool column makes Anzahl a count per
    ''' lot, bar, part and tool combination. The ORDER BY on the leading columns keeps each group
    ''' contiguous, which the grid's subtotal grouping relies on.
    ''' </summary>
    Private Const defQueryText = "SELECT LosNamen.LosName, StabDaten.StabNr, TeileDaten.TeileNr, Count(TeileDaten.TeileNr) AS Anzahl, WerkzeugDaten.WerkzNr, WerkzeugDaten.BearbNr, WerkzeugDaten.WerkzPos, WerkzeugDaten.UPR, WerkzeugDaten.Bezeichnung FROM ((LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName) INNER JOIN TeileDaten ON (StabDaten.StabNr = TeileDaten.StabNr) AND (StabDaten.LosName = TeileDaten.LosName)) LEFT JOIN WerkzeugDaten ON (TeileDaten.TeileNr = WerkzeugDaten.TeileNr) AND (TeileDaten.StabNr = WerkzeugDaten.StabNr) AND (TeileDaten.LosName = WerkzeugDaten.LosName) GROUP BY LosNamen.LosName, StabDaten.StabNr, TeileDaten.TeileNr, WerkzeugDaten.WerkzNr, WerkzeugDaten.BearbNr, WerkzeugDaten.WerkzPos, WerkzeugDaten.UPR, WerkzeugDaten.Bezeichnung ORDER BY LosNamen.LosName , StabDaten.StabNr, TeileDaten.TeileNr, WerkzeugDaten.WerkzNr;"
    ''' <summary>
    ''' Serves as the resource name for clsFormRes and as the function name that resF_evUserFkt
    ''' matches on. Both uses must stay equal.
    ''' </summary>
    Private Const RESName As String = "FlexProdData"
    Private Const QueryName As String = "FlexProdData"
    ''' <summary>
    ''' Empty until the first initFrm call, which then fixes the path below appPath for the life of
    ''' the form.
    ''' </summary>
    Private prodFile As String = ""

    '---------------------------------------------------------------------------------------
    ' Module    : frmProdData
    ' DateTime  : 11.10.2005 11:53
    ' Purpose   : Liste Produktionsdaten aus prog.mdb
    '---------------------------------------------------------------------------------------
    '
    ' class variables for data treatment
    ' 
    ' 
    Private WithEvents resF As clsFormRes
    Private resG As clsGridRes
    Private sQuery As String = ""              ' Read query from prog.mdb
    Private conn As OleDbConnection
    ''' <summary>
    ''' Table name inside dsProdListe. refreshData and mnuRefresh_Click must both use it so the
    ''' refresh fills the same table.
    ''' </summary>
    Private qProdListe As String = "Produktionsdaten" ' Key Name from ListofData
    Private dsProdListe As DataSet            ' Complete dataset
    Private dsProdListView As DataView        ' actual view as object
    Private adapProd As OleDbDataAdapter      ' Table adapter
    Private cmdbuildProd As OleDbCommandBuilder       ' Command builder
    Private flagResize As Boolean

    ''' <summary>
    ''' Closing by the user is cancelled and the form is only hidden, so its data survives for the
    ''' next showProdData. Other close reasons release the connection and resources. Each release is
    ''' in its own Try so one failure does not skip the rest.
    ''' </summary>
    Private Sub frmData_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Me.Hide()
                Return
            End If
        Catch ex As Exception

        End Try
        Try
            conn.Close()
        Catch ex As Exception

        End Try
        Try
            resG.close()
        Catch ex As Exception

        End Try

        Try
            resF.close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Every call re-initialises the form: a new connection, a fresh query and a reload. If
    ''' losFilter is non-empty and differs from the box, setting the box text raises TextChanged,
    ''' which applies the filter. For example, "A12" with an empty box gives RowFilter "LosName Like
    ''' 'A12*'".
    ''' </summary>
    Public Sub showProdData(Optional ByVal losFilter As String = "")
        Try
            initFrm()
        Catch ex As Exception

        End Try
        Try
            Show()
        Catch ex As Exception

        End Try

        Try
            cBuild.resizeFrm(Me)
        Catch ex As Exception

        End Try
        Try
            If losFilter <> "" AndAlso mnuJobFilter.Text <> losFilter Then
                mnuJobFilter.Text = losFilter
            ElseIf mnuJobFilter.Text <> "" Then
                ' An unchanged text raises no TextChanged, so the box's filter is applied here.
                mnuJobFilter_TextChanged(mnuJobFilter, EventArgs.Empty)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A failure to open the connection is only reported. Execution still continues to the query
    ''' lookup and refresh, which then report their own errors.
    ''' </summary>
    Public Sub initFrm()
        Try
            If prodFile = "" Then
                prodFile = appPath & "\system\prog.mdb"
            End If
            conn = New OleDbConnection
            conn.ConnectionString = getConString(prodFile)
            If conn.State <> ConnectionState.Open Then
                conn.Open()
            End If
        Catch ex As Exception
            cBuild.msgBoxComm(ex, "Error open prog.mdb!")
        End Try

        sQuery = getQueryText(conn, QueryName, defQueryText)
        Try
            refreshFrm()
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The old clsFormRes is closed before a new one is assigned. Assigning to the WithEvents field
    ''' moves the errLine and evUserFkt handlers to the new instance. The F12 button's "Ende"
    ''' subfunction is what resF_evUserFkt reacts to.
    ''' </summary>
    Private Sub refreshFrm()

        Try
            If Not resF Is Nothing Then
                resF.close()
                resF = Nothing
            End If
            resF = New clsFormRes(Me, RESName, "DRE", Panel1, Nothing, False, Nothing, "", True, 0)
            resF.setFktButtonText(Keys.F12, 0, "Ende", ImageList3.Images("Exit"), "FlexProdData", "Ende", False)
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try
        Try
            refreshData()
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The grid is disabled and unbound before reloading, so it never shows a view of a DataSet
    ''' being replaced. The loaded query text takes precedence over defQueryText.
    ''' </summary>
    Private Sub refreshData()
        Try
            Dim pk(0) As DataColumn
            Dim sqlToExec As String
            If Not resG Is Nothing Then
                resG.close()
                resG = Nothing
            End If
            Dim tableName As String = qProdListe
            grid.Enabled = False

            grid.DataSource = Nothing
            dsProdListView = Nothing

            If conn.State <> ConnectionState.Open Then
                conn.Open()
            End If
            If Not dsProdListe Is Nothing Then
                dsProdListe.Clear()
            End If

            dsProdListe = New DataSet
            sqlToExec = defQueryText
            If sQuery <> "" Then
                sqlToExec = sQuery
            End If
            adapProd = New OleDbDataAdapter(sqlToExec, conn)
            Try
                ' Loads columns and key information from the query before Fill. Each step reports
                ' its own error, so rows may still load if schema mapping fails.
                adapProd.FillSchema(dsProdListe, SchemaType.Mapped, tableName)
            Catch ex As Exception
                cBuild.msgBoxComm(ex, "Error Schema mapping !")
            End Try
            Try
                adapProd.Fill(dsProdListe, tableName)
            Catch ex As Exception
                cBuild.msgBoxComm(ex, "Error fill dataset!")
            End Try

            dsProdListView = dsProdListe.Tables(tableName).DefaultView
            grid.DataSource = dsProdListView

            grid.DataMember = ""
            grid.AllowSorting = AllowSortingEnum.MultiColumn
            grid.Refresh()
            grid.Enabled = False
            grid.Visible = True
            grid.AllowAddNew = False
            grid.AllowDelete = False
            grid.Enabled = True
            ' Collapses the tree to its top level after binding.
            grid.Tree.Show(0)

        Catch ex As Exception
            cBuild.msgBoxComm(ex, "Error Refresh DB-Data!")
        End Try

    End Sub

    ''' <summary>
    ''' Runs after every binding or filter change, so the tree and subtotals are rebuilt each time.
    ''' Count subtotals are placed on the Anzahl column at node levels 0, 2 and 3, grouped on grid
    ''' columns 1, 3 and 4. Count counts the rows in each group; it does not sum Anzahl.
    ''' </summary>
    Private Sub grid_AfterDataRefresh(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles grid.AfterDataRefresh
        Try
            grid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Complete
            grid.Tree.Column = 1
            grid.AllowMerging = AllowMergingEnum.Nodes

            Try
                Dim colNr As Integer = grid.Cols("Anzahl").SafeIndex
                grid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Count, 0, 1, colNr)
                grid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Count, 2, 3, colNr)
                grid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Count, 3, 4, colNr)
                grid.AutoSizeCols(1, 1, 30, grid.Cols.Count, 30, AutoSizeFlags.IgnoreHidden)
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Doubling single quotes keeps the typed text a literal inside the DataView filter expression,
    ''' and the trailing * makes it a prefix match. For example, O'K becomes LosName Like 'O''K*'.
    ''' The grid stays hidden until the timer fires, so it is not seen while subtotals are rebuilt.
    ''' </summary>
    Private Sub mnuJobFilter_TextChanged(ByVal sender As System.Object, ByVal e As EventArgs) _
    Handles mnuJobFilter.TextChanged
        Try
            If dsProdListView Is Nothing Then Return
        Catch ex As Exception

        End Try
        Try
            grid.Enabled = False
            grid.Visible = False
            If mnuJobFilter.Text <> "" Then
                dsProdListView.RowFilter = "LosName Like '" & Replace(mnuJobFilter.Text, "'", "''") & "*'"
            Else
                dsProdListView.RowFilter = ""
            End If
            tmrShowLevel.Enabled = True

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' One-shot tick: shows the filtered grid collapsed to level 0, then stops the timer until the
    ''' next filter change.
    ''' </summary>
    Private Sub tmrShowLevel_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrShowLevel.Tick
        Try
            grid.Enabled = True
            grid.Visible = True
            grid.Tree.Show(0)
            tmrShowLevel.Enabled = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A non-empty bereich is prefixed to the message. An empty bereich together with an empty
    ''' message hides the label.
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
    ''' Only button-up events act, so one press triggers once. "Ende" closes the form through
    ''' frmData_FormClosing.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles resF.evUserFkt
        Static pzList As New Collection
        Try
            If e.buttonUp = False Then
                Return
            End If
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try

        Try
            If e.fktName = RESName Then
                Select Case e.subFktName
                    Case "Ende"
                        Me.Close()
                    Case Else

                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmData_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        flagResize = True
    End Sub

    ''' <summary>
    ''' Reuses the existing adapter and query text without reloading the schema. If initFrm has
    ''' never run, dsProdListe is Nothing and the outer Try swallows the error.
    ''' </summary>
    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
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
            grid.AllowSorting = AllowSortingEnum.MultiColumn
            grid.Refresh()
        Catch ex As Exception

        End Try
    End Sub

End Class
