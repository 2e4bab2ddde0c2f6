''' <summary>
''' Common part of the typed tables of the part's DataSets: rows by index as their typed row class,
''' For Each over the typed rows (TypedTableBase) and the typed row made by NewRow.
''' </summary>
Public MustInherit Class TypedTable(Of TRow As DataRow)
    Inherits TypedTableBase(Of TRow)

    Protected Sub New(tableName As String)
        Me.TableName = tableName
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(index As Integer) As TRow
        Get
            Return CType(Rows(index), TRow)
        End Get
    End Property

    Protected Overrides Function GetRowType() As Type
        Return GetType(TRow)
    End Function
End Class
