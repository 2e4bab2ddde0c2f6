' Stand-in for ADO 2.x (Microsoft ActiveX Data Objects, ADODB): Connection, Recordset, Fields, Field
' and the enums the parts name, working on the SQLite files that stand in for the Jet .mdb databases.
Imports System.Data
Imports System.Runtime.InteropServices
Imports Mono.Data.Sqlite
Imports JetStub

Namespace Global.ADODB

    Public Enum CursorTypeEnum
        adOpenUnspecified = -1
        adOpenForwardOnly = 0
        adOpenKeyset = 1
        adOpenDynamic = 2
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockUnspecified = -1
        adLockReadOnly = 1
        adLockPessimistic = 2
        adLockOptimistic = 3
        adLockBatchOptimistic = 4
    End Enum

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    ''' <summary>ADO field types; the codes are the OLE DB type codes.</summary>
    Public Enum DataTypeEnum
        adSmallInt = 2
        adInteger = 3
        adSingle = 4
        adDouble = 5
        adCurrency = 6
        adDate = 7
        adBSTR = 8
        adBoolean = 11
        adUnsignedTinyInt = 17
        adGUID = 72
        adBinary = 128
        adChar = 129
        adWChar = 130
        adNumeric = 131
        adVarChar = 200
        adLongVarChar = 201
        adVarWChar = 202
        adLongVarWChar = 203
        adLongVarBinary = 205
    End Enum

    <ComVisible(True), ProgId("ADODB.Connection")>
    Public Class Connection
        Private connString As String = ""
        Friend Inner As SqliteConnection

        Public Property ConnectionString As String
            Get
                Return connString
            End Get
            Set(value As String)
                connString = If(value, "")
            End Set
        End Property

        Public ReadOnly Property State As Integer
            Get
                Return If(Inner Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        Public Property Provider As String = "Microsoft.Jet.OLEDB.4.0"

        ''' <summary>
        ''' UserID, Password and Options are ignored and Provider is never read here, whereas ADO
        ''' passes them to the OLE DB provider when opening.
        ''' </summary>
        Public Sub Open(Optional ConnectionString As String = "", Optional UserID As String = "", Optional Password As String = "", Optional Options As Integer = -1)
            If ConnectionString <> "" Then connString = ConnectionString
            If Inner IsNot Nothing Then Throw New COMException("Operation is not allowed when the object is open.", &H800A0E79)
            Try
                Inner = JetFile.Open(System.Data.OleDb.JetSql.DataSourceOf(connString))
            Catch ex As IO.FileNotFoundException
                Throw New COMException(ex.Message, &H80004005)
            End Try
        End Sub

        Public Function Execute(CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional Options As Integer = -1) As Recordset
            If Inner Is Nothing Then Throw New COMException("Operation is not allowed when the object is closed.", &H800A0E78)
            If CommandText.TrimStart().StartsWith("SELECT", StringComparison.OrdinalIgnoreCase) Then
                Dim r As New Recordset()
                r.Open(CommandText, Me)
                Return r
            End If
            RecordsAffected = JetFile.Execute(Inner, CommandText)
            Return New Recordset()
        End Function

        Public Sub Close()
            If Inner Is Nothing Then Throw New COMException("Operation is not allowed when the object is closed.", &H800A0E78)
            Inner.Dispose()
            Inner = Nothing
        End Sub
    End Class

    Public Class ConnectionClass
        Inherits Connection
    End Class

    Public Class Field
        Private ReadOnly rs As JetRecordset
        Private ReadOnly col As DataColumn

        Friend Sub New(rs As JetRecordset, col As DataColumn)
            Me.rs = rs
            Me.col = col
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return col.ColumnName
            End Get
        End Property

        Public ReadOnly Property Type As DataTypeEnum
            Get
                Dim decl As String = ""
                Dim size As Integer
                If rs.DeclaredTypes.TryGetValue(col.ColumnName, decl) Then Return CType(System.Data.OleDb.JetSql.OleDbTypeOf(decl, size), DataTypeEnum)
                Select Case System.Type.GetTypeCode(col.DataType)
                    Case TypeCode.Int16 : Return DataTypeEnum.adSmallInt
                    Case TypeCode.Int32, TypeCode.Int64 : Return DataTypeEnum.adInteger
                    Case TypeCode.Double, TypeCode.Decimal : Return DataTypeEnum.adDouble
                    Case TypeCode.Single : Return DataTypeEnum.adSingle
                    Case TypeCode.DateTime : Return DataTypeEnum.adDate
                    Case TypeCode.Boolean : Return DataTypeEnum.adBoolean
                    Case Else : Return DataTypeEnum.adWChar
                End Select
            End Get
        End Property

        Public Property Value As Object
            Get
                Return System.Data.OleDb.JetSql.FromSqliteValue(rs.Value(col.ColumnName))
            End Get
            Set(value As Object)
                rs.SetValue(col.ColumnName, value)
            End Set
        End Property
    End Class

    Public Class Fields
        Implements IEnumerable
        Private ReadOnly list As New List(Of Field)

        Friend Sub New(rs As JetRecordset)
            For Each c As DataColumn In rs.Columns
                list.Add(New Field(rs, c))
            Next
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                If TypeOf Index Is String Then
                    For Each f As Field In list
                        If String.Equals(f.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return f
                    Next
                    Throw New COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.", &H800A0CC1)
                End If
                ' An ordinal out of range raises the .NET list's ArgumentOutOfRangeException,
                ' whereas ADO raises the same "Item cannot be found" COM error as for an unknown
                ' name.
                Return list(CInt(Index))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    <ComVisible(True), ProgId("ADODB.Recordset")>
    Public Class Recordset
        Private rs As JetRecordset

        Public ReadOnly Property State As Integer
            Get
                Return If(rs Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        ''' <summary>A table name or Jet SELECT on an open Connection (or a connection string).</summary>
        Public Sub Open(Optional Source As Object = Nothing, Optional ActiveConnection As Object = Nothing, Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional Options As Integer = -1)
            ' CursorType, LockType and Options are ignored, unlike ADO, where they decide whether
            ' the recordset can move backwards or be edited; with ADO's defaults it is
            ' forward-only and read-only.
            If rs IsNot Nothing Then Throw New COMException("Operation is not allowed when the object is open.", &H800A0E79)
            Dim c As Connection = TryCast(ActiveConnection, Connection)
            If c Is Nothing AndAlso TypeOf ActiveConnection Is String Then
                c = New Connection()
                c.Open(CStr(ActiveConnection))
            End If
            If c Is Nothing OrElse c.Inner Is Nothing Then Throw New COMException("Operation is not allowed when the object is closed.", &H800A0E78)
            Try
                rs = New JetRecordset(c.Inner, CStr(Source))
            Catch ex As SqliteException
                Throw New COMException(ex.Message, &H80040E14)
            End Try
            ' A statement that returns no rows (UPDATE, INSERT, DELETE) runs and leaves the recordset closed.
            If rs.Table.Columns.Count = 0 Then rs = Nothing
        End Sub

        Private ReadOnly Property Current As JetRecordset
            Get
                If rs Is Nothing Then Throw New COMException("Operation is not allowed when the object is closed.", &H800A0E78)
                Return rs
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Current)
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return Current.EOF
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                Return Current.BOF
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                Return Current.RecordCount
            End Get
        End Property

        Public Sub MoveFirst()
            Current.MoveFirst()
        End Sub

        Public Sub MoveLast()
            Current.MoveLast()
        End Sub

        Public Sub MoveNext()
            Current.MoveNext()
        End Sub

        Public Sub MovePrevious()
            Current.MovePrevious()
        End Sub

        Public Sub AddNew(Optional FieldList As Object = Nothing, Optional Values As Object = Nothing)
            ' FieldList and Values are ignored; ADO's AddNew given them fills the new record with
            ' those values and saves it at once.
            Current.AddNew()
        End Sub

        Public Sub Update(Optional Fields As Object = Nothing, Optional Values As Object = Nothing)
            ' Fields and Values are ignored, whereas ADO's Update assigns them to the current
            ' record before saving.
            Current.Update()
        End Sub

        Public Sub CancelUpdate()
            Current.CancelUpdate()
        End Sub

        Public Sub Delete(Optional AffectRecords As Integer = 1)
            ' AffectRecords is ignored; in ADO, adAffectGroup deletes all records that meet the
            ' current Filter.
            Current.Delete()
        End Sub

        Public Sub Close()
            Current.Close()
            rs = Nothing
        End Sub
    End Class

    Public Class RecordsetClass
        Inherits Recordset
    End Class

End Namespace
