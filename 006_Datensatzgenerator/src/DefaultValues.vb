''' <summary>
''' Choice lists for the to-do entries (responsibility, category, default error).
''' </summary>
Partial Public Class DefaultValues
    Inherits DataSet

    Public Sub New()
        DataSetName = "DefaultValues"
        Tables.Add(New DataTable("Zustaendigkeit"))
        Tables("Zustaendigkeit").Columns.Add("Zustaendigkeit", GetType(String))
        Tables.Add(New DataTable("Kategorie"))
        Tables("Kategorie").Columns.Add("Kategorie", GetType(String))
        Tables.Add(New DataTable("DefaultError"))
        Tables("DefaultError").Columns.Add("DefaultError", GetType(String))
    End Sub
End Class
