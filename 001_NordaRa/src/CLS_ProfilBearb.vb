' Holds one machining step on a profile: tool number, step number, position, dimensions, labels,
' an ordering id and a tool-breakage flag. The same fields are read from an XML node or a database
' reader, written to XML, a database insert or a second XML layout, and shown in a tree view.
' Clone copies an existing step, and CreateRandom fills one from a randomly picked step of a
' profile. The read and write methods each map the fields to their own attribute, column or
' element names. They share no state beyond the instance fields.
Imports System.Xml

<Serializable()> _
Public Class CLS_ProfilBearb
    Implements ICloneable
    ''' <summary>
    ''' Stored as Int16 while the property takes an Integer, so setting a value outside
    ''' -32768..32767 raises an OverflowException on the implicit narrowing.
    ''' </summary>
    Private _Wkz As Int16 = 0
    Private _BNr As Integer = 0
    Private _XPos As Double = 0
    Private _YPos As Double = 0
    Private _ZPos As Double = 0
    Private _Laenge As Double = 0
    Private _Breite As Double = 0
    Private _Radius As Double = 0
    Private _Tiefe As Double = 0
    Private _Bezeichnung As String = ""
    Private _Kommentar As String = ""
    ''' <summary>
    ''' -1 is kept whenever no ID_Reihenfolge attribute is read; ReadProgMDB never sets it.
    ''' </summary>
    Private _ID_Reihenfolge As Integer = -1
    ''' <summary>
    ''' Copied by Clone and shown by ToTreeview, but none of the XML or database methods read or
    ''' write it.
    ''' </summary>
    Private _Werkzeugbruch As Boolean
    Property Wkz() As Integer
        Get
            Return _Wkz
        End Get
        Set(ByVal value As Integer)
            _Wkz = value
        End Set
    End Property
    Property BNr() As Integer
        Get
            Return _BNr
        End Get
        Set(ByVal value As Integer)
            _BNr = value
        End Set
    End Property
    Property XPos() As Double
        Get
            Return _XPos
        End Get
        Set(ByVal value As Double)
            _XPos = value
        End Set
    End Property
    Property YPos() As Double
        Get
            Return _YPos
        End Get
        Set(ByVal value As Double)
            _YPos = value
        End Set
    End Property
    Property ZPos() As Double
        Get
            Return _ZPos
        End Get
        Set(ByVal value As Double)
            _ZPos = value
        End Set
    End Property
    Property Laenge() As Double
        Get
            Return _Laenge
        End Get
        Set(ByVal value As Double)
            _Laenge = value
        End Set
    End Property
    Property Breite() As Double
        Get
            Return _Breite
        End Get
        Set(ByVal value As Double)
            _Breite = value
        End Set
    End Property
    Property Radius() As Double
        Get
            Return _Radius
        End Get
        Set(ByVal value As Double)
            _Radius = value
        End Set
    End Property
    Property Tiefe() As Double
        Get
            Return _Tiefe
        End Get
        Set(ByVal value As Double)
            _Tiefe = value
        End Set
    End Property
    Property Bezeichnung() As String
        Get
            Return _Bezeichnung
        End Get
        Set(ByVal value As String)
            _Bezeichnung = value
        End Set
    End Property
    Property Kommentar() As String
        Get
            Return _Kommentar
        End Get
        Set(ByVal value As String)
            _Kommentar = value
        End Set
    End Property
    Property ID_Reihenfolge() As Integer
        Get
            Return _ID_Reihenfolge
        End Get
        Set(ByVal value As Integer)
            _ID_Reihenfolge = value
        End Set
    End Property
    Property Werkzeugbruch() As Boolean
        Get
            Return _Werkzeugbruch
        End Get
        Set(ByVal value As Boolean)
            _Werkzeugbruch = value
        End Set
    End Property
    ''' <summary>
    ''' Copies every field through the property setters into a new instance. All fields are value
    ''' types or immutable strings, so the copy shares nothing that can be changed through the
    ''' original.
    ''' </summary>
    Function Clone() As Object Implements System.ICloneable.Clone
        Dim B As New CLS_ProfilBearb
        B.Wkz = _Wkz
        B.BNr = _BNr
        B.XPos = _XPos
        B.YPos = _YPos
        B.ZPos = _ZPos
        B.Laenge = _Laenge
        B.Breite = _Breite
        B.Radius = _Radius
        B.Tiefe = _Tiefe
        B.Bezeichnung = _Bezeichnung
        B.Kommentar = _Kommentar
        B.ID_Reihenfolge = _ID_Reihenfolge
        B.Werkzeugbruch = _Werkzeugbruch
        Return B
    End Function
    ''' <summary>
    ''' Each case accepts a German name and an alternative name. If a node carries two aliases of
    ''' one field, the later attribute in document order wins. Fields without an attribute keep
    ''' their current value.
    ''' </summary>
    Sub ReadXMLNode(ByVal XML As XmlNode)
        ' Some node types, such as text nodes, return Nothing for Attributes; leaving here keeps
        ' the loop from failing on them.
        If XML.Attributes Is Nothing Then Exit Sub
        For Each XMLA As XmlAttribute In XML.Attributes
            Select Case XMLA.Name
                Case "Wkz", "ToolNo"
                    ' Val reads only the leading number and returns 0 for text that does not start
                    ' with one, e.g. "12abc" gives 12. The Double result is then rounded into the
                    ' Int16 field.
                    _Wkz = Val(XMLA.Value)
                Case "BNr", "TNo"
                    _BNr = Val(XMLA.Value)
                Case "XPos", "XPos"
                    _XPos = XMLVal(XMLA)
                Case "YPos", "YPos"
                    _YPos = XMLVal(XMLA)
                Case "ZPos", "ZPos"
                    _ZPos = XMLVal(XMLA)
                Case "Laenge", "Length", "Fraeslaenge"
                    _Laenge = XMLVal(XMLA)
                Case "Breite", "Width"
                    _Breite = XMLVal(XMLA)
                Case "Radius", "Radius"
                    _Radius = XMLVal(XMLA)
                Case "Tiefe", "Depth"
                    _Tiefe = XMLVal(XMLA)
                Case "Bezeichnung", "Description"
                    _Bezeichnung = XMLA.Value.Trim
                Case "Kommentar", "Comment"
                    _Kommentar = XMLA.Value.Trim
                Case "ID_Reihenfolge"
                    _ID_Reihenfolge = XMLVal(XMLA)
                ' Any attribute not listed aborts the whole read with an exception, so a new
                ' attribute in WriteXMLFile needs a matching case here.
                Case Else
                    Throw Texte.AsException("[38]Unbekanntes Attribut '{0}' auf XML-Ebene 'ProfilBearb'", XMLA.Name)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Writes only the German attribute names, all of which ReadXMLNode accepts, so a written
    ''' element reads back into the same fields except Werkzeugbruch.
    ''' </summary>
    Sub WriteXMLFile(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("ProfilBearb")
        ' The integer values are converted implicitly to the string parameter; the doubles go
        ' through XML_ValueString instead.
        Writer.WriteAttributeString("Wkz", _Wkz)
        Writer.WriteAttributeString("BNr", _BNr)
        Writer.WriteAttributeString("XPos", XML_ValueString(_XPos))
        Writer.WriteAttributeString("YPos", XML_ValueString(_YPos))
        Writer.WriteAttributeString("ZPos", XML_ValueString(_ZPos))
        Writer.WriteAttributeString("Laenge", XML_ValueString(_Laenge))
        Writer.WriteAttributeString("Breite", XML_ValueString(_Breite))
        Writer.WriteAttributeString("Radius", XML_ValueString(_Radius))
        Writer.WriteAttributeString("Tiefe", XML_ValueString(_Tiefe))
        Writer.WriteAttributeString("Bezeichnung", _Bezeichnung)
        Writer.WriteAttributeString("Kommentar", _Kommentar)
        Writer.WriteAttributeString("ID_Reihenfolge", _ID_Reihenfolge)
        Writer.WriteEndElement()
    End Sub
    Sub ToTreeview(ByRef TN As TreeNode, ByVal ShowLevel As CLS_Datei.E_TreeviewShowLevel)
        Dim TNNode As New TreeNode("ProfilBearb")
        TNNode.Nodes.Add(GetNodeName("Wkz", _Wkz))
        TNNode.Nodes.Add(GetNodeName("BNr", _BNr))
        TNNode.Nodes.Add(GetNodeName("XPos", _XPos))
        TNNode.Nodes.Add(GetNodeName("YPos", _YPos))
        TNNode.Nodes.Add(GetNodeName("ZPos", _ZPos))
        TNNode.Nodes.Add(GetNodeName("Laenge", _Laenge))
        TNNode.Nodes.Add(GetNodeName("Breite", _Breite))
        TNNode.Nodes.Add(GetNodeName("Radius", _Radius))
        TNNode.Nodes.Add(GetNodeName("Tiefe", _Tiefe))
        TNNode.Nodes.Add(GetNodeName("Bezeichnung", _Bezeichnung))
        TNNode.Nodes.Add(GetNodeName("Kommentar", _Kommentar))
        TNNode.Nodes.Add(GetNodeName("ID_Reihenfolge", _ID_Reihenfolge))
        TNNode.Nodes.Add(GetNodeName("_Werkzeugbruch", _Werkzeugbruch))
        TN.Nodes.Add(TNNode)
    End Sub
    ''' <summary>
    ''' The column names differ from the field names: WerkzNr fills Wkz, BearbNr fills BNr, WerkzPos
    ''' fills XPos, and the Y and Z offsets fill YPos and ZPos. The two text columns are read with
    ''' the table prefix Werkzeugdaten.
    ''' </summary>
    Sub ReadProgMDB(ByVal conn As OleDb.OleDbConnection, ByVal dr As OleDb.OleDbDataReader, ByVal Machine As E_MachineID)
        FormatedDataReader(dr, "WerkzNr", _Wkz)
        FormatedDataReader(dr, "BearbNr", _BNr)
        FormatedDataReader(dr, "WerkzPos", _XPos)
        FormatedDataReader(dr, "YOffset", _YPos)
        FormatedDataReader(dr, "ZOffset", _ZPos)
        FormatedDataReader(dr, "Laenge", _Laenge)
        FormatedDataReader(dr, "Breite", _Breite)
        FormatedDataReader(dr, "Radius", _Radius)
        FormatedDataReader(dr, "Tiefe", _Tiefe)
        FormatedDataReader(dr, "Werkzeugdaten.Bezeichnung", _Bezeichnung)
        FormatedDataReader(dr, "Werkzeugdaten.Kommentar", _Kommentar)
    End Sub
    ''' <summary>
    ''' Returns Nothing both on success and when the write level is below Bearbeitungen. It returns
    ''' an error text only when building or running the insert throws, so callers treat a non-empty
    ''' result as failure.
    ''' </summary>
    Function WriteProgMdb(ByVal conn As OleDb.OleDbConnection,
                          ByVal Losname As String,
                          ByVal StabNr As Integer,
                          ByVal TeileNr As Integer,
                          ByVal Flags As CLS_Datei.S_WriteProgMdbFlags) As String
        Try
            If Flags.Level < CLS_Datei.E_WriteLevel.Bearbeitungen Then Exit Function
            Dim SQL As New CLS_SQLStringBuilder

            SQL.AddValueParameter("LosName", Losname)
            SQL.AddValueParameter("StabNr", StabNr)
            SQL.AddValueParameter("TeileNR", TeileNr)
            SQL.AddValueParameter("Laenge", _Laenge)
            SQL.AddValueParameter("Breite", _Breite)
            SQL.AddValueParameter("Radius", _Radius)
            SQL.AddValueParameter("Tiefe", _Tiefe)
            SQL.AddValueParameter("Bezeichnung", _Bezeichnung)
            SQL.AddValueParameter("Kommentar", _Kommentar)
            SQL.AddValueParameter("BearbNr", _BNr)
            SQL.AddValueParameter("WerkzNr", _Wkz)
            SQL.AddValueParameter("WerkzPos", _XPos)
            ' The X offset is always stored as 0; the X position goes into WerkzPos, which
            ' ReadProgMDB reads back into XPos.
            SQL.AddValueParameter("XOffset", 0)
            SQL.AddValueParameter("YOffset", _YPos)
            SQL.AddValueParameter("ZOffset", _ZPos)

            Using Command As New OleDb.OleDbCommand(SQL.GetInsertString("Werkzeugdaten"), conn)
                Command.Parameters.AddRange(SQL.Parameters)
                Command.ExecuteNonQuery()
            End Using
            ' Reached only after a successful insert; on an exception control jumps straight to
            ' the Catch.
            SQL.Clear()
        Catch ex As Exception
            Return Texte("Fehler beim schreiben von Fertigungsdaten in die Prog.MDB(Ebene:{0}, Msg:{1}", Me.GetType.Name, ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Picks one processing step of the profile at random and places this step at a random X
    ''' between the adjusted start and CalcLen. CalcStart is passed ByVal, so its adjustment stays
    ''' local.
    ''' </summary>
    Sub CreateRandom(ByVal Profil As CLS_Profil,
                     ByVal CalcStart As Double,
                     ByVal CalcLen As Double)
        ' Rnd() lies in [0,1), and assigning to Integer rounds. With 4 entries the product lies in
        ' [0,3) and rounds to 0..3. With no entries the loop below runs zero times and no field
        ' changes.
        Dim BNrIndex As Integer = Rnd() * (Profil.Bearbeitungen.Count - 1)
        Dim i As Integer = 0
        ' The index counts entries in the collection's enumeration order, so which step is picked
        ' depends on that order.
        For Each KVP As KeyValuePair(Of String, CLS_Bearbeitung) In Profil.Bearbeitungen
            If i = BNrIndex Then
                _Wkz = KVP.Value.WKZ
                _BNr = KVP.Value.BNr
                ' Shifts the lower bound by half the processing length plus its start offset.
                ' Example: CalcStart 100, BearbLaenge 20, StartPosOffset 5 gives 115.
                CalcStart += KVP.Value.BearbLaenge / 2 + KVP.Value.StartPosOffset
                ' Scales to tenths, rounds and divides back to one decimal. With start 115,
                ' CalcLen 500 and Rnd 0.5 this gives 307.5.
                _XPos = CInt((Rnd() * ((CalcLen) - (CalcStart)) + (CalcStart)) * 10) / 10
                Exit For
            End If
            i += 1
        Next
    End Sub
    ''' <summary>
    ''' Writes one indexed element whose child names come from Settings. Unlike WriteXMLFile, the
    ''' tool number is left out, the X child is fixed at 0, and XPos is written as the position
    ''' child.
    ''' </summary>
    Public Sub GetXMLString(ByRef writer As Xml.XmlWriter, ByVal index As Integer)
        writer.WriteStartElement(Settings.QUAMEVEX_TD_QUAMEVEX)
        writer.WriteAttributeString("index", index)

        writer.WriteElementString(Settings.QUAMEVEX_TD_Bezeichnung, _Bezeichnung)
        writer.WriteElementString(Settings.QUAMEVEX_TD_WBNr, _BNr)
        writer.WriteElementString(Settings.QUAMEVEX_TD_WBPos, _XPos)
        writer.WriteElementString(Settings.QUAMEVEX_TD_X, 0)
        writer.WriteElementString(Settings.QUAMEVEX_TD_Y, _YPos)
        writer.WriteElementString(Settings.QUAMEVEX_TD_Z, _ZPos)
        writer.WriteElementString(Settings.QUAMEVEX_TD_L, _Laenge)
        writer.WriteElementString(Settings.QUAMEVEX_TD_B, _Breite)
        writer.WriteElementString(Settings.QUAMEVEX_TD_R, _Radius)
        writer.WriteElementString(Settings.QUAMEVEX_TD_T, _Tiefe)
        writer.WriteElementString(Settings.QUAMEVEX_TD_Kommentar, _Kommentar)

        writer.WriteEndElement()
    End Sub
End Class
