' Holds one numbered parameter with a name, description, numeric value and unit. It can copy
' itself, show itself as a tree branch and round-trip through XML. WriteToXML stores every field
' as an attribute of a single R-Parameter element, and ReadXMLNode maps those attributes back by
' name. The attribute names in both methods must therefore stay identical.
Option Strict On
Imports System.Xml
<Serializable()>
Public Class CLS_RParameter
    Implements ICloneable
#Region "Properties"

    Property Name As String
    Property Beschreibung As String
    Property Value As Double
    Property [Dim] As String

    Property NR As Integer
#End Region

#Region "Construktoren"
    ''' <summary>
    ''' Standardkonstruktor
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()

    End Sub
#End Region

#Region "Clone"
    ''' <summary>
    ''' Builds a new instance field by field; all members are strings, numbers or a Double, so the
    ''' copy shares no mutable state with the source.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim X As New CLS_RParameter

        X.NR = _NR
        X.Name = _Name
        X.Beschreibung = _Beschreibung
        X.Value = _Value
        X.Dim = _Dim

        Return X
    End Function
#End Region

#Region "TreeView"

    ''' <summary>
    ''' Hängt die Daten des R_Parameters an den Node an
    ''' </summary>
    ''' <param name="Node"></param>
    ''' <remarks></remarks>
    Public Sub ToTreeview(Node As TreeNode)
        ' The branch is filled completely before it is attached to the given parent node; the
        ' caller's node gets one child named after the parameter.
        Dim r As New TreeNode(_Name)
        r.Nodes.Add(Texte("NR   : {0}", _NR))
        r.Nodes.Add(Texte("Name : {0}", _Name))
        r.Nodes.Add(Texte("Beschreibung : {0}", _Beschreibung))
        r.Nodes.Add(Texte("Wert : {0}", _Value))
        r.Nodes.Add(Texte("Masseinheit : {0}", _Dim))
        Node.Nodes.Add(r)

    End Sub

#End Region

#Region "XML"

    Public Sub WriteToXML(Writer As XmlWriter)
        Writer.WriteStartElement("R-Parameter")
        Writer.WriteAttributeString("NR", CStr(_NR))
        Writer.WriteAttributeString("Name", _Name)
        Writer.WriteAttributeString("Beschreibung", _Beschreibung)
        ' The value goes through XML_ValueString here and comes back through XMLVal in
        ' ReadXMLNode, so the number format of those two helpers must agree.
        Writer.WriteAttributeString("Value", XML_ValueString(_Value))
        Writer.WriteAttributeString("Dim", _Dim)
        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Attributes missing from the element leave the current field values untouched, so reading
    ''' into a fresh instance keeps Nothing or 0 for them.
    ''' </summary>
    Public Sub ReadXMLNode(XML As XmlNode)

        For Each Attribute As XmlAttribute In XML.Attributes
            Select Case Attribute.Name
                Case "NR"
                    _NR = CInt(XMLVal(Attribute))
                Case "Name"
                    _Name = Attribute.Value
                Case "Beschreibung"
                    _Beschreibung = Attribute.Value
                Case "Value"
                    _Value = XMLVal(Attribute)
                Case "Dim"
                    _Dim = Attribute.Value
                ' Any attribute that WriteToXML does not write aborts the whole read, so a new
                ' field must be added to both methods together.
                Case Else
                    Throw Texte.AsException("[107]Unbekanntes Attribute '{0}' auf XML-Ebene 'RParameter'", Attribute.Name)
            End Select
        Next
    End Sub

#End Region

End Class
