' Holds the data of one cut part and moves it between XML documents, an OLE DB program database,
' WinForms TreeView displays and a label-script XML stream. XML and database reads fill the
' private fields. The matching write methods emit those fields again and pass the same writer or
' connection on to each CLS_Werkzeugdaten and CLS_Etikettendaten child, so one part produces its
' own element or row followed by those of its children. The two child arrays start empty and grow
' one slot at a time with ReDim Preserve, which ReadXMLNode and AddBearbeitung both rely on. Clone
' rebuilds both arrays, so a copy can be edited without changing the arrays of the original.
Imports System.Xml
Imports System.Data.OleDb

<Serializable()> _
Public Class CLS_Teiledaten : Implements ICloneable
    'als Attribute vorhanden
    Private _StabNr As Integer = 0
    Private _TeileNr As Integer = 0
    ''' <summary>
    ''' The property and ReadXMLNode assign wider Integer and Double values into this Short field,
    ''' so a window number outside -32768 to 32767 raises an OverflowException on assignment instead
    ''' of being cut down.
    ''' </summary>
    Private _FensterNr As Short = 0         'SHORT um größe in der DB zu simulieren
    Private _WagenNr As String = ""
    Private _FachNr As String = ""
    Private _Bezeichnung As String = ""
    Private _Kommentar As String = ""
    Private _Kommission As String = ""
    Private _Position As String = ""
    ''' <summary>
    ''' TeileTyp is not read from or written to XML or the database in this class; it is set only
    ''' through its property and appears only in ToTreeview and Clone.
    ''' </summary>
    Private _TeileTyp As String = ""
    Private _Laenge As Double = 0
    Private _AnGehrung As Double = 0
    Private _AbGehrung As Double = 0
    ''' <summary>
    ''' 0 means no steel; StahlVorhandenAmSZA and the steel display in GetXMLString both require
    ''' exactly 1.
    ''' </summary>
    Private _Stahlanwahl As Short = 0
    Private _StahlName As String = ""
    Private _Stahllaenge As Double = 0
    Private _Barcode As String = ""
    'als Nodex vorhanden
    Private _Werkzeugdaten() As CLS_Werkzeugdaten = {}
    ''' <summary>
    ''' Both child arrays start as empty arrays rather than Nothing. Clone, ToTreeview,
    ''' toBeladeListe, GetXMLString and the tool loop in WriteXMLFile read Length or iterate them
    ''' without a null check, so assigning Nothing through the properties makes those calls throw.
    ''' </summary>
    Private _Etikettendaten() As CLS_Etikettendaten = {}
    'nur für Bearbeitungen
    Const WriteFensterNr As Boolean = True

    ''' <summary>
    ''' Sagt aus ob das Teil gefiltert sein soll
    ''' </summary>
    Private _Gefiltert As Boolean = True

    'Properties um auf die Werte oben zuzugreifen
    Property StabNr() As Integer
        Get
            Return _StabNr
        End Get
        Set(ByVal value As Integer)
            _StabNr = value
        End Set
    End Property

    Property TeileNr() As Integer
        Get
            Return _TeileNr
        End Get
        Set(ByVal value As Integer)
            _TeileNr = value
        End Set
    End Property

    Property FensterNr() As Integer
        Get
            Return _FensterNr
        End Get
        Set(ByVal value As Integer)
            ' The narrowing from Integer to the Short field happens in this setter, so
            ' out-of-range values fail here.
            _FensterNr = value
        End Set
    End Property

    Property WagenNr() As String
        Get
            Return _WagenNr
        End Get
        Set(ByVal value As String)
            _WagenNr = value
        End Set
    End Property

    Property FachNr() As String
        Get
            Return _FachNr
        End Get
        Set(ByVal value As String)
            _FachNr = value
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

    Property Kommission() As String
        Get
            Return _Kommission
        End Get
        Set(ByVal value As String)
            _Kommission = value
        End Set
    End Property

    Property Position() As String
        Get
            Return _Position
        End Get
        Set(ByVal value As String)
            _Position = value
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

    Property AnGehrung() As Double
        Get
            Return _AnGehrung
        End Get
        Set(ByVal value As Double)
            _AnGehrung = value
        End Set
    End Property

    Property AbGehrung() As Double
        Get
            Return _AbGehrung
        End Get
        Set(ByVal value As Double)
            _AbGehrung = value
        End Set
    End Property

    Property Stahlanwahl() As Short
        Get
            Return _Stahlanwahl
        End Get
        Set(ByVal value As Short)
            _Stahlanwahl = value
        End Set
    End Property

    ReadOnly Property StahlVorhandenAmBRALANOR() As Boolean
        Get
            ' Any nonzero selection counts for the BRALANOR, but the SZA needs exactly 1. For example,
            ' Stahlanwahl 2 gives True here and False for the SZA.
            Return (_Stahlanwahl <> 0)
        End Get
    End Property
    ReadOnly Property StahlVorhandenAmSZA() As Boolean
        Get
            Return (_Stahlanwahl = 1)
        End Get
    End Property


    Property StahlName() As String
        Get
            Return _StahlName
        End Get
        Set(ByVal value As String)
            _StahlName = value
        End Set
    End Property

    Property Stahllaenge() As Double
        Get
            Return _Stahllaenge
        End Get
        Set(ByVal value As Double)
            _Stahllaenge = value
        End Set
    End Property

    Property Barcode() As String
        Get
            Return _Barcode
        End Get
        Set(ByVal value As String)
            _Barcode = value
        End Set
    End Property

    Property Werkzeugdaten() As CLS_Werkzeugdaten()
        Get
            Return _Werkzeugdaten
        End Get
        Set(ByVal value As CLS_Werkzeugdaten())
            _Werkzeugdaten = value
        End Set
    End Property

    Property Etikettendaten() As CLS_Etikettendaten()
        Get
            Return _Etikettendaten
        End Get
        Set(ByVal value As CLS_Etikettendaten())
            _Etikettendaten = value
        End Set
    End Property
    Property TeileTyp() As String
        Get
            Return _TeileTyp
        End Get
        Set(ByVal value As String)
            _TeileTyp = value
        End Set
    End Property

    Property Gefiltert() As Boolean
        Get
            Return _Gefiltert
        End Get
        Set(ByVal value As Boolean)
            _Gefiltert = value
        End Set
    End Property

#Region "Functions"




    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Scalar fields are copied through the public setters; FensterNr passes through the
        ' Integer property and back into a Short without loss.
        Dim _Clone As New CLS_Teiledaten

        'Daten in neue Klasse kopieren
        _Clone.StabNr = Me._StabNr
        _Clone.TeileNr = Me._TeileNr
        _Clone.FensterNr = Me._FensterNr
        _Clone.WagenNr = Me._WagenNr
        _Clone.FachNr = Me._FachNr
        _Clone.Bezeichnung = Me._Bezeichnung
        _Clone.Kommentar = Me._Kommentar
        _Clone.Kommission = Me._Kommission
        _Clone.Position = Me._Position
        _Clone.TeileTyp = Me._TeileTyp
        _Clone.Laenge = Me._Laenge
        _Clone.AnGehrung = Me._AnGehrung
        _Clone.AbGehrung = Me._AbGehrung
        _Clone.Stahlanwahl = Me._Stahlanwahl
        _Clone.StahlName = Me._StahlName
        _Clone.Stahllaenge = Me._Stahllaenge
        _Clone.Barcode = Me._Barcode

        'Werkzeugdaten duplizieren

        For Each _Werkzeugdaten As CLS_Werkzeugdaten In Me._Werkzeugdaten
            ' Each pass grows the clone's array by one: a length of n becomes an upper bound of n,
            ' giving n+1 slots, and the new last slot receives the child's own Clone result. For
            ' example, the first pass turns length 0 into length 1 and fills index 0, so the clone
            ' never holds this object's array.
            ReDim Preserve _Clone.Werkzeugdaten(_Clone.Werkzeugdaten.Length)
            _Clone.Werkzeugdaten(_Clone.Werkzeugdaten.Length - 1) = _Werkzeugdaten.Clone()
        Next

        'Etikettendaten duplizieren
        For Each _Etikettendaten As CLS_Etikettendaten In Me._Etikettendaten
            ReDim Preserve _Clone.Etikettendaten(_Clone.Etikettendaten.Length)
            _Clone.Etikettendaten(_Clone.Etikettendaten.Length - 1) = _Etikettendaten.Clone()
        Next
        ' Gefiltert is copied too, so a clone keeps the selection state of the original.
        _Clone.Gefiltert = Me._Gefiltert

        Return _Clone

    End Function


    ''' <summary>
    ''' Diese Funktion liest aus einem Teiledaten Node die Daten des Teiles aus
    ''' </summary>
    ''' <param name="XML">Node der ausgelesen werden soll muss Teiledaten sein</param>
    ''' <remarks>Muss immer einen neuen Node feststellen (reentrant)</remarks>
    Public Sub ReadXMLNode(ByVal XML As XmlNode)

        'Alle Parameter mitgegeben (Ebene Teiledaten)
        If Not (XML.Attributes Is Nothing) Then
            ' Every attribute is matched under its German or its English name, and any other name
            ' throws. A Teiledaten element with an extra attribute, such as TeileTyp, is therefore
            ' rejected rather than ignored.
            For Each AttNode As XmlAttribute In XML.Attributes
                Select Case AttNode.Name
                    Case "StabNr", "BarNo"
                        ' Val reads the leading number and ignores the rest, returning 0 for text
                        ' without digits, so "12abc" gives 12 and "abc" gives 0 without an error.
                        ' The Double result is then rounded into the Integer field.
                        _StabNr = Val(AttNode.Value)
                    Case "TeileNr", "PieceNo"
                        _TeileNr = Val(AttNode.Value)
                    Case "FensterNr", "WindowNo"
                        ' The same Val result goes into the Short field, so a window number above
                        ' 32767 overflows here.
                        _FensterNr = Val(AttNode.Value)
                    Case "WagenNr", "CarriageNo"
                        _WagenNr = AttNode.Value.Trim
                    Case "FachNr", "CaseNo"
                        _FachNr = AttNode.Value.Trim
                    Case "Bezeichnung", "Designation"
                        _Bezeichnung = AttNode.Value.Trim
                    Case "Kommentar", "Comment"
                        _Kommentar = AttNode.Value.Trim
                    Case "Kommission", "Commission"
                        _Kommission = AttNode.Value.Trim
                    Case "Position", "Position"
                        _Position = AttNode.Value.Trim
                    Case "Laenge", "Length"
                        _Laenge = XMLVal(AttNode)
                    Case "AnGehrung", "AngleOnCut"
                        _AnGehrung = XMLVal(AttNode)
                    Case "AbGehrung", "AngleOffCut"
                        _AbGehrung = XMLVal(AttNode)
                    Case "Stahlanwahl", "Steel"
                        _Stahlanwahl = Val(AttNode.Value)
                    Case "StahlNr", "SteelNo"
                        ' The StahlNr/SteelNo attribute carries the steel name, and WriteXMLFile
                        ' writes it back under StahlNr.
                        _StahlName = AttNode.Value.Trim
                    Case "Stahllaenge", "SteelLength"
                        _Stahllaenge = XMLVal(AttNode)
                    Case "Barcode", "Barcode"
                        _Barcode = AttNode.Value.Trim
                    Case Else
                        Throw Texte.AsException("[52]Unbekanntes Attribut '{0}' auf XML-Ebene 'Teiledaten'", AttNode.Name)
                End Select
            Next
        End If

        'enthält ChildNodes
        If Not (XML.ChildNodes Is Nothing) Then
            ' Every child node is checked by name, including text, comment and whitespace nodes
            ' such as "#text" or "#comment". Such nodes inside Teiledaten reach Case Else and
            ' throw.
            For Each Node As XmlNode In XML.ChildNodes
                Select Case Node.Name
                    Case "Werkzeugdaten", "ToolData"
                        ' Children are appended to whatever the arrays already hold, so reading a
                        ' second node into the same object keeps the first node's tools and labels
                        ' as well.
                        ReDim Preserve Me._Werkzeugdaten(Me._Werkzeugdaten.Length)
                        Me._Werkzeugdaten(Me._Werkzeugdaten.Length - 1) = New CLS_Werkzeugdaten()
                        Me._Werkzeugdaten(Me._Werkzeugdaten.Length - 1).ReadXMLNode(Node)

                    Case "Etikettendaten", "LabelPrintData"
                        ReDim Preserve Me._Etikettendaten(Me._Etikettendaten.Length)
                        Me._Etikettendaten(Me._Etikettendaten.Length - 1) = New CLS_Etikettendaten()
                        Me._Etikettendaten(Me._Etikettendaten.Length - 1).ReadXMLNode(Node)

                    Case Else

                        Throw Texte.AsException("[53]Unbekannter Node '{0}' auf XML-Ebene 'Teiledaten'", Node.Name)
                End Select
            Next
        End If


    End Sub

    ''' <summary>
    ''' Diese Funktion schreibt die Daten des Teiles in einen Node
    ''' </summary>
    ''' <param name="Writer">Writer in den Geschrieben werden soll</param>
    ''' <remarks>Muss immer einen neuen Node feststellen (reentrant)</remarks>
    Public Sub WriteXMLFile(ByVal Writer As XmlWriter)

        'Node beginnen
        Writer.WriteStartElement("Teiledaten")

        'Alle Parameter ausgeben

        Writer.WriteAttributeString("StabNr", _StabNr)
        ' Integers are turned into attribute text by implicit conversion, while the doubles below
        ' go through XML_ValueString. Only German attribute names are written, which ReadXMLNode
        ' accepts; TeileTyp and Gefiltert are not written at all.
        Writer.WriteAttributeString("TeileNr", _TeileNr)
        ' WriteFensterNr is a constant True, so this attribute is always written; ReadXMLNode
        ' accepts files with or without it.
        If WriteFensterNr Then Writer.WriteAttributeString("FensterNr", _FensterNr)
        Writer.WriteAttributeString("WagenNr", _WagenNr)
        Writer.WriteAttributeString("FachNr", _FachNr)
        Writer.WriteAttributeString("Bezeichnung", _Bezeichnung)
        Writer.WriteAttributeString("Kommentar", _Kommentar)
        Writer.WriteAttributeString("Kommission", _Kommission)
        Writer.WriteAttributeString("Position", _Position)
        Writer.WriteAttributeString("Laenge", XML_ValueString(_Laenge))
        Writer.WriteAttributeString("AnGehrung", XML_ValueString(_AnGehrung))
        Writer.WriteAttributeString("AbGehrung", XML_ValueString(_AbGehrung))
        Writer.WriteAttributeString("Stahlanwahl", _Stahlanwahl)
        Writer.WriteAttributeString("StahlNr", _StahlName)
        Writer.WriteAttributeString("Stahllaenge", XML_ValueString(_Stahllaenge))
        Writer.WriteAttributeString("Barcode", _Barcode)
        'Kindnodes ausgeben
        'Etikettendaten
        If Not _Etikettendaten Is Nothing AndAlso _Etikettendaten.Length > 0 Then
            ' Labels are written before tools, while ToTreeview lists tools first; ReadXMLNode
            ' accepts the children in any order.
            For Z As Integer = 0 To _Etikettendaten.Length - 1
                _Etikettendaten(Z).WriteXMLFile(Writer)
            Next
        End If
        'Werkzeugdaten
        For Z As Integer = 0 To _Werkzeugdaten.Length - 1
            _Werkzeugdaten(Z).WriteXMLFile(Writer)
        Next

        'Ende
        Writer.WriteEndElement()


    End Sub

    ''' <summary>
    ''' Diese Funktion fügt Anzuzeigende Parameter in die Treeview ein
    ''' </summary>
    ''' <param name="TN">TreeNode in dem Werte eingefügt werden sollen</param>
    ''' <remarks>Muss immer einen neuen Node feststellen (reentrant)</remarks>
    Public Sub ToTreeview(ByRef TN As TreeNode, ByVal ShowLevel As CLS_Datei.E_TreeviewShowLevel)

        'Werkzeug erzeugen
        Dim _Treeview As New TreeNode("Teiledaten")

        'Parameter auslesen
        _Treeview.Nodes.Add(GetNodeName("StabNr", _StabNr))
        _Treeview.Nodes.Add(GetNodeName("TeileNr", _TeileNr))
        _Treeview.Nodes.Add(GetNodeName("FensterNr", _FensterNr))
        _Treeview.Nodes.Add(GetNodeName("WagenNr", _WagenNr))
        _Treeview.Nodes.Add(GetNodeName("FachNr", _FachNr))
        _Treeview.Nodes.Add(GetNodeName("Bezeichnung", _Bezeichnung))
        _Treeview.Nodes.Add(GetNodeName("Kommentar", _Kommentar))
        _Treeview.Nodes.Add(GetNodeName("Kommission", _Kommission))
        _Treeview.Nodes.Add(GetNodeName("Position", _Position))
        _Treeview.Nodes.Add(GetNodeName("TeileTyp", _TeileTyp))
        _Treeview.Nodes.Add(GetNodeName("Laenge", _Laenge))
        _Treeview.Nodes.Add(GetNodeName("AnGehrung", _AnGehrung))
        _Treeview.Nodes.Add(GetNodeName("AbGehrung", _AbGehrung))
        _Treeview.Nodes.Add(GetNodeName("Stahlanwahl", _Stahlanwahl))
        _Treeview.Nodes.Add(GetNodeName("StahlNr", _StahlName))
        _Treeview.Nodes.Add(GetNodeName("Stahllaenge", _Stahllaenge))
        _Treeview.Nodes.Add(GetNodeName("Barcode", _Barcode))

        'ChildNodes
        For Each _Werkzeugdaten As CLS_Werkzeugdaten In Me._Werkzeugdaten
            ' ShowLevel is not applied to this node's own field entries; it is only passed on to
            ' the children.
            _Werkzeugdaten.ToTreeview(_Treeview, ShowLevel)
        Next
        For Each _Etikettendaten As CLS_Etikettendaten In Me._Etikettendaten
            _Etikettendaten.ToTreeview(_Treeview, ShowLevel)
        Next
        ' The subtree is attached to TN only after all fields and children have been added to it.
        TN.Nodes.Add(_Treeview)


    End Sub


    ''' <remarks>Das Ergebnis ist: Name x Anzahl</remarks>
    Public Function toBeladeListe(ByRef TN As TreeNode) As Integer
        ' Only the ProfilBearb steps of the first tool entry are reported. Each step's BNr becomes
        ' a dictionary key with its count, one child node per key is added under a new part node,
        ' and the total step count is returned. For example, BNr 5, 5, 12 gives "2 x WB5" and "1 x
        ' WB12" and returns 3.
        Dim TeilNode As TreeNode
        Dim Bearbnode As TreeNode
        Dim TeileBearbeitungsListe As New Dictionary(Of String, Integer)
        Dim i As Integer = 0
        Dim AnzBearbeitungen As Integer

        If _Werkzeugdaten.Length >= 1 AndAlso _Werkzeugdaten(0).ProfilBearb IsNot Nothing Then
            i = _Werkzeugdaten(0).ProfilBearb.Length
            ' AnzBearbeitungen starts at 0 and is only added to here, so the return value equals
            ' i. With no tool entry or no ProfilBearb array, both stay 0 and the part node shows
            ' "Anzahl Bearbeitungen: 0" with no children.
            AnzBearbeitungen += i
            'korrektur kopiert aus loaddatei
            For Each ProfilBearb As CLS_ProfilBearb In _Werkzeugdaten(0).ProfilBearb
                If ProfilBearb.BNr = 117 Then 'WB117 = Sonderfall
                    ProfilBearb.BNr = 117
                End If
                If TeileBearbeitungsListe.ContainsKey(ProfilBearb.BNr) Then
                    TeileBearbeitungsListe(ProfilBearb.BNr) += 1
                Else
                    TeileBearbeitungsListe(ProfilBearb.BNr) = 1
                End If

            Next
        End If
        TeilNode = TN.Nodes.Add(String.Format("TeileNr: {0} {1}mm   Anzahl Bearbeitungen: {2}", _TeileNr, _Laenge, i))
        TeilNode.ImageIndex = 2
        TeilNode.SelectedImageIndex = TeilNode.ImageIndex
        ' Tag holds the part object itself, whereas ToSelectTreeview stores only TeileNr in Tag,
        ' so a handler must know which tree a node came from.
        TeilNode.Tag = Me

        For Each WB In TeileBearbeitungsListe
            ' {1} is the count and {0} the BNr, so key 12 with count 3 reads "3 x WB12".
            Bearbnode = TeilNode.Nodes.Add(String.Format("{1} x WB{0}", WB.Key, WB.Value))
            Bearbnode.ImageIndex = 1

        Next

        Return AnzBearbeitungen
    End Function

    ''' <summary>
    ''' Diese Funktion trägt ein Teiledaten Objekt in den Treeview ein, dass als Eintrag aufgelistet werden kann
    ''' </summary>
    Public Sub ToSelectTreeview(ByRef TN As TreeNode)

        ' The placeholders are out of order: {0} is TeileNr, {3} Kommission, {1} Position and {2}
        ' Laenge, so the text reads number, commission, position, length.
        Dim _TreeNode As New TreeNode(Texte.AsString("Teil Nr: {0} Kom. ""{3}"" Pos: {1} Länge: {2}", _TeileNr, _Position, _Laenge, _Kommission))
        ' The checkbox mirrors Gefiltert, which starts True and is read or written by no XML or
        ' database method. Tag carries only the part number, for looking the part up again.
        _TreeNode.Checked = _Gefiltert
        _TreeNode.Tag = _TeileNr

        TN.Nodes.Add(_TreeNode)

    End Sub

#Region "ProgMDB"

    ''' <summary>
    ''' Laßt Daten aus der Programm MDB Lesen
    ''' </summary>
    ''' <param name="Filename">Pfad der DB</param>
    ''' <param name="Machine">BRALANOR/SZA</param>
    Public Sub GetTeilFromProgMDB(ByVal Filename As String, ByVal Machine As E_MachineID, _
                              ByVal _Losname As String, ByVal _Teilenummer As Integer, _
                              ByRef Profilname As String, ByRef Profilfarbe As String)

        ' Only BRALANOR databases are read here, so the SZA branch in ReadProgMDB is reached only from
        ' other callers.
        If Machine <> E_MachineID.BRALANOR Then Throw Texte.AsException("Falsche maschinen ID GetTeilFromProgMDB")


        Dim conn As OleDbConnection = Nothing  'Datenbankverbindung
        Dim connstring As String               'Connection String
        Dim strsql As String                   'Abfrage
        Dim cmd As OleDbCommand                'Commando zum Ausführen auf der DB
        Dim reader As OleDbDataReader = Nothing 'Reader

        'Connection aufbauen
        connstring = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Filename)
        conn = New OleDbConnection(connstring)
        conn.Open()

        strsql = "SELECT TeileDaten.*, StabDaten.Bezeichnung, StabDaten.Kommentar, TeileDaten.Kommentar, StabDaten.ProfilName, StabDaten.ProfilFarbe"
        strsql &= " FROM (LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName) INNER JOIN TeileDaten ON (StabDaten.StabNr = TeileDaten.StabNr) AND (StabDaten.LosName = TeileDaten.LosName)"
        ' The ? placeholders are positional in OLE DB, so the parameters must be added in this
        ' order, LosName then TeileNr; their names play no part in matching.
        strsql &= " WHERE (((TeileDaten.LosName)=?) AND ((TeileDaten.TeileNr)=?));"

        'Command erzeugen und ausfüllen 
        cmd = New OleDbCommand(strsql, conn)
        ' A Nothing lot name is sent as an empty string.
        cmd.Parameters.AddWithValue("@LosName", If(_Losname, ""))
        cmd.Parameters.AddWithValue("@TeileNr", _Teilenummer)

        ' Everything from the reader on is inside Try, so the Finally block closes the reader,
        ' disposes the command and closes the connection whether the row is found, missing or
        ' fails to load.
        Try
            'Reader ausführen
            reader = cmd.ExecuteReader
            ' Only the first matching row is used. When there is none, the method throws and the
            ' ByRef profile name and colour keep the caller's values.
            If reader.Read Then
                ReadProgMDB(conn, reader, Machine)
                ' The profile values come from StabDaten and are handed back to the caller instead
                ' of being stored on the part.
                FormatedDataReader(reader, "StabDaten.ProfilName", Profilname)
                FormatedDataReader(reader, "ProfilFarbe", Profilfarbe)
            Else
                Throw Texte.AsException("Fehler beim lesen eines Teils : Los:{0} Teil:{1}", _Losname, _Teilenummer)
            End If
        Finally
            'Wegräumen
            If reader IsNot Nothing Then reader.Close()
            cmd.Dispose()
            conn.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Diese Funktion liest aus einem DataReader die Daten des Teiles aus
    ''' </summary>
    ''' <param name="conn">Verbindung</param> 
    ''' <param name="dr">DataReader</param>
    Public Sub ReadProgMDB(ByVal conn As OleDbConnection, ByVal dr As OleDbDataReader, ByVal Machine As E_MachineID)

        ' dr must already be positioned on a row by Read, as GetTeilFromProgMDB does; fields are
        ' filled from the columns of that current row.
        FormatedDataReader(dr, "StabNr", _StabNr)
        FormatedDataReader(dr, "TeileNR", _TeileNr)
        FormatedDataReader(dr, "FachNR", _FachNr)
        FormatedDataReader(dr, "Kommission", _Kommission)
        FormatedDataReader(dr, "Position", _Position)
        FormatedDataReader(dr, "TeileLaenge", _Laenge)
        FormatedDataReader(dr, "Stahlanwahl", _Stahlanwahl)
        FormatedDataReader(dr, "StahlLaenge", _Stahllaenge)
        FormatedDataReader(dr, "Barcode", _Barcode)

        ' The SZA layout differs: the carriage number comes from FachWagenNr and the steel name
        ' from Stahlnummer. Bezeichnung, Kommentar and FensterNr are not read on this path, so
        ' they keep their previous values.
        If Machine = E_MachineID.SZA Then
            FormatedDataReader(dr, "FachWagenNr", _WagenNr)
            ' The angles pass through Integer locals, so on the SZA path the Double angle fields
            ' receive whole numbers. The locals shadow the fields, which is why the assignments
            ' below need Me.
            Dim _AnGehrung As Integer
            Dim _AbGehrung As Integer
            FormatedDataReader(dr, "AnGehrung", _AnGehrung)
            Me._AnGehrung = _AnGehrung
            FormatedDataReader(dr, "AbGehrung", _AbGehrung)
            Me._AbGehrung = _AbGehrung
            FormatedDataReader(dr, "Stahlnummer", _StahlName)
        Else
            FormatedDataReader(dr, "StahlNr", _StahlName)
            FormatedDataReader(dr, "AnGehrung", _AnGehrung)
            FormatedDataReader(dr, "AbGehrung", _AbGehrung)

            FormatedDataReader(dr, "Teiledaten.Bezeichnung", _Bezeichnung)
            FormatedDataReader(dr, "Teiledaten.Kommentar", _Kommentar)
            FormatedDataReader(dr, "WagenNr", _WagenNr)
            FormatedDataReader(dr, "Fensternr", _FensterNr)
        End If
    End Sub
    ''' <summary>
    ''' Schreibt die Teiledaten in die Programm MDB
    ''' </summary>
    ''' <param name="conn">Verbindung zur Programm MDB</param>
    ''' <param name="Losname">Name des Loses</param>
    ''' <returns>Wenn Fehler aufgetreten sind die Fehlermeldung ansonsten nothing</returns>
    Function WriteProgMdb(ByVal conn As OleDbConnection, ByVal Losname As String, ByVal Flags As CLS_Datei.S_WriteProgMdbFlags) As String
        'Vorbelegung des Rückgabestrings
        Dim reString As String = Nothing
        'Standartcommand
        Dim cmd As OleDbCommand
        Dim sql As CLS_SQLStringBuilder

        ' Any exception, including one thrown inside a child write, becomes a message naming this
        ' class instead of propagating, so callers must check the returned string.
        Try

            ' Below the Teile write level nothing is written, not even tools or labels, and
            ' Nothing is returned as success.
            If Flags.Level < CLS_Datei.E_WriteLevel.Teile Then Return reString

            'Connections
            sql = New CLS_SQLStringBuilder
            ' Each pair adds a column and its value to one INSERT into Teiledaten; TeileTyp and
            ' Gefiltert are not among them.
            sql.AddValueParameter("LosName", Losname)
            sql.AddValueParameter("StabNr", _StabNr)
            sql.AddValueParameter("TeileNR", _TeileNr)
            sql.AddValueParameter("FachNR", _FachNr)
            sql.AddValueParameter("Kommission", _Kommission)
            sql.AddValueParameter("[Position]", _Position)
            sql.AddValueParameter("TeileLaenge", _Laenge)
            sql.AddValueParameter("Barcode", _Barcode)
            sql.AddValueParameter("FensterNr", _FensterNr)
            sql.AddValueParameter("Bezeichnung", _Bezeichnung)
            sql.AddValueParameter("Kommentar", _Kommentar)
            sql.AddValueParameter("AnGehrung", _AnGehrung)
            sql.AddValueParameter("AbGehrung", _AbGehrung)
            sql.AddValueParameter("WagenNr", _WagenNr)
            sql.AddValueParameter("Stahlnr", _StahlName)
            sql.AddValueParameter("StahlLaenge", _Stahllaenge)
            sql.AddValueParameter("Stahlanwahl", _Stahlanwahl)

            'ausführen
            cmd = New OleDbCommand(sql.GetInsertString("Teiledaten"), conn)
            ' The part row is inserted before any child row. Nothing here removes it again if a
            ' later child write reports an error.
            cmd.Parameters.AddRange(sql.Parameters)
            cmd.ExecuteNonQuery()

            'wegräumen
            sql.Clear()
            cmd.Dispose()

            ' Children are written in array order, and the first non-Nothing message is returned
            ' at once, so the remaining tools and labels are skipped. Tools receive the bar and
            ' part numbers, while labels receive only the lot name.
            If Not _Werkzeugdaten Is Nothing AndAlso _Werkzeugdaten.Length > 0 Then
                For Z As Integer = 0 To _Werkzeugdaten.Length - 1
                    reString = _Werkzeugdaten(Z).WriteProgMdb(conn, Losname, _StabNr, _TeileNr, Flags)
                    If Not (reString Is Nothing) Then Return reString
                Next
            End If
            If Not _Etikettendaten Is Nothing AndAlso _Etikettendaten.Length > 0 Then
                For Z As Integer = 0 To _Etikettendaten.Length - 1
                    reString = _Etikettendaten(Z).WriteProgMdb(conn, Losname, Flags)
                    If Not (reString Is Nothing) Then Return reString
                Next
            End If

        Catch ex As Exception
            'Fehler

            Return Texte.AsString("Fehler beim schreiben von Fertigungsdaten in die Prog.MDB(Ebene:{0}, Msg:{1}", Me.GetType.Name, ex.Message)
        End Try


        'Alles OK
        Return reString


    End Function
#End Region

#Region "Status setzen"
    ''' <summary>
    ''' Setzt das Teil auf fertig
    ''' </summary>
    Sub TeilFertigMelden(ByVal conn As OleDbConnection, ByVal Losname As String)

        Dim sql As CLS_SQLStringBuilder
        Dim cmd As OleDbCommand

        sql = New CLS_SQLStringBuilder
        ' Rows are matched by lot name and part number only, so every Teiledaten row of this lot
        ' with the same TeileNr gets the timestamp, whatever its StabNr. Unlike in WriteProgMdb,
        ' errors are not caught here and reach the caller.
        sql.AddWhereParameter("LosName", Losname)
        sql.AddWhereParameter("TeileNr", TeileNr)
        ' Fertig receives the current local time.
        sql.AddValueParameter("Fertig", Date.Now)

        'ausführen
        cmd = New OleDbCommand(sql.GetUpdateString("Teiledaten"), conn)
        cmd.Parameters.AddRange(sql.Parameters)
        cmd.ExecuteNonQuery()

        'wegräumen
        sql.Clear()
        cmd.Dispose()
    End Sub
#End Region

#Region "Zuweisung von Bearbeitungsschritten"
    ''' <summary>
    ''' Diese Funktion legt einen Bearbeitungsschritt für dieses Teil an
    ''' </summary>
    ''' <param name="Bearb">Bearbeitungsschritt</param>
    Public Sub AddBearbeitung(ByVal Bearb As CLS_ProfilBearb)
        'Werkzeugdaten Eintrag anlegen
        If _Werkzeugdaten Is Nothing OrElse _Werkzeugdaten.Length = 0 Then
            ' ReDim Preserve with upper bound 0 gives an array with one slot. ReDim to -1 then
            ' gives a zero-length ProfilBearb array, so the Length read below is 0.
            ReDim Preserve _Werkzeugdaten(0)
            _Werkzeugdaten(0) = New CLS_Werkzeugdaten
            With _Werkzeugdaten(0)
                'Profilbearbeitungsfeld anlegen
                ReDim Preserve .ProfilBearb(-1)
            End With
        End If

        'Bearbeitungsschritt anlegen
        With _Werkzeugdaten(0)
            'Profilbearbeitungsfeld anlegen
            ReDim Preserve .ProfilBearb(_Werkzeugdaten(0).ProfilBearb.Length)
            ' The step is appended to the first tool entry only, and storing Bearb.Clone keeps
            ' later changes to the caller's object out of this part. An existing first entry must
            ' already have a ProfilBearb array, since its Length is read without a check.
            _Werkzeugdaten(0).ProfilBearb(_Werkzeugdaten(0).ProfilBearb.Length - 1) = Bearb.Clone
        End With
    End Sub

#End Region
#Region "Zuweisung von Barcode"

    Sub AddTeileNummerZuBarcode()
        ' Val turns the part number into a Double for the "0000" format, which pads to at least
        ' four digits: barcode "AB" with part 7 becomes "AB0007", and part 12345 adds "12345".
        ' Each call appends again, so calling this twice repeats the number.
        _Barcode &= String.Format("{0:0000}", Val(_TeileNr))

    End Sub
#End Region
#Region "Labelscript xml"

    ''' <summary>
    ''' Schreibt die Teiledaten als Elemente für das Labelscript
    ''' </summary>
    Public Sub GetXMLString(ByRef writer As XmlWriter, ByVal Losname As String)


        ' Element names come from Settings, and values are converted to text implicitly, so Laenge
        ' and the angles do not pass through XML_ValueString as they do in WriteXMLFile.
        writer.WriteElementString(Settings.QUAMEVEX_TD_Losname, Losname)
        writer.WriteElementString(Settings.QUAMEVEX_TD_Kommision, Kommission)
        writer.WriteElementString(Settings.QUAMEVEX_TD_Barcode, Barcode)
        writer.WriteElementString(Settings.QUAMEVEX_TD_Position, Position)
        writer.WriteElementString(Settings.QUAMEVEX_TD_StabNr, StabNr)
        writer.WriteElementString(Settings.QUAMEVEX_TD_TeileNr, TeileNr)
        writer.WriteElementString(Settings.QUAMEVEX_TD_TeileLaenge, Laenge) 'Laenge mit übergeben müssen manchmal gedrehte Teile sein
        If Stahlanwahl = 1 Then 'nur wenn auch Stahl am SZA geholt werden soll
            'XX.Xmm XX mit Vorkommastellen die nach unten hin gerundet wurden
            Dim Tokens() As String = {Math.Floor(Stahllaenge), StahlName}
            Dim match As System.Text.RegularExpressions.Match
            Dim R As System.Text.RegularExpressions.Regex


            'Aus string +2 Vorkommastellen bilden
            R = New System.Text.RegularExpressions.Regex(Settings.StahlanzeigeRegexp0)
            ' If the configured pattern matches, only the matched text replaces the token;
            ' otherwise the full token is kept. The same holds for the name below.
            match = R.Match(Tokens(0))
            If match.Success Then
                Tokens(0) = match.Value
            End If

            R = New System.Text.RegularExpressions.Regex(Settings.StahlanzeigeRegexp1)
            match = R.Match(Tokens(1))
            If match.Success Then
                Tokens(1) = match.Value
            End If

            ' StahlanzeigeFormatstring receives the length as {0} and the name as {1}.
            writer.WriteElementString(Settings.QUAMEVEX_TD_Stahlanzeige, String.Format(Settings.StahlanzeigeFormatstring, Tokens(0), Tokens(1)))
        Else
            ' Any Stahlanwahl other than 1 still writes this element, but empty, so the element is
            ' present in both cases.
            writer.WriteElementString(Settings.QUAMEVEX_TD_Stahlanzeige, "")
        End If
        writer.WriteElementString(Settings.QUAMEVEX_TD_Stahlanwahl, Stahlanwahl)
        ' istRest and istAbfall are written as "False" for every part.
        writer.WriteElementString(Settings.QUAMEVEX_TD_istRest, False.ToString)
        writer.WriteElementString(Settings.QUAMEVEX_TD_istAbfall, False.ToString)
        writer.WriteElementString(Settings.QUAMEVEX_TD_Anschnitt, AnGehrung)
        writer.WriteElementString(Settings.QUAMEVEX_TD_Abschnitt, AbGehrung)
        For Each werkzeugdaten As CLS_Werkzeugdaten In Me._Werkzeugdaten
            ' Each tool entry then appends its own elements to the same writer, after all of the
            ' part's elements.
            werkzeugdaten.GetXMLString(writer)
        Next
    End Sub
#End Region
#End Region

End Class
