' Stand-in for JRO (Microsoft Jet and Replication Objects 2.6, ProgId JRO.JetEngine): compacts a Jet
' database, here the SQLite file that stands in for it, into a new file.
Imports System.Runtime.InteropServices

Namespace Global.JRO

    <ComVisible(True), ProgId("JRO.JetEngine")>
    Public Class JetEngine
        ''' <summary>Both arguments are Jet connection strings; the destination file must not exist yet.</summary>
        Public Sub CompactDatabase(SourceConnection As String, Destconnection As String)
            Try
                JetStub.JetFile.Compact(System.Data.OleDb.JetSql.DataSourceOf(SourceConnection), System.Data.OleDb.JetSql.DataSourceOf(Destconnection))
            Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is Mono.Data.Sqlite.SqliteException
                Throw New COMException(ex.Message, &H80004005)
            End Try
        End Sub

        Public Sub RefreshCache(Connection As Object)
        End Sub
    End Class

    Public Class JetEngineClass
        Inherits JetEngine
    End Class

End Namespace
