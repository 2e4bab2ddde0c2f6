' Stand-in for System.Data.OleDb.OleDbConnection (Jet provider): opens the SQLite file at the
' "Data Source" path of the Jet connection string through Mono.Data.Sqlite.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbConnection
        Inherits DbConnection
        Implements ICloneable

        Private connString As String = ""
        Friend Inner As SqliteConnection
        Friend ActiveTransaction As OleDbTransaction

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.connString = If(connectionString, "")
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return connString
            End Get
            Set(value As String)
                connString = If(value, "")
            End Set
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return JetSql.DataSourceOf(connString)
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property Provider As String
            Get
                Dim b As New DbConnectionStringBuilder()
                b.ConnectionString = connString
                If b.ContainsKey("Provider") Then Return CStr(b("Provider"))
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                ' This stub returns a fixed version even while the connection is closed, while the
                ' real OleDbConnection reads the provider's version and throws
                ' InvalidOperationException when closed.
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property ConnectionTimeout As Integer
            Get
                ' This stub always returns 15, whatever the connection string holds, while the
                ' real OleDbConnection reads the Connect Timeout keyword and falls back to 15 only
                ' when it is absent.
                Return 15
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                If Inner Is Nothing Then Return ConnectionState.Closed
                Return Inner.State
            End Get
        End Property

        Public Overrides Sub Open()
            If State = ConnectionState.Open Then Throw New InvalidOperationException("The connection was not closed. The connection's current state is open.")
            Dim path As String = DataSource
            If path = "" Then Throw New InvalidOperationException("The ConnectionString property has not been initialized.")
            If Not IO.File.Exists(JetSql.LocalPath(path)) Then
                Throw New OleDbException("Could not find file '" & path & "'.", Nothing)
            End If
            JetSql.RegisterFunctions()
            Dim c As New SqliteConnection(JetSql.SqliteConnectionString(path))
            Try
                c.Open()
            Catch ex As Exception
                c.Dispose()
                Throw OleDbException.From(ex)
            End Try
            Inner = c
            OnStateChange(New StateChangeEventArgs(ConnectionState.Closed, ConnectionState.Open))
        End Sub

        Public Overrides Sub Close()
            If Inner Is Nothing Then Return
            Dim wasOpen As Boolean = Inner.State = ConnectionState.Open
            Inner.Dispose()
            Inner = Nothing
            ActiveTransaction = Nothing
            If wasOpen Then OnStateChange(New StateChangeEventArgs(ConnectionState.Open, ConnectionState.Closed))
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Public Shadows Function BeginTransaction() As OleDbTransaction
            Return BeginTransaction(IsolationLevel.ReadCommitted)
        End Function

        Public Shadows Function BeginTransaction(isolationLevel As IsolationLevel) As OleDbTransaction
            Return DirectCast(BeginDbTransaction(isolationLevel), OleDbTransaction)
        End Function

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            If State <> ConnectionState.Open Then Throw New InvalidOperationException("BeginTransaction requires an open and available Connection.")
            ActiveTransaction = New OleDbTransaction(Me, Inner.BeginTransaction(), isolationLevel)
            Return ActiveTransaction
        End Function

        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function

        Public Function Clone() As Object Implements ICloneable.Clone
            Return New OleDbConnection(connString)
        End Function

        ''' <summary>The OLE DB schema collections by name (Tables, Columns, Views, Procedures), as the schema rowsets.</summary>
        Public Overrides Function GetSchema(collectionName As String, restrictionValues As String()) As DataTable
            ' Only these four collection names are served in this stub, while the real
            ' OleDbConnection also answers MetaDataCollections, DataTypes, Restrictions, Indexes
            ' and other collections.
            Dim guids As New Dictionary(Of String, Guid)(StringComparer.OrdinalIgnoreCase) From {
                {"Tables", OleDbSchemaGuid.Tables}, {"Columns", OleDbSchemaGuid.Columns}, {"Views", OleDbSchemaGuid.Views}, {"Procedures", OleDbSchemaGuid.Procedures}}
            If Not guids.ContainsKey(collectionName) Then Throw New ArgumentException("The requested collection (" & collectionName & ") is not defined.")
            Return GetOleDbSchemaTable(guids(collectionName), restrictionValues)
        End Function

        ''' <summary>Updates State from the underlying file connection.</summary>
        Public Sub ResetState()
            If Inner IsNot Nothing AndAlso Inner.State <> ConnectionState.Open Then Close()
        End Sub

        ''' <summary>Jet's schema rowsets: Tables, Columns, Views and Procedures, read from the SQLite catalog.</summary>
        Public Function GetOleDbSchemaTable(schema As Guid, restrictions As Object()) As DataTable
            If State <> ConnectionState.Open Then Throw New InvalidOperationException("GetOleDbSchemaTable requires an open and available Connection.")
            ' Only the third and fourth restrictions (table name and type, or table and column
            ' name) are applied in this stub, so catalog and schema restrictions are ignored,
            ' while the real provider filters on every restriction it is given.
            Dim r(3) As String
            If restrictions IsNot Nothing Then
                For k As Integer = 0 To Math.Min(restrictions.Length, 4) - 1
                    If restrictions(k) IsNot Nothing AndAlso Not IsDBNull(restrictions(k)) Then r(k) = restrictions(k).ToString()
                Next
            End If
            If schema = OleDbSchemaGuid.Tables Then Return SchemaTables(r(2), r(3))
            If schema = OleDbSchemaGuid.Columns Then Return SchemaColumns(r(2), r(3))
            If schema = OleDbSchemaGuid.Views Then Return SchemaViews(r(2))
            If schema = OleDbSchemaGuid.Procedures Then Return SchemaProcedures(r(2))
            ' Any other rowset, such as Indexes, Primary_Keys or Foreign_Keys, raises
            ' ArgumentException in this stub, while Jet's provider supplies these rowsets.
            Throw New ArgumentException("The schema rowset is not supported by the provider.")
        End Function

        Private Function Catalog(type As String) As DataTable
            Dim dt As New DataTable()
            Using cmd As New SqliteCommand("SELECT name, sql FROM sqlite_master WHERE type=? AND name NOT LIKE 'sqlite!_%' ESCAPE '!' ORDER BY name", Inner)
                cmd.Parameters.Add(New SqliteParameter() With {.Value = type})
                Using rd As SqliteDataReader = cmd.ExecuteReader()
                    dt.Load(rd)
                End Using
            End Using
            Return dt
        End Function

        Private Shared Function Matches(restriction As String, value As String) As Boolean
            Return restriction Is Nothing OrElse String.Equals(restriction, value, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Function SchemaTables(tableName As String, tableType As String) As DataTable
            Dim dt As New DataTable("Tables")
            For Each c As String In New String() {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE", "TABLE_GUID", "DESCRIPTION", "TABLE_PROPID"}
                dt.Columns.Add(c, GetType(String))
            Next
            dt.Columns.Add("DATE_CREATED", GetType(DateTime))
            dt.Columns.Add("DATE_MODIFIED", GetType(DateTime))
            For Each kind As String() In New String()() {New String() {"table", "TABLE"}, New String() {"view", "VIEW"}}
                For Each row As DataRow In Catalog(kind(0)).Rows
                    Dim name As String = CStr(row("name"))
                    ' Jet's own tables (MSys...) are system tables.
                    Dim type As String = If(kind(1) = "TABLE" AndAlso name.StartsWith("MSys", StringComparison.OrdinalIgnoreCase), "SYSTEM TABLE", kind(1))
                    If Matches(tableName, name) AndAlso Matches(tableType, type) Then
                        ' Only TABLE_NAME and TABLE_TYPE are filled in this stub, so the other
                        ' columns stay DBNull, while Jet fills DATE_CREATED and DATE_MODIFIED as
                        ' well.
                        Dim nr As DataRow = dt.NewRow()
                        nr("TABLE_NAME") = name
                        nr("TABLE_TYPE") = type
                        dt.Rows.Add(nr)
                    End If
                Next
            Next
            Return dt
        End Function

        Private Function SchemaViews(tableName As String) As DataTable
            Dim dt As New DataTable("Views")
            For Each c As String In New String() {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "VIEW_DEFINITION", "DESCRIPTION"}
                dt.Columns.Add(c, GetType(String))
            Next
            dt.Columns.Add("CHECK_OPTION", GetType(Boolean))
            dt.Columns.Add("IS_UPDATABLE", GetType(Boolean))
            dt.Columns.Add("DATE_CREATED", GetType(DateTime))
            dt.Columns.Add("DATE_MODIFIED", GetType(DateTime))
            For Each row As DataRow In Catalog("view").Rows
                Dim name As String = CStr(row("name"))
                If Not Matches(tableName, name) Then Continue For
                Dim nr As DataRow = dt.NewRow()
                nr("TABLE_NAME") = name
                nr("VIEW_DEFINITION") = JetSql.ViewBody(CStr(row("sql")))
                dt.Rows.Add(nr)
            Next
            Return dt
        End Function

        ' A Jet "procedure" is a stored query that is not a plain select (an action query or one with
        ' parameters); SQLite keeps no such queries, so the rowset is empty.
        Private Function SchemaProcedures(procName As String) As DataTable
            Dim dt As New DataTable("Procedures")
            For Each c As String In New String() {"PROCEDURE_CATALOG", "PROCEDURE_SCHEMA", "PROCEDURE_NAME", "PROCEDURE_DEFINITION", "DESCRIPTION"}
                dt.Columns.Add(c, GetType(String))
            Next
            dt.Columns.Add("PROCEDURE_TYPE", GetType(Short))
            dt.Columns.Add("DATE_CREATED", GetType(DateTime))
            dt.Columns.Add("DATE_MODIFIED", GetType(DateTime))
            Return dt
        End Function


        Private Function SchemaColumns(tableName As String, columnName As String) As DataTable
            ' This stub's rowset has fewer columns than the OLE DB Columns rowset, which also has
            ' COLUMN_FLAGS, NUMERIC_SCALE and others, and NUMERIC_PRECISION is added here but
            ' never filled.
            Dim dt As New DataTable("Columns")
            For Each c As String In New String() {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "COLUMN_NAME"}
                dt.Columns.Add(c, GetType(String))
            Next
            dt.Columns.Add("ORDINAL_POSITION", GetType(Long))
            dt.Columns.Add("COLUMN_HASDEFAULT", GetType(Boolean))
            dt.Columns.Add("COLUMN_DEFAULT", GetType(String))
            dt.Columns.Add("IS_NULLABLE", GetType(Boolean))
            dt.Columns.Add("DATA_TYPE", GetType(Integer))
            dt.Columns.Add("CHARACTER_MAXIMUM_LENGTH", GetType(Long))
            dt.Columns.Add("NUMERIC_PRECISION", GetType(Integer))
            dt.Columns.Add("DESCRIPTION", GetType(String))
            Dim names As New List(Of String)
            For Each kind As String In New String() {"table", "view"}
                For Each row As DataRow In Catalog(kind).Rows
                    If Matches(tableName, CStr(row("name"))) Then names.Add(CStr(row("name")))
                Next
            Next
            For Each t As String In names
                Using cmd As New SqliteCommand("PRAGMA table_info([" & t & "])", Inner)
                    Using rd As SqliteDataReader = cmd.ExecuteReader()
                        While rd.Read()
                            Dim cname As String = CStr(rd("name"))
                            If cname = JetSql.EmptyTableColumn OrElse Not Matches(columnName, cname) Then Continue While
                            Dim nr As DataRow = dt.NewRow()
                            nr("TABLE_NAME") = t
                            nr("COLUMN_NAME") = cname
                            nr("ORDINAL_POSITION") = CLng(rd("cid")) + 1
                            nr("COLUMN_HASDEFAULT") = Not IsDBNull(rd("dflt_value"))
                            If Not IsDBNull(rd("dflt_value")) Then nr("COLUMN_DEFAULT") = rd("dflt_value").ToString()
                            nr("IS_NULLABLE") = CLng(rd("notnull")) = 0 AndAlso CLng(rd("pk")) = 0
                            Dim decl As String = If(IsDBNull(rd("type")), "", CStr(rd("type")))
                            Dim size As Integer = 0
                            nr("DATA_TYPE") = JetSql.OleDbTypeOf(decl, size)
                            If size > 0 Then nr("CHARACTER_MAXIMUM_LENGTH") = size
                            dt.Rows.Add(nr)
                        End While
                    End Using
                End Using
            Next
            Return dt
        End Function

    End Class

End Namespace
