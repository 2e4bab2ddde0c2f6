''' <summary>
''' What a recipe tree node carries: the file and data set it came from, the table of its grid rows
''' (tab, the node's FullPath), its caption (bereich) and its XML element (n). dsSave marks a file
''' read as a plain data set, which is written back through ds.WriteXml.
''' </summary>
Friend Class clsTreeTag
    Public bereich As String
    Public ds As DataSet
    Public dsSave As Boolean
    Public fname As String
    Public n As System.Xml.XmlNode
    Public tab As String
End Class
