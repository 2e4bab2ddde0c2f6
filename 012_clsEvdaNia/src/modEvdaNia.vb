' Creates the shared application object and three forms once, registers three user functions under
' the group "DRE", and routes them back to those forms when cBuild raises evUserFkt. It also holds
' OleDb helpers for Jet databases. initApp must run before the helpers are used, because they
' report errors through cBuild or cApp. The schema readers feed getQueryText, which finds a saved
' query's text by name and can create the query when it is missing. updateAccess writes one column
' and retries with a typed value when the plain string is rejected.
Imports ProjNetMain
Imports System.Data.OleDb
Imports C1.Win.C1TrueDBGrid
Imports System.Reflection
Imports ProjNetMain.DatenLeserService
Imports ProjNetMain.ImageReaderService
Imports C1.Win.C1FlexGrid

Module modEvdaNia
    Public fHandEingabe As frmHandEingabe 'Form "Hand eingabe"
    Public fProdData As frmProdData 'Form "Produktdaten filter"
    Public fKonvertData As frmKonvertData 'Form "Konverter daten"
    ''' <summary>
    ''' Filled from cApp in initApp and stays Nothing until then.
    ''' </summary>
    Public appPath As String

    Friend WithEvents cApp As ProjNetMain.clsAppData
    Friend WithEvents cBuild As clsConnBuilder
    Friend currendLanguage As clsConnBuilder.enumLanguageID

    ''' <summary>The function-key bar a key goes on: AKTIV is the plain bar (shift 0).</summary>
    Friend Enum ENABLE
        AKTIV = 0
    End Enum

    ''' <summary>
    ''' Does its work only on the first call, while cApp is still Nothing. Each form is built in its
    ''' own Try, so a failing constructor is reported and leaves only that field Nothing. The
    ''' dispatch handler checks for Nothing before using a form.
    ''' </summary>
    Friend Sub initApp()
        Try
            If cApp Is Nothing Then 'Дозволок на доступ к настройкам и т.д.
                cApp = New clsAppData
                cBuild = cApp.ConnBuilder()
                appPath = cApp.appPath()
                ' These subfunction names must match the Case strings in cBuild_evUserFkt,
                ' otherwise the raised event is ignored.
                cBuild.addUserFkt("DRE", "showHandEingabe")
                cBuild.addUserFkt("DRE", "showProdData")
                cBuild.addUserFkt("DRE", "showKonvertData")
                Try
                    fHandEingabe = New frmHandEingabe
                Catch ex As Exception
                    cBuild.msgBoxComm(ex, "Error create form frmHandEingabe!")
                End Try
                Try
                    fProdData = New frmProdData
                Catch ex As Exception
                    cBuild.msgBoxComm(ex, "Error create form frmProdData!")
                End Try
                Try
                    fKonvertData = New frmKonvertData
                Catch ex As Exception
                    cBuild.msgBoxComm(ex, "Error create form frmKonvertData!")
                End Try
            End If
        Catch ex As Exception
            ' MsgBox is used directly here because cBuild may not exist yet. A failure of the box
            ' itself is swallowed.
            Try
                MsgBox(ex.ToString)
            Catch ex1 As Exception
            End Try
        End Try
    End Sub

    Private Sub cBuild_changeLanguage(ByVal langId As clsConnBuilder.enumLanguageID, ByVal langString As String) Handles cBuild.changeLanguage

    End Sub

    Private Sub cBuild_errLine(ByVal e As clsFormRes.evErrLineArgs) Handles cBuild.errLine


    End Sub

    ''' <summary>
    ''' Only the "DRE" pairs registered in initApp are handled. Any other name falls through without
    ''' effect.
    ''' </summary>
    Private Sub cBuild_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles cBuild.evUserFkt
        If e.fktName = "DRE" Then
            Select Case e.subFktName
                Case "showHandEingabe"
                    If Not fHandEingabe Is Nothing Then fHandEingabe.showHandEingabe()
                Case "showProdData"
                    If Not fProdData Is Nothing Then fProdData.showProdData("")
                Case "showKonvertData"
                    If Not fKonvertData Is Nothing Then fKonvertData.showKonvertData()
            End Select
        End If
    End Sub


    Private Sub cBuild_userLogin(ByVal userName As String, _
                                ByVal UserRights As clsConnBuilder.enumUserRights, _
                                ByVal language As clsConnBuilder.enumLanguageID, _
                                ByVal hideSystem As Integer) Handles cBuild.userLogin

    End Sub


    Public Function getConString(ByRef fileName As String) As String
        ' Uses the Jet 4.0 OLE DB provider, with fileName inserted as the data source.
        getConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fileName & ";Persist Security Info=False"

    End Function

    ''' <summary>
    ''' Escapes a value for a quoted LIKE pattern. Wildcard and bracket characters are wrapped in []
    ''' so they match literally, and a single quote is doubled. Example: "50%'s" becomes "50[%]''s".
    ''' </summary>
    Public Function escapeLikeValue(ByVal s As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In s
            Select Case c
                Case "*"c, "%"c, "["c, "]"c
                    sb.Append("[").Append(c).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

    Public Function GetTables(ByVal conn As OleDbConnection) As DataTable
        ' The restrictions are catalog, schema, name and type. Only rows of type TABLE are
        ' returned, so views and system tables are left out.
        Return conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
    End Function

    Public Function GetQuerys(ByVal conn As OleDbConnection) As DataTable
        ' New Object(2) {} is three Nothing entries, so it applies no restriction. getQueryText
        ' reads TABLE_NAME and VIEW_DEFINITION from these rows.
        Return conn.GetOleDbSchemaTable(OleDbSchemaGuid.Views, New Object(2) {})
    End Function


    Public Function GetProcedures(ByVal conn As OleDbConnection) As DataTable
        Return conn.GetOleDbSchemaTable(OleDbSchemaGuid.Procedures, New Object(2) {})
    End Function

    Public Function GetDBObjects(ByVal conn As OleDbConnection) As DataTable
        ' Same rowset as GetTables but unrestricted, so tables of every type are returned.
        Return conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object(2) {})
    End Function

    ''' <summary>
    ''' Returns the SQL text of the query whose name matches case-insensitively, or an empty result
    ''' if there is no match. With defaultSelectString set and no match, it creates the query but
    ''' still returns empty this time. Errors are reported, never thrown.
    ''' </summary>
    Public Function getQueryText(ByVal conn As OleDbConnection, ByVal queryName As String, Optional ByVal defaultSelectString As String = "") As String
        Dim result As String = ""
        Dim objects As DataTable
        Try
            Dim objRow As DataRow
            Dim queyName As String = ""

            Dim sName As String = ""
            sName = queryName.ToLower

            objects = GetQuerys(conn)
            If Not objects Is Nothing Then
                If objects.Rows.Count > 0 Then
                    For Each objRow In objects.Rows
                        Try
                            queyName = objRow.Item("TABLE_NAME").ToString
                            If queyName.ToLower = sName Then
                                result = objRow.Item("VIEW_DEFINITION").ToString
                                Exit For
                            Else
                                ' Cleared on each mismatch, so after the loop a non-empty queyName
                                ' means a match was found. The create step below depends on this.
                                queyName = ""
                            End If
                        Catch ex As Exception
                            cBuild.msgBoxComm(ex, "Error read query " + queryName + "!")
                        End Try

                    Next
                End If
            End If
            If defaultSelectString <> "" Then
                If queyName = "" Then
                    Dim StrSQL As String
                    StrSQL = "CREATE PROCEDURE [" & queryName & "] AS " + defaultSelectString
                    Dim cmd As OleDbCommand
                    cmd = New OleDbCommand(StrSQL, conn)
                    Try
                        cmd.ExecuteNonQuery()
                    Catch ex As Exception
                        cBuild.msgBoxComm(ex, "Error create query " + queryName + "!")
                    End Try
                End If
            End If

        Catch ex As Exception
            cBuild.msgBoxComm(ex, "Error get query " + queryName + "!")
        End Try
        Return result

    End Function
    ''' <summary>
    ''' Returns True once an update runs without an exception, otherwise False. table and where are
    ''' spliced in as SQL text, and only the value is a parameter. The value is first bound as a
    ''' string. If that throws, the same statement is retried with the typed value from
    ''' toAccessValue.
    ''' </summary>
    Friend Function updateAccess(ByVal conn As OleDbConnection, ByVal table As String, ByVal where As String, ByVal Column As String, ByVal val As String)
        updateAccess = False
        Try
            ' An open failure is only reported here. The next Try calls Open again, and if that
            ' fails it falls into the retry path.
            If conn.State <> ConnectionState.Open Then
                conn.Open()
            End If
        Catch ex As Exception
            cApp.msgBoxComm(ex, "Error update Table:" + table + "   Column:" + Column + "  Where:" + where)
        End Try
        Dim StrSQL As String
        Dim cmd As OleDbCommand

        Dim imod As Integer
        Try
            StrSQL = "Update " + table + " Set [" + Column + "]=? Where " + where
            If conn.State <> ConnectionState.Open Then
                conn.Open()
            End If
            cmd = New OleDbCommand(StrSQL, conn)
            cmd.Parameters.AddWithValue("@val", val)
            imod = cmd.ExecuteNonQuery()
            updateAccess = True
        Catch ex As Exception
            Try
                StrSQL = "Update " + table + " Set [" + Column + "]=? Where " + where
                If conn.State <> ConnectionState.Open Then
                    conn.Open()
                End If
                cmd = New OleDbCommand(StrSQL, conn)
                cmd.Parameters.AddWithValue("@val", toAccessValue(val))
                imod = cmd.ExecuteNonQuery()
                updateAccess = True
            Catch ex2 As Exception
                cApp.msgBoxComm(ex2, "Error update Table:" + table + "   Column:" + Column + "  Where:" + where)
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Nothing, or "null" in any case with spaces, becomes DBNull. An invariant-culture number
    ''' becomes Double ("1.5" gives 1.5, "1e3" gives 1000), while "1,5" stays text. "true" or
    ''' "false" becomes Boolean, and anything else is returned as the string.
    ''' </summary>
    Private Function toAccessValue(ByVal val As String) As Object
        Dim d As Double
        Dim b As Boolean
        If val Is Nothing OrElse val.Trim.ToUpper = "NULL" Then
            Return DBNull.Value
        End If
        If Double.TryParse(val, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then
            Return d
        End If
        If Boolean.TryParse(val.Trim, b) Then
            Return b
        End If
        Return val
    End Function

    ''' <summary>
    ''' Writes "1" to RunOnceEditKonvert under XML-Server\Optionen. Any failure is ignored,
    ''' including cBuild not yet being created.
    ''' </summary>
    Public Sub writeEditKonvert()
        Try
            cBuild.writeAppRegistry("XML-Server\Optionen", "RunOnceEditKonvert", "1")
        Catch ex As Exception

        End Try
    End Sub
End Module
