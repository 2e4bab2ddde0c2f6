''' <summary>
''' Lets the user browse, filter, edit, add and delete rows of the Formeln table in the konvert.mdb
''' Access database under the application folder, using a C1 TrueDBGrid. showKonvertData runs
''' initFrm, which builds a new OleDb connection and calls refreshFrm. refreshFrm recreates the
''' clsFormRes resource before refreshData fills the shared DataSet and binds the grid, because the
''' clsGridRes wrapper is built from that resource. Each cell edit is written straight back, one
''' field at a time, through updateAccess. Inserts and deletes run their own commands and then
''' refill the same DataSet through the adapter kept from refreshData, and a user close only hides
''' the form so the instance is reused.
''' </summary>
Friend Class frmKonvertFormeln

    Private Const RESName As String = "KonvertFormeln"
    Private Const sTabelle As String = "Formeln"

    'database
    Private qProdListe As String = RESName
    ''' <summary>
    ''' Stays empty until the first initFrm, which points it at system\konvert.mdb; later calls keep
    ''' that path.
    ''' </summary>
    Dim prodFile As String = ""

    ''' <summary>
    ''' Declared WithEvents so errLine and evUserFkt reach the handlers below; refreshFrm replaces
    ''' the instance on every refresh.
    ''' </summary>
    Private WithEvents resF As ProjNetMain.clsFormRes
    Dim resG As ProjNetMain.clsGridRes

    Dim conn As OleDb.OleDbConnection
    Dim dsProdListe As DataSet
    Dim dsProdListView As DataView
    ''' <summary>
    ''' Created in refreshData and reused by the edit, insert and delete handlers to refill the
    ''' DataSet, so those handlers depend on refreshData having run first.
    ''' </summary>
    Dim adapProd As OleDb.OleDbDataAdapter
    Dim cmdbuildProd As OleDb.OleDbCommandBuilder

    Dim sFilterMark As String = " - "
    ''' <summary>
    ''' Formelname of the current row as it was before an edit; set in BeforeColEdit and read in
    ''' AfterColEdit.
    ''' </summary>
    Dim sEditName As String = ""

    Private Sub frmData_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' A UserClosing close is cancelled and the form is only hidden, so the connection and
            ' grid stay alive for the next showKonvertData.
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Me.Hide()
                Exit Sub
            End If

        Catch ex As Exception

        End Try

        ' Any other close reason releases the connection, then the grid and form resources, each
        ' in its own Try so one failure does not skip the rest.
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

    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuExit.Click
        Try

            Me.Hide()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each call rebuilds the connection and reloads all data before showing and resizing the form.
    ''' </summary>
    Sub showKonvertData()

        Try
            initFrm()
        Catch ex As Exception

        End Try

        Try
            Me.Show()
        Catch ex As Exception

        End Try
        Try
            modEvdaNia.cBuild.resizeFrm(Me)
        Catch ex As Exception

        End Try

    End Sub
    Sub initFrm()
        Try
            modEvdaNia.writeEditKonvert()
        Catch ex As Exception

        End Try

        Try
            If prodFile = "" Then
                prodFile = modEvdaNia.appPath & "\system\konvert.mdb"
            End If

            ' The previous connection is closed before it is replaced, so repeated initFrm calls
            ' do not leave connections open.
            If Not conn Is Nothing Then
                conn.Close()
            End If
            conn = New OleDb.OleDbConnection

            conn.ConnectionString = modEvdaNia.getConString(prodFile)

        Catch ex As Exception
            modEvdaNia.cBuild.msgBoxComm(ex)
        End Try

        ' Runs even if connection setup failed; refreshData then reports that failure through its
        ' own catch.
        Try
            refreshFrm()
        Catch ex As Exception
            modEvdaNia.cBuild.msgBoxComm(ex)
        End Try

        Try

        Catch ex As Exception
            modEvdaNia.cBuild.msgBoxComm(ex)
        End Try

    End Sub
    Private Sub refreshFrm()

        Try
            If Not resF Is Nothing Then
                resF.close()
                resF = Nothing
            End If
            ' Must exist before refreshData runs, because the clsGridRes built there is given
            ' resF.
            resF = New ProjNetMain.clsFormRes(Me, RESName, "DRE", Panel1, Nothing, False, Nothing, "", True, 0)

            ' F12 is labelled Ende and tagged with function RESName and sub-function "Ende", which
            ' is exactly the pair resF_evUserFkt matches.
            resF.setFktButtonText(Keys.F12, 0, "Ende", ImageList3.Images.Item("Exit"), RESName, "Ende", False)

        Catch ex As Exception
            modEvdaNia.cBuild.msgBoxComm(ex)
        End Try


        Try
            refreshData()
        Catch ex As Exception
            modEvdaNia.cBuild.msgBoxComm(ex)
        End Try


    End Sub
    Private Sub refreshData()
        Try

            Dim query As String
            Dim UserDataColumn(0) As DataColumn

            ' The old grid resource is closed before the grid is rebound to a new view.
            If Not resG Is Nothing Then
                resG.close()
                resG = Nothing
            End If

            ' The grid is disabled and unbound while the DataSet is replaced, and is only
            ' re-enabled at the end.
            grid.Enabled = False
            grid.DataSource = Nothing
            dsProdListView = Nothing
            If Not conn.State = ConnectionState.Open Then
                conn.Open()
            End If

            If Not dsProdListe Is Nothing Then
                dsProdListe.Clear()
            End If

            dsProdListe = New DataSet

            query = "Select * from " & sTabelle


            adapProd = New OleDb.OleDbDataAdapter(query, conn)

            Try
                ' The schema is loaded first so the table gets column types and keys from the
                ' database; if this fails, Fill is still tried.
                adapProd.FillSchema(dsProdListe, SchemaType.Mapped, qProdListe)
            Catch ex As Exception
                modEvdaNia.cBuild.msgBoxComm(ex, "Error Schema mapping !")
            End Try


            Try
                adapProd.Fill(dsProdListe, qProdListe)
            Catch ex As Exception
                modEvdaNia.cBuild.msgBoxComm(ex, "Error fill dataset!")
            End Try

            ' The grid is bound to the DefaultView, so the RowFilter set in grid_FilterChange
            ' restricts what is shown.
            dsProdListView = dsProdListe.Tables(qProdListe).DefaultView

            grid.DataSource = dsProdListView
            grid.DataMember = ""
            grid.Refresh()

            Try
                resG = New ProjNetMain.clsGridRes(resF, Me, grid, RESName, "DRE", True, True)
            Catch ex As Exception

            End Try


            grid.Splits(0).FilterBar = True
            grid.AllowFilter = False
            grid.Splits(0).FilterBarStyle.BackColor = Color.Yellow
            grid.Splits(0).FilterWatermarkStyle.BackColor = Color.Yellow

            Try
                Dim col As Object
                ' col is late-bound Object; the surrounding catch keeps a column without
                ' FilterWatermark from stopping the refresh.
                For Each col In grid.Columns
                    col.FilterWatermark = sFilterMark
                Next
            Catch ex As Exception

            End Try


            grid.Enabled = False
            grid.Visible = True
            grid.AllowFilter = True

            ' Rows cannot be added or deleted in the grid itself; that only happens through the
            ' popup menu handlers.
            grid.AllowAddNew = False
            grid.AllowDelete = False
            grid.Enabled = True

        Catch ex As Exception
            modEvdaNia.cBuild.msgBoxComm(ex, "Error Refresh DB-Data!")
        End Try
    End Sub
    ''' <summary>
    ''' Shows status messages from resF in lblSPS, applying the colours first.
    ''' </summary>
    Private Sub resF_errLine(ByVal e As ProjNetMain.clsFormRes.evErrLineArgs) Handles resF.errLine

        Try
            lblSPS.BackColor = e.backColor
            lblSPS.ForeColor = e.foreColor

        Catch ex As Exception

        End Try

        Try


            ' With bereich "DB" and meldetext "Fehler", the label reads "DB => Fehler"; if both
            ' are empty, the label is hidden.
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

    '---------------------------------res------------------------------------------------------------
    Private Sub resF_evUserFkt(ByRef e As ProjNetMain.clsFormRes.evUserFktArgs) Handles resF.evUserFkt

        Static tempColl As Collection = New Collection

        Try
            ' Only the button-release event is acted on, so each press runs its function once.
            If e.buttonUp = False Then
                Exit Sub
            End If


        Catch ex As Exception
            modEvdaNia.cBuild.msgBoxComm(ex)
        End Try


        Try
            If e.fktName = RESName Then

                Select Case e.subFktName

                    Case "Ende"
                        ' Close goes through frmData_FormClosing, which decides whether the form
                        ' is hidden or released.
                        Me.Close()


                End Select

            End If



        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the view's RowFilter from every column's filter-bar text, joining non-empty filters
    ''' with " and " as substring Like matches.
    ''' </summary>
    Private Sub grid_FilterChange(sender As Object, e As EventArgs) Handles grid.FilterChange

        Dim colfilter As String
        Dim newtakfilt As String

        Try
            newtakfilt = ""
            For Each col As C1.Win.C1TrueDBGrid.C1DataColumn In Me.grid.Columns
                colfilter = ""

                colfilter = escapeLikeValue(col.FilterText)
                If colfilter <> "" Then
                    If newtakfilt <> "" Then
                        newtakfilt = newtakfilt & " and "
                    End If

                    'numeric muß zuerst gemacht werden
                    If col.DataType.Name = "String" Then
                        If IsNumeric(colfilter) Then
                            newtakfilt = newtakfilt & "[" & col.DataField & "] Like '%" & colfilter & "%'"
                        Else
                            newtakfilt = newtakfilt & col.DataField & " Like '%" & colfilter & "%'"
                        End If
                    Else
                        ' Non-string columns are converted to String so the same substring match
                        ' works, e.g. a value 1500 matches the filter 50.
                        newtakfilt = newtakfilt & "Convert(" & col.DataField & ", 'System.String') Like '%" & colfilter & "%'"
                    End If
                End If
            Next
            ' If every filter box is empty, this sets an empty filter and all rows show again.
            dsProdListView.RowFilter = newtakfilt
        Catch ex As Exception
            cApp.msgBoxComm(ex, "Filter Error!")
        End Try

    End Sub

    Private Sub grid_BeforeColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColEditEventArgs) Handles grid.BeforeColEdit
        Try
            ' Records the key before the cell changes, so a rename of Formelname can still find
            ' the database row.
            sEditName = Me.grid.Columns("Formelname").CellText(Me.grid.Row)
        Catch ex As Exception
            sEditName = ""
        End Try
    End Sub

    Private Sub grid_AfterColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit
        Dim sName As String
        Try
            sName = ""
            Dim row As Integer
            row = Me.grid.Row
            sName = Me.grid.Columns("Formelname").CellText(row)
            ' When Formelname itself is edited from "A" to "B", the grid already shows "B", so the
            ' stored "A" is used as the key and the row is updated to "B".
            If e.Column.DataColumn.DataField = "Formelname" AndAlso sEditName <> "" Then
                sName = sEditName
            End If

            If sName <> "" Then
                ' Single quotes in the key are doubled for the SQL literal; a False result refills
                ' the DataSet so the grid shows the database contents again.
                If updateAccess(conn, sTabelle, "Formelname='" & sName.Replace("'", "''") & "'", e.Column.DataColumn.DataField, e.Column.DataColumn.Value.ToString) = False Then
                    Try

                        Try
                            dsProdListe.Clear()

                            adapProd.Fill(dsProdListe, qProdListe)
                        Catch ex As Exception
                            modEvdaNia.cBuild.msgBoxComm(ex, "Error fill dataset!")
                        End Try

                        dsProdListView = dsProdListe.Tables(qProdListe).DefaultView

                        grid.DataSource = dsProdListView
                        grid.DataMember = ""
                        grid.Refresh()

                    Catch ex As Exception

                    End Try

                End If
            End If

        Catch ex As Exception
            modEvdaNia.cApp.msgBoxComm(ex, "Error update !")
        End Try

    End Sub

    Private Sub mnuPopUpInsertLine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPopUpInsertLine.Click
        Dim cmd As OleDb.OleDbCommand
        Try

            ' Only acts if the grid has a Formelname column, since that field is the only one
            ' inserted.
            If grid.Columns.IndexOf("Formelname") <> -1 Then
                Dim sName As String = InputBox("New Formula:")
                ' InputBox returns an empty string on Cancel, so nothing is inserted in that case.
                If sName <> "" Then
                    sName = Trim(sName)
                    Dim sqlstring As String = "Insert into [" & sTabelle & "] (" & "Formelname" & ") VALUES (?)"
                    cmd = New OleDb.OleDbCommand(sqlstring, conn)
                    cmd.Parameters.AddWithValue("@Formelname", sName)
                    cmd.ExecuteNonQuery()
                End If
            End If

        Catch ex As Exception
            modEvdaNia.cApp.msgBoxComm(ex, "Error create !")

        End Try

        ' Refills after every attempt, successful or not, so the grid matches the database.
        Try
            Try
                dsProdListe.Clear()

                adapProd.Fill(dsProdListe, qProdListe)
            Catch ex As Exception
                modEvdaNia.cBuild.msgBoxComm(ex, "Error fill dataset!")
            End Try

            dsProdListView = dsProdListe.Tables(qProdListe).DefaultView

            grid.DataSource = dsProdListView
            grid.DataMember = ""
            grid.Refresh()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpDeleteLine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPopUpDeleteLine.Click
        Dim cmd As OleDb.OleDbCommand

        Try
            If grid.Columns.IndexOf("Formelname") <> -1 Then
                Dim sName As String = ""
                Dim row As Integer
                Dim res As MsgBoxResult

                row = Me.grid.Row
                sName = Me.grid.Columns("Formelname").CellText(row)

                If sName <> "" Then
                    ' Only OK deletes.
                    res = MsgBox("Delete Formel=" & sName & " ?", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
                    If res = MsgBoxResult.Ok Then
                        Try
                            ' The name is passed as a parameter, so quotes in it need no escaping,
                            ' and every row with that Formelname is removed.
                            Dim sqlstring As String = "Delete * from [" & sTabelle & "] where [" & "Formelname" & "]=?"
                            cmd = New OleDb.OleDbCommand(sqlstring, conn)
                            cmd.Parameters.AddWithValue("@Formelname", sName)
                            cmd.ExecuteNonQuery()
                        Catch ex As Exception
                            modEvdaNia.cBuild.msgBoxComm(ex, "Error delete Formel ! " & sName)
                        End Try
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
        ' Refills whether or not a row was deleted or the user cancelled.
        Try
            Try
                dsProdListe.Clear()

                adapProd.Fill(dsProdListe, qProdListe)
            Catch ex As Exception
                modEvdaNia.cBuild.msgBoxComm(ex, "Error fill dataset!")
            End Try

            dsProdListView = dsProdListe.Tables(qProdListe).DefaultView

            grid.DataSource = dsProdListView
            grid.DataMember = ""
            grid.Refresh()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmKonvertFormeln_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Try
            ' Enter commits the pending grid edit to the data source, which raises AfterColEdit
            ' and writes the value to the database.
            If e.KeyCode = Keys.Enter Then
                grid.UpdateData()
                grid.UpdateData()
            End If

        Catch ex As Exception

        End Try


    End Sub
End Class
