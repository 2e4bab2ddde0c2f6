' Describes one raw bar in an optimisation: bar number, raw length, course, texts, steel name,
' remaining length and a rest code, plus the ordered array of pieces cut from it. ReadXMLNode
' reads the attributes under German or English names, then appends one piece per StahlTeiledaten
' or SteelPieceData child and lets each piece parse its own node. Clone copies the scalar fields
' and clones each piece. ToTreeview emits the fields first and then one subtree per piece.
Imports System.Xml
<Serializable()> Public Class CLS_StahlStabdaten
    Implements ICloneable

    Private _StabNr As Integer
    Private _Rohlaenge As Double
    Private _Laufbahn As Integer
    Private _Bezeichnung As String
    Private _Kommentar As String
    Private _StahlName As String
    Private _Restelaenge As Double
    Private _Restekennung As Integer

    ''' <summary>
    ''' Ordered pieces of this bar. The constructor starts the array empty, so Length and For Each
    ''' work without a Nothing check.
    ''' </summary>
    Private _StahlTeiledaten() As CLS_StahlTeiledaten

#Region "Properties"
    Public Property StabNr() As Integer
        Get
            Return _StabNr
        End Get
        Set(ByVal value As Integer)
            _StabNr = value
        End Set
    End Property

    Public Property Rohlaenge() As Double
        Get
            Return _Rohlaenge
        End Get
        Set(ByVal value As Double)
            _Rohlaenge = value
        End Set
    End Property

    Public Property Laufbahn() As Integer
        Get
            Return _Laufbahn
        End Get
        Set(ByVal value As Integer)
            _Laufbahn = value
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

    Public Property StahlName() As String
        Get
            Return _StahlName
        End Get
        Set(ByVal value As String)
            _StahlName = value
        End Set
    End Property

    Public Property Restelaenge() As Double
        Get
            Return _Restelaenge
        End Get
        Set(ByVal value As Double)
            _Restelaenge = value
        End Set
    End Property

    Public Property Restekennung() As Integer
        Get
            Return _Restekennung
        End Get
        Set(ByVal value As Integer)
            _Restekennung = value
        End Set
    End Property

    Public Property StahlTeiledaten() As CLS_StahlTeiledaten()
        Get
            Return _StahlTeiledaten
        End Get
        Set(value As CLS_StahlTeiledaten())
            _StahlTeiledaten = value
        End Set
    End Property
#End Region

    Public Sub New()
        ReDim _StahlTeiledaten(-1)
    End Sub

    ''' <summary>
    ''' Produces a deep copy. Scalars and strings are assigned directly, the piece array is resized
    ''' to the source length, and each piece is replaced by its own Clone, so editing the copy's
    ''' pieces leaves the original unchanged.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        'Anlegen für Objekt
        Dim ObjMn As New CLS_StahlStabdaten

        'Propertys zuweisen
        ObjMn.StabNr = _StabNr
        ObjMn.Rohlaenge = _Rohlaenge
        ObjMn.Laufbahn = _Laufbahn
        ObjMn.Bezeichnung = _Bezeichnung
        ObjMn.Kommentar = _Kommentar
        ObjMn.StahlName = _StahlName
        ObjMn.Restelaenge = _Restelaenge
        ObjMn.Restekennung = _Restekennung

        'Arrays kopieren
        ReDim Preserve ObjMn.StahlTeiledaten(_StahlTeiledaten.Length - 1)
        For i As Integer = 0 To _StahlTeiledaten.Length - 1

            ObjMn.StahlTeiledaten(i) = CType(_StahlTeiledaten(i).Clone(), CLS_StahlTeiledaten)
        Next

        'Zurückgeben
        Return ObjMn
    End Function

    ''' <summary>
    ''' Attributes are processed before children, in document order. If an attribute appears under
    ''' both names, such as StabNr and BarNo, the later value is kept, and missing attributes leave
    ''' their field as it was.
    ''' </summary>
    Public Sub ReadXMLNode(ByVal XML As XmlNode)

        'Alle Attribute auslesen
        If Not XML.Attributes Is Nothing Then
            For Each _Attrib As XmlAttribute In XML.Attributes
                Select Case _Attrib.Name
                    Case "StabNr", "BarNo"
                        ' Val takes the leading number, and the result is rounded to Integer with
                        ' banker's rounding. For example, "7" gives 7, "7.5" gives 8, and
                        ' non-numeric text gives 0.
                        _StabNr = Val(_Attrib.Value)
                    Case "Rohlaenge", "BarLength"
                        _Rohlaenge = XMLVal(_Attrib)
                    Case "Laufbahn", "Course"
                        _Laufbahn = Val(_Attrib.Value)
                    Case "Bezeichnung", "Designation"
                        _Bezeichnung = _Attrib.Value
                    Case "Kommentar", "Comment"
                        _Kommentar = _Attrib.Value
                    Case "StahlName", "SteelName"
                        _StahlName = _Attrib.Value
                    Case "Restelaenge", "RestLength"
                        _Restelaenge = XMLVal(_Attrib)
                    Case "Restekennung", "RestCode"
                        _Restekennung = Val(_Attrib.Value)

                    Case Else
                        ' An attribute outside this list stops parsing with the numbered message,
                        ' and in that case no child pieces are read.
                        Throw Texte.AsException("[46]Unbekanntes Attribut '{0}' auf XML-Ebene 'StahlStabdaten'", _Attrib.Name)
                End Select
            Next

        End If


        'untergeordnete Nodes auslesen bzw umsetzen
        If Not XML.ChildNodes Is Nothing Then
            ' Every child node is matched by its name. Child nodes that are not elements, such as
            ' comments named #comment, therefore also reach Case Else and throw.
            For Each _Node As XmlNode In XML.ChildNodes
                Select Case _Node.Name
                    Case "StahlTeiledaten", "SteelPieceData"
                        ' Enlarges the array by one, for example from length 0 to 1, then creates
                        ' the piece in the new last slot before it parses its node.
                        ReDim Preserve _StahlTeiledaten(_StahlTeiledaten.Length)
                        _StahlTeiledaten(_StahlTeiledaten.Length - 1) = New CLS_StahlTeiledaten
                        _StahlTeiledaten(_StahlTeiledaten.Length - 1).ReadXMLNode(_Node)

                    Case Else
                        'Unbekannten Namen melden
                        Throw Texte.AsException("[47]Unbekannter Node '{0}' auf XML-Ebene 'StahlStabdaten'", _Node.Name)
                End Select
            Next
        End If


    End Sub

    ''' <summary>
    ''' Appends a "StahlStabdaten" node to TN with the eight field values first and then one subtree
    ''' per piece in array order. ShowLevel is passed on to each piece.
    ''' </summary>
    Public Sub ToTreeview(ByRef TN As TreeNode, ByVal ShowLevel As CLS_Datei.E_TreeviewShowLevel)
        'Einen neuen Node erstellen
        Dim _tmpNode As New TreeNode("StahlStabdaten")

        _tmpNode.Nodes.Add(GetNodeName("StabNr", CStr(_StabNr)))
        _tmpNode.Nodes.Add(GetNodeName("Rohlaenge", CStr(_Rohlaenge)))
        _tmpNode.Nodes.Add(GetNodeName("Laufbahn", CStr(_Laufbahn)))
        _tmpNode.Nodes.Add(GetNodeName("Bezeichnung", _Bezeichnung))
        _tmpNode.Nodes.Add(GetNodeName("Kommentar", _Kommentar))

        _tmpNode.Nodes.Add(GetNodeName("StahlName", _StahlName))
        _tmpNode.Nodes.Add(GetNodeName("Restelaenge", CStr(_Restelaenge)))
        _tmpNode.Nodes.Add(GetNodeName("Restekennung", CStr(_Restekennung)))


        For Each _Item As CLS_StahlTeiledaten In _StahlTeiledaten
            _Item.ToTreeview(_tmpNode, ShowLevel)
        Next

        'Node zuweisen
        TN.Nodes.Add(_tmpNode)


    End Sub


End Class
