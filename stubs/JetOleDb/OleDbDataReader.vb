' Stand-in for System.Data.OleDb.OleDbDataReader (Jet provider): reads the rows of the SQLite
' command, with values as Jet hands them back (32-bit integers, dates, Yes/No as Boolean).
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports System.Data.Common
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' The rows are read in full when the command runs and the SQLite statement is let go at once: a Jet
    ''' reader holds no lock, so a reader left open must not keep another connection from writing (SQLite
    ''' would make that write wait for its busy timeout and then fail).
    ''' </summary>
    Public NotInheritable Class OleDbDataReader
        Inherits DbDataReader

        Private ReadOnly cmd As SqliteCommand
        Private ReadOnly behavior As CommandBehavior
        Private ReadOnly closeConn As OleDbConnection
        Private closed As Boolean
        Private ReadOnly names As String()
        Private ReadOnly typeNames As String()
        ''' <summary>The field types before the first row, as SQLite declares them.</summary>
        Private ReadOnly types As Type()
        ''' <summary>Each row's values as ValueOf reads them (an error of a value stands in its place) and field types.</summary>
        Private ReadOnly rows As New List(Of Object())
        Private ReadOnly rowTypes As New List(Of Type())
        Private ReadOnly affected As Integer
        Private pos As Integer = -1
        Private schema As DataTable

        Friend Sub New(reader As SqliteDataReader, command As SqliteCommand, commandBehavior As CommandBehavior, closeConnection As OleDbConnection)
            cmd = command
            behavior = commandBehavior
            closeConn = closeConnection
            Using reader
                Dim n As Integer = reader.FieldCount
                ReDim names(n - 1), typeNames(n - 1), types(n - 1)
                For i As Integer = 0 To n - 1
                    names(i) = reader.GetName(i)
                    typeNames(i) = reader.GetDataTypeName(i)
                    types(i) = reader.GetFieldType(i)
                Next
                While reader.Read()
                    Dim values(n - 1) As Object, rowType(n - 1) As Type
                    For i As Integer = 0 To n - 1
                        Try
                            values(i) = ValueOf(reader, i)
                            rowType(i) = reader.GetFieldType(i)
                        Catch ex As Exception
                            values(i) = ex
                        End Try
                    Next
                    rows.Add(values)
                    rowTypes.Add(rowType)
                End While
                affected = reader.RecordsAffected
            End Using
        End Sub

        ''' <summary>A column value; text that SQLite cannot read as the declared date type is parsed as Jet would.</summary>
        Friend Shared Function ValueOf(reader As SqliteDataReader, i As Integer) As Object
            Try
                Dim v As Object = reader.GetValue(i)
                If TypeOf v Is Long AndAlso reader.GetFieldType(i) Is GetType(Boolean) Then Return CLng(v) <> 0
                Return v
            Catch ex As FormatException
                Dim s As String = reader.GetString(i)
                Dim d As DateTime
                If DateTime.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then Return d
                If DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
                Throw
            End Try
        End Function

        ''' <summary>The value of the current row as it was read.</summary>
        Private Function Raw(ordinal As Integer) As Object
            If pos < 0 OrElse pos >= rows.Count Then Throw New InvalidOperationException("No data exists for the row/column.")
            Return rows(pos)(ordinal)
        End Function

        Public Overrides Function GetValue(ordinal As Integer) As Object
            Dim v As Object = Raw(ordinal)
            If TypeOf v Is Exception Then Throw DirectCast(v, Exception)
            Return JetSql.FromSqliteValue(v)
        End Function

        Public Overrides Function GetValues(values As Object()) As Integer
            Dim n As Integer = Math.Min(values.Length, FieldCount)
            For i As Integer = 0 To n - 1
                values(i) = GetValue(i)
            Next
            Return n
        End Function

        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return names.Length
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return rows.Count > 0
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return closed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return affected
            End Get
        End Property

        Public Overrides Function Read() As Boolean
            ' Read keeps working after Close in this stub, since the rows are held in memory,
            ' while the real OleDbDataReader throws InvalidOperationException once it is closed.
            If pos < rows.Count Then pos += 1
            Return pos < rows.Count
        End Function

        Public Overrides Function NextResult() As Boolean
            Return False
        End Function

        Public Overrides Sub Close()
            If closed Then Return
            closed = True
            cmd.Dispose()
            If closeConn IsNot Nothing Then closeConn.Close()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Function GetSchemaTable() As DataTable
            If schema Is Nothing Then
                ' The statement is prepared once more, without its rows, for the columns' metadata.
                Using rd As SqliteDataReader = cmd.ExecuteReader(behavior Or CommandBehavior.SchemaOnly)
                    schema = rd.GetSchemaTable()
                End Using
                If schema IsNot Nothing AndAlso schema.Columns.Contains("DataType") Then
                    For Each r As DataRow In schema.Rows
                        If TypeOf r("DataType") Is Type Then r("DataType") = JetSql.FromSqliteType(DirectCast(r("DataType"), Type))
                    Next
                End If
            End If
            Return If(schema Is Nothing, Nothing, schema.Copy())
        End Function

        Public Overrides Function GetName(ordinal As Integer) As String
            Return names(ordinal)
        End Function

        Public Overrides Function GetOrdinal(name As String) As Integer
            Dim i As Integer = PlainOrdinal(name)
            If i < 0 AndAlso name.Contains(".") Then i = QualifiedOrdinal(name)
            ' A name that matches no column gives -1 in this stub, while the real OleDbDataReader
            ' throws IndexOutOfRangeException.
            Return i
        End Function

        ''' <summary>Jet names a column that several tables of the query share "Table.Column"; SQLite gives the plain name.</summary>
        Private Function QualifiedOrdinal(name As String) As Integer
            Dim dot As Integer = name.LastIndexOf("."c)
            Dim table As String = name.Substring(0, dot).Trim("["c, "]"c)
            Dim column As String = name.Substring(dot + 1).Trim("["c, "]"c)
            For Each r As DataRow In GetSchemaTable().Rows
                If String.Equals(Convert.ToString(r("BaseTableName")), table, StringComparison.OrdinalIgnoreCase) AndAlso
                   String.Equals(Convert.ToString(r("ColumnName")), column, StringComparison.OrdinalIgnoreCase) Then Return CInt(r("ColumnOrdinal"))
            Next
            Return PlainOrdinal(column)
        End Function

        Private Function PlainOrdinal(name As String) As Integer
            Return Array.FindIndex(names, Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            ' This stub gives the type name SQLite reports for the column, while the real reader
            ' gives OLE DB type names such as DBTYPE_I4.
            Return typeNames(ordinal)
        End Function

        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Dim t As Type = types(ordinal)
            ' On a row, this stub's type follows that row's own value, so it can differ from row
            ' to row, while the real reader gives one fixed type per column.
            If pos >= 0 AndAlso pos < rows.Count AndAlso rowTypes(pos)(ordinal) IsNot Nothing Then t = rowTypes(pos)(ordinal)
            Return JetSql.FromSqliteType(t)
        End Function

        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return TypeOf Raw(ordinal) Is DBNull
        End Function

        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return Convert.ToBoolean(GetValue(ordinal))
        End Function

        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return Convert.ToByte(GetValue(ordinal))
        End Function

        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer As Byte(), bufferOffset As Integer, length As Integer) As Long
            Return CopyOut(DirectCast(GetValue(ordinal), Byte()), dataOffset, buffer, bufferOffset, length)
        End Function

        ''' <summary>Copies part of a value into the caller's buffer, as GetBytes and GetChars do; with no buffer, the value's length.</summary>
        Private Shared Function CopyOut(Of T)(value As T(), dataOffset As Long, buffer As T(), bufferOffset As Integer, length As Integer) As Long
            If buffer Is Nothing Then Return value.Length
            Dim n As Integer = CInt(Math.Max(0, Math.Min(length, value.Length - dataOffset)))
            Array.Copy(value, dataOffset, buffer, bufferOffset, n)
            Return n
        End Function

        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return Convert.ToChar(GetValue(ordinal))
        End Function

        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer As Char(), bufferOffset As Integer, length As Integer) As Long
            Return CopyOut(Convert.ToString(GetValue(ordinal)).ToCharArray(), dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetDateTime(ordinal As Integer) As DateTime
            Return Convert.ToDateTime(GetValue(ordinal))
        End Function

        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return Convert.ToDecimal(GetValue(ordinal))
        End Function

        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return Convert.ToDouble(GetValue(ordinal))
        End Function

        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return Convert.ToSingle(GetValue(ordinal))
        End Function

        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Dim v As Object = GetValue(ordinal)
            If TypeOf v Is Guid Then Return DirectCast(v, Guid)
            Return New Guid(v.ToString())
        End Function

        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return Convert.ToInt16(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return Convert.ToInt32(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return Convert.ToInt64(GetValue(ordinal))
        End Function

        Public Overrides Function GetString(ordinal As Integer) As String
            Dim v As Object = GetValue(ordinal)
            If TypeOf v Is String Then Return DirectCast(v, String)
            Throw New InvalidCastException("Specified cast is not valid.")
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me, False)
        End Function

    End Class

End Namespace
