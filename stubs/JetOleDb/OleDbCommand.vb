' Stand-in for System.Data.OleDb.OleDbCommand (Jet provider): runs the Jet SQL, translated by
' JetSql, as an SQLite command; parameters bind by position as in Jet.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbCommand
        Inherits DbCommand
        Implements ICloneable

        Private text As String = ""
        Private conn As OleDbConnection
        Private tran As OleDbTransaction
        Private ReadOnly params As New OleDbParameterCollection()
        Private timeout As Integer = 30
        Private cmdType As CommandType = CommandType.Text
        Private rowSource As UpdateRowSource = UpdateRowSource.Both
        Private designVisible As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String)
            text = If(cmdText, "")
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection)
            text = If(cmdText, "")
            conn = connection
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection, transaction As OleDbTransaction)
            text = If(cmdText, "")
            conn = connection
            tran = transaction
        End Sub

        Public Overrides Property CommandText As String
            Get
                Return text
            End Get
            Set(value As String)
                text = If(value, "")
            End Set
        End Property

        Public Overrides Property CommandTimeout As Integer
            Get
                Return timeout
            End Get
            Set(value As Integer)
                timeout = value
            End Set
        End Property

        Public Overrides Property CommandType As CommandType
            Get
                Return cmdType
            End Get
            Set(value As CommandType)
                cmdType = value
            End Set
        End Property

        Public Overrides Property DesignTimeVisible As Boolean
            Get
                Return designVisible
            End Get
            Set(value As Boolean)
                designVisible = value
            End Set
        End Property

        Public Overrides Property UpdatedRowSource As UpdateRowSource
            Get
                Return rowSource
            End Get
            Set(value As UpdateRowSource)
                rowSource = value
            End Set
        End Property

        Public Shadows Property Connection As OleDbConnection
            Get
                Return conn
            End Get
            Set(value As OleDbConnection)
                conn = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return conn
            End Get
            Set(value As DbConnection)
                conn = DirectCast(value, OleDbConnection)
            End Set
        End Property

        Public Shadows Property Transaction As OleDbTransaction
            Get
                Return tran
            End Get
            Set(value As OleDbTransaction)
                tran = value
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return tran
            End Get
            Set(value As DbTransaction)
                tran = DirectCast(value, OleDbTransaction)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return params
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return params
            End Get
        End Property

        Public Shadows Function CreateParameter() As OleDbParameter
            Return New OleDbParameter()
        End Function

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return CreateParameter()
        End Function

        ''' <summary>
        ''' Cancel does nothing in this stub, while the real OleDbCommand asks the provider to stop
        ''' the running command.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>
        ''' Prepare does nothing in this stub, not even check the connection, while the real
        ''' OleDbCommand prepares the statement on the provider and throws when the connection is
        ''' not open.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim c As New OleDbCommand(text, conn, tran)
            c.cmdType = cmdType
            c.timeout = timeout
            c.rowSource = rowSource
            For Each p As OleDbParameter In params
                c.params.Add(DirectCast(p.Clone(), OleDbParameter))
            Next
            Return c
        End Function

        Private Shared ReadOnly rxAddIdentity As New Regex("^\s*ALTER\s+TABLE\s+(\[[^\]]+\]|\S+)\s+ADD\s+(?:COLUMN\s+)?(\[[^\]]+\]|\S+)\s+(?:COUNTER|AUTOINCREMENT)\s+PRIMARY\s+KEY\s*;?\s*$", RegexOptions.IgnoreCase)
        Private Shared ReadOnly rxAlterAdd As New Regex("^\s*ALTER\s+TABLE\s+(\[[^\]]+\]|\S+)\s+ADD\b", RegexOptions.IgnoreCase)

        ''' <summary>The SQLite command for this Jet command, with the parameter values bound by position.</summary>
        Private Function Build() As SqliteCommand
            If conn Is Nothing Then Throw New InvalidOperationException("ExecuteReader: Connection property has not been initialized.")
            If conn.State <> ConnectionState.Open Then Throw New InvalidOperationException("ExecuteReader requires an open and available Connection. The connection's current state is closed.")
            Dim sql As String = text
            ' A stored procedure is run in this stub as a select of every row of the table or view
            ' of that name, while the real provider runs the stored query itself, which may be an
            ' action query.
            If cmdType = CommandType.TableDirect OrElse cmdType = CommandType.StoredProcedure Then sql = "SELECT * FROM [" & text.Trim("["c, "]"c) & "]"
            Dim count As Integer
            sql = JetSql.Translate(sql, count)
            sql = JetSql.StoredQueryColumns(conn.Inner, sql)
            Dim c As New SqliteCommand(sql, conn.Inner)
            c.CommandTimeout = timeout
            For k As Integer = 0 To Math.Min(count, params.Count) - 1
                c.Parameters.Add(New SqliteParameter() With {.Value = JetSql.ToSqliteValue(params(k).BoundValue)})
            Next
            If count > params.Count Then
                c.Dispose()
                Throw New OleDbException("No value given for one or more required parameters.", Nothing)
            End If
            Return c
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Dim m As Match = rxAddIdentity.Match(text)
            If m.Success Then
                If conn Is Nothing OrElse conn.State <> ConnectionState.Open Then Throw New InvalidOperationException("ExecuteNonQuery requires an open and available Connection.")
                Try
                    JetSql.AddIdentity(conn.Inner, m.Groups(1).Value.Trim("["c, "]"c), m.Groups(2).Value.Trim("["c, "]"c))
                Catch ex As Exception When TypeOf ex Is SqliteException OrElse TypeOf ex Is InvalidOperationException
                    Throw OleDbException.From(ex)
                End Try
                Return 0
            End If
            Using c As SqliteCommand = Build()
                Try
                    Dim n As Integer = c.ExecuteNonQuery()
                    m = rxAlterAdd.Match(text)
                    If m.Success Then JetSql.DropEmptyTableColumn(conn.Inner, m.Groups(1).Value.Trim("["c, "]"c))
                    Return n
                Catch ex As SqliteException
                    Throw OleDbException.From(ex)
                End Try
            End Using
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using c As SqliteCommand = Build()
                Try
                    Using rd As SqliteDataReader = c.ExecuteReader()
                        If Not rd.Read() OrElse rd.FieldCount = 0 Then Return Nothing
                        Return JetSql.FromSqliteValue(OleDbDataReader.ValueOf(rd, 0))
                    End Using
                Catch ex As SqliteException
                    Throw OleDbException.From(ex)
                End Try
            End Using
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Shadows Function ExecuteReader(behavior As CommandBehavior) As OleDbDataReader
            Dim c As SqliteCommand = Build()
            Try
                Dim rd As SqliteDataReader = c.ExecuteReader(behavior And Not CommandBehavior.CloseConnection)
                Return New OleDbDataReader(rd, c, behavior And Not CommandBehavior.CloseConnection, If((behavior And CommandBehavior.CloseConnection) <> 0, conn, Nothing))
            Catch ex As SqliteException
                c.Dispose()
                Throw OleDbException.From(ex)
            End Try
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function

    End Class

End Namespace
