' Holds one optimisation run: a name, a run label and an ordered array of bar records. ReadXMLNode
' reads the two attributes and then appends one bar record per StahlStabdaten or SteelBarData
' child, handing each child to that record's own ReadXMLNode. Clone and ToTreeview walk the same
' array recursively. The array starts empty rather than Nothing, which the other methods rely on
' when they read Length or loop over it.
Imports System.Xml
<Serializable()> Public Class CLS_StahlOptidaten
    Implements ICloneable

    Private _Name As String
    Private _Lauf As String

    Private _StahlStabdaten() As CLS_StahlStabdaten

#Region "Properties"

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property Lauf() As String
        Get
            Return _Lauf
        End Get
        Set(ByVal value As String)
            _Lauf = value
        End Set
    End Property

    Public Property StahlStabdaten() As CLS_StahlStabdaten()
        Get
            Return _StahlStabdaten
        End Get
        Set(value As CLS_StahlStabdaten())
            _StahlStabdaten = value
        End Set
    End Property

#End Region

    Public Sub New()
        ' An upper bound of -1 gives a zero-length array, so Length is 0 and For Each runs no
        ' iterations instead of failing on Nothing.
        ReDim _StahlStabdaten(-1)
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        'Anlegen für Objekt
        Dim ObjMn As New CLS_StahlOptidaten

        'Propertys zuweisen
        ObjMn.Name = _Name
        ObjMn.Lauf = _Lauf

        'Arrays kopieren
        ReDim Preserve ObjMn.StahlStabdaten(_StahlStabdaten.Length - 1)
        ' The ReDim above sizes the copy's array to the source length. With an empty source the
        ' bound is -1 and this loop does not run, and each element is then replaced by its own
        ' Clone.
        For i As Integer = 0 To _StahlStabdaten.Length - 1

            ObjMn.StahlStabdaten(i) = CType(_StahlStabdaten(i).Clone(), CLS_StahlStabdaten)
        Next

        'Zurückgeben
        Return ObjMn
    End Function

    Public Sub ReadXMLNode(ByVal XML As XmlNode)

        'Alle Attribute auslesen
        If Not XML.Attributes Is Nothing Then
            For Each _Attrib As XmlAttribute In XML.Attributes
                Select Case _Attrib.Name
                    Case "Name"
                        _Name = _Attrib.Value

                    Case "Lauf", "Run"
                        _Lauf = _Attrib.Value

                    Case Else

                        Throw Texte.AsException("[44]Unbekanntes Attribut '{0}' auf XML-Ebene 'StahlOptidaten'", _Attrib.Name)
                End Select
            Next

        End If

        'untergeordnete Nodes auslesen bzw umsetzen
        If Not XML.ChildNodes Is Nothing Then
            For Each _Node As XmlNode In XML.ChildNodes
                Select Case _Node.Name
                    Case "StahlStabdaten", "SteelBarData"
                        ' Grows the array by one before filling the new last slot, for example
                        ' from length 2 to 3 with the new record at index 2, so the child order is
                        ' kept. Calling ReadXMLNode again on the same instance appends to the
                        ' records already there.
                        ReDim Preserve _StahlStabdaten(_StahlStabdaten.Length)
                        _StahlStabdaten(_StahlStabdaten.Length - 1) = New CLS_StahlStabdaten
                        _StahlStabdaten(_StahlStabdaten.Length - 1).ReadXMLNode(_Node)
                    Case Else
                        'Unbekannten Namen melden

                        Throw Texte.AsException("[45]Unbekannter Node '{0}' auf XML-Ebene 'StahlOptidaten'", _Node.Name)
                End Select
            Next
        End If


    End Sub

    Public Sub ToTreeview(ByRef TN As TreeNode, ByVal ShowLevel As CLS_Datei.E_TreeviewShowLevel)
        'Einen neuen Node erstellen
        Dim _tmpNode As New TreeNode("StahlOptidaten")

        _tmpNode.Nodes.Add(GetNodeName("Name", _Name))
        _tmpNode.Nodes.Add(GetNodeName("Lauf", _Lauf))

        'Optidaten
        For Each _Item As CLS_StahlStabdaten In _StahlStabdaten
            _Item.ToTreeview(_tmpNode, ShowLevel)
        Next

        'Node zuweisen
        TN.Nodes.Add(_tmpNode)


    End Sub
End Class
