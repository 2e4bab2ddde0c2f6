' Stand-in for the Jet OLE DB provider (Microsoft.Jet.OLEDB.4.0) behind System.Data.OleDb:
' turns the Jet SQL that the parts send into SQL that SQLite reads, and maps Jet connection
' strings and values onto the SQLite file (Mono.Data.Sqlite) at the same path.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetSql

        Friend Const DateFormat As String = "yyyy-MM-dd HH:mm:ss"
        Friend Const EmptyTableColumn As String = "jet_empty_table"
        Private Shared functionsRegistered As Boolean

        ''' <summary>Path of the database file named by "Data Source=" of a Jet connection string.</summary>
        Friend Shared Function DataSourceOf(connectionString As String) As String
            Dim b As New Common.DbConnectionStringBuilder()
            Try
                b.ConnectionString = connectionString
            Catch ex As ArgumentException
                Return ""
            End Try
            For Each k As String In New String() {"Data Source", "DataSource", "Database", "dbq"}
                If b.ContainsKey(k) Then Return CStr(b(k))
            Next
            Return ""
        End Function

        ''' <summary>Jet file path to a path of this machine: backslashes to slashes, drive letter dropped.</summary>
        Friend Shared Function LocalPath(path As String) As String
            Dim p As String = path.Trim().Replace("\"c, "/"c)
            If p.Length >= 2 AndAlso p(1) = ":"c AndAlso Char.IsLetter(p(0)) Then p = p.Substring(2)
            Return p
        End Function

        Friend Shared Function SqliteConnectionString(path As String) As String
            Return "Data Source=" & LocalPath(path) & ";Version=3;FailIfMissing=True;"
        End Function

        Friend Shared Sub RegisterFunctions()
            If functionsRegistered Then Return
            functionsRegistered = True
            For Each t As Type In New Type() {GetType(JetNow), GetType(JetDate), GetType(JetUCase), GetType(JetLCase), GetType(JetLen),
                                             GetType(JetVal), GetType(JetMid2), GetType(JetMid3), GetType(JetNz1), GetType(JetNz2),
                                             GetType(JetCStr), GetType(JetCInt), GetType(JetCLng), GetType(JetCDbl), GetType(JetInstr2), GetType(JetFormat), GetType(JetLeft), GetType(JetRight), GetType(JetDateDiff),
                                             GetType(JetYear), GetType(JetMonth), GetType(JetDay), GetType(JetFirst), GetType(JetLast)}
                SqliteFunction.RegisterFunction(t)
            Next
        End Sub

        ''' <summary>A value as SQLite stores it for Jet: dates as text, Yes/No as -1/0.</summary>
        Friend Shared Function ToSqliteValue(value As Object) As Object
            If value Is Nothing Then Return DBNull.Value
            If TypeOf value Is DateTime Then Return CDate(value).ToString(DateFormat, CultureInfo.InvariantCulture)
            If TypeOf value Is Boolean Then Return If(CBool(value), -1, 0)
            If TypeOf value Is Decimal Then Return CDbl(value)
            If TypeOf value Is Single Then Return CDbl(CSng(value))
            If TypeOf value Is Guid Then Return value.ToString()
            Return value
        End Function

        ''' <summary>A value as Jet hands it back: there are no 64-bit integers in Jet.</summary>
        Friend Shared Function FromSqliteValue(value As Object) As Object
            If TypeOf value Is Long Then
                Dim l As Long = CLng(value)
                If l >= Integer.MinValue AndAlso l <= Integer.MaxValue Then Return CInt(l)
            End If
            Return value
        End Function

        Friend Shared Function FromSqliteType(t As Type) As Type
            If t Is GetType(Long) Then Return GetType(Integer)
            Return t
        End Function

        ''' <summary>
        ''' Jet SQL to SQLite: #date# literals, "text" literals, ? and @name parameters (both positional in
        ''' Jet), True/False, &amp; concatenation, a!b member access, / as a real division, DELETE * FROM, SELECT TOP n,
        ''' CREATE PROC[EDURE] (a stored query), COUNTER/AUTOINCREMENT columns and column-less CREATE TABLE.
        ''' </summary>
        Friend Shared Function Translate(sql As String, ByRef parameterCount As Integer) As String
            parameterCount = 0
            If sql Is Nothing Then Return ""
            Dim sb As New StringBuilder(sql.Length + 16)
            Dim i As Integer = 0
            Dim n As Integer = sql.Length
            While i < n
                Dim c As Char = sql(i)
                Select Case c
                    Case "'"c
                        Dim j As Integer = i + 1
                        While j < n
                            If sql(j) = "'"c Then
                                If j + 1 < n AndAlso sql(j + 1) = "'"c Then j += 2 : Continue While
                                Exit While
                            End If
                            j += 1
                        End While
                        sb.Append(sql, i, Math.Min(j + 1, n) - i)
                        i = j + 1
                    Case """"c
                        Dim j As Integer = i + 1
                        Dim lit As New StringBuilder()
                        While j < n
                            If sql(j) = """"c Then
                                If j + 1 < n AndAlso sql(j + 1) = """"c Then lit.Append(""""c) : j += 2 : Continue While
                                Exit While
                            End If
                            lit.Append(sql(j))
                            j += 1
                        End While
                        sb.Append("'"c).Append(lit.ToString().Replace("'", "''")).Append("'"c)
                        i = j + 1
                    Case "["c
                        Dim j As Integer = sql.IndexOf("]"c, i)
                        If j < 0 Then j = n - 1
                        Dim name As String = sql.Substring(i, j - i + 1)
                        ' [Table.Field] names the field of that table.
                        Dim dot As Integer = name.IndexOf("."c)
                        If dot > 1 AndAlso dot = name.LastIndexOf("."c) AndAlso dot < name.Length - 2 Then name = name.Replace(".", "].[")
                        sb.Append(name)
                        i = j + 1
                    Case "#"c
                        Dim j As Integer = sql.IndexOf("#"c, i + 1)
                        If j < 0 Then sb.Append(c) : i += 1 : Continue While
                        sb.Append("'"c).Append(DateLiteral(sql.Substring(i + 1, j - i - 1))).Append("'"c)
                        i = j + 1
                    Case "?"c
                        parameterCount += 1
                        sb.Append("?"c)
                        i += 1
                    Case "@"c
                        ' Jet's @@IDENTITY: the last AutoNumber made on this connection.
                        If String.Compare(sql, i, "@@IDENTITY", 0, 10, StringComparison.OrdinalIgnoreCase) = 0 Then
                            sb.Append("last_insert_rowid()")
                            i += 10
                            Continue While
                        End If
                        Dim j As Integer = i + 1
                        While j < n AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c)
                            j += 1
                        End While
                        parameterCount += 1
                        sb.Append("?"c)
                        i = j
                    Case "&"c
                        ' Jet's & treats Null as an empty text, so 'a' & Null gives 'a'. SQLite's
                        ' || gives NULL as soon as either side is NULL.
                        sb.Append("||")
                        i += 1
                    Case "!"c
                        sb.Append("."c)
                        i += 1
                    Case "/"c
                        ' Jet divides as floating point; SQLite divides two integers as integers.
                        sb.Append("*1.0/")
                        i += 1
                    Case Else
                        If Char.IsLetter(c) OrElse c = "_"c Then
                            Dim j As Integer = i + 1
                            While j < n AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c)
                                j += 1
                            End While
                            Dim word As String = sql.Substring(i, j - i)
                            Dim prevDot As Boolean = sb.Length > 0 AndAlso sb(sb.Length - 1) = "."c
                            If prevDot Then
                                sb.Append(word)
                            ElseIf String.Equals(word, "True", StringComparison.OrdinalIgnoreCase) Then
                                sb.Append("-1")
                            ElseIf String.Equals(word, "False", StringComparison.OrdinalIgnoreCase) Then
                                sb.Append("0")
                            ElseIf (String.Equals(word, "Left", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(word, "Right", StringComparison.OrdinalIgnoreCase)) AndAlso sql.Substring(j).TrimStart().StartsWith("(") Then
                                ' LEFT and RIGHT are join keywords in SQLite; the functions go by other names.
                                sb.Append("jet_").Append(word)
                            Else
                                sb.Append(word)
                            End If
                            i = j
                        Else
                            sb.Append(c)
                            i += 1
                        End If
                End Select
            End While
            Return Statements(sb.ToString())
        End Function

        ''' <summary>The Jet column type (OLE DB type code) of an SQLite declared type such as TEXT(50), INT, DATETIME.</summary>
        Friend Shared Function OleDbTypeOf(declared As String, ByRef size As Integer) As Integer
            Dim d As String = declared.ToUpperInvariant().Trim()
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(d, "\(\s*(\d+)")
            size = 0
            If m.Success Then size = CInt(m.Groups(1).Value)
            Dim p As Integer = d.IndexOf("("c)
            If p >= 0 Then d = d.Substring(0, p).Trim()
            Select Case d
                Case "INT", "INTEGER", "LONG", "COUNTER", "AUTOINCREMENT"
                    Return 3 ' Integer
                Case "SMALLINT", "SHORT"
                    Return 2 ' SmallInt
                Case "TINYINT", "BYTE"
                    Return 17 ' UnsignedTinyInt
                Case "DOUBLE", "FLOAT", "NUMBER"
                    Return 5 ' Double
                Case "REAL", "SINGLE"
                    Return 4 ' Single
                Case "CURRENCY", "MONEY"
                    Return 6 ' Currency
                Case "DECIMAL", "NUMERIC"
                    Return 131 ' Numeric
                Case "DATE", "DATETIME", "TIME", "TIMESTAMP"
                    Return 7 ' Date
                Case "BIT", "YESNO", "BOOLEAN", "LOGICAL", "BOOL"
                    Return 11 ' Boolean
                Case "GUID", "UNIQUEIDENTIFIER"
                    Return 72 ' Guid
                Case "BLOB", "BINARY", "VARBINARY", "IMAGE", "OLEOBJECT", "LONGBINARY"
                    Return 128 ' Binary
                Case Else
                    If size = 0 AndAlso (d = "TEXT" OrElse d = "MEMO" OrElse d = "LONGTEXT" OrElse d = "NOTE") Then Return 130 ' WChar
                    If size = 0 AndAlso d <> "" Then size = 255
                    Return 130 ' WChar
            End Select
        End Function

        Private Shared ReadOnly rxSingleSource As New Regex("^\s*SELECT\s.*?\sFROM\s+(\[[^\]]+\]|\w+)\s*(?:WHERE\b|ORDER\b|;|$)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private Shared ReadOnly rxQualified As New Regex("(\[[^\]]+\]|\b[A-Za-z_]\w*)\.(\[[^\]]+\]|[A-Za-z_]\w*)")

        ''' <summary>
        ''' Jet: the columns of a stored query keep the names of their tables, so a query over the stored
        ''' query alone may name them Table.Field; a view gives SQLite its columns by their plain names.
        ''' </summary>
        Friend Shared Function StoredQueryColumns(conn As SqliteConnection, sql As String) As String
            Dim m As Match = rxSingleSource.Match(sql)
            If Not m.Success OrElse Not rxQualified.IsMatch(sql) Then Return sql
            Dim source As String = m.Groups(1).Value.Trim("["c, "]"c)
            Using c As New SqliteCommand("SELECT COUNT(*) FROM sqlite_master WHERE type='view' AND name=? COLLATE NOCASE", conn)
                c.Parameters.Add(New SqliteParameter() With {.Value = source})
                If CLng(c.ExecuteScalar()) = 0 Then Return sql
            End Using
            Return rxQualified.Replace(sql, Function(q) If(String.Equals(q.Groups(1).Value.Trim("["c, "]"c), source, StringComparison.OrdinalIgnoreCase), q.Value, q.Groups(2).Value))
        End Function

        Friend Shared Function ViewBody(createSql As String) As String
            Dim m As Match = Regex.Match(createSql, "^\s*CREATE\s+VIEW\s+(\[[^\]]+\]|""[^""]+""|\S+)\s+AS\s+", RegexOptions.IgnoreCase)
            If m.Success Then Return createSql.Substring(m.Length)
            Return createSql
        End Function

        ' Jet adds an AutoNumber key column to a filled table; SQLite only takes a key column when the
        ' table is made, so the table is made again with the key in front and the rows copied over.
        Friend Shared Sub AddIdentity(conn As SqliteConnection, table As String, column As String)
            ' Only each column's name, declared type and default are copied into the new table.
            ' Indexes and other constraints of the old table go with DROP TABLE, while Jet keeps
            ' them when it adds the column.
            Dim cols As New List(Of String)
            Dim defs As New List(Of String)
            Using c As New SqliteCommand("PRAGMA table_info([" & table & "])", conn)
                Using rd As SqliteDataReader = c.ExecuteReader()
                    While rd.Read()
                        Dim name As String = CStr(rd("name"))
                        If name = JetSql.EmptyTableColumn Then Continue While
                        cols.Add("[" & name & "]")
                        defs.Add("[" & name & "] " & If(IsDBNull(rd("type")), "", CStr(rd("type"))) &
                                 If(IsDBNull(rd("dflt_value")), "", " DEFAULT " & rd("dflt_value").ToString()))
                    End While
                End Using
            End Using
            If cols.Count = 0 Then Throw New InvalidOperationException("The Microsoft Jet database engine cannot find the input table or query '" & table & "'.")
            Dim tmp As String = table & "_jet_rebuild"
            Dim list As String = String.Join(", ", cols)
            Dim steps As String() = {
                "CREATE TABLE [" & tmp & "] ([" & column & "] INTEGER PRIMARY KEY AUTOINCREMENT, " & String.Join(", ", defs) & ")",
                "INSERT INTO [" & tmp & "] (" & list & ") SELECT " & list & " FROM [" & table & "]",
                "DROP TABLE [" & table & "]",
                "ALTER TABLE [" & tmp & "] RENAME TO [" & table & "]"}
            For Each s As String In steps
                Using c As New SqliteCommand(s, conn)
                    c.ExecuteNonQuery()
                End Using
            Next
        End Sub

        ' A table made without columns holds a placeholder column until its first real column comes.
        Friend Shared Sub DropEmptyTableColumn(conn As SqliteConnection, table As String)
            Dim has As Boolean = False
            Using c As New SqliteCommand("PRAGMA table_info([" & table & "])", conn)
                Using rd As SqliteDataReader = c.ExecuteReader()
                    While rd.Read()
                        If CStr(rd("name")) = JetSql.EmptyTableColumn Then has = True
                    End While
                End Using
            End Using
            If has Then
                Using c As New SqliteCommand("ALTER TABLE [" & table & "] DROP COLUMN [" & JetSql.EmptyTableColumn & "]", conn)
                    c.ExecuteNonQuery()
                End Using
            End If
        End Sub

        Private Shared ReadOnly rxDeleteStar As New Regex("^(\s*DELETE)\s+(?:\[?\w+\]?\.)?\*\s+FROM\b", RegexOptions.IgnoreCase)
        Private Shared ReadOnly rxTop As New Regex("^(\s*SELECT\s+(?:DISTINCT\s+)?)TOP\s+(\d+)\s+", RegexOptions.IgnoreCase)
        Private Shared ReadOnly rxProc As New Regex("^\s*CREATE\s+PROC(?:EDURE)?\s+", RegexOptions.IgnoreCase)
        Private Shared ReadOnly rxCounter As New Regex("(?<!KEY\s+)(?<!\[)\b(?:COUNTER|AUTOINCREMENT)(?:\s*\(\s*\d+\s*,\s*\d+\s*\))?(\s+PRIMARY\s+KEY)?", RegexOptions.IgnoreCase)
        Private Shared ReadOnly rxCreateBare As New Regex("^\s*CREATE\s+TABLE\s+(\[[^\]]+\]|\S+)\s*;?\s*$", RegexOptions.IgnoreCase)
        Private Shared ReadOnly rxCreate As New Regex("^\s*CREATE\s+TABLE\b", RegexOptions.IgnoreCase)

        Private Shared Function Statements(s As String) As String
            s = rxDeleteStar.Replace(s, "$1 FROM")
            Dim m As Match = rxTop.Match(s)
            If m.Success Then
                Dim body As String = (m.Groups(1).Value & s.Substring(m.Length)).TrimEnd()
                If body.EndsWith(";") Then body = body.Substring(0, body.Length - 1)
                ' Jet's TOP n with ORDER BY also returns the rows tied with the n-th one, while
                ' LIMIT n stops after exactly n rows.
                s = body & " LIMIT " & m.Groups(2).Value
            End If
            ' Jet's CREATE PROCEDURE may hold parameters and an action query. An SQLite view takes
            ' only a SELECT and allows no parameters, so only parameterless select procedures come
            ' through.
            s = rxProc.Replace(s, "CREATE VIEW ")
            If rxUpdateJoin.IsMatch(s) Then s = UpdateJoin(s) Else s = rxUpdateSetTable.Replace(s, Function(u) If(String.Equals(u.Groups(2).Value.Trim("["c, "]"c), u.Groups(3).Value.Trim("["c, "]"c), StringComparison.OrdinalIgnoreCase), u.Groups(1).Value, u.Value))
            If rxCreate.IsMatch(s) Then
                m = rxCreateBare.Match(s)
                If m.Success Then s = "CREATE TABLE " & m.Groups(1).Value & " ([" & EmptyTableColumn & "] INT)"
                ' The column also becomes the table's primary key, which Jet's COUNTER does not
                ' make it. Any seed and increment given as COUNTER(seed, step) are dropped, so
                ' SQLite numbers from 1 in steps of 1.
                s = rxCounter.Replace(s, "INTEGER PRIMARY KEY AUTOINCREMENT")
            End If
            Return s
        End Function

        Private Shared ReadOnly rxUpdateJoin As New Regex("^\s*UPDATE\s.*?\bJOIN\b", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        ''' <summary>Jet's UPDATE t SET t.c = ...: SQLite names the set column without its table.</summary>
        Private Shared ReadOnly rxUpdateSetTable As New Regex("^(\s*UPDATE\s+(\[[^\]]+\]|[\w\-]+)\s+SET\s+)(\[[^\]]+\]|[\w\-]+)\.", RegexOptions.IgnoreCase)

        ''' <summary>Position of a keyword at bracket, parenthesis and quote depth 0, from start on; -1 when absent.</summary>
        Private Shared Function TopLevel(s As String, keyword As String, start As Integer) As Integer
            Dim depth As Integer = 0
            Dim i As Integer = start
            While i < s.Length
                Dim c As Char = s(i)
                If c = "'"c Then
                    i = s.IndexOf("'"c, i + 1)
                    If i < 0 Then Return -1
                ElseIf c = "["c Then
                    i = s.IndexOf("]"c, i + 1)
                    If i < 0 Then Return -1
                ElseIf c = "("c Then
                    depth += 1
                ElseIf c = ")"c Then
                    depth -= 1
                ElseIf depth = 0 AndAlso String.Compare(s, i, keyword, 0, keyword.Length, StringComparison.OrdinalIgnoreCase) = 0 AndAlso
                       (Not Char.IsLetter(keyword(0)) OrElse
                        ((i = 0 OrElse Not (Char.IsLetterOrDigit(s(i - 1)) OrElse s(i - 1) = "_"c)) AndAlso
                         (i + keyword.Length >= s.Length OrElse Not (Char.IsLetterOrDigit(s(i + keyword.Length)) OrElse s(i + keyword.Length) = "_"c)))) Then
                    Return i
                End If
                i += 1
            End While
            Return -1
        End Function

        ''' <summary>
        ''' Jet's UPDATE over a join (UPDATE a INNER JOIN b ON ... SET a.x = ... WHERE ...): SQLite updates one
        ''' table, so the rows of the target table (named in the SET list) that the join selects are updated,
        ''' each value taken from the joined row.
        ''' </summary>
        Private Shared Function UpdateJoin(s As String) As String
            Dim upd As Integer = s.IndexOf("UPDATE", StringComparison.OrdinalIgnoreCase) + 6
            Dim setPos As Integer = TopLevel(s, "SET", upd)
            If setPos < 0 Then Return s
            Dim joins As String = s.Substring(upd, setPos - upd).Trim()
            Dim wherePos As Integer = TopLevel(s, "WHERE", setPos)
            Dim assignText As String = If(wherePos < 0, s.Substring(setPos + 3), s.Substring(setPos + 3, wherePos - setPos - 3)).Trim().TrimEnd(";"c)
            Dim cond As String = If(wherePos < 0, "1=1", s.Substring(wherePos + 5).Trim().TrimEnd(";"c))
            Dim parts As New List(Of String)
            Dim start As Integer = 0
            Dim k As Integer = TopLevel(assignText, ",", 0)
            While k >= 0
                parts.Add(assignText.Substring(start, k - start))
                start = k + 1
                k = TopLevel(assignText, ",", start)
            End While
            parts.Add(assignText.Substring(start))
            Dim target As String = Nothing
            Dim cols As New List(Of String)
            Dim values As New List(Of String)
            For Each a As String In parts
                Dim eq As Integer = TopLevel(a, "=", 0)
                If eq < 0 Then Return s
                Dim lhs As String = a.Substring(0, eq).Trim()
                Dim m As Match = Regex.Match(lhs, "^(\[[^\]]+\]|[\w\-]+)\.(\[[^\]]+\]|\w+)$")
                If m.Success Then
                    ' The first table named in SET becomes the only target, and later assignments
                    ' naming another table set the target's column of that name. Jet sets the
                    ' fields of each joined table it names.
                    If target Is Nothing Then target = m.Groups(1).Value.Trim("["c, "]"c)
                    lhs = m.Groups(2).Value
                End If
                cols.Add(lhs)
                values.Add(a.Substring(eq + 1).Trim())
            Next
            If target Is Nothing Then target = Regex.Match(joins, "^[\s(]*(\[[^\]]+\]|[\w\-]+)").Groups(1).Value.Trim("["c, "]"c)
            ' A table inside a bracketed join is out of reach by rowid in SQLite: the target's place in the
            ' join (its name, or "table AS target") becomes a subquery that carries the rowid along.
            Dim t As String = Regex.Escape(target)
            Dim place As New Regex("(?<![.\w\[\]\-])(?:(\[[^\]]+\]|[\w\-]+)\s+AS\s+)?(?:\[" & t & "\]|" & t & ")(?![.\w\[\]\-])", RegexOptions.IgnoreCase)
            Dim pm As Match = place.Match(joins)
            Dim table As String = If(pm.Groups(1).Success, pm.Groups(1).Value.Trim("["c, "]"c), target)
            joins = place.Replace(joins, "(SELECT rowid AS jet_rowid, * FROM [" & table & "]) AS [" & target & "]")
            Dim sets As New List(Of String)
            For x As Integer = 0 To cols.Count - 1
                sets.Add(cols(x) & " = (SELECT " & values(x) & " FROM " & joins & " WHERE (" & cond & ") AND [" & target & "].jet_rowid = jet_o.rowid)")
            Next
            Return "UPDATE [" & table & "] AS jet_o SET " & String.Join(", ", sets) &
                   " WHERE jet_o.rowid IN (SELECT [" & target & "].jet_rowid FROM " & joins & " WHERE " & cond & ")"
        End Function

        Private Shared Function DateLiteral(text As String) As String
            Dim d As DateTime
            Dim t As String = text.Trim()
            If DateTime.TryParseExact(t, New String() {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd", "yyyy-MM-dd H:mm:ss", "yyyy-MM-dd HH:mm"},
                                      CultureInfo.InvariantCulture, DateTimeStyles.None, d) OrElse
               DateTime.TryParse(t, CultureInfo.InvariantCulture, DateTimeStyles.None, d) OrElse
               DateTime.TryParse(t, CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then
                Return d.ToString(DateFormat, CultureInfo.InvariantCulture)
            End If
            ' A #...# literal that parses in no culture goes on as plain quoted text, where Jet
            ' rejects the statement with a syntax error in the date.
            Return t.Replace("'", "''")
        End Function

    End Class

    ' Jet's VBA functions that SQLite lacks (SQLite has IIF, ROUND, INSTR(a,b), TRIM itself).
    <SqliteFunction(Name:="NOW", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Friend Class JetNow : Inherits SqliteFunction
        ''' <summary>
        ''' Now and Date give text in the stored date format here, where Jet gives Date/Time values;
        ''' they compare with stored dates only as text.
        ''' </summary>
        Public Overrides Function Invoke(args() As Object) As Object
            Return DateTime.Now.ToString(JetSql.DateFormat, CultureInfo.InvariantCulture)
        End Function
    End Class

    <SqliteFunction(Name:="DATE", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Friend Class JetDate : Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Return DateTime.Today.ToString(JetSql.DateFormat, CultureInfo.InvariantCulture)
        End Function
    End Class

    <SqliteFunction(Name:="UCASE", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetUCase : Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
            Return args(0).ToString().ToUpper()
        End Function
    End Class

    <SqliteFunction(Name:="LCASE", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetLCase : Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
            Return args(0).ToString().ToLower()
        End Function
    End Class

    <SqliteFunction(Name:="LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetLen : Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
            Return args(0).ToString().Length
        End Function
    End Class

    <SqliteFunction(Name:="VAL", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetVal : Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            ' Val(Null) gives 0 here, while VBA raises "Invalid use of Null".
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return 0.0
            Return Microsoft.VisualBasic.Conversion.Val(args(0).ToString())
        End Function
    End Class

    <SqliteFunction(Name:="MID", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetMid2 : Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
            Return Microsoft.VisualBasic.Strings.Mid(args(0).ToString(), CInt(args(1)))
        End Function
    End Class

    <SqliteFunction(Name:="MID", Arguments:=3, FuncType:=FunctionType.Scalar)>
    Friend Class JetMid3 : Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
            Return Microsoft.VisualBasic.Strings.Mid(args(0).ToString(), CInt(args(1)), CInt(args(2)))
        End Function
    End Class

    <SqliteFunction(Name:="NZ", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetNz1 : Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            ' Nz of Null alone gives 0 here, while Access returns a zero-length string for it
            ' inside a query expression.
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return 0
            Return args(0)
        End Function
    End Class

    <SqliteFunction(Name:="NZ", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetNz2 : Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return args(1)
            Return args(0)
        End Function
    End Class

    <SqliteFunction(Name:="CSTR", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetCStr : Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            ' CStr(Null) gives Null here, while VBA raises "Invalid use of Null".
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
            Return Convert.ToString(args(0), CultureInfo.CurrentCulture)
        End Function
    End Class

    <SqliteFunction(Name:="CINT", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetCInt : Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
            ' The result is a 32-bit .NET Integer, so values above 32767 or below -32768 pass.
            ' VBA's CInt overflows there because its Integer is 16-bit.
            Return CInt(args(0))
        End Function
    End Class

    <SqliteFunction(Name:="CLNG", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetCLng : Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
            Return CInt(args(0))
        End Function
    End Class

    <SqliteFunction(Name:="CDBL", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetCDbl : Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
            Return CDbl(args(0))
        End Function
    End Class

    <SqliteFunction(Name:="INSTR", Arguments:=3, FuncType:=FunctionType.Scalar)>
    Friend Class JetInstr2 : Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(1) Is Nothing OrElse IsDBNull(args(1)) Then Return DBNull.Value
            ' A Null sought string becomes an empty text through ToString, so the start position
            ' comes back. VBA's InStr returns Null when the sought string is Null.
            Return Microsoft.VisualBasic.Strings.InStr(CInt(args(0)), args(1).ToString(), args(2).ToString())
        End Function
    End Class

    <SqliteFunction(Name:="FORMAT", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetFormat : Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            ' Jet formats Null as an empty text (052's queries keep unfinished lots by Format([Fertig])='').
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return ""
            Dim fmt As String = If(args(1) Is Nothing OrElse IsDBNull(args(1)), "", args(1).ToString())
            Dim d As DateTime
            If TypeOf args(0) Is String AndAlso DateTime.TryParseExact(CStr(args(0)), JetSql.DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then
                If String.Equals(fmt, "Short Date", StringComparison.OrdinalIgnoreCase) Then Return d.ToShortDateString()
                ' VBA date formats: m is the month (n the minute) unless it follows an hour.
                Dim net As String = Regex.Replace(fmt, "(?<![hH]\W?)m+", Function(mm As Match) mm.Value.ToUpperInvariant())
                ' In a VBA format, / stands for the locale's date separator, but here it is quoted
                ' and always prints a slash.
                net = net.Replace("n", "m").Replace("/", "'/'")
                Return d.ToString(net, CultureInfo.InvariantCulture)
            End If
            Return Microsoft.VisualBasic.Strings.Format(args(0), fmt)
        End Function
    End Class

    <SqliteFunction(Name:="JET_LEFT", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetLeft : Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
            Return Microsoft.VisualBasic.Strings.Left(args(0).ToString(), CInt(args(1)))
        End Function
    End Class

    <SqliteFunction(Name:="JET_RIGHT", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetRight : Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
            Return Microsoft.VisualBasic.Strings.Right(args(0).ToString(), CInt(args(1)))
        End Function
    End Class

    ' DateDiff(interval, date1, date2); a time without a date is a time on 1899-12-30 as in Jet.
    <SqliteFunction(Name:="DATEDIFF", Arguments:=3, FuncType:=FunctionType.Scalar)>
    Friend Class JetDateDiff : Inherits SqliteFunction
        Private Shared Function ToDate(v As Object) As DateTime
            Dim d As DateTime
            If TypeOf v Is DateTime Then
                d = CDate(v)
            ElseIf Not DateTime.TryParseExact(v.ToString(), JetSql.DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then
                d = CDate(v.ToString())
            End If
            If d.Date = DateTime.MinValue.Date Then d = New DateTime(1899, 12, 30).Add(d.TimeOfDay)
            Return d
        End Function

        Public Overrides Function Invoke(args() As Object) As Object
            If args(1) Is Nothing OrElse IsDBNull(args(1)) OrElse args(2) Is Nothing OrElse IsDBNull(args(2)) Then Return DBNull.Value
            Return Microsoft.VisualBasic.DateAndTime.DateDiff(args(0).ToString(), ToDate(args(1)), ToDate(args(2)))
        End Function
    End Class

    ' First(x): the value of the first row of a group.
    <SqliteFunction(Name:="FIRST", Arguments:=1, FuncType:=FunctionType.Aggregate)>
    Friend Class JetFirst : Inherits SqliteFunction
        Public Overrides Sub [Step](args() As Object, stepNumber As Integer, ByRef contextData As Object)
            If contextData Is Nothing Then contextData = New Object() {args(0)}
        End Sub

        Public Overrides Function Final(contextData As Object) As Object
            If contextData Is Nothing Then Return DBNull.Value
            Return CType(contextData, Object())(0)
        End Function
    End Class

    ' Last(x): the value of the last row of a group.
    <SqliteFunction(Name:="LAST", Arguments:=1, FuncType:=FunctionType.Aggregate)>
    Friend Class JetLast : Inherits SqliteFunction
        Public Overrides Sub [Step](args() As Object, stepNumber As Integer, ByRef contextData As Object)
            contextData = New Object() {args(0)}
        End Sub

        Public Overrides Function Final(contextData As Object) As Object
            If contextData Is Nothing Then Return DBNull.Value
            Return CType(contextData, Object())(0)
        End Function
    End Class

    ' Year, Month and Day of a date value.
    Friend MustInherit Class JetDatePart : Inherits SqliteFunction
        Protected MustOverride Function Part(d As DateTime) As Integer

        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
            Dim d As DateTime
            If TypeOf args(0) Is DateTime Then
                d = CDate(args(0))
            ElseIf Not DateTime.TryParseExact(args(0).ToString(), JetSql.DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then
                d = CDate(args(0).ToString())
            End If
            Return Part(d)
        End Function
    End Class

    <SqliteFunction(Name:="YEAR", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetYear : Inherits JetDatePart
        Protected Overrides Function Part(d As DateTime) As Integer
            Return d.Year
        End Function
    End Class

    <SqliteFunction(Name:="MONTH", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetMonth : Inherits JetDatePart
        Protected Overrides Function Part(d As DateTime) As Integer
            Return d.Month
        End Function
    End Class

    <SqliteFunction(Name:="DAY", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetDay : Inherits JetDatePart
        Protected Overrides Function Part(d As DateTime) As Integer
            Return d.Day
        End Function
    End Class

End Namespace
