''' <summary>
''' Builds DataView row filters.
''' </summary>
Public Class clsFilterString

    ''' <summary>
    ''' Joins filter terms on the column _Spalte, such as "StabID = 3", so that a row is kept when
    ''' any of them holds: {"StabID = 3", "StabID = 5"} gives "(StabID = 3) OR (StabID = 5)". No
    ''' term gives an empty filter, which keeps every row.
    ''' </summary>
    Public Function Filter_DataView(ByVal _Filterliste As List(Of String), ByVal _Spalte As String) As String
        If _Filterliste.Count = 0 Then Return String.Empty
        Return "(" & String.Join(") OR (", _Filterliste) & ")"
    End Function

End Class
