' Collects OleDb parameters in two growable arrays, one for column values and one for WHERE
' conditions, and builds INSERT, UPDATE and DELETE text from their names, with square brackets
' stripped to form the @ placeholders. A caller adds parameters and asks for the statement text
' for a table, then attaches Parameters. Parameters lists value parameters before where
' parameters, which is the order the placeholders appear in the UPDATE text; OleDb binds by
' position, so that order matters. Clear empties both arrays for reuse.
Option Strict On
Option Explicit On

Public Class CLS_SQLStringBuilder
    ''' <summary>
    ''' The constructor makes this a zero-length array rather than Nothing, and each Add call grows
    ''' it by one slot.
    ''' </summary>
    Private _ValueParameters() As System.Data.OleDb.OleDbParameter
    Private _WhereParameters() As System.Data.OleDb.OleDbParameter

    ''' <summary>
    ''' Setting replaces the whole array; the builders and Parameters read its Length, so it must
    ''' not be set to Nothing.
    ''' </summary>
    Public Property ValueParameters() As System.Data.OleDb.OleDbParameter()
        Get
            ValueParameters = _ValueParameters
        End Get
        Set(ByVal Value As System.Data.OleDb.OleDbParameter())
            _ValueParameters = Value
        End Set
    End Property
    Public Property WhereParameters() As System.Data.OleDb.OleDbParameter()
        Get
            WhereParameters = _WhereParameters
        End Get
        Set(ByVal Value As System.Data.OleDb.OleDbParameter())
            _WhereParameters = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds a fresh array one slot at a time, value parameters first, then where parameters: two
    ''' SET columns and one key give value1, value2, key.
    ''' </summary>
    Public ReadOnly Property Parameters() As System.Data.OleDb.OleDbParameter()
        Get
            Dim A() As System.Data.OleDb.OleDbParameter
            Dim P As System.Data.OleDb.OleDbParameter
            ReDim A(-1)
            For Each P In _ValueParameters
                ReDim Preserve A(A.Length)
                A(A.Length - 1) = P
            Next
            For Each P In _WhereParameters
                ReDim Preserve A(A.Length)
                A(A.Length - 1) = P
            Next
            Return A
        End Get
    End Property

    Public Sub New()
        ' ReDim to upper bound -1 gives an empty array, so Length is 0 and the Add and Get methods
        ' need no Nothing check.
        ReDim Preserve _ValueParameters(-1)
        ReDim Preserve _WhereParameters(-1)
    End Sub

    Public Sub Clear()
        ' Same reset as the constructor; the earlier parameter objects are dropped from both
        ' arrays.
        ReDim Preserve _ValueParameters(-1)
        ReDim Preserve _WhereParameters(-1)
    End Sub

    Public Sub AddValueParameter(ByVal Name As String, ByVal Value As Object)
        ReDim Preserve _ValueParameters(_ValueParameters.Length)
        _ValueParameters(_ValueParameters.Length - 1) = New System.Data.OleDb.OleDbParameter(Name, Value)
        ' A DateTime is replaced by text in year-month-day hour:minute:second form on a 24-hour
        ' clock. Value must not be Nothing, because GetType is called on it after the new
        ' parameter is already stored.
        If Value.GetType.Equals(GetType(System.DateTime)) Then _ValueParameters(_ValueParameters.Length - 1).Value = CDate(Value).ToString("yyyy-MM-dd HH:mm:ss")
    End Sub
    Public Sub AddWhereParameter(ByVal Name As String, ByVal Value As Object)
        ReDim Preserve _WhereParameters(_WhereParameters.Length)
        _WhereParameters(_WhereParameters.Length - 1) = New System.Data.OleDb.OleDbParameter(Name, Value)
        ' Same DateTime-to-text rule as for value parameters.
        If Value.GetType.Equals(GetType(System.DateTime)) Then _WhereParameters(_WhereParameters.Length - 1).Value = CDate(Value).ToString("yyyy-MM-dd HH:mm:ss")
    End Sub
    Public Function GetUpdateString(ByVal TableName As String) As String
        Dim I As Integer
        GetUpdateString = String.Format("UPDATE [{0}] SET ", TableName)
        For I = 0 To _ValueParameters.Length - 1
            GetUpdateString &= _ValueParameters(I).ParameterName
            ' The column keeps its brackets and the placeholder loses them: the name [Price] gives
            ' [Price] = @Price.
            GetUpdateString &= " = @" & _ValueParameters(I).ParameterName.Replace("[", "").Replace("]", "")
            If I < _ValueParameters.Length - 1 Then GetUpdateString &= ", "
        Next
        ' With value names A, B and where name ID this yields UPDATE [T] SET A = @A, B = @B WHERE
        ' (((ID)=@ID)); with no where parameters the text ends in WHERE ();.
        GetUpdateString &= " WHERE ("
        For I = 0 To _WhereParameters.Length - 1
            GetUpdateString &= "(("
            GetUpdateString &= _WhereParameters(I).ParameterName
            GetUpdateString &= ")="
            GetUpdateString &= "@" & _WhereParameters(I).ParameterName.Replace("[", "").Replace("]", "")
            GetUpdateString &= ")"
            If I < _WhereParameters.Length - 1 Then GetUpdateString &= " AND "
        Next
        GetUpdateString &= ");"
    End Function
    Public Function GetDeleteString(ByVal TableName As String) As String
        Dim I As Integer
        ' Each condition is written as ((name)=@name) and joined with AND, the same form as the
        ' WHERE part of the UPDATE.
        GetDeleteString = String.Format("DELETE FROM [{0}] WHERE (", TableName)
        For I = 0 To _WhereParameters.Length - 1
            GetDeleteString &= "(("
            GetDeleteString &= _WhereParameters(I).ParameterName
            GetDeleteString &= ")="
            GetDeleteString &= "@" & _WhereParameters(I).ParameterName.Replace("[", "").Replace("]", "")
            GetDeleteString &= ")"
            If I < _WhereParameters.Length - 1 Then GetDeleteString &= " AND "
        Next
        GetDeleteString &= ");"
    End Function
    Public Function GetInsertString(ByVal Tablename As String) As String
        Dim I As Integer
        ' Column list and placeholders come from the same array in the same order: names A, B give
        ' INSERT INTO [T] (A, B) VALUES (@A, @B), with no semicolon, unlike the other two.
        GetInsertString = String.Format("INSERT INTO [{0}] (", Tablename)
        For I = 0 To _ValueParameters.Length - 1
            GetInsertString &= _ValueParameters(I).ParameterName
            If I < _ValueParameters.Length - 1 Then GetInsertString &= ", "
        Next
        GetInsertString &= ") VALUES ("
        For I = 0 To _ValueParameters.Length - 1
            GetInsertString &= "@" & _ValueParameters(I).ParameterName.Replace("[", "").Replace("]", "")
            If I < _ValueParameters.Length - 1 Then GetInsertString &= ", "
        Next
        GetInsertString &= ")"
    End Function
End Class
