' Stand-in for System.Data.OleDb.OleDbParameter and OleDbParameterCollection (Jet provider):
' the values that OleDbCommand binds by position into the SQLite command.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports System.Data.Common

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Unless OleDbType is set, it reads VarWChar and DbType reads String whatever Value holds,
    ''' because this stub never infers the type from the value; the real class infers it, so an
    ''' Int32 value gives Integer and Int32.
    ''' </summary>
    Public NotInheritable Class OleDbParameter
        Inherits DbParameter
        Implements ICloneable

        Private name As String = ""
        Private val As Object
        Private typ As OleDbType = OleDbType.VarWChar
        Private typeSet As Boolean
        Private len As Integer
        Private dir As ParameterDirection = ParameterDirection.Input
        Private nullable As Boolean
        Private srcColumn As String = ""
        Private srcNullMapping As Boolean
        Private srcVersion As DataRowVersion = DataRowVersion.Current

        Public Sub New()
        End Sub

        Public Sub New(name As String, value As Object)
            Me.name = If(name, "")
            Me.val = value
        End Sub

        Public Sub New(name As String, dataType As OleDbType)
            Me.name = If(name, "")
            OleDbType = dataType
        End Sub

        Public Sub New(name As String, dataType As OleDbType, size As Integer)
            Me.New(name, dataType)
            len = size
        End Sub

        Public Sub New(name As String, dataType As OleDbType, size As Integer, srcColumn As String)
            Me.New(name, dataType, size)
            Me.srcColumn = If(srcColumn, "")
        End Sub

        Public Property OleDbType As OleDbType
            Get
                Return typ
            End Get
            Set(value As OleDbType)
                typ = value
                typeSet = True
            End Set
        End Property

        Public Overrides Property DbType As DbType
            Get
                ' OleDbType values not listed here, such as BigInt or TinyInt, read back as
                ' String, and Currency reads as Decimal; the real class gives Int64, SByte and
                ' Currency.
                Select Case typ
                    Case OleDbType.Boolean : Return DbType.Boolean
                    Case OleDbType.Integer : Return DbType.Int32
                    Case OleDbType.SmallInt : Return DbType.Int16
                    Case OleDbType.Double : Return DbType.Double
                    Case OleDbType.Single : Return DbType.Single
                    Case OleDbType.Date, OleDbType.DBDate, OleDbType.DBTimeStamp : Return DbType.DateTime
                    Case OleDbType.Currency, OleDbType.Decimal, OleDbType.Numeric : Return DbType.Decimal
                    Case OleDbType.Guid : Return DbType.Guid
                    Case OleDbType.Binary, OleDbType.VarBinary, OleDbType.LongVarBinary : Return DbType.Binary
                    Case Else : Return DbType.String
                End Select
            End Get
            Set(value As DbType)
                ' This mapping is coarser than the real class. There, Int64 gives BigInt, Byte
                ' gives UnsignedTinyInt, Currency gives Currency, Date gives DBDate, DateTime
                ' gives DBTimeStamp and Binary gives VarBinary. Here those give Integer, SmallInt,
                ' Decimal, Date, Date and Binary.
                Select Case value
                    Case DbType.Boolean : OleDbType = OleDbType.Boolean
                    Case DbType.Int32, DbType.Int64, DbType.UInt16, DbType.UInt32 : OleDbType = OleDbType.Integer
                    Case DbType.Int16, DbType.Byte : OleDbType = OleDbType.SmallInt
                    Case DbType.Double : OleDbType = OleDbType.Double
                    Case DbType.Single : OleDbType = OleDbType.Single
                    Case DbType.Date, DbType.DateTime, DbType.DateTime2, DbType.Time : OleDbType = OleDbType.Date
                    Case DbType.Decimal, DbType.Currency : OleDbType = OleDbType.Decimal
                    Case DbType.Guid : OleDbType = OleDbType.Guid
                    Case DbType.Binary : OleDbType = OleDbType.Binary
                    Case Else : OleDbType = OleDbType.VarWChar
                End Select
            End Set
        End Property

        Public Overrides Sub ResetDbType()
            typ = OleDbType.VarWChar
            typeSet = False
        End Sub

        Public Overrides Property Direction As ParameterDirection
            Get
                Return dir
            End Get
            Set(value As ParameterDirection)
                dir = value
            End Set
        End Property

        Public Overrides Property IsNullable As Boolean
            Get
                Return nullable
            End Get
            Set(value As Boolean)
                nullable = value
            End Set
        End Property

        Public Overrides Property ParameterName As String
            Get
                Return name
            End Get
            Set(value As String)
                name = If(value, "")
            End Set
        End Property

        Public Overrides Property Size As Integer
            Get
                Return len
            End Get
            Set(value As Integer)
                len = value
            End Set
        End Property

        Public Overrides Property SourceColumn As String
            Get
                Return srcColumn
            End Get
            Set(value As String)
                srcColumn = If(value, "")
            End Set
        End Property

        Public Overrides Property SourceColumnNullMapping As Boolean
            Get
                Return srcNullMapping
            End Get
            Set(value As Boolean)
                srcNullMapping = value
            End Set
        End Property

        Public Overrides Property SourceVersion As DataRowVersion
            Get
                Return srcVersion
            End Get
            Set(value As DataRowVersion)
                srcVersion = value
            End Set
        End Property

        ''' <summary>The value; with a type given, it is coerced to that type as the Jet provider does when binding.</summary>
        Public Overrides Property Value As Object
            Get
                Return val
            End Get
            Set(value As Object)
                val = value
            End Set
        End Property

        Friend ReadOnly Property BoundValue As Object
            Get
                If val Is Nothing OrElse IsDBNull(val) OrElse Not typeSet Then Return val
                Try
                    Select Case typ
                        Case OleDbType.Boolean : Return Convert.ToBoolean(val)
                        Case OleDbType.Integer : Return Convert.ToInt32(val)
                        Case OleDbType.SmallInt : Return Convert.ToInt16(val)
                        Case OleDbType.Double : Return Convert.ToDouble(val)
                        Case OleDbType.Single : Return Convert.ToSingle(val)
                        Case OleDbType.Date, OleDbType.DBDate, OleDbType.DBTimeStamp : Return Convert.ToDateTime(val)
                        Case OleDbType.Char, OleDbType.VarChar, OleDbType.WChar, OleDbType.VarWChar, OleDbType.LongVarWChar, OleDbType.LongVarChar, OleDbType.BSTR
                            Dim s As String = Convert.ToString(val)
                            If len > 0 AndAlso s.Length > len Then s = s.Substring(0, len)
                            Return s
                    End Select
                Catch ex As FormatException
                    Throw New OleDbException("Data type mismatch in criteria expression.", ex)
                Catch ex As InvalidCastException
                    Throw New OleDbException("Data type mismatch in criteria expression.", ex)
                End Try
                Return val
            End Get
        End Property

        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function

        Public Overrides Function ToString() As String
            Return name
        End Function

    End Class

    Public NotInheritable Class OleDbParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly items As New List(Of OleDbParameter)

        ''' <summary>
        ''' This stub adds a null parameter, or one already in another collection, without a check;
        ''' the real collection throws ArgumentNullException or ArgumentException for these.
        ''' </summary>
        Public Overloads Function Add(value As OleDbParameter) As OleDbParameter
            items.Add(value)
            Return value
        End Function

        Public Overloads Overrides Function Add(value As Object) As Integer
            items.Add(DirectCast(value, OleDbParameter))
            Return items.Count - 1
        End Function

        Public Overloads Function Add(parameterName As String, oleDbType As OleDbType) As OleDbParameter
            Return Add(New OleDbParameter(parameterName, oleDbType))
        End Function

        Public Overloads Function Add(parameterName As String, oleDbType As OleDbType, size As Integer) As OleDbParameter
            Return Add(New OleDbParameter(parameterName, oleDbType, size))
        End Function

        Public Overloads Function Add(parameterName As String, oleDbType As OleDbType, size As Integer, sourceColumn As String) As OleDbParameter
            Return Add(New OleDbParameter(parameterName, oleDbType, size, sourceColumn))
        End Function

        Public Function AddWithValue(parameterName As String, value As Object) As OleDbParameter
            Return Add(New OleDbParameter(parameterName, value))
        End Function

        Public Overloads Sub AddRange(values As OleDbParameter())
            items.AddRange(values)
        End Sub

        Public Overloads Overrides Sub AddRange(values As Array)
            For Each v As Object In values
                Add(v)
            Next
        End Sub

        Public Overrides Sub Clear()
            items.Clear()
        End Sub

        Public Overloads Overrides Function Contains(value As Object) As Boolean
            Return items.Contains(TryCast(value, OleDbParameter))
        End Function

        Public Overloads Overrides Function Contains(value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(array As Array, index As Integer)
            DirectCast(items, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        Public Overrides Function GetEnumerator() As IEnumerator
            Return items.GetEnumerator()
        End Function

        Protected Overloads Overrides Function GetParameter(index As Integer) As DbParameter
            Return items(index)
        End Function

        Protected Overloads Overrides Function GetParameter(parameterName As String) As DbParameter
            Dim i As Integer = IndexOf(parameterName)
            If i < 0 Then Throw New IndexOutOfRangeException("An OleDbParameter with ParameterName '" & parameterName & "' is not contained by this OleDbParameterCollection.")
            Return items(i)
        End Function

        Public Overloads Overrides Function IndexOf(value As Object) As Integer
            Return items.IndexOf(TryCast(value, OleDbParameter))
        End Function

        Public Overloads Overrides Function IndexOf(parameterName As String) As Integer
            For i As Integer = 0 To items.Count - 1
                If String.Equals(items(i).ParameterName, parameterName, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Public Overrides Sub Insert(index As Integer, value As Object)
            items.Insert(index, DirectCast(value, OleDbParameter))
        End Sub

        Public Overrides ReadOnly Property IsFixedSize As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property IsSynchronized As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' A parameter that is not in the collection is silently ignored here; the real collection
        ''' throws ArgumentException.
        ''' </summary>
        Public Overrides Sub Remove(value As Object)
            items.Remove(DirectCast(value, OleDbParameter))
        End Sub

        Public Overloads Overrides Sub RemoveAt(index As Integer)
            items.RemoveAt(index)
        End Sub

        ''' <summary>
        ''' An unknown name passes -1 on, so this throws ArgumentOutOfRangeException where the real
        ''' collection throws IndexOutOfRangeException; SetParameter by name and the Item setter by
        ''' name act the same way.
        ''' </summary>
        Public Overloads Overrides Sub RemoveAt(parameterName As String)
            items.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overloads Overrides Sub SetParameter(index As Integer, value As DbParameter)
            items(index) = DirectCast(value, OleDbParameter)
        End Sub

        Protected Overloads Overrides Sub SetParameter(parameterName As String, value As DbParameter)
            items(IndexOf(parameterName)) = DirectCast(value, OleDbParameter)
        End Sub

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return DirectCast(items, ICollection).SyncRoot
            End Get
        End Property

        Default Public Shadows Property Item(index As Integer) As OleDbParameter
            Get
                Return items(index)
            End Get
            Set(value As OleDbParameter)
                items(index) = value
            End Set
        End Property

        Default Public Shadows Property Item(parameterName As String) As OleDbParameter
            Get
                Return DirectCast(GetParameter(parameterName), OleDbParameter)
            End Get
            Set(value As OleDbParameter)
                SetParameter(parameterName, value)
            End Set
        End Property

    End Class

End Namespace
