' Connects a data-conversion form to the shared application object and provides OLE DB helpers for
' Access databases. initApp creates the application object once, keeps its connection builder,
' registers the "KonvertData"/"showKonvertData" user function and builds the form. The builder's
' evUserFkt event then routes that function back to the form. The helpers build a Jet 4.0
' connection string, read schema tables, read or create stored queries and update single columns.
' Most failures are passed to msgBoxComm or ignored, so callers see them only as empty strings,
' False or Cancel.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Xml
Imports ProjNetMain
Module modKonvertData
    Friend WithEvents cApp As clsAppData
    Friend fKonvertData As frmKonvertData
    Friend appPath As String

    ''' <summary>
    ''' Declared WithEvents so that assigning it in initApp wires up the Handles subs below; until
    ''' then none of them can fire.
    ''' </summary>
    Friend WithEvents cBuild As clsConnBuilder
    Friend flagEnde As Boolean = False
    Friend currendLanguage As ProjNetMain.clsConnBuilder.enumLanguageID

    Friend aktProf As String = ""
    Friend aktFarbe As String = ""

    Friend Sub initApp()
        Try
            ' The Nothing check makes repeated initApp calls do nothing after the first one
            ' succeeds.
            If cApp Is Nothing Then
                cApp = New clsAppData("KonvertData")
                cBuild = cApp.ConnBuilder
                appPath = cApp.appPath
                ' This registered pair is the same one cBuild_evUserFkt matches, which is how the
                ' form gets opened.
                cBuild.addUserFkt("KonvertData", "showKonvertData")
                Try
                    ' A failing constructor is ignored here, which leaves fKonvertData as Nothing.
                    fKonvertData = New frmKonvertData()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
   
    Private Sub cBuild_changeLanguage(langId As clsConnBuilder.enumLanguageID, langString As String) Handles cBuild.changeLanguage
    End Sub

    Private Sub cBuild_errLine(e As clsFormRes.evErrLineArgs) Handles cBuild.errLine
    End Sub

    Private Sub cBuild_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles cBuild.evUserFkt
        Dim hFkt As String
        Dim subFkt As String

        hFkt = e.fktName
        subFkt = e.subFktName
        ' Only the exact pair "KonvertData"/"showKonvertData" is acted on; every other function
        ' name is ignored.
        If hFkt = "KonvertData" Then
            Select Case subFkt
                Case "showKonvertData"
                    fKonvertData.showKonvertData()
            End Select
        End If
    End Sub


    Private Sub cBuild_userLogin(userName As String, UserRights As clsConnBuilder.enumUserRights, language As clsConnBuilder.enumLanguageID, hideSystem As Integer) Handles cBuild.userLogin
    End Sub

    Public Function getConString(ByRef fileName As String) As String
        ' fileName is inserted as given, with no quoting.
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fileName & ";Persist Security Info=False"
    End Function

    Public Function GetTables(ByVal conn As System.Data.OleDb.OleDbConnection) As DataTable
        ' The restriction array is catalog, schema, name and type; the fourth entry limits rows to
        ' TABLE_TYPE "TABLE".
        Return conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
    End Function
    Public Function GetQuerys(ByVal conn As System.Data.OleDb.OleDbConnection) As DataTable
        ' A three-element array of Nothing applies no restriction, so every view is returned.
        Return conn.GetOleDbSchemaTable(OleDbSchemaGuid.Views, New Object(2) {})
    End Function
    Public Function GetProcedures(ByVal conn As System.Data.OleDb.OleDbConnection) As DataTable
        Return conn.GetOleDbSchemaTable(OleDbSchemaGuid.Procedures, New Object(2) {})
    End Function

    Public Function GetDBObjects(ByVal conn As System.Data.OleDb.OleDbConnection) As DataTable
        ' Unlike GetTables, there is no type restriction, so every table-like object the provider
        ' reports is returned.
        Return conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object(2) {})
    End Function
    Public Function getQueryText(conn As OleDbConnection, queryName As String, Optional defaultSelectString As String = "") As String
        Dim hstr As String = ""
        Try
            Dim ident As String = ""
            Dim queryName1 As String = queryName.ToLower
            ' GetOleDbSchemaTable needs an already open connection, and this function never opens
            ' conn.
            Dim dt As DataTable = GetQuerys(conn)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    Try
                        ident = row("TABLE_NAME").ToString
                        If ident.ToLower = queryName1 Then
                            hstr = row("VIEW_DEFINITION").ToString
                            Exit For
                        Else
                            ident = ""
                        End If
                    Catch ex As Exception
                        cBuild.msgBoxComm(ex, "Error read query " & queryName & "!")
                    End Try
                Next
            End If
            ' When the query is missing and a default is given, it is created, but hstr stays "",
            ' so the definition is returned only by a later call. For example, ("qryA", "SELECT *
            ' FROM T") runs CREATE PROCEDURE [qryA] AS SELECT * FROM T and returns "".
            If defaultSelectString <> "" Then
                If ident = "" Then
                    Dim sql As String
                    sql = "CREATE PROCEDURE [" & queryName & "] AS " & defaultSelectString
                    Using cmd As OleDbCommand = New OleDbCommand(sql, conn)
                    Try
                        cmd.ExecuteNonQuery()
                    Catch ex As Exception
                        cBuild.msgBoxComm(ex, "Error create query " & queryName & "!")
                    End Try
                    End Using
                End If
            End If
        Catch ex As Exception
            cBuild.msgBoxComm(ex, "Error get query " & queryName & "!")
        End Try
        Return hstr
    End Function
    Friend Function updateAccess(conn As OleDbConnection, table As String, where As String, Column As String, val As String) As Boolean
        Dim hstr As String
        Dim ret As Boolean = False
        Dim command As OleDbCommand
        Dim x As Integer

        Try
            If conn.State <> ConnectionState.Open Then
                conn.Open()
            End If
        Catch ex As Exception
            cApp.msgBoxComm(ex, "Error update Table:" & table & "   Column:" & Column & "  Where:" & where)
        End Try
        Try
            ' table and where are inserted verbatim, so where must already be a valid Access
            ' condition; only the column name is bracketed.
            hstr = "Update " & table & " Set [" & Column & "]=? Where " & where
            If conn.State <> ConnectionState.Open Then
                conn.Open()
            End If
            command = New OleDbCommand(hstr, conn)
            command.Parameters.AddWithValue("@val", val)
            x = command.ExecuteNonQuery
            ' True means the statement ran, whatever the affected row count in x.
            ret = True
        Catch ex1 As Exception
            Dim num As Double
            ' The first try binds val as text. If that throws, for example on a numeric column, a
            ' value that parses with invariant culture is retried as Double: "3.5" becomes 3.5. A
            ' value that does not parse is reported with the first error.
            If Double.TryParse(val, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, num) Then
                Try
                    hstr = "Update " & table & " Set [" & Column & "]=? Where " & where
                    If conn.State <> ConnectionState.Open Then
                        conn.Open()
                    End If
                    command = New OleDbCommand(hstr, conn)
                    command.Parameters.AddWithValue("@val", num)
                    x = command.ExecuteNonQuery
                    ret = True
                Catch ex As Exception
                    cApp.msgBoxComm(ex, "Error update Table:" & table & "   Column:" & Column & "  Where:" & where)
                End Try
            Else
                cApp.msgBoxComm(ex1, "Error update Table:" & table & "   Column:" & Column & "  Where:" & where)
            End If
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Filter text for a RowFilter Like: quotes doubled, brackets enclosed, so O'Neil or [1] stay
    ''' literal text.
    ''' </summary>
    Friend Function escapeLikeValue(ByVal v As String) As String
        Dim sb As New System.Text.StringBuilder
        ' Example: a[b]'c gives a[[]b[]]''c, because each bracket is wrapped in its own brackets
        ' and the quote is doubled.
        For Each ch As Char In v
            Select Case ch
                Case "["c, "]"c
                    sb.Append("[").Append(ch).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    Public Sub writeEditKonvert()
        Try
            ' Sets the RunOnceEditKonvert flag to "1"; any registry error is ignored.
            cBuild.writeAppRegistry("XML-Server\Optionen", "RunOnceEditKonvert", "1")
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns Ok and overwrites defaultText only when the dialog reports OK. Closing it any other
    ''' way, or any exception, gives Cancel and leaves defaultText unchanged.
    ''' </summary>
    Public Function inputBoxModal(owner As Form, prompt As String, ByRef defaultText As String, title As String) As MsgBoxResult
        Dim hstr As MsgBoxResult = MsgBoxResult.Cancel
        Try
            Using f As New frmInputModal(prompt, defaultText, title)
            ' With no owner, the dialog is shown without a parent window.
            If owner Is Nothing Then
                f.ShowDialog()
            Else
                f.ShowDialog(owner)
            End If
            If f.OK = True Then
                defaultText = f.txtInput1.Text
                hstr = MsgBoxResult.Ok
            End If
            End Using
        Catch ex As Exception
        End Try
        Return hstr
    End Function


End Module
