''' <summary>
''' Holds the settings of one watch entry (strings, a type code, a flag, an optional DataSet and
''' array dimensions), and clone builds a separate copy of it.
''' </summary>
Public Class clsWatchData
    Friend Bereich As String
    Friend plcVar As String
    Friend visibleRights As String = ""
    Friend visibleVar As String = ""
    Friend lockedRights As String = ""
    Friend Caption As String = ""
    Friend type As TypeCode
    Friend autosize As Boolean = False
    Friend ds As System.Data.DataSet = Nothing
    Friend arrayTab As String = ""
    Friend arrayDim As Short = 0
    Friend icon As String = ""
    Friend erklaerung As String = ""


    Public Function clone() As clsWatchData
        Try
            Dim lAdd As New clsWatchData
            lAdd.Bereich = Bereich
            lAdd.plcVar = plcVar
            lAdd.Caption = Caption
            lAdd.visibleRights = visibleRights
            lAdd.visibleVar = visibleVar
            lAdd.lockedRights = lockedRights
            lAdd.type = type
            lAdd.autosize = autosize
            ' DataSet.Clone copies only the table structure, not the rows, so the copy gets an
            ' empty DataSet with the same schema; a missing DataSet stays Nothing.
            If ds IsNot Nothing Then
                lAdd.ds = ds.Clone
            End If
            lAdd.arrayTab = arrayTab
            lAdd.arrayDim = arrayDim
            lAdd.icon = icon
            lAdd.erklaerung = erklaerung
            clone = lAdd
        Catch ex As Exception
            ' Any exception while copying returns Nothing rather than a partial copy, so callers
            ' must check the result.
            clone = Nothing
        End Try
    End Function

End Class
