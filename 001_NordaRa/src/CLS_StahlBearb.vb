' Stores one machining operation on steel: tool and operation numbers, an X/Y/Z position, length,
' width, radius, depth, two texts and a tool-break flag. ReadXMLNode fills the fields from the
' attributes of one XML element and accepts a German or an English attribute name for most fields.
' Clone produces an independent copy field by field, and ToTreeview renders the values as child
' nodes for display. No method needs another to be called first, and a fresh instance holds zeros,
' Nothing texts and False.
Imports System.Xml

<Serializable()> Public Class CLS_StahlBearb
    Implements ICloneable

    ''' <summary>
    ''' These integer fields are filled through Val in ReadXMLNode, so a value such as "3.7" is
    ''' rounded to 4 and non-numeric text gives 0.
    ''' </summary>
    Private _Wkz As Integer
    Private _BNr As Integer

    Private _XPos As Double

    Private _YPos As Double

    Private _ZPos As Double

    Private _Laenge As Double

    Private _Breite As Double

    Private _Radius As Double

    Private _Tiefe As Double

    Private _Bezeichnung As String
    Private _Kommentar As String

    Private _Werkzeugbruch As Boolean

#Region "Properties"
    Public Property Wkz() As Integer
        Get
            Return _Wkz
        End Get
        Set(ByVal value As Integer)
            _Wkz = value
        End Set
    End Property

    Public Property BNr() As Integer
        Get
            Return _BNr
        End Get
        Set(ByVal value As Integer)
            _BNr = value
        End Set
    End Property

    Public Property XPos() As Double
        Get
            Return _XPos
        End Get
        Set(ByVal value As Double)
            _XPos = value
        End Set
    End Property

    Public Property YPos() As Double
        Get
            Return _YPos
        End Get
        Set(ByVal value As Double)
            _YPos = value
        End Set
    End Property

    Public Property ZPos() As Double
        Get
            Return _ZPos
        End Get
        Set(ByVal value As Double)
            _ZPos = value
        End Set
    End Property

    Public Property Laenge() As Double
        Get
            Return _Laenge
        End Get
        Set(ByVal value As Double)
            _Laenge = value
        End Set
    End Property

    Public Property Breite() As Double
        Get
            Return _Breite
        End Get
        Set(ByVal value As Double)
            _Breite = value
        End Set
    End Property

    Public Property Radius() As Double
        Get
            Return _Radius
        End Get
        Set(ByVal value As Double)
            _Radius = value
        End Set
    End Property

    Public Property Tiefe() As Double
        Get
            Return _Tiefe
        End Get
        Set(ByVal value As Double)
            _Tiefe = value
        End Set
    End Property

    Public Property Bezeichnung() As String
        Get
            Return _Bezeichnung
        End Get
        Set(ByVal value As String)
            _Bezeichnung = value
        End Set
    End Property

    Public Property Kommentar() As String
        Get
            Return _Kommentar
        End Get
        Set(ByVal value As String)
            _Kommentar = value
        End Set
    End Property

    Public Property Werkzeugbruch() As Boolean
        Get
            Return _Werkzeugbruch
        End Get
        Set(ByVal value As Boolean)
            _Werkzeugbruch = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Copies every field into a new instance. All fields are value types or immutable strings, so
    ''' nothing is shared that could change through the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim _Temp As New CLS_StahlBearb

        _Temp.Wkz = _Wkz
        _Temp.BNr = _BNr
        _Temp.XPos = _XPos
        _Temp.YPos = _YPos
        _Temp.ZPos = _ZPos
        _Temp.Laenge = _Laenge
        _Temp.Breite = _Breite
        _Temp.Radius = _Radius
        _Temp.Tiefe = _Tiefe
        _Temp.Bezeichnung = _Bezeichnung
        _Temp.Kommentar = _Kommentar
        _Temp.Werkzeugbruch = _Werkzeugbruch
        Return _Temp
    End Function

    ''' <summary>
    ''' Only attributes are read, and child elements of the node are ignored. Attributes are applied
    ''' in document order, so if both Wkz and ToolNo appear, the later one wins. Fields that are
    ''' absent keep their current values, so reading into an instance already in use mixes old and
    ''' new data.
    ''' </summary>
    Public Sub ReadXMLNode(ByVal XML As XmlNode)
        'Alle Attribute auslesen
        If Not XML.Attributes Is Nothing Then
            For Each _Attrib As XmlAttribute In XML.Attributes
                Select Case _Attrib.Name
                    Case "Wkz", "ToolNo"
                        ' Val parses the leading number and ignores the rest, so "12mm" gives 12
                        ' and "abc" gives 0. The resulting Double is then rounded to Integer on
                        ' assignment.
                        _Wkz = Val(_Attrib.Value)
                    Case "BNr", "TNo"
                        _BNr = Val(_Attrib.Value)
                    Case "XPos", "XPos"
                        _XPos = XMLVal(_Attrib)
                    Case "YPos", "YPos"
                        _YPos = XMLVal(_Attrib)
                    Case "ZPos", "ZPos"
                        _ZPos = XMLVal(_Attrib)
                    Case "Laenge", "Lenght"
                        _Laenge = XMLVal(_Attrib)
                    Case "Breite", "Width"
                        _Breite = XMLVal(_Attrib)
                    Case "Radius", "Radius"
                        _Radius = XMLVal(_Attrib)
                    Case "Tiefe", "Depth"
                        _Tiefe = XMLVal(_Attrib)
                    Case "Bezeichnung", "Description"
                        _Bezeichnung = _Attrib.Value
                    Case "Kommentar", "Comment"
                        _Kommentar = _Attrib.Value
                    Case "Werkzeugbruch"
                        ' Only "1" or "true" in any letter case mark a tool break. Every other
                        ' value, including "0" and "yes", sets False.
                        _Werkzeugbruch = (_Attrib.Value = "1" OrElse String.Equals(_Attrib.Value, "True", StringComparison.OrdinalIgnoreCase))

                    Case Else

                        ' An unrecognised attribute aborts the whole read with this numbered
                        ' message. Fields already assigned from earlier attributes stay changed.
                        Throw Texte.AsException("[43]Unbekanntes Attribut '{0}' auf XML-Ebene 'StahlBearb'", _Attrib.Name)
                End Select
            Next
        End If

    End Sub
    ''' <summary>
    ''' Appends a "StahlBearb" node under TN with one child per field, each built by GetNodeName
    ''' from a label and a value. Numbers go through CStr, so decimals appear with the current
    ''' culture's separator.
    ''' </summary>
    Public Sub ToTreeview(ByRef TN As TreeNode, ByVal ShowLevel As CLS_Datei.E_TreeviewShowLevel)
        'Einen neuen Node erstellen
        Dim _tmpNode As New TreeNode("StahlBearb")

        _tmpNode.Nodes.Add(GetNodeName("Wkz", CStr(_Wkz)))
        _tmpNode.Nodes.Add(GetNodeName("BNr", CStr(_BNr)))
        _tmpNode.Nodes.Add(GetNodeName("XPos", CStr(_XPos)))
        _tmpNode.Nodes.Add(GetNodeName("YPos", CStr(_YPos)))
        _tmpNode.Nodes.Add(GetNodeName("ZPos", CStr(_ZPos)))
        _tmpNode.Nodes.Add(GetNodeName("Laenge", CStr(_Laenge)))
        _tmpNode.Nodes.Add(GetNodeName("Breite", CStr(_Breite)))
        _tmpNode.Nodes.Add(GetNodeName("Radius", CStr(_Radius)))
        _tmpNode.Nodes.Add(GetNodeName("Tiefe", CStr(_Tiefe)))

        _tmpNode.Nodes.Add(GetNodeName("Bezeichnung", _Bezeichnung))
        _tmpNode.Nodes.Add(GetNodeName("Kommentar", _Kommentar))
        _tmpNode.Nodes.Add(GetNodeName("Werkzeugbruch", _Werkzeugbruch.ToString))

        'Node zuweisen
        TN.Nodes.Add(_tmpNode)


    End Sub
End Class
