' Pairs an XML node with a plc string and has no behaviour of its own.
Imports System.Xml

Class clsRowNodeData
    Public node As XmlNode
    Public plc As String
End Class
