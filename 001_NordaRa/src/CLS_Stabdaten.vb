' Models one bar of a production lot: its raw length, profile, offcut fields and an array of part
' records (CLS_Teiledaten). It moves that data between XML, the program's OleDb database, WinForms
' tree views and an XML buffer stream. ReadXMLNode and ReadProgMDB fill the bar's fields and then
' append parts, and each part reads its own data; WriteXMLFile and WriteProgMdb write the bar
' first and then hand the writer or connection to each part in array order. BerechneStab adds up
' part lengths and cut allowances into a minimum length and splits what is left into Rest entries,
' which GetXMLString emits after the parts in Stab mode. The Gefiltert flags of the bar and its
' parts are kept in step with the select tree view's checkboxes by UpdateSelectTreeview, and
' CloneGefiltert keeps only the flagged parts.
Imports System
Imports System.Xml
Imports TwinCAT.Ads
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Data.OleDb
Imports System.Collections.Generic

''' <summary>
''' One bar. It is serializable, clones deeply through Clone, and sorts through CompareTo using the
''' global mode Mod_Main.StabSortModeRohlaenge.
''' </summary>
<Serializable()> Public Class CLS_Stabdaten
    Implements ICloneable
    Implements IComparable

#Region "Variablendeklaration"

    ''' <summary>
    ''' Lot key from LosNamen.ID. ReadProgMDB's second query uses it, together with the bar number,
    ''' to load the parts.
    ''' </summary>
    Private _LosID As Integer = 0
    Private _Losname As String
    Private _StabID As Integer = 0
    Private _StabNr As Integer = 0
    ''' <summary>
    ''' Stays at 6000.0 until XML or the database provides a value.
    ''' </summary>
    Private _Rohlaenge As Double = 6000.0
    Private _Laufbahn As Short = 1 'Laufbahn beschreibt die Nummer der Optimierung. Gehören Stäbe in eine Optimierung, so erhalten sie die gleiche Nummer.
    Private _Bezeichnung As String = ""
    Private _Kommentar As String = ""
    Private _ProfilName As String = ""
    Private _Profilfarbe As String = ""
    Private _Restelaenge As Double = 0.0
    ''' <summary>
    ''' Byte range 0–255. The SZA database path reads a 16-bit value and narrows it with CByte,
    ''' which throws for values outside that range.
    ''' </summary>
    Private _Restekennung As Byte = 0
    Private _ResteTeileNr As Integer = 0
    Private _ProfilHoehe As Double = 80.0
    Private _ProfilBreite As Double = 80.0
    Private _Stueckzahl As Short = 0
    ''' <summary>
    ''' -1 until read. It is written to XML and the database only when
    ''' Settings.ResteVerwaltenUndOptimieren is on, so reading a file without the attribute leaves
    ''' -1.
    ''' </summary>
    Private _ResteID As Integer = -1
    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so every Length check and ReDim Preserve
    ''' append works on a fresh bar.
    ''' </summary>
    Private _Teiledaten() As CLS_Teiledaten = {}
    ''' <summary>
    ''' Set only by BerechneStab, as the floored sum of part lengths plus cut allowances. It is 0
    ''' until BerechneStab is first called.
    ''' </summary>
    Private _MindestLaengeDesStabes As Double
    ''' <summary>
    ''' Rebuilt by BerechneStab on each call and emitted by GetXMLString in Stab mode.
    ''' </summary>
    Private _Rest As New List(Of CLS_Stabdaten_Rest)
    ''' <summary>
    ''' Counts only the Rest entries created with True as the first constructor argument, not every
    ''' entry in _Rest.
    ''' </summary>
    Private _AnzahlReste As Integer
    ''' <summary>
    ''' True by default, so a new bar starts out selected in the select tree view.
    ''' </summary>
    Private _Gefiltert As Boolean = True
    Private _hatStahl As Boolean = False

#End Region
#Region "Propertises"

    ''' <summary>
    ''' Read-only because BerechneStab computes the value. It is stale until BerechneStab runs again
    ''' after parts change.
    ''' </summary>
    ReadOnly Property AnzahlReste() As Integer
        Get
            Return _AnzahlReste

        End Get
    End Property

    ReadOnly Property MindestLaengeDesStabes() As Double
        Get
            Return _MindestLaengeDesStabes

        End Get
    End Property

    Property StabID() As Integer
        Get
            Return Me._StabID
        End Get
        Set(ByVal Value As Integer)
            Me._StabID = Value
        End Set
    End Property

    Property StabNr() As Integer
        Get
            Return Me._StabNr
        End Get
        Set(ByVal Value As Integer)
            Me._StabNr = Value
        End Set
    End Property

    Property Rohlaenge() As Double
        Get
            Return Me._Rohlaenge
        End Get
        Set(ByVal Value As Double)
            Me._Rohlaenge = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as Integer while the field is Short. The setter narrows the value and throws
    ''' OverflowException outside -32768..32767.
    ''' </summary>
    Property Laufbahn() As Integer
        Get
            Return Me._Laufbahn
        End Get
        Set(ByVal Value As Integer)
            Me._Laufbahn = Value
        End Set
    End Property

    Property Bezeichnung() As String
        Get
            Return Me._Bezeichnung
        End Get
        Set(ByVal Value As String)
            Me._Bezeichnung = Value
        End Set
    End Property

    Property Kommentar() As String
        Get
            Return Me._Kommentar
        End Get
        Set(ByVal Value As String)
            Me._Kommentar = Value
        End Set
    End Property

    Property ProfilName() As String
        Get
            Return Me._ProfilName
        End Get
        Set(ByVal Value As String)
            Me._ProfilName = Value
        End Set
    End Property

    Property Profilfarbe() As String
        Get
            Return Me._Profilfarbe
        End Get
        Set(ByVal Value As String)
            Me._Profilfarbe = Value
        End Set
    End Property

    Property Restelaenge() As Double
        Get
            Return Me._Restelaenge
        End Get
        Set(ByVal Value As Double)
            Me._Restelaenge = Value
        End Set
    End Property

    Property Restekennung() As Byte
        Get
            Return Me._Restekennung
        End Get
        Set(ByVal Value As Byte)
            Me._Restekennung = Value
        End Set
    End Property

    Property ResteTeileNr() As Integer
        Get
            Return Me._ResteTeileNr
        End Get
        Set(ByVal Value As Integer)
            Me._ResteTeileNr = Value
        End Set
    End Property

    Property ProfilHoehe() As Double
        Get
            Return Me._ProfilHoehe
        End Get
        Set(ByVal Value As Double)
            Me._ProfilHoehe = Value
        End Set
    End Property

    Property ProfilBreite() As Double
        Get
            Return Me._ProfilBreite
        End Get
        Set(ByVal Value As Double)
            Me._ProfilBreite = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the caller's array itself, so both sides share it. Code here calls Length
    ''' on it, so it must not be set to Nothing.
    ''' </summary>
    Property Teiledaten() As CLS_Teiledaten()
        Get
            Return Me._Teiledaten
        End Get
        Set(ByVal Value As CLS_Teiledaten())
            Me._Teiledaten = Value
        End Set
    End Property

    Property LosID() As Integer
        Get
            Return Me._LosID
        End Get
        Set(ByVal Value As Integer)
            Me._LosID = Value
        End Set
    End Property

    Property Gefiltert() As Boolean
        Get
            Return Me._Gefiltert
        End Get
        Set(ByVal Value As Boolean)
            Me._Gefiltert = Value
        End Set
    End Property

    Property Stueckzahl() As Int16
        Get
            Return Me._Stueckzahl
        End Get
        Set(ByVal Value As Int16)
            Me._Stueckzahl = Value
        End Set
    End Property

    Property ResteID() As Integer
        Get
            Return Me._ResteID
        End Get
        Set(ByVal Value As Integer)
            Me._ResteID = Value
        End Set
    End Property

    Property hatStahl() As Boolean
        Get
            Return Me._hatStahl
        End Get
        Set(ByVal Value As Boolean)
            Me._hatStahl = Value
        End Set
    End Property

    Property Losname() As String
        Get
            Return Me._Losname
        End Get
        Set(ByVal Value As String)
            Me._Losname = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores the list reference, not a copy. The next BerechneStab call clears and refills
    ''' whatever list is set here.
    ''' </summary>
    Property Rest() As List(Of CLS_Stabdaten_Rest)
        Get
            Return Me._Rest
        End Get
        Set(ByVal value As List(Of CLS_Stabdaten_Rest))
            Me._Rest = value
        End Set
    End Property

#End Region
#Region "Methoden"

    ''' <summary>
    ''' Copies every field except the results of BerechneStab (Rest, AnzahlReste,
    ''' MindestLaengeDesStabes). Call BerechneStab on the copy before using those.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Override der Cloningschnittstelle.

        ' Anlegen eines neuen Objektes...
        Dim TMP As New CLS_Stabdaten
        TMP.LosID = Me._LosID
        TMP.Losname = Me._Losname
        TMP.StabID = Me._StabID
        TMP.StabNr = Me._StabNr
        TMP.Rohlaenge = Me._Rohlaenge
        TMP.Laufbahn = Me._Laufbahn
        TMP.Bezeichnung = Me._Bezeichnung
        TMP.Kommentar = Me._Kommentar
        TMP.ProfilName = Me._ProfilName
        TMP.Profilfarbe = Me._Profilfarbe
        TMP.Restelaenge = Me._Restelaenge
        TMP.Restekennung = Me._Restekennung
        TMP.ResteTeileNr = Me._ResteTeileNr
        TMP.ProfilHoehe = Me._ProfilHoehe
        TMP.ProfilBreite = Me._ProfilBreite
        TMP.Stueckzahl = Me._Stueckzahl
        TMP.ResteID = Me._ResteID

        ' An upper bound of Length - 1 sizes the copy to the source. With 3 parts the bound is 2;
        ' with no parts the bound is -1, which gives an empty array.
        ReDim Preserve TMP.Teiledaten(Me._Teiledaten.Length - 1)
        For i As Integer = 0 To Me._Teiledaten.Length - 1
            ' Each slot gets the part's own Clone result instead of the shared reference, so
            ' editing the copy's parts leaves the original bar's parts as they are.
            TMP.Teiledaten(i) = CType(Me._Teiledaten(i).Clone, CLS_Teiledaten)
        Next i

        TMP.Gefiltert = Me._Gefiltert
        TMP.hatStahl = Me._hatStahl

        ' und Rückgabe des neuen Objektes
        Return TMP
    End Function

    ''' <summary>
    ''' Copies the bar fields but only the parts whose Gefiltert is True, in their original order.
    ''' For example, flags T, F, T, F give a copy with parts 1 and 3.
    ''' </summary>
    Public Function CloneGefiltert() As CLS_Stabdaten
        ' Anlegen eines neuen Objektes...
        Dim TMP As New CLS_Stabdaten
        TMP.LosID = Me._LosID
        TMP.Losname = Me._Losname
        TMP.StabID = Me._StabID
        TMP.StabNr = Me._StabNr
        TMP.Rohlaenge = Me._Rohlaenge
        TMP.Laufbahn = Me._Laufbahn
        TMP.Bezeichnung = Me._Bezeichnung
        TMP.Kommentar = Me._Kommentar
        TMP.ProfilName = Me._ProfilName
        TMP.Profilfarbe = Me._Profilfarbe
        TMP.Restelaenge = Me._Restelaenge
        TMP.Restekennung = Me._Restekennung
        TMP.ResteTeileNr = Me._ResteTeileNr
        TMP.ProfilHoehe = Me._ProfilHoehe
        TMP.ProfilBreite = Me._ProfilBreite
        TMP.ResteID = Me._ResteID

        For Each Teil As CLS_Teiledaten In Me._Teiledaten
            If Teil.Gefiltert Then
                ' Grows the copy's array by one slot per kept part: Length 0 becomes upper bound
                ' 0, which is one element, and the kept part fills the new last slot.
                ReDim Preserve TMP.Teiledaten(TMP.Teiledaten.Length)
                TMP.Teiledaten(TMP.Teiledaten.Length - 1) = CType(Teil.Clone, CLS_Teiledaten)
            End If
        Next

        TMP.Gefiltert = Me._Gefiltert

        ' und Rückgabe des neuen Objektes
        Return TMP
    End Function


    ''' <summary>
    ''' Reads a "Stabdaten" element. German and English attribute names map to the same field, and
    ''' parts are appended to the existing array, so calling this twice on one bar accumulates
    ''' parts.
    ''' </summary>
    Sub ReadXMLNode(ByVal XML As XmlNode)
        ' All attributes are handled before any child node, so _StabNr is final by the time the
        ' parts below copy it.
        If Not XML.Attributes Is Nothing Then
            For Each Att As XmlAttribute In XML.Attributes
                Select Case Att.Name
                    Case "Name"
                        Me._Losname = Att.Value.Trim

                    Case "StabNr", "BarNo"
                        ' Val parses the leading number and ignores trailing text, for example
                        ' "12abc" gives 12 and non-numeric text gives 0. CInt then rounds.
                        Me._StabNr = CInt(Microsoft.VisualBasic.Val(Att.Value))

                    Case "Rohlaenge", "BarLength"
                        Me._Rohlaenge = XMLVal(Att)

                    Case "Laufbahn", "Course"
                        Me._Laufbahn = CShort(Microsoft.VisualBasic.Val(Att.Value))

                    Case "Bezeichnung", "Designation"
                        Me._Bezeichnung = Att.Value.Trim

                    Case "Kommentar", "Comment"
                        Me._Kommentar = Att.Value.Trim

                    Case "ProfilName", "ProfileName"
                        Me._ProfilName = Att.Value.Trim

                    Case "Farbe", "Color"
                        Me._Profilfarbe = Att.Value.Trim

                    Case "Restelaenge", "RestLength"
                        Me._Restelaenge = XMLVal(Att)

                    Case "Restekennung", "RestCode"
                        ' CByte throws OverflowException for values below 0 or above 255, which
                        ' aborts the whole read.
                        Me._Restekennung = CByte(Microsoft.VisualBasic.Val(Att.Value))

                    Case "ResteTeileNr", "RestPieceNo"
                        Me._ResteTeileNr = CInt(Microsoft.VisualBasic.Val(Att.Value))

                    Case "ProfilHoehe", "ProfileHeight"
                        Me._ProfilHoehe = XMLVal(Att)

                    Case "ProfilBreite", "ProfileWidth"
                        Me._ProfilBreite = XMLVal(Att)

                    Case "Stueckzahl", "PieceCount"
                        ' CShort throws if the parsed count is outside the Short range.
                        Me._Stueckzahl = CShort(XMLVal(Att))

                    Case "ResteID", "RestID"
                        Me._ResteID = CInt(XMLVal(Att))

                    Case "Count" 'Wird beim lesen ignoriert, da die Anzahl im baum oder reihe enthalten ist.

                    Case Else
                        ' Any attribute not listed above stops the read with the exception built
                        ' by Texte.AsException, so new attribute names must be added here before
                        ' files use them.
                        Throw Texte.AsException("[38]Unbekanntes Attribut '{0}' auf XML-Ebene 'Stabdaten'", Att.Name)

                End Select
            Next
        End If

        If Not XML.ChildNodes Is Nothing Then
            For Each XN As XmlNode In XML.ChildNodes
                Select Case XN.Name
                    Case "Teiledaten", "PieceData"
                        ' Each part child adds one slot at the end of the array, reads itself into
                        ' it, and then takes the bar's number.
                        ReDim Preserve Me._Teiledaten(Me._Teiledaten.Length)
                        Me._Teiledaten(Me._Teiledaten.Length - 1) = New CLS_Teiledaten
                        Me._Teiledaten(Me._Teiledaten.Length - 1).ReadXMLNode(XN)
                        ' Overwrites whatever StabNr the part node carried, so every part always
                        ' matches its enclosing bar.
                        Me._Teiledaten(Me._Teiledaten.Length - 1).StabNr = Me._StabNr

                    Case Else
                        Throw Texte.AsException("[39]Unbekannter Node '{0}' auf XML-Ebene 'Stabdaten'", XN.Name)

                End Select
            Next
        End If
    End Sub

    ''' <summary>
    ''' Uses only the German attribute names. ReadXMLNode accepts all of them, so a written file
    ''' reads back, but LosID, StabID, Gefiltert and hatStahl are not written and keep their
    ''' defaults on reload.
    ''' </summary>
    Sub WriteXMLFile(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("Stabdaten")

        ' The lot name goes out under "Name", which is the key ReadXMLNode maps back to _Losname.
        Writer.WriteAttributeString("Name", Me._Losname)
        Writer.WriteAttributeString("StabNr", CStr(Me._StabNr))
        Writer.WriteAttributeString("Rohlaenge", XML_ValueString(Me._Rohlaenge))
        Writer.WriteAttributeString("Laufbahn", CStr(CInt(Me._Laufbahn)))
        Writer.WriteAttributeString("Bezeichnung", Me._Bezeichnung)
        Writer.WriteAttributeString("Kommentar", Me._Kommentar)
        Writer.WriteAttributeString("ProfilName", Me._ProfilName)
        Writer.WriteAttributeString("Farbe", Me._Profilfarbe)
        Writer.WriteAttributeString("Restelaenge", XML_ValueString(Me._Restelaenge))
        Writer.WriteAttributeString("Restekennung", CStr(Me._Restekennung))
        Writer.WriteAttributeString("ResteTeileNr", CStr(Me._ResteTeileNr))
        Writer.WriteAttributeString("ProfilHoehe", XML_ValueString(Me._ProfilHoehe))
        Writer.WriteAttributeString("ProfilBreite", XML_ValueString(Me._ProfilBreite))
        Writer.WriteAttributeString("Stueckzahl", XML_ValueString(Me._Stueckzahl))
        ' This must match the same setting in ReadProgMDB and WriteProgMdb so the ResteID column
        ' and attribute appear together.
        If Settings.ResteVerwaltenUndOptimieren Then Writer.WriteAttributeString("ResteID", CStr(Me._ResteID))

        ' Parts are written as child elements in array order, inside the Stabdaten element opened
        ' above.
        For i As Integer = 0 To Me._Teiledaten.Length - 1
            Me._Teiledaten(i).WriteXMLFile(Writer)
        Next i

        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Adds one node for the bar under TN, then lets each part add its own children. Each part
    ''' returns a count, and the total is appended to the bar's text.
    ''' </summary>
    Sub toBeladeListe(ByRef TN As TreeNode)
        Dim STT As Integer = 0
        ' The text shows the bar number, profile, raw length and part count. The count is read
        ' here, before any child is added.
        Dim StabNode As TreeNode = TN.Nodes.Add(String.Format("StabNr: {3} Profil: {0} - {1}mm   Anzahl Teile: {2}", Me._ProfilName, Me._Rohlaenge, Me._Teiledaten.Length, Me._StabNr))
        ' Tag holds the bar object itself, so the selected node leads straight back to this
        ' instance.
        StabNode.Tag = Me
        For Each Teil As CLS_Teiledaten In Me._Teiledaten
            ' For example, parts returning 2 and 3 make the text end in "   5 Bearbeitungen".
            STT += Teil.toBeladeListe(StabNode)
        Next
        StabNode.Text &= String.Format("   {0} Bearbeitungen", STT)
    End Sub

    ''' <summary>
    ''' Wraps the bar's field nodes under a new "Stabdaten" node and hangs it below an existing
    ''' node. The overload below attaches it at the tree view's root instead.
    ''' </summary>
    Sub ToTreeview(ByRef TN As TreeNode, ByVal ShowLevel As CLS_Datei.E_TreeviewShowLevel)
        Dim TN1 As New TreeNode("Stabdaten")
        AddSubNodes(TN1, ShowLevel)
        TN.Nodes.Add(TN1)
    End Sub

    Sub ToTreeview(ByRef TV As TreeView, ByVal ShowLevel As CLS_Datei.E_TreeviewShowLevel)
        Dim TN As New TreeNode("Stabdaten")
        AddSubNodes(TN, ShowLevel)
        TV.Nodes.Add(TN)
    End Sub

    ''' <summary>
    ''' Builds one checkable node for this bar. Each part adds its child node in array order, and
    ''' UpdateSelectTreeview later relies on that order to match children to parts by position.
    ''' </summary>
    Sub ToSelectTreeview(ByRef TN As TreeNode)
        Dim TTN As New TreeNode ' Teilebeschriftung
        Dim TL As String = ""

        For Each Teil As CLS_Teiledaten In Me._Teiledaten
            ' Joins the part numbers with " , ", for example "1 , 2 , 5". The separator is added
            ' only after the first entry.
            If Not String.IsNullOrEmpty(TL) Then TL &= " , "
            TL &= Teil.TeileNr
            Teil.ToSelectTreeview(TTN)
        Next Teil

        ' Tag holds the bar number as an Integer, unlike toBeladeListe, which stores the object.
        TTN.Tag = Me._StabNr
        TTN.Text = Texte("S.Nr: {0} Prof.Typ: ""{1}"" Profil.Farb: ""{2}"" (Teile: {3})", Me._StabNr, _
                         Me._ProfilName, Me._Profilfarbe, TL, Me._Kommentar)
        ' The checkbox starts from the bar's current filter state.
        TTN.Checked = Me._Gefiltert
        TN.Nodes.Add(TTN)
    End Sub

    ''' <summary>
    ''' Level0 indexes the root node and Level1 indexes this bar's node under it. Direction decides
    ''' whether flags are copied into the checkboxes or read back from them.
    ''' </summary>
    Sub UpdateSelectTreeview(ByRef TV As TreeView, ByVal Direction As CLS_Datei.E_FilterUpdateDirection, ByVal Level0 As Integer, ByVal Level1 As Integer)
        Dim TN0Idx As Integer

        If Direction = CLS_Datei.E_FilterUpdateDirection.ToTreeview Then
            ' The bar-level node is accessed without a bounds check, so the caller must pass
            ' indices that exist. Otherwise ArgumentOutOfRangeException is thrown.
            TV.Nodes(Level0).Nodes(Level1).Checked = Me._Gefiltert
        Else
            Me._Gefiltert = TV.Nodes(Level0).Nodes(Level1).Checked
        End If

        'Mit Teiledaten weitermachen
        For TN0Idx = 0 To Me._Teiledaten.Length - 1
            ' Part i is paired with child node i. Parts with no matching child node are skipped
            ' rather than throwing.
            If TV.Nodes.Count > Level0 AndAlso TV.Nodes(Level0).Nodes.Count > Level1 AndAlso TV.Nodes(Level0).Nodes(Level1).Nodes.Count > TN0Idx Then
                If Direction = CLS_Datei.E_FilterUpdateDirection.ToTreeview Then
                    TV.Nodes(Level0).Nodes(Level1).Nodes(TN0Idx).Checked = Me._Teiledaten(TN0Idx).Gefiltert
                Else
                    Me._Teiledaten(TN0Idx).Gefiltert = TV.Nodes(Level0).Nodes(Level1).Nodes(TN0Idx).Checked
                End If
            End If

        Next TN0Idx
    End Sub

    ''' <summary>
    ''' Adds one "name value" node per bar field through GetNodeName, then each part's own subtree,
    ''' all under Node.
    ''' </summary>
    Private Sub AddSubNodes(ByRef Node As TreeNode, ByVal ShowLevel As CLS_Datei.E_TreeviewShowLevel)
        Node.Nodes.Add(GetNodeName("Losname", Me._Losname))
        Node.Nodes.Add(GetNodeName("StabNr", CStr(Me._StabNr)))
        Node.Nodes.Add(GetNodeName("Rohlaenge", CStr(Me._Rohlaenge)))
        Node.Nodes.Add(GetNodeName("Laufbahn", CStr(CInt(Me._Laufbahn))))
        Node.Nodes.Add(GetNodeName("Bezeichnung", Me._Bezeichnung))
        Node.Nodes.Add(GetNodeName("Kommentar", Me._Kommentar))
        Node.Nodes.Add(GetNodeName("ProfilName", Me._ProfilName))
        Node.Nodes.Add(GetNodeName("Farbe", Me._Profilfarbe))
        Node.Nodes.Add(GetNodeName("Restelaenge", CStr(Me._Restelaenge)))
        Node.Nodes.Add(GetNodeName("Restekennung", CStr(Me._Restekennung)))
        Node.Nodes.Add(GetNodeName("ResteTeileNr", CStr(Me._ResteTeileNr)))
        Node.Nodes.Add(GetNodeName("ProfilHoehe", CStr(Me._ProfilHoehe)))
        Node.Nodes.Add(GetNodeName("ProfilBreite", CStr(Me._ProfilBreite)))
        Node.Nodes.Add(GetNodeName("Stueckzahl", CStr(CInt(Me._Stueckzahl))))
        Node.Nodes.Add(GetNodeName("ResteID", CStr(Me._ResteID)))

        For Each Teil As CLS_Teiledaten In Me._Teiledaten
            Teil.ToTreeview(Node, ShowLevel)
        Next
    End Sub

    ''' <summary>
    ''' Loads one open bar and its parts from the Access file, over a single connection, in two
    ''' queries. The first query picks the bar; the second loads its part rows, plus tool rows for
    ''' non-SZA machines. Exceptions are not caught here: they reach the caller after the finally
    ''' block has closed the connection.
    ''' </summary>
    Sub ReadProgMDB(ByVal Filename As String, ByVal AnfLosname As String, ByVal AnfStabNr As Integer, ByVal AnfTeileNr As Integer, _
                    ByVal AnfBarcode As String, ByVal Machine As Mod_Main.E_MachineID)

        Dim SQL As String = ""
        Dim FilterParameter As OleDbParameter = Nothing

        Dim connstr As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Filename
        Dim conn As New OleDbConnection(connstr)
        Dim cmd As OleDbCommand
        Dim Reader As OleDbDataReader = Nothing

        Try
        conn.Open()

        ' For SZA the filter arguments are ignored, and the query always takes the first bar that
        ' is released (Freigabe set), not cancelled and not finished, ordered by lot ID, bar ID
        ' and number.
        If Machine = E_MachineID.SZA Then
            SQL = "SELECT TOP 1 LosNamen.ID, LosNamen.LosName, StabDaten.Freigabe, StabDaten.ID, StabDaten.Stornierung, StabDaten.Fertig, StabDaten.StabNr, StabDaten.RohLaenge, StabDaten.Laufbahn, StabDaten.Bezeichnung,  StabDaten.ProfilName, StabDaten.ProfilFarbe, StabDaten.Farbe, StabDaten.resteLaenge, StabDaten.resteKennung, StabDaten.resteTeileNr"
            SQL &= " FROM LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName"
            SQL &= " WHERE (((StabDaten.Freigabe) Is Not Null) AND ((StabDaten.Stornierung) Is Null) AND ((StabDaten.Fertig) Is Null))"
            SQL &= " ORDER BY LosNamen.ID, StabDaten.ID, StabDaten.StabNr;"
        Else
            SQL = "SELECT TOP 1 LosNamen.ID, LosNamen.LosName, StabDaten.Freigabe, StabDaten.ID, StabDaten.Stornierung, StabDaten.Fertig, StabDaten.StabNr, StabDaten.RohLaenge, StabDaten.Laufbahn, StabDaten.Bezeichnung, StabDaten.Kommentar, StabDaten.ProfilName, StabDaten.ProfilFarbe, StabDaten.resteLaenge, StabDaten.resteKennung, StabDaten.resteTeileNr, StabDaten.ProfilHoehe, StabDaten.ProfilBreite, StabDaten.Stueckzahl, Teiledaten.Barcode, Teiledaten.TeileNr"
            If Settings.ResteVerwaltenUndOptimieren Then SQL &= ", Stabdaten.ResteID"
            SQL &= " FROM ((LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName) INNER JOIN TeileDaten ON (StabDaten.StabNr = TeileDaten.StabNr) AND (StabDaten.LosName = TeileDaten.LosName))"
            If Not String.IsNullOrEmpty(AnfLosname) Then
                ' With a lot name, a bar number above 0 and no part number, the bar is chosen by
                ' lot name and number. Any other combination with a lot name searches by part
                ' number alone.
                If AnfTeileNr = 0 And AnfStabNr > 0 Then
                    SQL &= String.Format(" WHERE((((StabDaten.Freigabe) Is Not Null) AND ((StabDaten.Stornierung) Is Null) AND ((StabDaten.Fertig) Is Null)) AND ((LosNamen.LosName) = ?) And ((StabDaten.StabNr) = {0}))", AnfStabNr)
                    ' Jet OleDb binds "?" placeholders by position, so only the order matters, and
                    ' at most one parameter is ever added.
                    FilterParameter = New OleDbParameter("@LosName", AnfLosname)
                Else
                    SQL &= String.Format(" WHERE((((StabDaten.Freigabe) Is Not Null) AND ((StabDaten.Stornierung) Is Null) AND ((StabDaten.Fertig) Is Null)) AND ((Teiledaten.TeileNr) = ""{0}""))", AnfTeileNr)
                End If
            Else
                ' With no lot name, a barcode selects the bar through its part. With neither, the
                ' next open bar in lot order is taken.
                If Not String.IsNullOrEmpty(AnfBarcode) Then
                    SQL &= " WHERE((((StabDaten.Freigabe) Is Not Null) AND ((StabDaten.Stornierung) Is Null) AND ((StabDaten.Fertig) Is Null)) AND ((Teiledaten.Barcode) = ?))"
                    FilterParameter = New OleDbParameter("@Barcode", AnfBarcode)
                Else
                    SQL &= " WHERE (((StabDaten.Freigabe) Is Not Null) AND ((StabDaten.Stornierung) Is Null) AND ((StabDaten.Fertig) Is Null))"
                End If
            End If
            SQL &= " ORDER BY LosNamen.ID, StabDaten.ID, StabDaten.StabNr;"
        End If

        cmd = New OleDbCommand(SQL, conn)
        If FilterParameter IsNot Nothing Then cmd.Parameters.Add(FilterParameter)

        Reader = cmd.ExecuteReader()

        ' If no row matches, the fields keep their current values, and the part query below runs
        ' with that LosID and StabNr.
        If Reader.Read() Then
            ' Each column name given here must be among the columns selected by the query chosen
            ' above. Only the SZA query lacks Kommentar, ProfilHoehe, ProfilBreite and Stueckzahl,
            ' so those are read only on the other path.
            FormatedDataReader(Reader, "Losname", Me._Losname)
            FormatedDataReader(Reader, "LosNamen.ID", Me._LosID)
            FormatedDataReader(Reader, "StabDaten.ID", Me._StabID)
            FormatedDataReader(Reader, "StabNr", Me._StabNr)
            FormatedDataReader(Reader, "RohLaenge", Me._Rohlaenge)
            FormatedDataReader(Reader, "Laufbahn", Me._Laufbahn)
            FormatedDataReader(Reader, "Bezeichnung", Me._Bezeichnung)
            FormatedDataReader(Reader, "Profilname", Me._ProfilName)
            FormatedDataReader(Reader, "Restelaenge", Me._Restelaenge)
            If Machine = E_MachineID.SZA Then
                ' SZA stores these two columns as 16-bit values. They are read into Int16 locals
                ' and then narrowed into the bar's fields.
                Dim restekennungSZA As Int16 = 0
                FormatedDataReader(Reader, "Restekennung", restekennungSZA)
                Me._Restekennung = CByte(restekennungSZA)

                Dim restetrNrSZA As Int16 = 0
                FormatedDataReader(Reader, "ResteTeileNr", restetrNrSZA)
                Me.ResteTeileNr = CInt(restetrNrSZA)


            Else
                FormatedDataReader(Reader, "ResteTeileNr", Me._ResteTeileNr)
                FormatedDataReader(Reader, "Restekennung", Me._Restekennung)

                FormatedDataReader(Reader, "Kommentar", Me._Kommentar)
                FormatedDataReader(Reader, "ProfilHoehe", Me._ProfilHoehe)
                FormatedDataReader(Reader, "ProfilBreite", Me._ProfilBreite)
                FormatedDataReader(Reader, "Stueckzahl", Me._Stueckzahl)
                If Settings.ResteVerwaltenUndOptimieren Then FormatedDataReader(Reader, "ResteID", Me._ResteID)
            End If
        End If
        ' The first reader is closed before the second command runs on the same connection.
        Reader.Close()


        If Machine = E_MachineID.SZA Then
            SQL = "SELECT LosNamen.ID, LosNamen.LosName, StabDaten.Freigabe, StabDaten.Stornierung, StabDaten.Fertig, StabDaten.StabNr, TeileDaten.TeileNr, TeileDaten.FachWagenNr, TeileDaten.FachNr, TeileDaten.Kommission, TeileDaten.[Position], TeileDaten.TeileLaenge, TeileDaten.AnGehrung, TeileDaten.AbGehrung, TeileDaten.Stahlanwahl, TeileDaten.StahlNr, TeileDaten.Stahllaenge, TeileDaten.Barcode"
            SQL &= " FROM ((LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName) INNER JOIN TeileDaten ON (StabDaten.StabNr = TeileDaten.StabNr) AND (StabDaten.LosName = TeileDaten.LosName))"
            SQL &= String.Format(" WHERE((((StabDaten.Freigabe) Is Not Null) AND ((StabDaten.Stornierung) Is Null) AND ((StabDaten.Fertig) Is Null)) AND ((LosNamen.ID) = {0}) And ((StabDaten.StabNr) = {1}))", Me.LosID, Me._StabNr)
            SQL &= " ORDER BY LosNamen.ID, StabDaten.ID, StabDaten.StabNr, TeileDaten.TeileNr"
        Else
            SQL = "SELECT LosNamen.ID, LosNamen.LosName, StabDaten.Freigabe, StabDaten.Stornierung, StabDaten.Fertig, StabDaten.StabNr, TeileDaten.TeileNr, TeileDaten.FensterNr, TeileDaten.WagenNr, TeileDaten.FachNr, TeileDaten.Bezeichnung, TeileDaten.Kommentar, TeileDaten.Kommission, TeileDaten.[Position], TeileDaten.TeileLaenge, TeileDaten.AnGehrung, TeileDaten.AbGehrung, TeileDaten.Stahlanwahl, TeileDaten.StahlNr, TeileDaten.Stahllaenge, TeileDaten.Barcode, Werkzeugdaten.WerkzNr, Werkzeugdaten.BearbNr, Werkzeugdaten.WerkzPos, Werkzeugdaten.YOffset, Werkzeugdaten.ZOffset, Werkzeugdaten.Laenge, Werkzeugdaten.Breite, Werkzeugdaten.Radius, Werkzeugdaten.Tiefe, Werkzeugdaten.Bezeichnung, Werkzeugdaten.Kommentar"
            ' The LEFT JOIN yields one row per tool row of a part, or a single row with null tool
            ' columns when a part has none. The ORDER BY keeps each part's rows together in
            ' WerkzPos order.
            SQL &= " FROM ((LosNamen INNER JOIN StabDaten ON LosNamen.LosName = StabDaten.LosName) INNER JOIN TeileDaten ON (StabDaten.StabNr = TeileDaten.StabNr) AND (StabDaten.LosName = TeileDaten.LosName)) LEFT JOIN Werkzeugdaten ON (TeileDaten.TeileNr = Werkzeugdaten.TeileNr) AND (TeileDaten.StabNr = Werkzeugdaten.StabNr) AND (TeileDaten.LosName = Werkzeugdaten.LosName)"
            SQL &= String.Format(" WHERE((((StabDaten.Freigabe) Is Not Null) AND ((StabDaten.Stornierung) Is Null) AND ((StabDaten.Fertig) Is Null)) AND ((LosNamen.ID) = {0}) And ((StabDaten.StabNr) = {1}))", Me.LosID, Me._StabNr)
            SQL &= " ORDER BY LosNamen.ID, StabDaten.ID, StabDaten.StabNr, TeileDaten.TeileNr, Werkzeugdaten.WerkzPos"
        End If

        cmd = New OleDbCommand(SQL, conn)
        Reader = cmd.ExecuteReader()

        ' Each row is parsed into a new part. A linear search by TeileNr then decides whether it
        ' is new or a further tool row of a part already loaded, and TeileIndex ends on that
        ' part's slot.
        While Reader.Read()
            Dim TMP As New CLS_Teiledaten
            TMP.ReadProgMDB(conn, Reader, Machine)
            Dim TeileExistiert As Boolean = False
            Dim TeileIndex As Integer = -1
            For Each T As CLS_Teiledaten In Me._Teiledaten
                TeileIndex += 1
                If TMP.TeileNr = T.TeileNr Then
                    TeileExistiert = True
                    Exit For
                End If
            Next
            ' A new part is appended and given exactly one Werkzeugdaten entry carrying the same
            ' TeileNr. Every later tool row of that part lands in that single entry.
            If Not TeileExistiert Then
                ReDim Preserve Me._Teiledaten(Me.Teiledaten.Length)
                Me._Teiledaten(Me.Teiledaten.Length - 1) = New CLS_Teiledaten
                Me._Teiledaten(Me.Teiledaten.Length - 1) = TMP
                TeileIndex = Me._Teiledaten.Length - 1

                ReDim Preserve Me._Teiledaten(TeileIndex).Werkzeugdaten(0)
                Me._Teiledaten(TeileIndex).Werkzeugdaten(0) = New CLS_Werkzeugdaten

                Me._Teiledaten(TeileIndex).Werkzeugdaten(0).TeileNr = Me._Teiledaten(Me._Teiledaten.Length - 1).TeileNr
            End If

            ' On non-SZA machines, a row with a non-null BearbNr appends one CLS_ProfilBearb to
            ' the part's first Werkzeugdaten entry. For example, tool rows at WerkzPos 10 and 20
            ' give that entry two entries in that order, and a part without tool rows gets none.
            If Not Machine = E_MachineID.SZA Then
                Dim BearbNrOrdinal As Integer = Reader.GetOrdinal("BearbNr")
                If Not Reader.IsDBNull(BearbNrOrdinal) Then
                    With Me._Teiledaten(TeileIndex).Werkzeugdaten(0)
                        ReDim Preserve .ProfilBearb(Me._Teiledaten(TeileIndex).Werkzeugdaten(0).ProfilBearb.Length)
                        .ProfilBearb(Me._Teiledaten(TeileIndex).Werkzeugdaten(0).ProfilBearb.Length - 1) = New CLS_ProfilBearb
                        .ProfilBearb(Me._Teiledaten(TeileIndex).Werkzeugdaten(0).ProfilBearb.Length - 1).ReadProgMDB(conn, Reader, Machine)
                    End With
                End If
            End If
        End While
        Reader.Close()

        Finally
            ' Runs on success and on failure alike, so the connection is closed even when a query
            ' throws, and the exception still reaches the caller.
            If Reader IsNot Nothing Then Reader.Close()
            conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Inserts this bar into StabDaten on a connection the caller has already opened, then writes
    ''' the parts. It returns Nothing on success or an error text; any exception inside is turned
    ''' into that text rather than thrown.
    ''' </summary>
    Function WriteProgMdb(ByVal conn As OleDbConnection, ByVal losname As String, ByVal Flags As CLS_Datei.S_WriteProgMdbFlags) As String
        Dim ErrStr As String = Nothing
        Dim SQL As CLS_SQLStringBuilder
        Dim Cmd As OleDbCommand

        Try
            ' The lot name is taken over even when Flags.Level returns before anything is written.
            Me._Losname = losname

            ' Below the Staebe level nothing is written. Below the Teile level, checked further
            ' down, only the bar row is inserted.
            If Flags.Level < CLS_Datei.E_WriteLevel.Staebe Then Return ErrStr

            SQL = New CLS_SQLStringBuilder
            ' The ID is inserted from _StabID rather than generated by the table.
            SQL.AddValueParameter("ID", Me._StabID)
            SQL.AddValueParameter("LosName", Me._Losname)
            SQL.AddValueParameter("StabNr", Me._StabNr)
            SQL.AddValueParameter("RohLaenge", Me._Rohlaenge)
            SQL.AddValueParameter("Laufbahn", Me._Laufbahn)
            SQL.AddValueParameter("Bezeichnung", Me._Bezeichnung)
            SQL.AddValueParameter("Profilname", Me._ProfilName)
            SQL.AddValueParameter("Profilfarbe", Me._Profilfarbe)
            SQL.AddValueParameter("Restekennung", Me._Restekennung)
            SQL.AddValueParameter("ResteTeileNr", Me._ResteTeileNr)
            SQL.AddValueParameter("Restelaenge", Me._Restelaenge)
            SQL.AddValueParameter("Kommentar", Me._Kommentar)
            SQL.AddValueParameter("ProfilHoehe", Me._ProfilHoehe)
            SQL.AddValueParameter("ProfilBreite", Me._ProfilBreite)
            SQL.AddValueParameter("Stueckzahl", Me._Stueckzahl)
            ' Only with SetzeFreigabe does the row get a release time. ReadProgMDB selects only
            ' bars whose Freigabe is not null, so without it the bar is never picked there.
            If Flags.SetzeFreigabe Then SQL.AddValueParameter("Freigabe", Date.Now)
            If Settings.ResteVerwaltenUndOptimieren Then SQL.AddValueParameter("ResteID", Me._ResteID)
            Cmd = New OleDbCommand(SQL.GetInsertString("StabDaten"), conn)
            Cmd.Parameters.AddRange(SQL.Parameters)
            Cmd.ExecuteNonQuery()
            Cmd.Dispose()
            SQL.Clear()
            Cmd.Dispose()

            If Flags.Level < CLS_Datei.E_WriteLevel.Teile Then Return ErrStr

            If Not Me._Teiledaten Is Nothing AndAlso Me._Teiledaten.Length > 0 Then
                For Idx As Integer = 0 To Me._Teiledaten.Length - 1
                    ' Parts are written in array order, and the first one to return an error text
                    ' ends the loop. Rows inserted before it are not undone here.
                    ErrStr = Me._Teiledaten(Idx).WriteProgMdb(conn, losname, Flags)
                    If Not ErrStr Is Nothing Then Return ErrStr
                Next
            End If

        Catch ex As Exception
            Return Texte("Fehler beim schreiben von Fertigungsdaten in die Prog.MDB(Ebene:{0}, Msg:{1}", Me.GetType.Name, ex.Message)
        End Try

        Return ErrStr
    End Function

    ''' <summary>
    ''' Opens its own connection to Settings.Path_Prog, adds one to the count in memory, and writes
    ''' it to the StabDaten row matching ID, lot name and bar number. For example, a count of 4 is
    ''' stored as 5.
    ''' </summary>
    Function increaseStueckzahlCounterInProgMDB(ByVal Losname As String)
        Dim ErrStr As String = Nothing
        Dim conn As OleDbConnection = Nothing

        Try
            Dim connstr As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Settings.Path_Prog
            conn = New OleDbConnection(connstr)
            Dim cmd As OleDbCommand

            conn.Open()

            Dim SQL As New CLS_SQLStringBuilder

            ' The count is raised before the update. If the update fails, the object keeps the
            ' raised value while the error text is returned. Above 32767 the assignment back to
            ' Short throws, and that too ends as error text.
            Me._Stueckzahl += 1I
            SQL.AddValueParameter("Stueckzahl", Me._Stueckzahl)
            SQL.AddWhereParameter("ID", Me._StabID)
            SQL.AddWhereParameter("LosName", Losname)
            SQL.AddWhereParameter("StabNr", Me._StabNr)
            cmd = New OleDbCommand(SQL.GetUpdateString("StabDaten"), conn)
            cmd.Parameters.AddRange(SQL.Parameters)
            cmd.ExecuteNonQuery()
            cmd.Dispose()
            SQL.Clear()
            cmd.Dispose()

            conn.Close()

        Catch ex As Exception
            Return Texte("Fehler beim schreiben von Fertigungsdaten in die Prog.MDB(Ebene:{0}, Msg:{1}", Me.GetType.Name, ex.Message)
        Finally
            If conn IsNot Nothing Then conn.Close()
        End Try

        Return ErrStr
    End Function


    ''' <summary>
    ''' Copies the bar fields only. The copy starts with an empty part array and its own empty Rest
    ''' list, so parts must be added through AddTeil.
    ''' </summary>
    Function CloneOnlyStab() As CLS_Stabdaten
        Dim Stab As New CLS_Stabdaten

        Stab.LosID = Me._LosID
        Stab.Losname = Me._Losname
        Stab.StabID = Me._StabID
        Stab.StabNr = Me._StabNr
        Stab.Rohlaenge = Me._Rohlaenge
        Stab.Laufbahn = Me._Laufbahn
        Stab.Bezeichnung = Me._Bezeichnung
        Stab.Kommentar = Me._Kommentar
        Stab.ProfilName = Me._ProfilName
        Stab.Profilfarbe = Me._Profilfarbe
        Stab.Restelaenge = Me._Restelaenge
        Stab.Restekennung = Me._Restekennung
        Stab.ResteTeileNr = Me._ResteTeileNr
        Stab.ProfilHoehe = Me._ProfilHoehe
        Stab.ProfilBreite = Me._ProfilBreite
        Stab.Gefiltert = Me._Gefiltert
        Stab.ResteID = Me._ResteID

        Return Stab
    End Function

    ''' <summary>
    ''' Appends a clone of the given part, so later changes to the caller's object do not reach this
    ''' bar.
    ''' </summary>
    Sub AddTeil(ByVal Teil As CLS_Teiledaten)
        ReDim Preserve Me._Teiledaten(Me._Teiledaten.Length)
        Me._Teiledaten(Me._Teiledaten.Length - 1) = CType(Teil.Clone, CLS_Teiledaten)
    End Sub

    ''' <summary>
    ''' An index outside the array is ignored without error. Otherwise later parts move down one
    ''' slot as clones, and the array shrinks by one.
    ''' </summary>
    Sub RemoveTeilAt(ByVal index As Integer)
        If index >= 0 And index <= Me._Teiledaten.Length - 1 Then
            For i As Integer = index To Me._Teiledaten.Length - 2
                ' For example, removing index 1 of 4 parts moves parts 2 and 3 to slots 1 and 2,
                ' and the ReDim then cuts the bound to 2. Removing the only part leaves bound -1,
                ' an empty array.
                Me._Teiledaten(i) = CType(Me._Teiledaten(i + 1).Clone, CLS_Teiledaten)
            Next
            ReDim Preserve Me._Teiledaten(Me._Teiledaten.Length - 2)
        End If
    End Sub

    ''' <summary>
    ''' Used by List.Sort; the global sort mode decides the keys. Either StabNr alone, or raw
    ''' length, then offcut length, then StabNr. For example, 6000 against 6500 gives -1. Any
    ''' other object type compares as equal.
    ''' </summary>
    Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        'Wird beim Liste.Sort verwendet.
        If Not Mod_Main.StabSortModeRohlaenge Then
            If TypeOf obj Is CLS_Stabdaten Then
                ' Returns the raw difference, for example 7 against 3 gives 4. List.Sort only uses
                ' the sign.
                Return StabNr - DirectCast(obj, CLS_Stabdaten).StabNr
            End If
        Else
            If TypeOf obj Is CLS_Stabdaten Then
                Dim Compresult As Double = Rohlaenge - DirectCast(obj, CLS_Stabdaten).Rohlaenge
                ' Ties on raw length fall back to offcut length, and then to bar number.
                If Compresult = 0 Then Compresult = Restelaenge - DirectCast(obj, CLS_Stabdaten).Restelaenge
                If Compresult = 0 Then Compresult = StabNr - DirectCast(obj, CLS_Stabdaten).StabNr
                ' Math.Sign turns the Double difference into -1, 0 or 1.
                Return Math.Sign(Compresult)
            End If
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Hands the barcode change to every part in turn. The bar itself holds no barcode.
    ''' </summary>
    Sub AddTeileNummerZuBarcode()
        For Each Teil As CLS_Teiledaten In Me._Teiledaten
            Teil.AddTeileNummerZuBarcode()
        Next Teil
    End Sub

    ''' <summary>
    ''' In Stab mode each part is wrapped in a QUAMEVEX_TD element with its index. In Teil mode only the
    ''' part at WriteIndex is written, without a wrapper. Any other mode writes all parts unwrapped.
    ''' </summary>
    Sub GetXMLString(ByRef Writer As XmlWriter, ByVal Mode As CLS_QUAMEVEX_Server_Puffer.E_Quamevex_Type, ByVal WriteIndex As Integer)
        Try
            'Teiledaten auslesen
            For idx As Integer = 0 To Me._Teiledaten.Count - 1
                If Mode = CLS_QUAMEVEX_Server_Puffer.E_Quamevex_Type.Stab Then
                    Writer.WriteStartElement(Settings.QUAMEVEX_TD)
                    Writer.WriteAttributeString("index", CStr(idx))
                End If

                If Not Mode = CLS_QUAMEVEX_Server_Puffer.E_Quamevex_Type.Teil OrElse WriteIndex = idx Then _
                    Me._Teiledaten(idx).GetXMLString(Writer, Me.Losname)

                If Mode = CLS_QUAMEVEX_Server_Puffer.E_Quamevex_Type.Stab Then
                    Writer.WriteEndElement()
                End If
            Next

            'Reste auslesen
            If Mode = CLS_QUAMEVEX_Server_Puffer.E_Quamevex_Type.Stab Then
                For i As Integer = 0 To Me.Rest.Count - 1
                    Writer.WriteStartElement(Settings.QUAMEVEX_TD)
                    Writer.WriteAttributeString("index", CStr(i + Me._Teiledaten.Count))
                    Me.Rest.Item(i).GetXMLString(Writer, Me._StabNr)
                    Writer.WriteEndElement()
                Next
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes _MindestLaengeDesStabes and rebuilds _Rest and _AnzahlReste from the current
    ''' parts, the profile's allowances and the actual bar length. Call it again whenever parts
    ''' change.
    ''' </summary>
    Function BerechneStab(ByVal Profil As CLS_Profil, ByVal StabLaengeIst As Double, ByVal Saegeblattbreite As Double) As Boolean

        Dim Schnittbreite As Double

        ' Reset first, so a repeated call does not add onto the previous sum.
        _MindestLaengeDesStabes = 0.0

        'Stablänge ausrechnen
        For Tn = 0 To Me._Teiledaten.Count - 1

            ' With the V-saw enabled, each part adds its length, twice the profile's
            ' ZwischenSchnitt and both cut offsets, with no blade-width term.
            If Mod_Main.Settings.EnableVSaege Then
                _MindestLaengeDesStabes += _Teiledaten(Tn).Laenge + 2 * Profil.ZwischenSchnitt + Profil.Zuschnittoffset + Profil.ZuschnittoffsetFarbe
            Else

                ' A square cut (0 or 180) uses the plain blade width. The division below would be
                ' by sin 0 in those cases.
                If Me._Teiledaten(Tn).AbGehrung = 0 Or Me._Teiledaten(Tn).AbGehrung = 180 Then
                    Schnittbreite = Saegeblattbreite
                Else
                    ' An angled cut widens the kerf by 1/sin of the angle: blade 4 at 45 gives 4 /
                    ' 0.7071 ≈ 5.66, and at 90 it gives 4.
                    Schnittbreite = Saegeblattbreite / Math.Sin((Me._Teiledaten(Tn).AbGehrung * Math.PI) / 180)
                End If
                ' For example, parts of 1000 and 2000 with square cuts, blade 4, ZwischenSchnitt 1
                ' and zero offsets add 1005 + 2005 = 3010.
                _MindestLaengeDesStabes += Me._Teiledaten(Tn).Laenge + Schnittbreite + Profil.ZwischenSchnitt + Profil.Zuschnittoffset + Profil.ZuschnittoffsetFarbe
            End If

        Next Tn

        ' Rounds down to whole units, for example 3010.6 becomes 3010, so the leftover below grows
        ' by the dropped fraction.
        _MindestLaengeDesStabes = Math.Floor(_MindestLaengeDesStabes)

        _Rest.Clear()
        _AnzahlReste = 0
        ' A leftover below GrenzeRest gives one entry with False as the first argument, which is
        ' not counted in _AnzahlReste. A negative leftover, when parts exceed StabLaengeIst, also
        ' lands here whenever GrenzeRest is not negative.
        If StabLaengeIst - _MindestLaengeDesStabes < Profil.GrenzeRest Then
            _Rest.Add(New CLS_Stabdaten_Rest(False, True, StabLaengeIst - _MindestLaengeDesStabes, 0))
        Else
            ' A leftover up to MaximalLaengeAustransport becomes one counted entry numbered
            ' _ResteTeileNr.
            If StabLaengeIst - _MindestLaengeDesStabes <= Mod_Main.Settings.MaximalLaengeAustransport Then
                _AnzahlReste += 1
                _Rest.Add(New CLS_Stabdaten_Rest(True, False, StabLaengeIst - _MindestLaengeDesStabes, _ResteTeileNr))
            Else
                _AnzahlReste += 1
                ' A longer leftover is split. The first counted entry is exactly
                ' MaximalLaengeAustransport long, and the remainder is judged against GrenzeRest
                ' again.
                _Rest.Add(New CLS_Stabdaten_Rest(True, False, Mod_Main.Settings.MaximalLaengeAustransport, _ResteTeileNr))
                ' For example, StabLaengeIst 6000, minimum 3010, maximum 2000 and GrenzeRest 500
                ' leave 2990. That gives 2000 plus 990, and since 990 ≥ 500 there are two counted
                ' entries; a remainder of 300 would give an uncounted entry instead.
                If StabLaengeIst - _MindestLaengeDesStabes - Mod_Main.Settings.MaximalLaengeAustransport < Profil.GrenzeRest Then
                    _Rest.Add(New CLS_Stabdaten_Rest(False, True, StabLaengeIst - _MindestLaengeDesStabes - Mod_Main.Settings.MaximalLaengeAustransport, 0))
                Else
                    _AnzahlReste += 1
                    ' Since 32767 is odd, 32767 - n never equals n, so the two counted entries
                    ' always carry different numbers. For example, n = 5 gives 32762.
                    _Rest.Add(New CLS_Stabdaten_Rest(True, False, StabLaengeIst - _MindestLaengeDesStabes - Mod_Main.Settings.MaximalLaengeAustransport, 32767 - _ResteTeileNr))
                End If
            End If
        End If

    End Function

#End Region

End Class
