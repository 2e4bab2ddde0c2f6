' Holds the data of one steel part and builds it from an XML element whose attribute and child
' names may be German or English. It can also deep-copy itself and show itself in a WinForms tree.
' ReadXMLNode fills the scalar fields from attributes and creates one CLS_StahlWerkzeugdaten per
' tool-data child, handing that child element to the new object's own ReadXMLNode. Clone and
' ToTreeview walk the same nested array, so each level handles only its own fields and passes the
' rest down.
Imports System.Xml

<Serializable()>
Public Class CLS_StahlTeiledaten
    Implements ICloneable

    ' ---- Private Variablen der Eingenschaften ----
    Private _StabNr As Integer
    Private _TeileNr As Integer
    Private _Bezeichnung As String
    Private _Kommentar As String
    Private _Kommission As String
    Private _Position As String
    Private _Laenge As Double
    Private _PVCTeileNr As Integer
    Private _PVCLosName As String
    Private _PVCProfilName As String
    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so Clone, ReadXMLNode and ToTreeview can use
    ''' Length and For Each on a fresh instance without a check.
    ''' </summary>
    Private _StahlWerkzeugdaten() As CLS_StahlWerkzeugdaten = New CLS_StahlWerkzeugdaten() {}
    Property StabNr() As Integer
        Get
            Return _StabNr
        End Get
        Set(Value As Integer)
            _StabNr = Value
        End Set
    End Property

    Property TeileNr() As Integer
        Get
            Return _TeileNr
        End Get
        Set(Value As Integer)
            _TeileNr = Value
        End Set
    End Property

    Property Bezeichnung() As String
        Get
            Return _Bezeichnung
        End Get
        Set(Value As String)
            _Bezeichnung = Value
        End Set
    End Property

    Property Kommentar() As String
        Get
            Return _Kommentar
        End Get
        Set(Value As String)
            _Kommentar = Value
        End Set
    End Property

    Property Kommission() As String
        Get
            Return _Kommission
        End Get
        Set(Value As String)
            _Kommission = Value
        End Set
    End Property

    Property Position() As String
        Get
            Return _Position
        End Get
        Set(Value As String)
            _Position = Value
        End Set
    End Property

    Property Laenge() As Double
        Get
            Return _Laenge
        End Get
        Set(Value As Double)
            _Laenge = Value
        End Set
    End Property

    Property PVCTeileNr() As Integer
        Get
            Return _PVCTeileNr
        End Get
        Set(Value As Integer)
            _PVCTeileNr = Value
        End Set
    End Property

    Property PVCLosName() As String
        Get
            Return _PVCLosName
        End Get
        Set(Value As String)
            _PVCLosName = Value
        End Set
    End Property

    Property PVCProfilName() As String
        Get
            Return _PVCProfilName
        End Get
        Set(Value As String)
            _PVCProfilName = Value
        End Set
    End Property

    Public Property StahlWerkzeugdaten() As CLS_StahlWerkzeugdaten()
        Get
            Return _StahlWerkzeugdaten
        End Get
        Set(Value As CLS_StahlWerkzeugdaten())
            _StahlWerkzeugdaten = Value
        End Set
    End Property


    ''' <summary>
    ''' Scalar fields and string references are copied directly, while each tool-data entry is
    ''' replaced by its own Clone, so changing the copy's entries leaves the original untouched.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim aTeil As CLS_StahlTeiledaten = New CLS_StahlTeiledaten
        aTeil.StabNr = _StabNr
        aTeil.TeileNr = _TeileNr
        aTeil.Bezeichnung = _Bezeichnung
        aTeil.Kommentar = _Kommentar
        aTeil.Kommission = _Kommission
        aTeil.Position = _Position
        aTeil.Laenge = _Laenge
        aTeil.PVCTeileNr = _PVCTeileNr
        aTeil.PVCLosName = _PVCLosName
        aTeil.PVCProfilName = _PVCProfilName
        ' Sizes the copy's array to match the source; for an empty source the bounds 0 To -1 give
        ' an empty array and the loop below runs zero times.
        ReDim Preserve aTeil.StahlWerkzeugdaten(0 To _StahlWerkzeugdaten.Length - 1)
        For i As Integer = 0 To _StahlWerkzeugdaten.Length - 1
            aTeil.StahlWerkzeugdaten(i) = _StahlWerkzeugdaten(i).Clone
        Next

        Return aTeil
    End Function

    ''' <summary>
    ''' An unknown attribute or child node throws the exception built by Texte.AsException, and
    ''' fields already assigned stay set, so a failed read leaves a partly filled object.
    ''' </summary>
    Sub ReadXMLNode(ByVal XML As XmlNode)

        If Not XML.Attributes Is Nothing Then
            For Each Attribut As XmlAttribute In XML.Attributes
                Select Case Attribut.Name
                    Case "StabNr", "BarNo"
                        ' Val reads only the leading numeric part and returns a Double, which is
                        ' rounded into the Integer field: "12" gives 12, "abc" gives 0.
                        _StabNr = Val(Attribut.Value)

                    Case "TeileNr", "PieceNo"
                        _TeileNr = Val(Attribut.Value)

                    Case "Bezeichnung", "Designation"
                        _Bezeichnung = Attribut.Value

                    Case "Kommentar", "Comment"
                        _Kommentar = Attribut.Value

                    Case "Kommission", "Commission"
                        _Kommission = Attribut.Value

                    Case "Position", "Position"
                        _Position = Attribut.Value

                    Case "Laenge", "Length"
                        _Laenge = XMLVal(Attribut)

                    Case "PVCTeileNr", "PVCPieceNo"
                        _PVCTeileNr = Val(Attribut.Value)

                    Case "PVCLosName", "PVCBatch"
                        _PVCLosName = Attribut.Value

                    Case "PVCProfilName", "PVCProfileName"
                        _PVCProfilName = Attribut.Value

                    Case Else
                        Throw Texte.AsException("[48]Unbekanntes Attribut '{0}' auf XML-Ebene 'StahlTeiledaten'", Attribut.Name)
                End Select
            Next
        End If

        ' The array is not cleared first, so calling this twice on one instance appends the second
        ' element's entries after the first.
        If Not XML.ChildNodes Is Nothing Then
            For Each XMLN As XmlNode In XML.ChildNodes
                Select Case XMLN.Name
                    Case "StahlWerkzeugdaten", "SteelToolData"
                        ' With Length n, the bounds 0 To n give n+1 slots, so index Length-1 is
                        ' the new slot filled below, keeping entries in document order.
                        ReDim Preserve _StahlWerkzeugdaten(0 To _StahlWerkzeugdaten.Length)
                        _StahlWerkzeugdaten(_StahlWerkzeugdaten.Length - 1) = New CLS_StahlWerkzeugdaten
                        _StahlWerkzeugdaten(_StahlWerkzeugdaten.Length - 1).ReadXMLNode(XMLN)

                    Case Else
                        ' Any other child, including XML comment nodes (named "#comment"), ends up
                        ' here.
                        Throw Texte.AsException("[49]Unbekannter Node '{0}' auf XML-Ebene 'StahlTeiledaten'", XMLN.Name)

                End Select
            Next
        End If

    End Sub

    ''' <summary>
    ''' Builds a "Teiledaten" node with one child per scalar field, lets each tool-data entry attach
    ''' its own subtree beneath it, then adds the finished node to TN; ShowLevel is only passed down
    ''' here.
    ''' </summary>
    Public Sub ToTreeview(ByRef TN As System.Windows.Forms.TreeNode, ByVal ShowLevel As CLS_Datei.E_TreeviewShowLevel)
        Dim XTN As Windows.Forms.TreeNode
        Dim aStahlWerkz As CLS_StahlWerkzeugdaten

        XTN = New Windows.Forms.TreeNode("Teiledaten")

        XTN.Nodes.Add(GetNodeName("StabNr", CStr(_StabNr)))
        XTN.Nodes.Add(GetNodeName("TeileNr", CStr(_TeileNr)))
        XTN.Nodes.Add(GetNodeName("Bezeichnung", _Bezeichnung))
        XTN.Nodes.Add(GetNodeName("Kommentar", _Kommentar))
        XTN.Nodes.Add(GetNodeName("Kommission", _Kommission))
        XTN.Nodes.Add(GetNodeName("Position", _Position))
        ' CStr formats with the current culture, so 1250.5 may show as "1250,5" on a German
        ' system.
        XTN.Nodes.Add(GetNodeName("Laenge", CStr(_Laenge)))
        XTN.Nodes.Add(GetNodeName("PVCTeileNr", CStr(_PVCTeileNr)))
        XTN.Nodes.Add(GetNodeName("PVCLosName", _PVCLosName))
        XTN.Nodes.Add(GetNodeName("PVCProfilName", _PVCProfilName))

        For Each aStahlWerkz In _StahlWerkzeugdaten
            aStahlWerkz.ToTreeview(XTN, ShowLevel)
        Next
        TN.Nodes.Add(XTN)
    End Sub
End Class
