' Stand-in for the Jet engine's recordsets behind DAO and ADODB: the rows of a Jet SQL query or
' table in an SQLite file (Mono.Data.Sqlite), with a current position, edits and write-back.
' Linked into the DAO and ADODB stand-ins.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.JetStub

    Friend NotInheritable Class JetFile

        Friend Shared Function Open(path As String) As SqliteConnection
            Dim local As String = System.Data.OleDb.JetSql.LocalPath(path)
            If Not IO.File.Exists(local) Then Throw New IO.FileNotFoundException("Could not find file '" & path & "'.", path)
            System.Data.OleDb.JetSql.RegisterFunctions()
            Dim c As New SqliteConnection(System.Data.OleDb.JetSql.SqliteConnectionString(path))
            c.Open()
            Return c
        End Function

        Friend Shared Sub Create(path As String)
            Dim local As String = System.Data.OleDb.JetSql.LocalPath(path)
            If IO.File.Exists(local) Then Throw New IO.IOException("Database already exists.")
            Using c As New SqliteConnection("Data Source=" & local & ";Version=3;")
                c.Open()
                Using cmd As New SqliteCommand("PRAGMA user_version = 1", c)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>Jet's CompactDatabase: a fresh, packed copy of src at dst, which must not exist yet.</summary>
        Friend Shared Sub Compact(src As String, dst As String)
            Dim d As String = System.Data.OleDb.JetSql.LocalPath(dst)
            If IO.File.Exists(d) Then Throw New IO.IOException("Database '" & dst & "' already exists.")
            Using c As SqliteConnection = Open(src)
                Using cmd As New SqliteCommand("VACUUM INTO ?", c)
                    cmd.Parameters.Add(New SqliteParameter() With {.Value = d})
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        Friend Shared Function Execute(conn As SqliteConnection, sql As String) As Integer
            Dim n As Integer
            Using cmd As New SqliteCommand(System.Data.OleDb.JetSql.Translate(sql, n), conn)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Friend Shared Function Query(conn As SqliteConnection, sql As String, ParamArray values As Object()) As DataTable
            Dim dt As New DataTable()
            Using cmd As New SqliteCommand(sql, conn)
                For Each v As Object In values
                    cmd.Parameters.Add(New SqliteParameter() With {.Value = v})
                Next
                Using rd As SqliteDataReader = cmd.ExecuteReader()
                    dt.Load(rd)
                End Using
            End Using
            Return dt
        End Function

        Friend Shared Function IsTableName(conn As SqliteConnection, name As String) As Boolean
            Return Query(conn, "SELECT name FROM sqlite_master WHERE type IN ('table','view') AND name = ? COLLATE NOCASE", name).Rows.Count > 0
        End Function

    End Class

    Friend NotInheritable Class JetRecordset

        Private Const RowIdColumn As String = "jet_rowid"
        Private ReadOnly conn As SqliteConnection
        Private ReadOnly baseTable As String
        Friend ReadOnly Table As New DataTable()
        Friend ReadOnly DeclaredTypes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private identity As String
        Private pos As Integer
        Private pending As DataRow
        Private editing As Boolean
        Friend NoMatch As Boolean

        Private Shared ReadOnly rxSingleTable As New Regex("^\s*SELECT\s+(?!DISTINCT\b)(.+?)\sFROM\s+(\[[^\]]+\]|[\w\-]+)\s*(WHERE\s.*|ORDER\s+BY\s.*)?;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        ''' <summary>
        ''' A table name or a Jet SELECT statement. Rows of one table can be edited: they carry their SQLite
        ''' rowid (in a column that Fields does not show), as Jet rows carry a bookmark.
        ''' </summary>
        Friend Sub New(connection As SqliteConnection, source As String)
            conn = connection
            Dim sql As String = source
            If JetFile.IsTableName(conn, source.Trim("["c, "]"c)) Then
                baseTable = source.Trim("["c, "]"c)
                sql = "SELECT rowid AS " & RowIdColumn & ", * FROM [" & baseTable & "]"
            Else
                Dim m As Match = rxSingleTable.Match(source)
                If m.Success AndAlso Not Regex.IsMatch(source, "\bJOIN\b|\bGROUP\s+BY\b|\bUNION\b", RegexOptions.IgnoreCase) Then
                    baseTable = m.Groups(2).Value.Trim("["c, "]"c)
                    sql = source.Substring(0, m.Groups(1).Index) & "[" & baseTable & "].rowid AS " & RowIdColumn & ", " & source.Substring(m.Groups(1).Index)
                End If
            End If
            If baseTable IsNot Nothing AndAlso JetFile.Query(conn, "SELECT name FROM sqlite_master WHERE type='table' AND name = ? COLLATE NOCASE", baseTable).Rows.Count = 0 Then
                baseTable = Nothing
                sql = source
            End If
            Dim n As Integer
            Using cmd As New SqliteCommand(System.Data.OleDb.JetSql.Translate(sql, n), conn)
                Using rd As SqliteDataReader = cmd.ExecuteReader()
                    For i As Integer = 0 To rd.FieldCount - 1
                        Table.Columns.Add(rd.GetName(i), System.Data.OleDb.JetSql.FromSqliteType(rd.GetFieldType(i)))
                    Next
                    While rd.Read()
                        Dim r As DataRow = Table.NewRow()
                        For i As Integer = 0 To rd.FieldCount - 1
                            Dim v As Object = System.Data.OleDb.JetSql.FromSqliteValue(rd.GetValue(i))
                            If Not IsDBNull(v) AndAlso v.GetType() IsNot Table.Columns(i).DataType Then v = Convert.ChangeType(v, Table.Columns(i).DataType, Globalization.CultureInfo.InvariantCulture)
                            r(i) = v
                        Next
                        Table.Rows.Add(r)
                    End While
                End Using
            End Using
            Table.AcceptChanges()
            If baseTable IsNot Nothing Then
                For Each r As DataRow In JetFile.Query(conn, "PRAGMA table_info([" & baseTable & "])").Rows
                    DeclaredTypes(CStr(r("name"))) = If(IsDBNull(r("type")), "", CStr(r("type")))
                    If CLng(r("pk")) = 1 AndAlso CStr(r("type")).ToUpperInvariant() = "INTEGER" Then identity = CStr(r("name"))
                Next
            End If
        End Sub

        ''' <summary>The columns of the query, without the rowid column.</summary>
        Friend ReadOnly Property Columns As List(Of DataColumn)
            Get
                Dim l As New List(Of DataColumn)
                For Each c As DataColumn In Table.Columns
                    If c.ColumnName <> RowIdColumn Then l.Add(c)
                Next
                Return l
            End Get
        End Property

        ' Writes the added, changed and deleted rows back to the table, found by their rowid.
        Private Sub Save()
            If baseTable Is Nothing Then Throw New InvalidOperationException("Operation must use an updateable query.")
            For Each r As DataRow In Table.Rows
                Select Case r.RowState
                    Case DataRowState.Added
                        Dim cols As New List(Of String)
                        Dim marks As New List(Of String)
                        Dim vals As New List(Of Object)
                        For Each c As DataColumn In Columns
                            If Not IsDBNull(r(c)) Then
                                cols.Add("[" & c.ColumnName & "]")
                                marks.Add("?")
                                vals.Add(System.Data.OleDb.JetSql.ToSqliteValue(r(c)))
                            End If
                        Next
                        Run(If(cols.Count = 0, "INSERT INTO [" & baseTable & "] DEFAULT VALUES",
                               "INSERT INTO [" & baseTable & "] (" & String.Join(", ", cols) & ") VALUES (" & String.Join(", ", marks) & ")"), vals)
                        Dim id As Object = System.Data.OleDb.JetSql.FromSqliteValue(JetFile.Query(conn, "SELECT last_insert_rowid()").Rows(0)(0))
                        r(RowIdColumn) = id
                        If identity IsNot Nothing AndAlso Table.Columns.Contains(identity) AndAlso IsDBNull(r(identity)) Then r(identity) = id
                    Case DataRowState.Modified
                        Dim sets As New List(Of String)
                        Dim vals As New List(Of Object)
                        For Each c As DataColumn In Columns
                            If Not Object.Equals(r(c, DataRowVersion.Original), r(c, DataRowVersion.Current)) Then
                                sets.Add("[" & c.ColumnName & "] = ?")
                                vals.Add(System.Data.OleDb.JetSql.ToSqliteValue(r(c)))
                            End If
                        Next
                        If sets.Count > 0 Then
                            vals.Add(r(RowIdColumn))
                            Run("UPDATE [" & baseTable & "] SET " & String.Join(", ", sets) & " WHERE rowid = ?", vals)
                        End If
                    Case DataRowState.Deleted
                        Run("DELETE FROM [" & baseTable & "] WHERE rowid = ?", New List(Of Object) From {r(RowIdColumn, DataRowVersion.Original)})
                End Select
            Next
            Table.AcceptChanges()
        End Sub

        Private Sub Run(sql As String, values As List(Of Object))
            Using cmd As New SqliteCommand(sql, conn)
                For Each v As Object In values
                    cmd.Parameters.Add(New SqliteParameter() With {.Value = v})
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Friend ReadOnly Property Rows As List(Of DataRow)
            Get
                Dim l As New List(Of DataRow)
                For Each r As DataRow In Table.Rows
                    If r.RowState <> DataRowState.Deleted Then l.Add(r)
                Next
                Return l
            End Get
        End Property

        ''' <summary>
        ''' The full count is known at once; a DAO dynaset or snapshot reports only the records
        ''' accessed so far until MoveLast has been called.
        ''' </summary>
        Friend ReadOnly Property RecordCount As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        Friend ReadOnly Property EOF As Boolean
            Get
                Return pos >= RecordCount
            End Get
        End Property

        Friend ReadOnly Property BOF As Boolean
            Get
                Return pos < 0 OrElse RecordCount = 0
            End Get
        End Property

        Friend Property Position As Integer
            Get
                Return pos
            End Get
            Set(value As Integer)
                pos = value
            End Set
        End Property

        ''' <summary>
        ''' On an empty recordset this only sets the position, leaving BOF and EOF both true; DAO's
        ''' MoveFirst and MoveLast raise error 3021 (No current record) there.
        ''' </summary>
        Friend Sub MoveFirst()
            pos = 0
        End Sub

        Friend Sub MoveLast()
            pos = Math.Max(0, RecordCount - 1)
        End Sub

        Friend Sub MoveNext()
            If EOF Then Throw New InvalidOperationException("No current record.")
            pos += 1
        End Sub

        Friend Sub MovePrevious()
            If pos < 0 Then Throw New InvalidOperationException("No current record.")
            pos -= 1
        End Sub

        ''' <summary>The row that field values are read from and written to: the new or current row.</summary>
        Friend ReadOnly Property Current As DataRow
            Get
                If pending IsNot Nothing Then Return pending
                If EOF OrElse BOF Then Throw New InvalidOperationException("No current record.")
                Return Rows(pos)
            End Get
        End Property

        Friend Sub AddNew()
            pending = Table.NewRow()
        End Sub

        ''' <summary>
        ''' Only DAO's no-current-record check happens here. A recordset that cannot be updated
        ''' fails only at Update, where DAO already refuses Edit with error 3027. Fields can also be
        ''' set without Edit or AddNew, which DAO refuses with error 3020.
        ''' </summary>
        Friend Sub Edit()
            Dim r As DataRow = Current
            editing = True
        End Sub

        Friend Sub CancelUpdate()
            pending = Nothing
            editing = False
            Table.RejectChanges()
        End Sub

        ''' <summary>
        ''' With neither AddNew nor Edit before it, this writes back whatever rows have changed,
        ''' where DAO raises error 3020.
        ''' </summary>
        Friend Sub Update()
            If pending IsNot Nothing Then
                Table.Rows.Add(pending)
                pending = Nothing
            End If
            editing = False
            Save()
        End Sub

        ''' <summary>
        ''' After Delete the row drops out of Rows, so the same position now shows the next record
        ''' or EOF. In DAO the deleted record stays current, and reading it raises error 3167 until
        ''' the recordset moves.
        ''' </summary>
        Friend Sub Delete()
            Current.Delete()
            Save()
        End Sub

        Friend Function Value(name As String) As Object
            Return Current(name)
        End Function

        Friend Sub SetValue(name As String, v As Object)
            Dim col As DataColumn = Table.Columns(name)
            If col Is Nothing Then Throw New IndexOutOfRangeException("Item not found in this collection.")
            If v Is Nothing Then v = DBNull.Value
            If Not IsDBNull(v) AndAlso col.DataType IsNot v.GetType() Then
                ' An empty string put into a non-text field becomes Null here, while DAO refuses
                ' it with a conversion error (3421).
                If TypeOf v Is String AndAlso CStr(v) = "" AndAlso col.DataType IsNot GetType(String) Then
                    v = DBNull.Value
                Else
                    v = Convert.ChangeType(v, col.DataType, Globalization.CultureInfo.CurrentCulture)
                End If
            End If
            Current(name) = v
        End Sub

        ''' <summary>DAO's FindFirst / FindNext: the first row from start on that meets a Jet criteria expression.</summary>
        Friend Sub Find(criteria As String, start As Integer, forward As Boolean)
            Dim rows As List(Of DataRow) = Me.Rows
            Dim hits As DataRow() = Table.Select(criteria.Replace("#", "'"))
            Dim i As Integer = start
            While i >= 0 AndAlso i < rows.Count
                If Array.IndexOf(hits, rows(i)) >= 0 Then
                    pos = i
                    NoMatch = False
                    Return
                End If
                i += If(forward, 1, -1)
            End While
            NoMatch = True
        End Sub

        Friend Sub Close()
            Table.Dispose()
        End Sub

    End Class

End Namespace
