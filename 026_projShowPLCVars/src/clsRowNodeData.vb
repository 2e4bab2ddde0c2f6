''' <summary>
''' What a row of the watch tree stands for: the XML node of a leaf value (tree files) or the table
''' of a grid file, with its PLC variable and the settings read from the file's properties.
''' </summary>
Public Class clsRowNodeData
    Public node As Xml.XmlNode
    Public plc As String = ""
    Public file As String = ""
    Public tab As String = ""
    Public caption As String = ""
    Public ds As DataSet
    Public dsr As DataSet
    Public AllowUpdate As Boolean
    Public AllowRefresh As Boolean
    Public contextMenu As String = ""
    Public msgBox As String = ""
End Class
