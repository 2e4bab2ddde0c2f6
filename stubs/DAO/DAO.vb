' Stand-in for DAO 3.6 (Microsoft DAO Object Library, ProgId DAO.DBEngine.36): DBEngine, Workspace,
' Database, TableDef, Field, Index, QueryDef, Recordset and Property, working on the SQLite files
' that stand in for the Jet .mdb databases (Mono.Data.Sqlite).
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite
Imports JetStub

Namespace Global.DAO

    Public Enum DataTypeEnum
        dbBoolean = 1
        dbByte = 2
        dbInteger = 3
        dbLong = 4
        dbCurrency = 5
        dbSingle = 6
        dbDouble = 7
        dbDate = 8
        dbBinary = 9
        dbText = 10
        dbLongBinary = 11
        dbMemo = 12
        dbGUID = 15
    End Enum

    Public Enum FieldAttributeEnum
        dbFixedField = 1
        dbVariableField = 2
        dbAutoIncrField = 16
        dbUpdatableField = 32
    End Enum

    Public Enum TableDefAttributeEnum
        dbHiddenObject = 1
        dbSystemObject = -2147483646
    End Enum

    Public Enum DatabaseTypeEnum
        dbEncrypt = 2
        dbDecrypt = 4
        dbVersion40 = 64
    End Enum

    Public Enum RecordsetTypeEnum
        dbOpenTable = 1
        dbOpenDynaset = 2
        dbOpenSnapshot = 4
        dbOpenForwardOnly = 8
    End Enum

    Public Enum UpdateTypeEnum
        dbUpdateRegular = 1
    End Enum

    Public NotInheritable Class LanguageConstants
        Public Const dbLangGeneral As String = ";LANGID=0x0409;CP=1252;COUNTRY=0"
    End Class

    ''' <summary>DAO's collections: items by index or name; a missing name raises "Item not found in this collection."</summary>
    Public Class DaoCollection(Of T)
        Implements IEnumerable

        Friend ReadOnly List As New List(Of T)
        Private ReadOnly nameFn As Func(Of T, String)

        Friend Sub New(nameFn As Func(Of T, String))
            Me.nameFn = nameFn
        End Sub

        Default Public ReadOnly Property Item(index As Object) As T
            Get
                If TypeOf index Is String Then
                    For Each x As T In List
                        If String.Equals(nameFn(x), CStr(index), StringComparison.OrdinalIgnoreCase) Then Return x
                    Next
                    Throw New COMException("Item not found in this collection.", &H800A0CC1)
                End If
                Dim i As Integer = CInt(index)
                If i < 0 OrElse i >= List.Count Then Throw New COMException("Item not found in this collection.", &H800A0CC1)
                Return List(i)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Overridable Sub Append(obj As Object)
            Dim x As T = DirectCast(obj, T)
            For Each y As T In List
                If String.Equals(nameFn(y), nameFn(x), StringComparison.OrdinalIgnoreCase) Then Throw New COMException("Object '" & nameFn(x) & "' already exists.", &H800A0D0B)
            Next
            List.Add(x)
        End Sub

        Public Overridable Sub Delete(name As String)
            List.Remove(Item(name))
        End Sub

        ''' <summary>
        ''' This stub's Refresh does nothing, unlike DAO, where Refresh re-reads the collection from
        ''' the database. Here the TableDefs and QueryDefs collections are rebuilt from
        ''' sqlite_master on each property access instead.
        ''' </summary>
        Public Sub Refresh()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    <ComVisible(True), ProgId("DAO.DBEngine.36")>
    Public Class DBEngine
        Private ReadOnly wks As New DaoCollection(Of Workspace)(Function(w) w.Name)

        Public Sub New()
            wks.List.Add(New Workspace())
        End Sub

        Public ReadOnly Property Workspaces As DaoCollection(Of Workspace)
            Get
                Return wks
            End Get
        End Property

        Public ReadOnly Property Version As String
            Get
                Return "3.6"
            End Get
        End Property

        Public Function OpenDatabase(Name As String, Optional Options As Object = Nothing, Optional [ReadOnly] As Object = Nothing, Optional Connect As Object = Nothing) As Database
            Return wks(0).OpenDatabase(Name, Options, [ReadOnly], Connect)
        End Function

        Public Function CreateDatabase(Name As String, Locale As String, Optional Option_ As Object = Nothing) As Database
            Return wks(0).CreateDatabase(Name, Locale, Option_)
        End Function

        ''' <summary>
        ''' DstLocale, Options and SrcLocale are ignored in this stub, unlike DAO, where Options can
        ''' encrypt, decrypt or set the target file version and DstLocale sets the collating order
        ''' of the copy.
        ''' </summary>
        Public Sub CompactDatabase(SrcName As String, DstName As String, Optional DstLocale As Object = Nothing, Optional Options As Object = Nothing, Optional SrcLocale As Object = Nothing)
            JetFile.Compact(SrcName, DstName)
        End Sub

        Public Sub RepairDatabase(Name As String)
            JetFile.Open(Name).Dispose()
        End Sub

        ''' <summary>
        ''' This stub's Idle does nothing, unlike DAO, where Idle lets the engine finish pending
        ''' background work such as releasing read locks.
        ''' </summary>
        Public Sub Idle(Optional Action As Object = Nothing)
        End Sub
    End Class

    Public Class DBEngineClass
        Inherits DBEngine
    End Class

    Public Class Workspace
        Public ReadOnly Property Name As String
            Get
                Return "#Default Workspace#"
            End Get
        End Property

        ''' <summary>
        ''' Options, ReadOnly and Connect are ignored in this stub, so the file always opens
        ''' writable and shared, unlike DAO, where ReadOnly True makes the database read-only and
        ''' Options True opens it exclusively.
        ''' </summary>
        Public Function OpenDatabase(Name As String, Optional Options As Object = Nothing, Optional [ReadOnly] As Object = Nothing, Optional Connect As Object = Nothing) As Database
            Try
                Return New Database(Name, JetFile.Open(Name))
            Catch ex As IO.FileNotFoundException
                Throw New COMException("Could not find file '" & Name & "'.", &H800A0BD0)
            End Try
        End Function

        ''' <summary>
        ''' Locale and Option_ are ignored in this stub, unlike DAO, where Locale sets the collating
        ''' order and Option_ can request encryption or a file format version.
        ''' </summary>
        Public Function CreateDatabase(Name As String, Locale As String, Optional Option_ As Object = Nothing) As Database
            Try
                JetFile.Create(Name)
            Catch ex As IO.IOException
                Throw New COMException("Database already exists.", &H800A0CBB)
            End Try
            Return OpenDatabase(Name)
        End Function

        ''' <summary>
        ''' This stub's Close does nothing, unlike DAO, where closing a workspace also closes its
        ''' open databases.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

    Public Class [Property]
        Friend Owner As Object
        Public Property Name As String
        Public Property Type As Short
        Private val As Object

        Public Property Value As Object
            Get
                Return val
            End Get
            Set(value As Object)
                val = value
                Dim t As TableDef = TryCast(Owner, TableDef)
                Dim q As QueryDef = TryCast(Owner, QueryDef)
                If t IsNot Nothing AndAlso t.Db IsNot Nothing AndAlso t.Stored Then t.Db.SaveProperty(t.Name, Name, value)
                If q IsNot Nothing AndAlso q.Db IsNot Nothing Then q.Db.SaveProperty(q.Name, Name, value)
            End Set
        End Property

        Friend Sub Load(v As Object)
            val = v
        End Sub
    End Class

    Public Class Properties
        Inherits DaoCollection(Of [Property])
        Friend Owner As Object

        Friend Sub New(owner As Object)
            MyBase.New(Function(p) p.Name)
            Me.Owner = owner
        End Sub

        Public Overrides Sub Append(obj As Object)
            MyBase.Append(obj)
            Dim p As [Property] = DirectCast(obj, [Property])
            p.Owner = Owner
            p.Value = p.Value
        End Sub
    End Class

    Public Class Database
        Friend ReadOnly Conn As SqliteConnection
        Private ReadOnly path As String

        Friend Sub New(name As String, connection As SqliteConnection)
            path = name
            Conn = connection
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return path
            End Get
        End Property

        Public ReadOnly Property TableDefs As TableDefs
            Get
                Dim t As New TableDefs(Me)
                For Each r As DataRow In JetFile.Query(Conn, "SELECT name FROM sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite!_%' ESCAPE '!' ORDER BY name").Rows
                    t.List.Add(New TableDef(CStr(r("name"))) With {.Db = Me, .Stored = True})
                Next
                Return t
            End Get
        End Property

        Public ReadOnly Property QueryDefs As QueryDefs
            Get
                Dim q As New QueryDefs(Me)
                For Each r As DataRow In JetFile.Query(Conn, "SELECT name, sql FROM sqlite_master WHERE type='view' ORDER BY name").Rows
                    q.List.Add(New QueryDef(Me, CStr(r("name")), System.Data.OleDb.JetSql.ViewBody(CStr(r("sql")))))
                Next
                Return q
            End Get
        End Property

        ''' <summary>
        ''' Attributes, SourceTableName and Connect are dropped in this stub, so no linked table can
        ''' be made, unlike DAO, where Connect and SourceTableName define a table linked to an
        ''' external source.
        ''' </summary>
        Public Function CreateTableDef(Optional Name As Object = Nothing, Optional Attributes As Object = Nothing, Optional SourceTableName As Object = Nothing, Optional Connect As Object = Nothing) As TableDef
            Return New TableDef(If(Name Is Nothing, "", CStr(Name))) With {.Db = Me}
        End Function

        Public Function CreateQueryDef(Optional Name As Object = Nothing, Optional SQLText As Object = Nothing) As QueryDef
            Dim q As New QueryDef(Me, CStr(Name), CStr(SQLText))
            If q.Name <> "" Then
                If JetFile.IsTableName(Conn, q.Name) Then Throw New COMException("Object '" & q.Name & "' already exists.", &H800A0D0B)
                JetFile.Execute(Conn, "CREATE VIEW [" & q.Name & "] AS " & q.SQL)
            End If
            Return q
        End Function

        Public Sub DeleteQueryDef(Name As String)
            JetFile.Execute(Conn, "DROP VIEW [" & Name & "]")
        End Sub

        ''' <summary>
        ''' Type, Options and LockEdit are ignored in this stub, so every kind opens the same
        ''' JetRecordset, unlike DAO, where dbOpenSnapshot gives a read-only copy and
        ''' dbOpenForwardOnly allows only forward moves.
        ''' </summary>
        Public Function OpenRecordset(Name As String, Optional Type As Object = Nothing, Optional Options As Object = Nothing, Optional LockEdit As Object = Nothing) As Recordset
            Return New Recordset(New JetRecordset(Conn, Name))
        End Function

        ''' <summary>
        ''' Options is ignored in this stub, unlike DAO, where dbFailOnError rolls back the
        ''' statement's updates when an error occurs.
        ''' </summary>
        Public Sub Execute(Query As String, Optional Options As Object = Nothing)
            recordsAffected = JetFile.Execute(Conn, Query)
        End Sub

        Private recordsAffected As Integer
        Public ReadOnly Property RecordsAffected_ As Integer
            Get
                Return recordsAffected
            End Get
        End Property

        Public Sub Close()
            Conn.Dispose()
        End Sub

        ' Jet keeps object properties such as Description in its system tables; here a table MSysProperties.
        Friend Sub SaveProperty(objectName As String, propName As String, value As Object)
            JetFile.Execute(Conn, "CREATE TABLE IF NOT EXISTS MSysProperties (ObjectName TEXT COLLATE NOCASE, PropName TEXT COLLATE NOCASE, PropValue TEXT)")
            Using cmd As New SqliteCommand("DELETE FROM MSysProperties WHERE ObjectName = ? AND PropName = ?", Conn)
                cmd.Parameters.Add(New SqliteParameter() With {.Value = objectName})
                cmd.Parameters.Add(New SqliteParameter() With {.Value = propName})
                cmd.ExecuteNonQuery()
            End Using
            Using cmd As New SqliteCommand("INSERT INTO MSysProperties (ObjectName, PropName, PropValue) VALUES (?, ?, ?)", Conn)
                cmd.Parameters.Add(New SqliteParameter() With {.Value = objectName})
                cmd.Parameters.Add(New SqliteParameter() With {.Value = propName})
                cmd.Parameters.Add(New SqliteParameter() With {.Value = If(value Is Nothing, DBNull.Value, value.ToString())})
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Friend Function LoadProperties(owner As Object, objectName As String) As Properties
            Dim p As New Properties(owner)
            p.List.Add(New [Property]() With {.Name = "Name", .Owner = Nothing})
            p.List(0).Load(objectName)
            If JetFile.Query(Conn, "SELECT name FROM sqlite_master WHERE name = 'MSysProperties'").Rows.Count > 0 Then
                For Each r As DataRow In JetFile.Query(Conn, "SELECT PropName, PropValue FROM MSysProperties WHERE ObjectName = ?", objectName).Rows
                    Dim x As New [Property]() With {.Name = CStr(r("PropName")), .Owner = owner}
                    x.Load(r("PropValue"))
                    p.List.Add(x)
                Next
            End If
            Return p
        End Function
    End Class

    Public Class QueryDefs
        Inherits DaoCollection(Of QueryDef)
        Private ReadOnly db As Database

        Friend Sub New(db As Database)
            MyBase.New(Function(q) q.Name)
            Me.db = db
        End Sub

        Public Overrides Sub Append(obj As Object)
            Dim q As QueryDef = DirectCast(obj, QueryDef)
            MyBase.Append(q)
            JetFile.Execute(db.Conn, "CREATE VIEW [" & q.Name & "] AS " & q.SQL)
        End Sub

        ''' <summary>Drops the stored query; a name that is not there raises "Item not found in this collection."</summary>
        Public Overrides Sub Delete(name As String)
            MyBase.Delete(name)
            JetFile.Execute(db.Conn, "DROP VIEW [" & name & "]")
        End Sub
    End Class

    Public Class TableDefs
        Inherits DaoCollection(Of TableDef)
        Private ReadOnly db As Database

        Friend Sub New(db As Database)
            MyBase.New(Function(t) t.Name)
            Me.db = db
        End Sub

        ''' <summary>Creates the table with its fields and indexes; a table without fields is refused as in DAO.</summary>
        Public Overrides Sub Append(obj As Object)
            Dim t As TableDef = DirectCast(obj, TableDef)
            MyBase.Append(t)
            If t.NewFields.Count = 0 Then Throw New COMException("No field defined--cannot append TableDef or Index.", &H800A0D1D)
            Dim defs As New List(Of String)
            For Each f As Field In t.NewFields
                defs.Add(f.Definition())
            Next
            JetFile.Execute(db.Conn, "CREATE TABLE [" & t.Name & "] (" & String.Join(", ", defs) & ")")
            t.Db = db
            t.Stored = True
            t.NewFields.Clear()
            For Each i As Index In t.NewIndexes
                i.Create(db, t.Name)
            Next
            t.NewIndexes.Clear()
        End Sub

        Public Overrides Sub Delete(name As String)
            JetFile.Execute(db.Conn, "DROP TABLE [" & name & "]")
        End Sub
    End Class

    Public Class TableDef
        Friend Db As Database
        Friend Stored As Boolean
        Friend ReadOnly NewFields As New List(Of Field)
        Friend ReadOnly NewIndexes As New List(Of Index)
        Public Property Name As String
        Public Property Connect As String = ""
        Public Property SourceTableName As String = ""
        Public Property ValidationRule As String = ""

        Friend Sub New(name As String)
            Me.Name = name
        End Sub

        ''' <summary>
        ''' This stub derives the getter from the name alone, reporting dbSystemObject for any name
        ''' starting with MSys, and the setter discards its value. DAO instead keeps attributes such
        ''' as dbHiddenObject that are set on a new table.
        ''' </summary>
        Public Property Attributes As Integer
            Get
                If Name.StartsWith("MSys", StringComparison.OrdinalIgnoreCase) Then Return TableDefAttributeEnum.dbSystemObject
                Return 0
            End Get
            Set(value As Integer)
            End Set
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                If Not Stored Then Return 0
                Return CInt(JetFile.Query(Db.Conn, "SELECT COUNT(*) FROM [" & Name & "]").Rows(0)(0))
            End Get
        End Property

        Public ReadOnly Property Fields As TableFields
            Get
                Dim f As New TableFields(Me)
                If Stored Then
                    For Each r As DataRow In JetFile.Query(Db.Conn, "PRAGMA table_info([" & Name & "])").Rows
                        If CStr(r("name")) = System.Data.OleDb.JetSql.EmptyTableColumn Then Continue For
                        f.List.Add(Field.FromDeclared(CStr(r("name")), If(IsDBNull(r("type")), "", CStr(r("type"))), CLng(r("notnull")) <> 0, CLng(r("pk")) = 1, r("dflt_value")))
                    Next
                Else
                    f.List.AddRange(NewFields)
                End If
                Return f
            End Get
        End Property

        Public ReadOnly Property Indexes As TableIndexes
            Get
                Dim x As New TableIndexes(Me)
                If Stored Then
                    For Each r As DataRow In JetFile.Query(Db.Conn, "PRAGMA index_list([" & Name & "])").Rows
                        Dim sqlName As String = CStr(r("name"))
                        Dim idx As New Index(If(sqlName.StartsWith(Name & "|"), sqlName.Substring(Name.Length + 1), sqlName)) With {.Unique = CLng(r("unique")) <> 0}
                        idx.Primary = idx.Name = "PrimaryKey"
                        For Each c As DataRow In JetFile.Query(Db.Conn, "PRAGMA index_info([" & sqlName & "])").Rows
                            idx.FieldList.Add(New Field(CStr(c("name")), DataTypeEnum.dbText, 0))
                        Next
                        x.List.Add(idx)
                    Next
                    For Each f As Field In Fields
                        If (f.Attributes And FieldAttributeEnum.dbAutoIncrField) <> 0 AndAlso Not x.List.Exists(Function(i) i.Name = "PrimaryKey") Then
                            Dim pk As New Index("PrimaryKey") With {.Unique = True, .Primary = True}
                            pk.FieldList.Add(f)
                            x.List.Add(pk)
                        End If
                    Next
                Else
                    x.List.AddRange(NewIndexes)
                End If
                Return x
            End Get
        End Property

        Public ReadOnly Property Properties As Properties
            Get
                If Db Is Nothing Then Return New Properties(Me)
                Return Db.LoadProperties(Me, Name)
            End Get
        End Property

        Public Function CreateField(Optional Name As Object = Nothing, Optional Type As Object = Nothing, Optional Size As Object = Nothing) As Field
            Return New Field(If(Name Is Nothing, "", CStr(Name)), If(Type Is Nothing, DataTypeEnum.dbText, CType(CInt(Type), DataTypeEnum)), If(Size Is Nothing, 0, CInt(Size)))
        End Function

        Public Function CreateIndex(Optional Name As Object = Nothing) As Index
            Return New Index(If(Name Is Nothing, "", CStr(Name)))
        End Function

        Public Function CreateProperty(Optional Name As Object = Nothing, Optional Type As Object = Nothing, Optional Value As Object = Nothing, Optional DDL As Object = Nothing) As [Property]
            Dim p As New [Property]() With {.Name = CStr(Name), .Type = CShort(If(Type, 10))}
            p.Load(Value)
            Return p
        End Function

        Public Function OpenRecordset(Optional Type As Object = Nothing, Optional Options As Object = Nothing) As Recordset
            Return Db.OpenRecordset(Name)
        End Function
    End Class

    Public Class TableFields
        Inherits DaoCollection(Of Field)
        Private ReadOnly table As TableDef

        Friend Sub New(table As TableDef)
            MyBase.New(Function(f) f.Name)
            Me.table = table
        End Sub

        ''' <summary>On a stored table the field is added at once; on a new TableDef it waits for TableDefs.Append.</summary>
        Public Overrides Sub Append(obj As Object)
            MyBase.Append(obj)
            Dim f As Field = DirectCast(obj, Field)
            If table.Stored Then
                If (f.Attributes And FieldAttributeEnum.dbAutoIncrField) <> 0 Then
                    System.Data.OleDb.JetSql.AddIdentity(table.Db.Conn, table.Name, f.Name)
                Else
                    JetFile.Execute(table.Db.Conn, "ALTER TABLE [" & table.Name & "] ADD COLUMN " & f.Definition())
                End If
            Else
                table.NewFields.Add(f)
            End If
        End Sub

        Public Overrides Sub Delete(name As String)
            If table.Stored Then
                JetFile.Execute(table.Db.Conn, "ALTER TABLE [" & table.Name & "] DROP COLUMN [" & name & "]")
            Else
                table.NewFields.Remove(Item(name))
            End If
        End Sub
    End Class

    Public Class TableIndexes
        Inherits DaoCollection(Of Index)
        Private ReadOnly table As TableDef

        Friend Sub New(table As TableDef)
            MyBase.New(Function(i) i.Name)
            Me.table = table
        End Sub

        Public Overrides Sub Append(obj As Object)
            MyBase.Append(obj)
            Dim i As Index = DirectCast(obj, Index)
            If table.Stored Then
                i.Create(table.Db, table.Name)
            Else
                table.NewIndexes.Add(i)
            End If
        End Sub
    End Class

    Public Class Field
        Public Property Name As String
        Public Property Type As Short
        Public Property Size As Integer
        Public Property Required As Boolean
        Public Property AllowZeroLength As Boolean
        Public Property Attributes As Integer
        Public Property DefaultValue As Object = ""
        Public Property OrdinalPosition As Short
        Friend Recordset As JetRecordset
        ''' <summary>The field's own properties (kept with the object, not stored).</summary>
        Public ReadOnly Property Properties As New Properties(Me)

        Public Sub New()
            Name = ""
        End Sub

        Friend Sub New(name As String, type As DataTypeEnum, size As Integer)
            Me.Name = name
            Me.Type = CShort(type)
            Me.Size = size
            If type = DataTypeEnum.dbText AndAlso size = 0 Then Me.Size = 50
        End Sub

        Public Property Value As Object
            Get
                If Recordset Is Nothing Then Return Nothing
                Return System.Data.OleDb.JetSql.FromSqliteValue(Recordset.Value(Name))
            End Get
            Set(value As Object)
                If Recordset Is Nothing Then Throw New COMException("Invalid operation.", &H800A0C5F)
                Recordset.SetValue(Name, value)
            End Set
        End Property

        ''' <summary>The SQLite column definition of this DAO field.</summary>
        Friend Function Definition() As String
            Dim t As String
            Select Case CType(Type, DataTypeEnum)
                Case DataTypeEnum.dbBoolean : t = "BIT"
                Case DataTypeEnum.dbByte : t = "TINYINT"
                Case DataTypeEnum.dbInteger : t = "SMALLINT"
                Case DataTypeEnum.dbLong : t = If((Attributes And FieldAttributeEnum.dbAutoIncrField) <> 0, "INTEGER PRIMARY KEY AUTOINCREMENT", "INT")
                Case DataTypeEnum.dbCurrency : t = "CURRENCY"
                Case DataTypeEnum.dbSingle : t = "REAL"
                Case DataTypeEnum.dbDouble : t = "DOUBLE"
                Case DataTypeEnum.dbDate : t = "DATETIME"
                Case DataTypeEnum.dbMemo : t = "MEMO COLLATE NOCASE"
                Case DataTypeEnum.dbGUID : t = "GUID"
                Case DataTypeEnum.dbBinary, DataTypeEnum.dbLongBinary : t = "BLOB"
                Case Else : t = "TEXT(" & If(Size > 0, Size, 255) & ") COLLATE NOCASE"
            End Select
            Dim d As String = "[" & Name & "] " & t
            If Required AndAlso (Attributes And FieldAttributeEnum.dbAutoIncrField) = 0 Then d &= " NOT NULL"
            If DefaultValue IsNot Nothing AndAlso Not IsDBNull(DefaultValue) AndAlso DefaultValue.ToString() <> "" Then d &= " DEFAULT '" & DefaultValue.ToString().Trim(""""c).Replace("'", "''") & "'"
            Return d
        End Function

        Friend Shared Function FromDeclared(name As String, declared As String, notNull As Boolean, pk As Boolean, dflt As Object) As Field
            Dim size As Integer
            Dim t As Integer = System.Data.OleDb.JetSql.OleDbTypeOf(declared, size)
            Dim f As New Field() With {.Name = name, .Size = size, .Required = notNull}
            Dim d As String = declared.ToUpperInvariant()
            Select Case t
                Case 11 : f.Type = DataTypeEnum.dbBoolean
                Case 17 : f.Type = DataTypeEnum.dbByte
                Case 2 : f.Type = DataTypeEnum.dbInteger
                Case 3 : f.Type = DataTypeEnum.dbLong
                Case 6 : f.Type = DataTypeEnum.dbCurrency
                Case 4 : f.Type = DataTypeEnum.dbSingle
                Case 5, 131 : f.Type = DataTypeEnum.dbDouble
                Case 7 : f.Type = DataTypeEnum.dbDate
                Case 72 : f.Type = DataTypeEnum.dbGUID
                Case 128 : f.Type = DataTypeEnum.dbLongBinary
                Case Else : f.Type = If(size = 0, DataTypeEnum.dbMemo, DataTypeEnum.dbText)
            End Select
            If pk AndAlso d = "INTEGER" Then
                f.Attributes = FieldAttributeEnum.dbAutoIncrField Or FieldAttributeEnum.dbFixedField
                f.Required = True
            ElseIf f.Type = DataTypeEnum.dbText OrElse f.Type = DataTypeEnum.dbMemo Then
                f.Attributes = FieldAttributeEnum.dbVariableField Or FieldAttributeEnum.dbUpdatableField
            Else
                f.Attributes = FieldAttributeEnum.dbFixedField Or FieldAttributeEnum.dbUpdatableField
            End If
            If dflt IsNot Nothing AndAlso Not IsDBNull(dflt) Then f.DefaultValue = dflt.ToString().Trim("'"c)
            Return f
        End Function
    End Class

    Public Class IndexFields
        Inherits DaoCollection(Of Field)
        Friend Sub New(list As List(Of Field))
            MyBase.New(Function(f) f.Name)
            Me.List.AddRange(list)
            backing = list
        End Sub
        Private ReadOnly backing As List(Of Field)
        Public Overrides Sub Append(obj As Object)
            MyBase.Append(obj)
            backing.Add(DirectCast(obj, Field))
        End Sub
    End Class

    Public Class Index
        Public Property Name As String
        Public Property Unique As Boolean
        Public Property Primary As Boolean
        Public Property Required As Boolean
        Public Property IgnoreNulls As Boolean
        Public Property Clustered As Boolean
        Friend ReadOnly FieldList As New List(Of Field)
        ''' <summary>The index's own properties (kept with the object, not stored).</summary>
        Public ReadOnly Property Properties As New Properties(Me)

        Friend Sub New(name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Fields As IndexFields
            Get
                Return New IndexFields(FieldList)
            End Get
        End Property

        Public Function CreateField(Optional Name As Object = Nothing, Optional Type As Object = Nothing, Optional Size As Object = Nothing) As Field
            Return New Field(CStr(Name), If(Type Is Nothing, DataTypeEnum.dbText, CType(CInt(Type), DataTypeEnum)), If(Size Is Nothing, 0, CInt(Size)))
        End Function

        ''' <summary>
        ''' Only Unique and Primary reach the SQL in this stub, and Primary yields just a unique
        ''' index. DAO also honours Required and IgnoreNulls on an index and makes a Primary index
        ''' the table's primary key.
        ''' </summary>
        Friend Sub Create(db As Database, table As String)
            If FieldList.Count = 0 Then Throw New COMException("No field defined--cannot append TableDef or Index.", &H800A0D1D)
            Dim cols As New List(Of String)
            For Each f As Field In FieldList
                cols.Add("[" & f.Name & "]")
            Next
            JetFile.Execute(db.Conn, "CREATE " & If(Unique OrElse Primary, "UNIQUE ", "") & "INDEX [" & table & "|" & Name & "] ON [" & table & "] (" & String.Join(", ", cols) & ")")
        End Sub
    End Class

    Public Class QueryDef
        Friend ReadOnly Db As Database
        Public Property Name As String
        Private sqlText As String

        Friend Sub New(db As Database, name As String, sql As String)
            Me.Db = db
            Me.Name = If(name, "")
            sqlText = If(sql, "")
        End Sub

        Public Property SQL As String
            Get
                Return sqlText
            End Get
            Set(value As String)
                sqlText = value
                If Name <> "" Then
                    JetFile.Execute(Db.Conn, "DROP VIEW IF EXISTS [" & Name & "]")
                    JetFile.Execute(Db.Conn, "CREATE VIEW [" & Name & "] AS " & value)
                End If
            End Set
        End Property

        Public ReadOnly Property Properties As Properties
            Get
                Return Db.LoadProperties(Me, Name)
            End Get
        End Property

        Public Function CreateProperty(Optional Name As Object = Nothing, Optional Type As Object = Nothing, Optional Value As Object = Nothing, Optional DDL As Object = Nothing) As [Property]
            Dim p As New [Property]() With {.Name = CStr(Name), .Type = CShort(If(Type, 10))}
            p.Load(Value)
            Return p
        End Function

        Public Function OpenRecordset(Optional Type As Object = Nothing, Optional Options As Object = Nothing, Optional LockEdit As Object = Nothing) As Recordset
            Return New Recordset(New JetRecordset(Db.Conn, sqlText))
        End Function

        Public Sub Execute(Optional Options As Object = Nothing)
            JetFile.Execute(Db.Conn, sqlText)
        End Sub

        Public Sub Close()
        End Sub
    End Class

    Public Class Recordset
        Private ReadOnly rs As JetRecordset

        Friend Sub New(rs As JetRecordset)
            Me.rs = rs
        End Sub

        Public ReadOnly Property Fields As DaoCollection(Of Field)
            Get
                Dim f As New DaoCollection(Of Field)(Function(x) x.Name)
                For Each c As DataColumn In rs.Columns
                    Dim decl As String = ""
                    rs.DeclaredTypes.TryGetValue(c.ColumnName, decl)
                    Dim fld As Field = Field.FromDeclared(c.ColumnName, If(decl = "", TypeName(c.DataType), decl), False, False, Nothing)
                    fld.Recordset = rs
                    f.List.Add(fld)
                Next
                Return f
            End Get
        End Property

        Private Shared Function TypeName(t As Type) As String
            Select Case Type.GetTypeCode(t)
                Case TypeCode.Int16, TypeCode.Int32, TypeCode.Int64 : Return "INT"
                Case TypeCode.Double, TypeCode.Decimal : Return "DOUBLE"
                Case TypeCode.Single : Return "REAL"
                Case TypeCode.DateTime : Return "DATETIME"
                Case TypeCode.Boolean : Return "BIT"
                Case Else : Return "TEXT(255)"
            End Select
        End Function

        Default Public ReadOnly Property Item(index As Object) As Field
            Get
                Return Fields(index)
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return rs.EOF
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                Return rs.BOF
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                Return rs.RecordCount
            End Get
        End Property

        Public ReadOnly Property NoMatch As Boolean
            Get
                Return rs.NoMatch
            End Get
        End Property

        Public Sub MoveFirst()
            rs.MoveFirst()
        End Sub

        Public Sub MoveLast(Optional Options As Integer = 0)
            rs.MoveLast()
        End Sub

        Public Sub MoveNext()
            rs.MoveNext()
        End Sub

        Public Sub MovePrevious()
            rs.MovePrevious()
        End Sub

        Public Sub FindFirst(Criteria As String)
            rs.Find(Criteria, 0, True)
        End Sub

        Public Sub FindNext(Criteria As String)
            rs.Find(Criteria, rs.Position + 1, True)
        End Sub

        Public Sub AddNew()
            rs.AddNew()
        End Sub

        Public Sub Edit()
            rs.Edit()
        End Sub

        ''' <summary>
        ''' UpdateType and Force are ignored in this stub, unlike DAO, where Force overrides changes
        ''' that another user has made in the meantime.
        ''' </summary>
        Public Sub Update(Optional UpdateType As Integer = 1, Optional Force As Boolean = False)
            rs.Update()
        End Sub

        Public Sub CancelUpdate(Optional UpdateType As Integer = 1)
            rs.CancelUpdate()
        End Sub

        Public Sub Delete()
            rs.Delete()
        End Sub

        Public Sub Close()
            rs.Close()
        End Sub
    End Class

End Namespace
