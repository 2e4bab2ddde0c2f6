' Shows the rows of the MacroKonverter table from konvert.mdb in a grid and lets the user filter
' them, edit cells, insert rows and delete rows. showKonvertData calls initFrm, which creates the
' connection. initFrm then calls refreshFrm, which builds resF, and refreshFrm calls refreshData,
' which loads the DataSet, binds its DefaultView to the grid and builds resG from resF. Cell
' edits, inserts and deletes write straight to the database through conn. The edit path refills
' the DataSet only when updateAccess returns False; insert and delete always refill it through
' adapProd, sorted by ID descending. While flagEnde is false, a user close only hides the form;
' otherwise the connection and the resource objects are closed.
Option Explicit On


Imports ProjNetMain
#Region "Description : to display data"
' ************************************************************
' * Description : to display data
' ************************************************************
#End Region ' Description

Imports System.Windows.Forms

Friend Class frmKonvertMacros

    ''' <summary>
    ''' Used as the resource name, as the fktName that resF_evUserFkt reacts to, and, through
    ''' qProdListe, as the DataSet table name.
    ''' </summary>
    Const RESName As String = "KonvertMacros"
    ''' <summary>
    ''' Passed to updateAccess only; the SQL strings in this class name the table themselves.
    ''' </summary>
    Const sTabelle As String = "MacroKonverter"
    ''' <summary>
    ''' The DataSet table name used by FillSchema and by every Fill, so that Tables(qProdListe)
    ''' finds the same table after each refill.
    ''' </summary>
    Private Shadows qProdListe As String = RESName
    ''' <summary>
    ''' Stays empty until initFrm sets it, and keeps that path on later initFrm calls.
    ''' </summary>
    Private Shadows prodFile As String = ""


    ''' <summary>
    ''' WithEvents lets resF_errLine and resF_evUserFkt receive its events; refreshFrm replaces the
    ''' instance.
    ''' </summary>
    Private WithEvents resF As ProjNetMain.clsFormRes
    Private Shadows resG As ProjNetMain.clsGridRes

    ''' <summary>
    ''' Shared by adapProd and every command in this class; refreshData opens it and it stays open
    ''' until the form closes.
    ''' </summary>
    Private Shadows conn As OleDb.OleDbConnection
    Private Shadows dsProdListe As DataSet
    Private Shadows dsProdListView As DataView
    Private Shadows adapProd As OleDb.OleDbDataAdapter
    Private Shadows cmdbuildProd As OleDb.OleDbCommandBuilder
    Private Shadows sFilterMark As String = " - "


#Region "form handling"
    '#########################################################################################################
    '
    '-----------------------------------------------------------------------------
    Private Sub frmData_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        ' While flagEnde is false, a close started by the user is cancelled and the form is
        ' hidden, so showKonvertData can show it again. Other close reasons, or flagEnde being
        ' true, fall through to the cleanup below.
        Try
            If Not flagEnde Then
                If e.CloseReason = CloseReason.UserClosing Then
                    e.Cancel = True ' this cancels the close event.
                    Me.Hide()
                    Exit Sub
                End If
            End If
        Catch ex As Exception

        End Try
        ' Each cleanup step has its own Try so that one failure does not skip the rest. For
        ' example, conn is Nothing if initFrm never ran, and closing it then throws.
        Try
            conn.Close()

        Catch ex As Exception

        End Try

        '-- Res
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

            ' Hides the form, the same effect as the user-close path in FormClosing.
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the connection, the resources and the data on every call, then shows and resizes
    ''' the form. Each step is isolated, so the form is still shown if initialisation fails.
    ''' </summary>
    Sub showKonvertData()

        Try
            Me.initFrm()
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

    ''' <summary>
    ''' Calls writeEditKonvert first, then replaces any previous connection with a new one that is
    ''' not yet opened, then calls refreshFrm. The connection is opened by refreshData.
    ''' </summary>
    Public Sub initFrm()
        Try
            modKonvertData.writeEditKonvert()
        Catch ex As Exception

        End Try
        Try
            If prodFile = "" Then
                ' The database path is appPath followed by \system\konvert.mdb.
                prodFile = modKonvertData.appPath & "\system\" & "konvert.mdb"
            End If
            If Not conn Is Nothing Then
                conn.Close()
            End If
            conn = New OleDb.OleDbConnection
            conn.ConnectionString = getConString(prodFile)
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try

        '-- Res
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

    ''' <summary>
    ''' Closes the previous resF before creating a new one, then registers F12 as "Ende" under
    ''' RESName. resF_evUserFkt maps that entry to Me.Close. refreshData must run after this,
    ''' because clsGridRes is given resF.
    ''' </summary>
    Private Sub refreshFrm()
        Try
            If Not resF Is Nothing Then
                resF.close()
                resF = Nothing
            End If

            resF = New clsFormRes(Me, RESName, "KonvertData", Panel1, Nothing, False, Nothing, "", True, 0)

            resF.setFktButtonText(System.Windows.Forms.Keys.F12, 0, _
                    "Ende", projStyleIcons.StyleIcons.DefIconNames.ActExit, RESName, "Ende", False)

        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try

        Try
            refreshData()
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try

    End Sub
#End Region 'form handling

#Region "data loading and refresh and editing"
    '#########################################################################################################
    '-----------------------------------------------------------------------------

    Private Sub refreshData()

        ' The Do loop normally runs once and leaves through the Exit Do at its end. Continue Do
        ' runs only after the missing ID column has been added, so the load repeats with the new
        ' schema. If the ALTER TABLE throws, the error is reported and loading goes on without
        ' repeating.
        Dim sql As String
        Dim keyCols() As DataColumn



        Do

            Try
                '###############################################
                keyCols = New DataColumn(0) {}
                ' The grid is disabled and unbound before the DataSet is replaced, so it never
                ' shows rows of a cleared DataSet.
                If Not resG Is Nothing Then
                    resG.close()
                    resG = Nothing
                End If
                grid.enabled = False
                grid.DataSource = Nothing
                dsProdListView = Nothing

                If Not conn.State = ConnectionState.Open Then
                    conn.Open()
                End If

                If Not dsProdListe Is Nothing Then
                    dsProdListe.Clear()
                End If
                dsProdListe = New DataSet

                sql = "Select * from MacroKonverter"
                adapProd = New OleDb.OleDbDataAdapter(sql, conn)


                Try
                    ' FillSchema runs before Fill so the DataTable takes its column types and key
                    ' from the database. An error is reported and loading continues.
                    adapProd.FillSchema(dsProdListe, SchemaType.Mapped, qProdListe)
                Catch exp As Exception
                    cBuild.msgBoxComm(exp, "Error Schema mapping !")
                End Try


                Try
                    adapProd.Fill(dsProdListe, qProdListe)
                Catch exp As Exception
                    cBuild.msgBoxComm(exp, "Error fill dataset!")
                End Try


                ' This view is what the grid displays and what grid_FilterChange filters.
                dsProdListView = dsProdListe.Tables(qProdListe).DefaultView

                grid.DataSource = dsProdListView
                grid.DataMember = ""
                grid.Refresh()


                Try
                    ' resG is created only after the grid is bound, so it receives the grid with
                    ' its columns in place.
                    resG = New clsGridRes(resF, Me, grid, RESName, "KonvertData", True, True)
                Catch exp As Exception

                End Try

                ' The filter bar is shown, but AllowFilter is False. Typed filter text therefore
                ' acts only through grid_FilterChange, which sets RowFilter on the view.
                grid.Splits(0).FilterBar = True
                grid.AllowFilter = False
                grid.Splits(0).FilterBarStyle.BackColor = Color.Yellow
                grid.Splits(0).FilterWatermarkStyle.BackColor = Color.Yellow

                Try
                    ' Columns are handled as Object, so FilterWatermark is set by late binding.
                    For Each column As Object In grid.Columns
                        column.FilterWatermark = sFilterMark

                    Next
                Catch exp As Exception

                End Try

                Try

                    ' The ID column is needed because cell edits and deletes find their database
                    ' row by ID. For example, a table without ID gets an AUTOINCREMENT primary key
                    ' and a message, and the second pass then finds the column.
                    If grid.Columns.IndexOf("ID") = -1 Then
                        Dim strSql As String = "ALTER TABLE [MacroKonverter] ADD [ID] AUTOINCREMENT PRIMARY KEY"
                        Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(strSql, conn)
                        cmd.ExecuteNonQuery()
                        cApp.msgBoxComm("Column ID is missing!")
                        Continue Do
                    End If
                Catch exp As Exception
                    cBuild.msgBoxComm(exp, "Error add ID !")
                End Try
                ' Cells can be edited, but rows are added and deleted only through the popup menu
                ' handlers.
                grid.Enabled = False
                grid.Visible = True
                grid.AllowFilter = False
                grid.AllowAddNew = False
                grid.AllowDelete = False
                grid.Enabled = True

                Try
                    ' Moves ID to the first position in the DataTable; a failure is ignored.
                    dsProdListView.Table.Columns("ID").SetOrdinal(0)
                Catch ex As Exception

                End Try

                Try

                Catch ex As Exception
                End Try

            Catch ex As Exception
                cBuild.msgBoxComm(ex, "Error Refresh DB-Data!")
            End Try
            Exit Do
        Loop

    End Sub

#End Region ' Data

#Region "res handling"
    '#########################################################################################################
    '   private sub my button
    '------------------------------------------------------------------------------------------------
    Private Sub resF_errLine(ByVal e As clsFormRes.evErrLineArgs) Handles resF.errLine
        ' The label colours are taken from the event first, then the text is chosen.
        Try
            lblSPS.BackColor = e.backColor
            lblSPS.ForeColor = e.foreColor
        Catch ex As Exception

        End Try

        Try
            ' A non-empty bereich is shown as "bereich => meldetext", for example "DB => locked".
            ' With no bereich, an empty meldetext hides the label and any other meldetext is shown
            ' alone.
            If Not e.bereich = "" Then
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

        Static m As Collection = New Collection

        Try
            ' Only the button release is acted on; a press returns here.
            If Not e.buttonUp Then
                Exit Sub
            End If
        Catch ex As Exception
            cBuild.msgBoxComm(ex)
        End Try


        '-------------------------------------------------------------------------------
        Try
            ' "Ende" calls Me.Close, which passes through FormClosing and only hides the form
            ' while flagEnde is false.
            If e.fktName = RESName Then    ' my menu funktions
                Select Case e.subFktName
                    Case "Ende"
                        Me.Close()
                    Case Else
                End Select
            End If
        Catch ex As Exception
        End Try


    End Sub

#End Region 'res handling

#Region "grid handling"
    ''' <summary>
    ''' Builds one RowFilter that joins, with "and", a Like '%text%' clause for each column whose
    ''' filter text is not empty. A string column is compared directly, and its name is bracketed
    ''' when the text is numeric; any other column is converted to a string first. For example, "ab"
    ''' under Macro and "3" under ID give "Macro Like '%ab%' and Convert(ID, 'System.String') Like
    ''' '%3%'".
    ''' </summary>
    Private Sub grid_FilterChange(ByVal sender As Object, ByVal e As EventArgs) Handles grid.FilterChange

        Dim ssql As String
        Dim eintrag As String

        Try
            ssql = ""

            For Each column As C1.Win.C1TrueDBGrid.C1DataColumn In grid.Columns
                eintrag = ""
                ' Quotes are doubled so the text stays inside the RowFilter string literal, e.g.
                ' O'Neil becomes O''Neil; brackets are enclosed, so [1] becomes [[]1[]].
                eintrag = escapeLikeValue(column.FilterText)

                If eintrag <> "" Then
                    If ssql <> "" Then
                        ssql &= " and "
                    End If
                    If column.DataType.Name = "String" Then
                        If IsNumeric(eintrag) Then
                            ssql = ssql & "[" & column.DataField & "] Like '%" & eintrag & "%'"
                        Else
                            ssql = ssql & column.DataField & " Like '%" & eintrag & "%'"
                        End If
                    Else
                        ssql = ssql & "Convert(" & column.DataField & ", 'System.String') Like '%" & eintrag & "%'"
                    End If
                End If
            Next

            ' An empty ssql clears the filter, so all rows are shown. An expression the view
            ' rejects throws and is reported below.
            dsProdListView.RowFilter = ssql
        Catch ex As Exception
            cApp.msgBoxComm(ex, "Filter Error!")
        End Try

    End Sub
#End Region ' grid handling

#Region "grid handling insert, delete and updates"
    '      cmdbuilder has an error !
    '
    Private Sub grid_AfterColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit

        ' sendError is set while an edit is processed, so an AfterColEdit raised again during the
        ' refill and refresh below returns at once. It is reset at the end because all the work in
        ' between is inside a Try.
        Static sendError As Boolean = False
        '
        Try
            If sendError = True Then
                Exit Sub
            End If
        Catch ex As Exception
            '
        End Try

        sendError = True


        Try
            Dim row As Integer = 0
            Dim ID As Integer

            row = grid.Row
            ' The ID is read from the cell text of the current row and converted to Integer. A row
            ' whose ID is not above zero is not written.
            ID = grid.Columns("ID").CellText(row)

            If ID > 0 Then

                ' Writes only the edited field's value to the row matching ID. When updateAccess
                ' returns False, the DataSet is refilled from the database so the grid shows the
                ' stored values, sorted by ID descending.
                If Not updateAccess(conn, sTabelle, "ID=" & ID, e.Column.DataColumn.DataField, e.Column.DataColumn.Value.ToString) Then

                    Try

                        Try
                            dsProdListe.Clear()
                            adapProd.Fill(dsProdListe, qProdListe)
                        Catch exp As Exception
                            cBuild.msgBoxComm(exp, "Error fill dataset!")
                        End Try
                        dsProdListView = dsProdListe.Tables(qProdListe).DefaultView

                        grid.DataSource = dsProdListView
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
        sendError = False
    End Sub

    '-----------------------------------------------------------------------------
    Private Sub mnuPopUpInsertLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpInsertLine.Click

        Dim nMacro As String

        Try
            Dim SQL As String
            If Not grid.Columns.IndexOf("Macro") = -1 Then
                ' Nothing is inserted when the grid has no Macro column or the input is empty; the
                ' refill below still runs.
                nMacro = InputBox(cApp.resStr("New Macro:"))
                If nMacro <> "" Then
                    Dim cmd As OleDb.OleDbCommand

                    Dim reader As OleDb.OleDbDataReader
                    Dim nextID As Integer = 0
                    SQL = ""
                    nextID = 1
                    ' nextID becomes MAX(ID)+1, for example 42 when the highest ID is 41. On an
                    ' empty table MID is DBNull, CInt throws, and nextID becomes 0 + 1 = 1.
                    SQL = "Select MAX(ID) as MID from [MacroKonverter] "
                    cmd = New OleDb.OleDbCommand(SQL, conn)
                    reader = cmd.ExecuteReader

                    If reader.HasRows Then
                        If reader.Read Then
                            Try
                                nextID = CInt(reader("MID"))
                            Catch ex As Exception
                                nextID = 0
                            End Try
                            nextID = nextID + 1
                        End If
                    End If
                    reader.Close()

                    ' The ID is inserted as a number, while the macro text goes in as a positional
                    ' ? parameter. OleDb binds parameters by order, so the "@Macro" name has no
                    ' effect.
                    SQL = "Insert into [MacroKonverter] (ID,Macro) VALUES (" & nextID & ",?)"

                    Try

                        cmd = New OleDb.OleDbCommand(SQL, conn)
                        cmd.Parameters.AddWithValue("@Macro", nMacro)
                        cmd.ExecuteNonQuery()
                    Catch ex As Exception
                        ' If the insert with an explicit ID throws, this second insert leaves ID
                        ' out, so the database assigns it, as the AUTOINCREMENT column added in
                        ' refreshData would.
                        Try
                            SQL = "Insert into [MacroKonverter] (Macro) VALUES (?)"

                            cmd = New OleDb.OleDbCommand(SQL, conn)
                            cmd.Parameters.AddWithValue("@Macro", nMacro)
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

        ' The refill runs whether or not a row was inserted. The ID DESC sort places the highest
        ' ID, such as a row just given MAX+1, first.
        Try

            Try
                dsProdListe.Clear()
                adapProd.Fill(dsProdListe, qProdListe)
            Catch exp As Exception
                cBuild.msgBoxComm(exp, "Error fill dataset!")
            End Try
            dsProdListView = dsProdListe.Tables(qProdListe).DefaultView

            grid.DataSource = dsProdListView
            dsProdListView.Sort = "ID DESC"
            grid.DataMember = ""

            grid.Refresh()

        Catch ex As Exception

        End Try
    End Sub
    '-----------------------------------------------------------------------------

    '-----------------------------------------------------------------------------
    Private Sub mnuPopUpDeleteLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpDeleteLine.Click
        '---------------------------------------------------------------------------
        ' stellt Funktionen zum Hinzufügen oder entfernen zur Verfügung
        '-----------------------------------------------------------------------------
        Try
            '-- maybe delete the line 
            Dim SQL As String
            Dim ID As Integer = 0
            Dim row As Integer = 0
            Dim ret As MsgBoxResult
            ' A delete is attempted only when the grid has a Bezeichnung column, the current row's
            ' ID is above zero, and the user confirms with OK.
            If Not grid.Columns.IndexOf("Bezeichnung") = -1 Then
                row = grid.Row
                ID = grid.Columns("ID").CellText(row)
                If ID > 0 Then
                    ret = MsgBox("Delete ID=" & ID & " ?", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal, Nothing)
                    If ret = MsgBoxResult.Ok Then
                        Try
                            SQL = "Delete * from [MacroKonverter] where [ID]=" & ID
                            Dim cmd As OleDb.OleDbCommand
                            cmd = New OleDb.OleDbCommand(SQL, conn)
                            cmd.ExecuteNonQuery()
                        Catch ex As Exception
                            cBuild.msgBoxComm(ex, "Error delete ID ! " & ID)
                        End Try
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

        ' The refill runs whether or not a row was deleted, and re-applies the ID DESC sort, as
        ' after an insert.
        Try

            Try
                dsProdListe.Clear()
                adapProd.Fill(dsProdListe, qProdListe)
            Catch exp As Exception
                cBuild.msgBoxComm(exp, "Error fill dataset!")
            End Try
            dsProdListView = dsProdListe.Tables(qProdListe).DefaultView

            grid.DataSource = dsProdListView
            dsProdListView.Sort = "ID DESC"
            grid.DataMember = ""

            grid.Refresh()

        Catch ex As Exception

        End Try
    End Sub
    '-----------------------------------------------------------------------------

    '-----------------------------------------------------------------------------
#End Region ' grid handling insert, delete and updates

#Region "key handling"

    '-----------------------------------------------------------------------------
    Private Sub frmKonvertMacros_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' all key handled here
        Try
            ' Pressing Enter on the form calls grid.UpdateData, which commits the cell being
            ' edited to the bound data.
            If e.KeyCode = Keys.Return Then
                grid.UpdateData()
                grid.UpdateData()
            End If
        Catch ex As Exception

        End Try
    End Sub
    '-----------------------------------------------------------------------------
#End Region ' key handling


End Class
