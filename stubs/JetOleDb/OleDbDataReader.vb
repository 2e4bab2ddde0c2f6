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

    Public NotInheritable Class OleDbDataReader
        Inherits DbDataReader

        Private ReadOnly rd As SqliteDataReader
        Private ReadOnly cmd As SqliteCommand
        Private ReadOnly closeConn As OleDbConnection
        Private closed As Boolean

        Friend Sub New(reader As SqliteDataReader, command As SqliteCommand, closeConnection As OleDbConnection)
            rd = reader
            cmd = command
            closeConn = closeConnection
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

        Public Overrides Function GetValue(ordinal As Integer) As Object
            Return JetSql.FromSqliteValue(ValueOf(rd, ordinal))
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
                Return rd.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return rd.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return closed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return rd.RecordsAffected
            End Get
        End Property

        Public Overrides Function Read() As Boolean
            Try
                Return rd.Read()
            Catch ex As SqliteException
                Throw OleDbException.From(ex)
            End Try
        End Function

        Public Overrides Function NextResult() As Boolean
            Return rd.NextResult()
        End Function

        Public Overrides Sub Close()
            If closed Then Return
            closed = True
            rd.Close()
            cmd.Dispose()
            If closeConn IsNot Nothing Then closeConn.Close()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Function GetSchemaTable() As DataTable
            Dim t As DataTable = rd.GetSchemaTable()
            If t IsNot Nothing AndAlso t.Columns.Contains("DataType") Then
                For Each r As DataRow In t.Rows
                    If TypeOf r("DataType") Is Type Then r("DataType") = JetSql.FromSqliteType(DirectCast(r("DataType"), Type))
                Next
            End If
            Return t
        End Function

        Public Overrides Function GetName(ordinal As Integer) As String
            Return rd.GetName(ordinal)
        End Function

        Public Overrides Function GetOrdinal(name As String) As Integer
            Dim i As Integer = rd.GetOrdinal(name)
            If i < 0 AndAlso name.Contains(".") Then i = QualifiedOrdinal(name)
            Return i
        End Function

        ''' <summary>Jet names a column that several tables of the query share "Table.Column"; SQLite gives the plain name.</summary>
        Private Function QualifiedOrdinal(name As String) As Integer
            Dim dot As Integer = name.LastIndexOf("."c)
            Dim table As String = name.Substring(0, dot).Trim("["c, "]"c)
            Dim column As String = name.Substring(dot + 1).Trim("["c, "]"c)
            For Each r As DataRow In rd.GetSchemaTable().Rows
                If String.Equals(Convert.ToString(r("BaseTableName")), table, StringComparison.OrdinalIgnoreCase) AndAlso
                   String.Equals(Convert.ToString(r("ColumnName")), column, StringComparison.OrdinalIgnoreCase) Then Return CInt(r("ColumnOrdinal"))
            Next
            Return rd.GetOrdinal(column)
        End Function

        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return rd.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return JetSql.FromSqliteType(rd.GetFieldType(ordinal))
        End Function

        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return rd.IsDBNull(ordinal)
        End Function

        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return Convert.ToBoolean(GetValue(ordinal))
        End Function

        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return Convert.ToByte(GetValue(ordinal))
        End Function

        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer As Byte(), bufferOffset As Integer, length As Integer) As Long
            Return rd.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return Convert.ToChar(GetValue(ordinal))
        End Function

        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer As Char(), bufferOffset As Integer, length As Integer) As Long
            Return rd.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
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
