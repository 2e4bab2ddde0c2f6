' Stores an item code and its description and serializes them through IXmlSerializable as the Item
' and Description attributes of the element XmlSerializer provides, reading them back from the
' same two attributes.
Imports System.Xml.Serialization
Imports System.Xml

Public Class CLS_CNC_Item
    Implements IXmlSerializable

    Public Property Item As String = ""
    Public Property Desc As String = ""

    Public Sub New(Item As String, Desc As String)
        Me.Item = Item
        Me.Desc = Desc
    End Sub
    Public Sub New()
        Me.New("", "")
    End Sub

    Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
        Return Nothing
    End Function

    Public Sub ReadXml(reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml
        ' Attributes are read only when the element has exactly two; otherwise Item and Desc keep
        ' their current values. Skip always runs so the reader moves past this element to the next
        ' one.
        If Not reader.HasAttributes OrElse reader.AttributeCount <> 2 Then
        Else
            Item = reader.GetAttribute("Item")
            Desc = reader.GetAttribute("Description")
        End If
        reader.Skip()
    End Sub

    Public Sub WriteXml(writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml
        writer.WriteAttributeString("Item", Item)
        writer.WriteAttributeString("Description", Desc)
    End Sub
End Class
