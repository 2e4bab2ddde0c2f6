' Imports a profile XML file into the profile database over the OLE DB connection connProf, then
' can rerun the formulas of each imported profile. loadXML parses the file and hands the root
' element to LoadDomNode, which resets the shared state and starts DisplayDomNode. DisplayDomNode
' walks the tree depth-first and lets FormatNodeString pass each element, by its name, to one of
' the ins* routines. These routines share data only through module fields: the current
' manufacturer, profile, steel, colour and macro ids, the head flags, ignoreChild, the depth
' counter int_level and DBErr; once DBErr is non-zero, every later node is skipped. Element order
' therefore matters: a Profildaten must come before the head, steel, colour and machining elements
' that use its id, and a Macro must come before its Parameter elements.
Imports System.IO
Imports System.Data.OleDb
Imports System.Xml


Module modXML
    Friend flagIgnoreElementErr As Integer
    '** Profile aktuelles Profil
    Friend aktLosName As String
    Friend aktStabNr As Long
    Friend aktTeileNr As Long
    Friend aktKonturName As String
    Friend aktProfilNameStab As String
    Friend aktProfilName As String
    ''' <summary>
    ''' Database id of the current profile, set by insProfilName. Every ProfilListe, Stahldaten and
    ''' FarbKorrekturListe statement below filters on it, and it stays 0 when insProfil fails.
    ''' </summary>
    Friend aktIdProfilName As Long
    Friend aktStahlName As String
    Friend aktFarbe As String
    ''' <summary>
    ''' Default manufacturer; insProfildaten copies it into aktHersteller at each profile unless the
    ''' element names its own. An empty aktHersteller makes insBearbeitung write nothing.
    ''' </summary>
    Friend hersteller As String
    Friend aktHersteller As String
    Friend flagProfServer As Boolean
    ''' <summary>
    ''' Set once a Profildaten, Stahldaten or Farbdaten element has been read; from then on elements
    ''' with unknown names count as machining entries instead of stopping the import. LoadDomNode
    ''' resets it for each file.
    ''' </summary>
    Friend flagInsProfil As Boolean
    ''' <summary>
    ''' The three head flags mark an open Profilkopf, Stahlkopf or Farbkopf block; while one is set,
    ''' FormatNodeString sends elements of unknown name to the matching head routine as table
    ''' columns.
    ''' </summary>
    Friend flagInsProfilKopf As Boolean
    Friend flagInsStahlKopf As Boolean
    Friend flagInsFarbKopf As Boolean
    Friend flagKonvert As Boolean
    Friend aktXMLName As String          ' Datei in Ladevorgang
    Friend aktDateiName As String
    ''' <summary>
    ''' Error state of the running import: zero lets the walk go on, any other value makes
    ''' DisplayDomNode and the ins* routines return at once. It holds VB error numbers, return codes
    ''' of insKontur and insProfBearb, or a plain 1.
    ''' </summary>
    Friend DBErr As Long
    Friend dbNameProg As String

    ''' <summary>
    ''' IDBearbeitung of the last macro handled by insMacro; insParameter links its parameters to
    ''' this id, so a Parameter belongs to the Macro read before it. LoadDomNode does not reset it.
    ''' </summary>
    Friend aktIdBearbeitung As Integer
    ''' <summary>
    ''' Depth of the node being handled: DisplayDomNode adds one on entry and the caller subtracts
    ''' one after each child returns, so the root element runs at 1 and, once a child has returned,
    ''' the value equals the parent's depth.
    ''' </summary>
    Private int_level As Integer
    ''' <summary>
    ''' Set by Formeln and Formeleinsatz, whose subtree goes to cFormel as a whole, and by the
    ''' overwrite answer; it stops DisplayDomNode from walking children and makes FormatNodeString
    ''' skip further head columns.
    ''' </summary>
    Private ignoreChild As Boolean  'Ignoriere Kindelemente eines Elements
    ''' <summary>
    ''' States of the overwrite question shared by the three head routines: testOverwrite asks once,
    ''' overwrite and doNotOverwrite keep the answer for the rest of the file, abbruch stops the
    ''' walk and none turns the checks off. The values are only compared one at a time.
    ''' </summary>
    <Flags>
    Friend Enum enumXMLLoadState      'Einstellungen für das laden von XML-Dateien
        none = 0
        testOverwrite = 1
        overwrite = 2
        doNotOverwrite = 3
        abbruch = 4
    End Enum
    ''' <summary>
    ''' loadXML sets testOverwrite before parsing and none afterwards, so head routines called
    ''' outside an import write without any check.
    ''' </summary>
    Friend overwriteMsg As enumXMLLoadState
    ' XML-Dateien:
    Private colLoadProfile As Collection

    ''' <summary>
    ''' Runs one import. Each step sits in its own Try, so a failure in one step (status display,
    ''' cursor, renaming, reconnect, formula pass) does not stop the others; only a parse or walk
    ''' error is reported. The file is renamed even when the walk ended with DBErr set.
    ''' </summary>
    Public Sub loadXML(ByVal owner As System.Windows.Forms.Form, ByVal file As String)
        Try
            ' A new Collection for each import, so the formula pass below only sees profiles from
            ' this file.
            colLoadProfile = New Collection
        Catch ex As Exception
        End Try

        ' Arms the overwrite question so that the first existing head found in this file asks the
        ' user.
        overwriteMsg = enumXMLLoadState.testOverwrite
        Try
            Cursor.Current = Cursors.WaitCursor
        Catch ex As Exception
        End Try
        Try
            showStatus(owner, "Import", True)
        Catch ex As Exception
        End Try
        Try
            Dim xmlDoc As New XmlDocument
            ' With no resolver the document is read without fetching any external DTD or entity.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(file)
            ' The walk starts at the root element, not the document node, so the XML declaration
            ' and DOCTYPE never reach FormatNodeString.
            LoadDomNode(xmlDoc.DocumentElement)
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            ' With flagImportDelete above zero the file is kept as name.old, for example data.xml
            ' becomes data.xml.old. An older .old file is deleted first because File.Move fails
            ' when the target exists.
            If flagImportDelete > 0 Then
                System.IO.File.Delete(file & ".old")
                System.IO.File.Move(file, file & ".old")
            End If
        Catch ex As Exception

        End Try
        Try
            Cursor.Current = Cursors.Default
        Catch ex As Exception
        End Try
        Try
            'DB neu öffnen, sodass im Dialog Profileinstellungen die neuen XML Daten angezeigt werden und auch niclht nach einer neuer Indextabelle gefragt wird
            connProf.Close()
            connProf.Open()
        Catch ex As Exception
        End Try
        Try
            ' Optional second pass: for each profile name collected by insProfilName, it runs the
            ' head and profile formulas of cFormel.
            If exportCalcFormel Then
                If cFormel IsNot Nothing Then
                    Try
                        Try
                            ' The profile list is refilled so the formulas work on the rows just
                            ' imported.
                            dsProfilListe.Clear()
                            adapProfilListe.Fill(dsProfilListe, sProfilListe)
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                    End Try
                    cFormel.initFormelnKontext("", True)
                    ' Profiles run in the order in which they first appeared in the file; a
                    ' failure in one profile is swallowed and the next one still runs.
                    For Each kon As String In colLoadProfile
                        Try
                            ' Do...Loop While tests at the end, so every profile is calculated at
                            ' least once. flagFormelRuns 3 gives tmp 3→2→1→0, which is three
                            ' passes; 0 or a negative value still gives one pass.
                            Dim tmp As Integer = flagFormelRuns
                            Do
                                'Kopf
                                cFormel.calcKopf(kon)
                                'Profil
                                cFormel.calcProfil(kon)
                                tmp -= 1
                            Loop While tmp > 0
                        Catch ex As Exception
                        End Try

                    Next
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            showStatus(owner, "", False)
        Catch ex As Exception

        End Try

        ' Back to none so that head routines called outside an import write without asking.
        overwriteMsg = enumXMLLoadState.none
    End Sub
    ''' <summary>
    ''' Resets the per-import state before the walk. Under On Error Resume Next, errors here go on
    ''' with the next line; the outcome shows only through DBErr and the messages of the routines
    ''' below.
    ''' </summary>
    Public Sub LoadDomNode(ByRef xml_node As System.Xml.XmlNode)
        On Error Resume Next
        flagIgnoreElementErr = 1
        DBErr = 0
        int_level = 0
        flagInsProfil = False
        ' Assigning 0 to these Boolean fields converts to False.
        flagInsProfilKopf = 0
        flagInsStahlKopf = 0
        flagInsFarbKopf = 0
        DisplayDomNode(xml_node)
    End Sub

    ''' <summary>
    ''' Depth-first walk: FormatNodeString handles the node itself, including all database work,
    ''' then the children follow in document order. The walk stops when DBErr is set or the user
    ''' chose Cancel, and ignoreChild makes it skip a node's children.
    ''' </summary>
    Public Sub DisplayDomNode(ByRef xml_node As System.Xml.XmlNode)
        On Error Resume Next
        ' A non-zero DBErr from any earlier node ends the walk; every remaining call returns here
        ' without touching the database.
        If DBErr > 0 Then Exit Sub
        If xml_node Is Nothing Then Exit Sub
        If overwriteMsg = enumXMLLoadState.abbruch Then Exit Sub
        ' Example: the root element runs at 1, its children at 2 and its grandchildren at 3.
        int_level += 1
        Dim i As Integer

        Dim node_text As String = FormatNodeString(xml_node)
        ' An empty string comes back only for Text and CDATA nodes without children; their content
        ' has already been read through the InnerText of the parent element.
        If node_text = "" Then Exit Sub ' Nothing to print

        If Not ignoreChild Then
            If Not (xml_node.ChildNodes Is Nothing) Then
                For i = 0 To xml_node.ChildNodes.Count - 1
                    ' Err is cleared before each child so the check below sees only errors raised
                    ' while that child's subtree ran; under On Error Resume Next such an error
                    ' does not leave the loop by itself.
                    Err.Clear()
                    DisplayDomNode(xml_node.ChildNodes.Item(i))
                    If Err.Number <> 0 Then
                        app.msgBoxComm(Err.Source & vbCrLf & Err.Description)
                        ' Storing the number in DBErr stops the rest of the walk at the next entry
                        ' check.
                        DBErr = Err.Number
                    End If
                    ' Undoes the child's increment; the guard keeps the depth from going below
                    ' zero when a child returned before incrementing.
                    If int_level > 0 Then int_level -= 1
                    ' A value of 2 here means a child of a depth-2 element has just finished, so
                    ' any head block opened below it ends: the head flags and ignoreChild are
                    ' dropped and the next element is neither taken as a head column nor skipped.
                    If int_level = 2 Then
                        flagInsProfilKopf = False
                        flagInsStahlKopf = False
                        flagInsFarbKopf = False
                        ignoreChild = False
                    End If
                    ' A value of 1 here means a direct child of the root has finished, so the
                    ' profile, steel and colour names do not carry over to the next top-level
                    ' element; aktIdProfilName and aktHersteller are kept.
                    If int_level = 1 Then
                        aktProfilName = ""
                        aktStahlName = ""
                        aktFarbe = ""
                    End If
                    If int_level = 0 Then
                    End If
                Next i
            End If
        End If
        ' While a head block is open, ignoreChild must outlive this node so the remaining columns
        ' of that head stay skipped. Otherwise it is cleared here, which also ends the skip
        ' started by Formeln or Formeleinsatz.
        If Not (flagInsProfilKopf Or flagInsStahlKopf Or flagInsFarbKopf) Then
            'reset
            ignoreChild = False
        End If
    End Sub

    ''' <summary>
    ''' Handles one node and returns what DisplayDomNode uses to decide whether to go on: the name
    ''' for elements, a single blank for nodes that need no work, and an empty string only for Text
    ''' or CDATA without children.
    ''' </summary>
    Private Function FormatNodeString(ByRef xml_node As System.Xml.XmlNode) As String
        ' A blank rather than an empty start value keeps comments, processing instructions and
        ' similar nodes from ending the walk at that node.
        Dim node_text As String = " "

        If xml_node.NodeType = XmlNodeType.Comment Then
        ElseIf xml_node.NodeType = XmlNodeType.CDATA Or xml_node.NodeType = XmlNodeType.Text Then
            If xml_node.HasChildNodes = False Then
                node_text = ""
            End If
        ElseIf xml_node.NodeType = XmlNodeType.DocumentType Then
        ElseIf xml_node.NodeType = XmlNodeType.ProcessingInstruction Then
        ElseIf xml_node.NodeType = XmlNodeType.Entity Then
        ElseIf xml_node.NodeType = XmlNodeType.Notation Then
        ElseIf xml_node.NodeType = XmlNodeType.EntityReference Then
        ElseIf xml_node.NodeType = XmlNodeType.Document Then
            'Do nothing
        Else
            ' Since the walk starts at the root element, what reaches this branch is an element,
            ' and its name selects the handler.
            node_text = xml_node.Name

            Select Case xml_node.Name
                Case "Datei"
                    insDatei(xml_node.Attributes)
                Case "OptiZuschnittdaten"
                Case "Formeln"
                    If cFormel IsNot Nothing Then
                        ' The formula definitions go to cFormel as the whole OuterXml; ignoreChild
                        ' keeps the walk from visiting the same children again.
                        cFormel.init(xml_node.OuterXml, "", False, True)
                    End If
                    ignoreChild = True
                Case "Formel"
                    ' Formel, Einsatz and Profil are only valid inside a Formeln or Formeleinsatz
                    ' subtree, which is never walked, so meeting one anywhere else stops the
                    ' import.
                    app.msgBoxComm("Unknown Nodename :" & xml_node.Name)
                    DBErr = 1
                Case "Formeleinsatz"
                    ' Same as Formeln, but the XML is passed as the second argument of
                    ' cFormel.init instead of the first.
                    ignoreChild = True
                    If cFormel IsNot Nothing Then
                        cFormel.init("", xml_node.OuterXml, False, True)
                    End If
                Case "Einsatz"
                    app.msgBoxComm("Unknown Nodename :" & xml_node.Name)
                    DBErr = 1
                Case "Profil"
                    app.msgBoxComm("Unknown Nodename :" & xml_node.Name)
                    DBErr = 1
                Case "ProfilBearb"
                    ' Each of these machining elements passes its own name, which insBearbeitung
                    ' uses as the contour label.
                    insBearbeitung(xml_node.Name, xml_node.Attributes)
                Case "Bohrung"
                    insBearbeitung(xml_node.Name, xml_node.Attributes)
                Case "Kreis"
                    insBearbeitung(xml_node.Name, xml_node.Attributes)
                Case "Langloch"
                    insBearbeitung(xml_node.Name, xml_node.Attributes)
                Case "Rechteck"
                    insBearbeitung(xml_node.Name, xml_node.Attributes)
                Case "Kontur"
                    insBearbeitung(xml_node.Name, xml_node.Attributes)
                Case "Konturdaten"
                    insKonturdaten(xml_node.Attributes)
                Case "Konturprogramme"
                Case "Profildaten"
                    ' Profildaten sets the current profile and its id; Stahldaten and Farbdaten
                    ' only set names and reuse that id.
                    insProfildaten(xml_node.Attributes)
                Case "Stahldaten"
                    insStahldaten(xml_node.Attributes)
                Case "Farbdaten"
                    insFarbdaten(xml_node.Attributes)
                Case "Profilkopf"
                    ' The head elements carry no data themselves; the flag makes each following
                    ' element of unknown name a column of that head, handled in Case Else.
                    flagInsProfilKopf = True
                Case "Stahlkopf"
                    flagInsStahlKopf = True
                Case "Farbkopf"
                    flagInsFarbKopf = True
                Case "Profilmacros"
                Case "Macro"
                    insMacro(xml_node.Attributes)
                Case "Parameter"
                    insParameter(xml_node.Attributes)
                ' Unknown names are routed in a fixed order: open profile head, then steel head,
                ' then colour head. With no head open but a profile already read, they become
                ' machining entries; otherwise the import stops. Example: an element Profilbreite
                ' while flagInsProfilKopf is set updates column Profilbreite of ProfilListe.
                Case Else
                    If flagInsProfilKopf Then
                        ' ignoreChild here means the user declined to overwrite this head, so its
                        ' remaining columns stay unchanged.
                        If Not ignoreChild Then
                            insProfilKopf(xml_node, xml_node.Attributes)
                        End If
                    Else
                        If flagInsStahlKopf Then
                            If Not ignoreChild Then
                                insStahlKopf(xml_node, xml_node.Attributes)
                            End If
                        Else
                            If flagInsFarbKopf Then
                                If Not ignoreChild Then
                                    insFarbKopf(xml_node, xml_node.Attributes)
                                End If
                            Else
                                If flagInsProfil Then
                                    insBearbeitung(xml_node.Name, xml_node.Attributes)
                                Else
                                    app.msgBoxComm("Nodename fehlt :" & xml_node.Name)
                                    DBErr = 1
                                End If
                            End If
                        End If
                    End If
            End Select
        End If
        Return node_text
    End Function
    ''' <summary>
    ''' Takes the lot name and file name from a Datei element. Both start empty, so a missing
    ''' attribute does not keep the value of an earlier file.
    ''' </summary>
    Public Sub insDatei(ByVal xml_namedNodeMap As System.Xml.XmlAttributeCollection)
        Dim insAttr As XmlAttribute
        Dim insValue As String = ""
        Dim index As Integer
        ' Clears DBErr. DisplayDomNode only gets here when DBErr was already 0, so this mainly
        ' matters when the routine is called from elsewhere.
        DBErr = 0
        aktDateiName = ""
        aktLosName = ""
        For index = 0 To xml_namedNodeMap.Count - 1
            insAttr = xml_namedNodeMap.Item(index)
            Select Case insAttr.Name
                Case "LosName"
                    aktLosName = insAttr.Value
                Case "Name"
                    aktDateiName = insAttr.Value
                Case Else
            End Select
        Next index
    End Sub
    ''' <summary>
    ''' Both KonturName and Name set the contour name; when both are present, the attribute that
    ''' comes later in the element wins.
    ''' </summary>
    Public Sub insKonturdaten(ByVal xml_namedNodeMap As System.Xml.XmlAttributeCollection)
        Dim insAttr As XmlAttribute
        Dim insValue As String = ""
        Dim index As Integer
        For index = 0 To xml_namedNodeMap.Count - 1
            insAttr = xml_namedNodeMap.Item(index)
            Select Case insAttr.Name
                Case "KonturName"
                    aktKonturName = insAttr.Value
                Case "Name"
                    aktKonturName = insAttr.Value
                Case Else
            End Select

        Next index
    End Sub
    ''' <summary>
    ''' Stores one machining element. It makes sure the contour exists through insKontur and, when a
    ''' tool number Wkz above 0 is given, passes the other attributes to insProfBearb for the
    ''' current manufacturer and profile.
    ''' </summary>
    Public Sub insBearbeitung(ByVal elementName As String, ByVal xml_namedNodeMap As System.Xml.XmlAttributeCollection)
        Dim insAttr As XmlAttribute
        Dim insValue As String = ""
        Dim index As Integer
        Dim konturName As String
        Dim bemerkung As String
        Dim wkz As Long
        Dim bnr As Long
        Dim fehler As Long
        Dim bezeichnung As String
        Dim idBearbeitung As Long
        Dim merk As Boolean
        Dim merkName As String
        Dim merkWert As String
        Dim liste As New Dictionary(Of String, String)
        ' Starting a machining element closes any open head block, so the elements after it are
        ' not written as head columns.
        flagInsProfilKopf = False
        flagInsStahlKopf = False
        flagInsFarbKopf = False
        'Bearbeitung einfügen:       
        If DBErr <> 0 Then Exit Sub
        bemerkung = ""
        wkz = 0
        bnr = 0
        bezeichnung = elementName
        For index = 0 To xml_namedNodeMap.Count - 1
            insAttr = xml_namedNodeMap.Item(index)
            Select Case insAttr.Name
                Case "Name"
                    bemerkung = insAttr.Value
                Case "BNr"
                    ' Implicit conversion of the attribute text: a value that is not a number
                    ' raises an error before the Err_Kon handler is armed, so the error leaves
                    ' this method.
                    bnr = insAttr.Value
                Case "Wkz"
                    wkz = insAttr.Value
                Case "Bezeichnung"
                    bezeichnung = insAttr.Value
                Case Else
            End Select
        Next index

        'Nicht bei Kontur einfügen, Konturname ergibt sich aus dem Elementname !
        If elementName <> "Kontur" Then bemerkung = elementName
        'Find Konturnamen:
        If bemerkung = "" Then
            ' Only a Kontur element without a Name attribute gets here, because every other
            ' element uses its own name as the label.
            app.msgBoxComm("Konturname NULL:" & elementName & vbCrLf & Err.Description)
            DBErr = Err.Number
            Exit Sub
        End If
        ' Without a manufacturer nothing is written, and the method returns with DBErr unchanged.
        If aktHersteller <> "" Then
            On Error GoTo Err_Kon
            If DBErr <> 0 Then Exit Sub
            ' insKontur gets the contour label and fills fehler; its return value becomes DBErr,
            ' and a non-zero value ends the method before any machining data is written.
            DBErr = insKontur(bemerkung, fehler)
            If DBErr <> 0 Then Exit Sub
            ' From here errors no longer jump to Err_Kon but go on with the next line; only the
            ' DBErr value returned by insProfBearb decides the outcome.
            On Error Resume Next
            Err.Clear()
            If wkz > 0 Then
                'falls Kopf gelesen wird
                merk = False
                ' merk tells insProfBearb whether the element has more than three attributes.
                ' Example: Name, BNr and Wkz give 3 and False; adding a fourth attribute gives 4
                ' and True.
                If xml_namedNodeMap.Count > 3 Then
                    merk = True
                End If
                For index = 0 To xml_namedNodeMap.Count - 1
                    insAttr = xml_namedNodeMap.Item(index)
                    ' Name is matched without regard to case and left out; every other attribute,
                    ' including BNr, Wkz and Bezeichnung, goes into liste under its exact name.
                    ' XML forbids duplicate attribute names, so Add never meets a key twice.
                    Select Case UCase(insAttr.Name)
                        Case "NAME"
                        Case Else
                            liste.Add(insAttr.Name, insAttr.Value)
                    End Select
                Next index
                If liste.Count > 0 Then
                    DBErr = insProfBearb(aktHersteller, aktProfilName, bemerkung, aktIdProfilName, fehler, wkz, bnr, liste, idBearbeitung, merk)
                End If
            End If
            If DBErr <> 0 Then Exit Sub
        End If
        Exit Sub
' Reached only by errors raised while On Error GoTo Err_Kon is active, that is, in the insKontur
' call.
Err_Kon:
        If Err.Number <> 0 Then
            DBErr = Err.Number
            app.msgBoxComm("Profilname konnte nicht in Profilliste ergänzt werden :" & aktHersteller & "/" & aktProfilName & " " & vbCrLf & Err.Description)
        End If
    End Sub
    ''' <summary>
    ''' Opens a new profile: the manufacturer falls back to the global hersteller unless the element
    ''' names one, the name comes from ProfilName or Name, and insProfilName registers it and sets
    ''' aktIdProfilName.
    ''' </summary>
    Public Sub insProfildaten(ByVal xml_namedNodeMap As System.Xml.XmlAttributeCollection)
        Dim insAttr As XmlAttribute
        Dim insValue As String = ""
        Dim index As Integer
        Dim konturName As String
        Dim wkz As Integer
        Dim bnr As Integer
        ' Reset to the default first so a manufacturer from an earlier profile is not inherited.
        aktHersteller = hersteller
        For index = 0 To xml_namedNodeMap.Count - 1
            insAttr = xml_namedNodeMap.Item(index)
            Select Case insAttr.Name
                Case "ProfilName"
                    aktProfilName = insAttr.Value
                Case "Profilhersteller"
                    aktHersteller = insAttr.Value
                Case "ProfilHersteller"
                    aktHersteller = insAttr.Value
                Case "Name"
                    aktProfilName = insAttr.Value
                Case Else
            End Select
        Next index
        ' aktProfilName is not cleared in this method; it is empty here only because
        ' DisplayDomNode clears it after each top-level element, so a Profildaten without a name
        ' attribute at that point stops the import.
        If aktProfilName <> "" Then
            insProfilName()
        Else
            DBErr = 1
            app.msgBoxComm("No Profilename specified !")
            Exit Sub
        End If
        ' From now on, elements with unknown names are accepted as machining entries (see the Case
        ' Else of FormatNodeString).
        If Not flagInsProfil Then
            flagInsProfil = True
        End If
        showStatus(Nothing, "Profil: " & aktProfilName, False)
    End Sub
    ''' <summary>
    ''' Selects the steel for the Stahlkopf columns that follow. The profile name and manufacturer
    ''' may change here, but aktIdProfilName is not looked up again, so insStahlKopf writes with the
    ''' id of the last insProfilName call.
    ''' </summary>
    Public Sub insStahldaten(ByVal xml_namedNodeMap As System.Xml.XmlAttributeCollection)
        Dim insAttr As XmlAttribute
        Dim insValue As String = ""
        Dim index As Integer
        Dim konturName As String
        For index = 0 To xml_namedNodeMap.Count - 1
            insAttr = xml_namedNodeMap.Item(index)
            Select Case insAttr.Name
                Case "StahlName"
                    aktStahlName = insAttr.Value
                Case "ProfilName"
                    aktProfilName = insAttr.Value
                Case "Profilhersteller"
                    aktHersteller = insAttr.Value
                Case "ProfilHersteller"
                    aktHersteller = insAttr.Value
                Case "Name"
                    aktProfilName = insAttr.Value
                Case Else
            End Select
        Next index
        If aktStahlName <> "" Then
        End If
        If Not flagInsProfil Then
            flagInsProfil = True
        End If
    End Sub
    ''' <summary>
    ''' Works like insStahldaten for a colour: it sets aktFarbe for the Farbkopf columns that follow
    ''' and reuses the current aktIdProfilName.
    ''' </summary>
    Public Sub insFarbdaten(ByVal xml_namedNodeMap As System.Xml.XmlAttributeCollection)
        Dim insAttr As XmlAttribute
        Dim insValue As String = ""
        Dim index As Integer
        Dim konturName As String
        For index = 0 To xml_namedNodeMap.Count - 1
            insAttr = xml_namedNodeMap.Item(index)
            Select Case insAttr.Name
                Case "Farbe"
                    aktFarbe = insAttr.Value
                Case "ProfilName"
                    aktProfilName = insAttr.Value
                Case "Profilhersteller"
                    aktHersteller = insAttr.Value
                Case "ProfilHersteller"
                    aktHersteller = insAttr.Value
                Case "Name"
                    aktProfilName = insAttr.Value
                Case Else
            End Select
        Next index
        If aktFarbe <> "" Then
        End If
        If Not flagInsProfil Then
            flagInsProfil = True
        End If
    End Sub
    ''' <summary>
    ''' Registers the current profile for the later formula pass, then looks it up or creates it
    ''' through insProfil and keeps its id in aktIdProfilName.
    ''' </summary>
    Public Sub insProfilName()
        Dim bemerkung As String
        Dim flagDm As String
        Dim flagMixMtrl As String
        Dim idProfilName As Long
        On Error Resume Next
        If DBErr <> 0 Then Exit Sub
        ' Cleared first, so after a failed insProfil the id stays 0 and DBErr becomes 1.
        aktIdProfilName = 0
        ' Keyed by profile name; VB Collection keys ignore case, so IPE100 and ipe100 count once
        ' and the formula pass runs once per profile. The name is added before insProfil runs, so
        ' it is listed even if that call fails.
        If Not colLoadProfile.Contains(aktProfilName) Then
            colLoadProfile.Add(aktProfilName, aktProfilName)
        End If
        If insProfil(aktHersteller, aktProfilName, 0, idProfilName) <> 0 Then
            DBErr = 1
        Else
            aktIdProfilName = idProfilName
        End If
    End Sub
    ''' <summary>
    ''' Writes one profile head column: the element name is the ProfilListe column and its InnerText
    ''' the value, in the row of aktIdProfilName. At the Bezeichnung column, the overwrite state
    ''' decides whether an existing head may be changed.
    ''' </summary>
    Public Sub insProfilKopf(ByRef xml_node As System.Xml.XmlNode, ByVal xml_namedNodeMap As System.Xml.XmlAttributeCollection)
        'Konvertiert nach dem List-Item der Tablle aktuell zu lesende Profile
        Dim aktIn As String        'das Profilkopfattribut(Spalte ProfilListe)
        Dim aktWert As String      'der aktuelle Wert in der Tabelle ProfilName
        Dim insValue As String = ""
        Dim index As Integer
        Dim konturName As String
        Dim flagLoad As Boolean
        If DBErr <> 0 Then Exit Sub
        insValue = ""
        Try
            ' InnerText joins all text below the element. An empty value skips the overwrite
            ' check, and the column is still updated to an empty string.
            insValue = xml_node.InnerText
            If insValue <> "" Then
                Try
                    Select Case overwriteMsg
                        Case enumXMLLoadState.none
                        Case enumXMLLoadState.testOverwrite
                            ' Prüfen, ob in Kopf Eintrag bereits besteht und evtl. authr. anbieten zu überschreiben:
                            If xml_node.Name.ToUpper = "BEZEICHNUNG" Then
                                sql = "Select * from ProfilListe Where IDProfilName=" & aktIdProfilName
                                cTmp = New OleDbCommand(sql, connProf)
                                rTmp = cTmp.ExecuteReader
                                If rTmp.HasRows Then
                                    rTmp.Read()
                                    ' A head counts as existing when Profilbreite or Profilhoehe
                                    ' is non-zero. If a conversion fails, for example on a null
                                    ' column, the inner Catch takes it and the column is simply
                                    ' written.
                                    If CInt(rTmp("Profilbreite")) <> 0 Or CInt(rTmp("Profilhoehe")) <> 0 Then

                                        ' The user is asked once per import: Yes and No move the
                                        ' state away from testOverwrite, so later profiles follow
                                        ' that answer without asking; Cancel sets abbruch, which
                                        ' DisplayDomNode checks on every node.
                                        Select Case MsgBox(app.resStr("Daten überschreiben?"), MsgBoxStyle.YesNoCancel + MsgBoxStyle.SystemModal)
                                            Case MsgBoxResult.Yes
                                                overwriteMsg = enumXMLLoadState.overwrite
                                            Case MsgBoxResult.No
                                                overwriteMsg = enumXMLLoadState.doNotOverwrite
                                                ' ignoreChild makes FormatNodeString pass over the
                                                ' remaining columns of this head until
                                                ' DisplayDomNode clears it.
                                                ignoreChild = True
                                                rTmp.Close()
                                                Exit Sub
                                            Case MsgBoxResult.Cancel
                                                overwriteMsg = enumXMLLoadState.abbruch
                                                ignoreChild = True
                                                rTmp.Close()
                                                Exit Sub
                                        End Select
                                    End If
                                End If
                                rTmp.Close()
                            End If
                        Case enumXMLLoadState.overwrite
                        ' After a No, every later profile with an existing head is skipped the
                        ' same way, without asking.
                        Case enumXMLLoadState.doNotOverwrite
                            ' Prüfen, ob in Kopf Eintrag bereits besteht und evtl. überspringen:
                            If xml_node.Name.ToUpper = "BEZEICHNUNG" Then
                                sql = "Select * from ProfilListe Where IDProfilName=" & aktIdProfilName
                                cTmp = New OleDbCommand(sql, connProf)
                                rTmp = cTmp.ExecuteReader
                                If rTmp.HasRows Then
                                    rTmp.Read()
                                    If CInt(rTmp("Profilbreite")) <> 0 Or CInt(rTmp("Profilhoehe")) <> 0 Then
                                        ignoreChild = True
                                        rTmp.Close()
                                        Exit Sub
                                    End If
                                End If
                                rTmp.Close()
                            End If
                        Case enumXMLLoadState.abbruch
                            ignoreChild = True
                            Exit Sub
                    End Select
                Catch ex As Exception
                End Try
            End If
            ' The text value is quoted with its embedded quotes doubled, and the column name is
            ' the element name in brackets. Example: the text Typ 'A' becomes Set
            ' [Bezeichnung]='Typ ''A'''.
            sql = "Update ProfilListe Set [" & xml_node.Name & "]='" & Replace(insValue, "'", "''") & "' Where IDProfilName=" & aktIdProfilName & ""
            cTmp = New OleDbCommand(sql, connProf)
            cTmp.ExecuteNonQuery()
        Catch ex As Exception
            ' When flagImportIgnoreError is set, the failed column is dropped and the import goes
            ' on.
            If flagImportIgnoreError = 0 Then
                app.msgBoxComm("Element:" & xml_node.Name & " konnte nicht in Profilliste ergänzt werden :" & aktHersteller & "/" & aktProfilName & " " & vbCrLf & Err.Description)
                DBErr = 1
            End If
        End Try
        ' Any error still recorded in the VB Err object also counts as a failure; it is cleared so
        ' the check in DisplayDomNode after this child does not see it.
        If Err.Number <> 0 Then
            DBErr = 1
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Works like insProfilKopf, but for the Stahldaten row identified by aktIdProfilName and
    ''' aktStahlName; the row is created on first use, then each element updates one column.
    ''' </summary>
    Public Sub insStahlKopf(ByRef xml_node As System.Xml.XmlNode, ByVal xml_namedNodeMap As System.Xml.XmlAttributeCollection)
        'Konvertiert nach dem List-Item der Tablle aktuell zu lesende Profile
        Dim aktIn As String        'das Profilkopfattribut(Spalte ProfilListe)
        Dim aktWert As String      'der aktuelle Wert in der Tabelle ProfilName
        Dim insValue As String = ""
        Dim index As Integer
        Dim konturName As String
        Dim flagLoad As Boolean
        If DBErr <> 0 Then Exit Sub
        insValue = ""
        Try
            insValue = xml_node.InnerText
            If insValue <> "" Then
                Try
                    Select Case overwriteMsg
                        Case enumXMLLoadState.none
                        Case enumXMLLoadState.testOverwrite
                            ' Prüfen, ob in Kopf Eintrag bereits besteht und evtl. authr. anbieten zu überschreiben:
                            If xml_node.Name.ToUpper = "BEZEICHNUNG" Then
                                sql = "Select * from Stahldaten Where IDProfilName=" & aktIdProfilName & " and Stahlname='" & Replace(aktStahlName, "'", "''") & "'"
                                cTmp = New OleDbCommand(sql, connProf)
                                rTmp = cTmp.ExecuteReader
                                If rTmp.HasRows Then
                                    rTmp.Read()
                                    ' Besides the SQL filter, the stored steel name must compare
                                    ' equal to aktStahlName before the user is asked.
                                    If rTmp("Stahlname").ToString = aktStahlName Then
                                        Select Case MsgBox(app.resStr("Daten überschreiben?"), MsgBoxStyle.YesNoCancel + MsgBoxStyle.SystemModal)
                                            Case MsgBoxResult.Yes
                                                overwriteMsg = enumXMLLoadState.overwrite
                                            Case MsgBoxResult.No
                                                overwriteMsg = enumXMLLoadState.doNotOverwrite
                                                ignoreChild = True
                                                rTmp.Close()
                                                Exit Sub
                                            Case MsgBoxResult.Cancel
                                                overwriteMsg = enumXMLLoadState.abbruch
                                                ignoreChild = True
                                                rTmp.Close()
                                                Exit Sub
                                        End Select
                                    End If
                                End If
                                rTmp.Close()
                            End If
                        Case enumXMLLoadState.overwrite
                        Case enumXMLLoadState.doNotOverwrite
                            ' Prüfen, ob in Kopf Eintrag bereits besteht und evtl. überspringen:
                            If xml_node.Name.ToUpper = "BEZEICHNUNG" Then
                                sql = "Select * from Stahldaten Where IDProfilName=" & aktIdProfilName & " and Stahlname='" & Replace(aktStahlName, "'", "''") & "'"
                                cTmp = New OleDbCommand(sql, connProf)
                                rTmp = cTmp.ExecuteReader
                                If rTmp.HasRows Then
                                    rTmp.Read()
                                    If rTmp("Stahlname").ToString = aktStahlName Then
                                        ignoreChild = True
                                        rTmp.Close()
                                        Exit Sub
                                    End If
                                End If
                                rTmp.Close()
                            End If
                        Case enumXMLLoadState.abbruch
                            ignoreChild = True
                            Exit Sub
                    End Select
                Catch ex As Exception
                End Try
            End If
            ' The insert only adds the key columns, so the update below always targets an existing
            ' row. Example: the first column for a steel inserts the pair (name, id), and later
            ' columns only update that row.
            sql = "Select * from Stahldaten Where IDProfilName=" & aktIdProfilName & " and Stahlname='" & Replace(aktStahlName, "'", "''") & "'"
            cTmp = New OleDbCommand(sql, connProf)
            rTmp = cTmp.ExecuteReader
            If rTmp.HasRows Then
                rTmp.Close()
            Else
                rTmp.Close()
                sql = "Insert into Stahldaten (Stahlname,IDProfilname) Values ('" & Replace(aktStahlName, "'", "''") & "', " & aktIdProfilName & ")"
                cTmp = New OleDbCommand(sql, connProf)
                cTmp.ExecuteNonQuery()
            End If
            sql = "Update Stahldaten Set [" & xml_node.Name & "]='" & Replace(insValue, "'", "''") & "' Where IDProfilName=" & aktIdProfilName & " and Stahlname='" & Replace(aktStahlName, "'", "''") & "'"
            cTmp = New OleDbCommand(sql, connProf)
            cTmp.ExecuteNonQuery()
        Catch ex As Exception
            If flagImportIgnoreError = 0 Then
                app.msgBoxComm("Element:" & xml_node.Name & " konnte nicht in den Stahldaten ergänzt werden :" & aktHersteller & "/" & aktProfilName & "/" & aktStahlName & " " & vbCrLf & Err.Description)
                DBErr = 1
            End If
        End Try
        If Err.Number <> 0 Then
            DBErr = 1
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as insStahlKopf, for the FarbKorrekturListe row keyed by aktIdProfilName and
    ''' aktFarbe.
    ''' </summary>
    Public Sub insFarbKopf(ByRef xml_node As System.Xml.XmlNode, ByVal xml_namedNodeMap As System.Xml.XmlAttributeCollection)
        'Konvertiert nach dem List-Item der Tablle aktuell zu lesende Profile
        Dim aktIn As String        'das Profilkopfattribut(Spalte ProfilListe)
        Dim aktWert As String      'der aktuelle Wert in der Tabelle ProfilName
        Dim insValue As String = ""
        Dim index As Integer
        Dim konturName As String
        Dim flagLoad As Boolean
        If DBErr <> 0 Then Exit Sub
        insValue = ""
        Try
            insValue = xml_node.InnerText
            If insValue <> "" Then
                Try
                    Select Case overwriteMsg
                        Case enumXMLLoadState.none
                        Case enumXMLLoadState.testOverwrite
                            ' Prüfen, ob in Kopf Eintrag bereits besteht und evtl. authr. anbieten zu überschreiben:
                            If xml_node.Name.ToUpper = "BEZEICHNUNG" Then
                                sql = "Select * from FarbKorrekturListe Where IDProfilName=" & aktIdProfilName & " and Farbe='" & Replace(aktFarbe, "'", "''") & "'"
                                cTmp = New OleDbCommand(sql, connProf)
                                rTmp = cTmp.ExecuteReader
                                If rTmp.HasRows Then
                                    rTmp.Read()
                                    If rTmp("Farbe").ToString = aktFarbe Then
                                        Select Case MsgBox(app.resStr("Daten überschreiben?"), MsgBoxStyle.YesNoCancel + MsgBoxStyle.SystemModal)
                                            Case MsgBoxResult.Yes
                                                overwriteMsg = enumXMLLoadState.overwrite
                                            Case MsgBoxResult.No
                                                overwriteMsg = enumXMLLoadState.doNotOverwrite
                                                ignoreChild = True
                                                rTmp.Close()
                                                Exit Sub
                                            Case MsgBoxResult.Cancel
                                                overwriteMsg = enumXMLLoadState.abbruch
                                                ignoreChild = True
                                                rTmp.Close()
                                                Exit Sub
                                        End Select
                                    End If
                                End If
                                rTmp.Close()
                            End If
                        Case enumXMLLoadState.overwrite
                        Case enumXMLLoadState.doNotOverwrite
                            ' Prüfen, ob in Kopf Eintrag bereits besteht und evtl. überspringen:
                            If xml_node.Name.ToUpper = "BEZEICHNUNG" Then
                                sql = "Select * from FarbKorrekturListe Where IDProfilName=" & aktIdProfilName & " and Farbe='" & Replace(aktFarbe, "'", "''") & "'"
                                cTmp = New OleDbCommand(sql, connProf)
                                rTmp = cTmp.ExecuteReader
                                If rTmp.HasRows Then
                                    rTmp.Read()
                                    If rTmp("Farbe").ToString = aktFarbe Then
                                        ignoreChild = True
                                        rTmp.Close()
                                        Exit Sub
                                    End If
                                End If
                                rTmp.Close()
                            End If
                        Case enumXMLLoadState.abbruch
                            ignoreChild = True
                            Exit Sub


                    End Select
                Catch ex As Exception
                End Try
            End If
            sql = "Select * from FarbKorrekturListe Where IDProfilName=" & aktIdProfilName & " and Farbe='" & Replace(aktFarbe, "'", "''") & "'"
            cTmp = New OleDbCommand(sql, connProf)
            rTmp = cTmp.ExecuteReader
            If rTmp.HasRows Then
                rTmp.Close()
            Else
                rTmp.Close()
                sql = "Insert into FarbKorrekturListe (Farbe,IDProfilname) Values ('" & Replace(aktFarbe, "'", "''") & "', " & aktIdProfilName & ")"
                cTmp = New OleDbCommand(sql, connProf)
                cTmp.ExecuteNonQuery()
            End If
            sql = "Update FarbKorrekturListe Set [" & xml_node.Name & "]='" & Replace(insValue, "'", "''") & "' Where IDProfilName=" & aktIdProfilName & " and Farbe='" & Replace(aktFarbe, "'", "''") & "'"
            cTmp = New OleDbCommand(sql, connProf)
            cTmp.ExecuteNonQuery()
        Catch ex As Exception
            If flagImportIgnoreError = 0 Then
                app.msgBoxComm("Element:" & xml_node.Name & " konnte nicht in der FarbKorrekturListe ergänzt werden :" & aktHersteller & "/" & aktProfilName & "/" & aktFarbe & " " & vbCrLf & Err.Description)
                DBErr = 1
            End If
        End Try
        If Err.Number <> 0 Then
            DBErr = 1
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Finds or creates an NC program entry by its name, resolves its IDBearbeitung, copies the
    ''' other attributes into its columns and leaves the id in aktIdBearbeitung for the Parameter
    ''' elements that follow. The return value is set to 1 at the start and never changed.
    ''' </summary>
    Friend Function insMacro(ByVal xml_namedNodeMap As System.Xml.XmlAttributeCollection) As Long
        Dim insAttr As XmlAttribute
        Dim flag As Integer = 0
        Dim insValue As String = ""
        Dim idxNr As Integer
        Dim index As Integer
        Dim such As String = ""
        Dim bezeichnung As String = ""
        Dim idBearbeitung As Integer = 0
        insMacro = 1
        insValue = ""
        For index = 0 To xml_namedNodeMap.Count - 1
            insAttr = xml_namedNodeMap.Item(index)
            Select Case insAttr.Name
                Case "Name"
                    bezeichnung = insAttr.Value
                Case "IDBearbeitung"
                    ' Implicit conversion to Integer. The id from the file is stored at once, so
                    ' it is in aktIdBearbeitung even if the method leaves early.
                    idBearbeitung = insAttr.Value
                    aktIdBearbeitung = idBearbeitung
                Case Else
            End Select
        Next index
        ' Both a name and a non-zero id are required; otherwise only a message is shown and
        ' nothing is written.
        If bezeichnung = "" Or idBearbeitung = 0 Then
            app.msgBoxComm(app.resStr("Macro nicht angelegt !", "MacroNichtAngelegt") & " " & bezeichnung)
            Exit Function
        End If
        showStatus(Nothing, "Macro: " & bezeichnung, False)
        Try
            ' When openProf returns True, the macro is not stored.
            If openProf() Then Exit Function
        Catch ex As Exception
        End Try
        Try
            sql = "Select * from [NC-ProgrammeListe] where Bezeichnung='" & Replace(bezeichnung, "'", "''") & "'"
            cTmp = New OleDbCommand(sql, connProf)
            rTmp = cTmp.ExecuteReader()
            ' No entry has this name: the id from the file is used unless another entry already
            ' holds it, in which case MAX+1 is taken. Example: file id 7 is taken and MAX is 12,
            ' so the new id is 13. If CInt fails on the MAX value, the id becomes 1.
            If rTmp.HasRows = False Then
                'Zum Namen kein Eintrag vorhanden
                sql = "Select * from [NC-ProgrammeListe] where IDBearbeitung=" & idBearbeitung
                cTmp = New OleDbCommand(sql, connProf)
                rTmp = cTmp.ExecuteReader()
                If rTmp.HasRows = True Then
                    'ID Nummer  vorhanden
                    sql = "Select MAX(IDBearbeitung) as newIDBearbeitung from [NC-ProgrammeListe]"
                    cTmp = New OleDbCommand(sql, connProf)
                    rTmp = cTmp.ExecuteReader()
                    If rTmp.HasRows = True Then
                        rTmp.Read()
                        Try
                            idBearbeitung = CInt(rTmp("newIDBearbeitung")) + 1
                        Catch ex As Exception
                            idBearbeitung = 1
                        End Try
                        rTmp.Close()
                    Else
                        app.msgBoxComm(app.resStr("Macro nicht angelegt !", "MacroNichtAngelegt") & " " & bezeichnung)
                        Exit Function
                    End If
                End If
                'Falls noch kein Begriff vorhanden Macro einfügen und Verkettung im ProfilType eintragen:
                sql = "Insert into [NC-ProgrammeListe] (Bezeichnung,IDBearbeitung) Values ('" & Replace(bezeichnung, "'", "''") & "', " & idBearbeitung & ")"
                cTmp = New OleDbCommand(sql, connProf)
                cTmp.ExecuteNonQuery()
            Else
                ' An entry with this name exists: its stored id and spelling replace the values
                ' from the file, so the file's IDBearbeitung is not used.
                rTmp.Read()
                idBearbeitung = rTmp("IDBearbeitung")
                bezeichnung = rTmp("Bezeichnung").ToString
                'kontrolle einer eindeutigen ID Nummer
                If rTmp.Read Then
                    app.msgBoxComm(app.resStr("Macro nicht angelegt !", "MacroNichtAngelegt") & " " & bezeichnung)
                    Exit Function
                End If
            End If
            rTmp.Close()
            ' Parameter elements that follow link to this final id, which need not be the one
            ' given in the file.
            aktIdBearbeitung = idBearbeitung
            If idBearbeitung <> 0 Then
                For index = 0 To xml_namedNodeMap.Count - 1
                    insAttr = xml_namedNodeMap.Item(index)
                    If insAttr.Value <> "" Then
                        Select Case insAttr.Name
                            Case "Name"
                            Case "IDBearbeitung"
                            ' Name and IDBearbeitung are handled above, and Visible and Anwahl are
                            ' never copied from the file; every other non-empty attribute is
                            ' written to the column of the same name.
                            Case "Visible"
                            Case "Anwahl"
                            Case Else
                                ' The value is tried first as the raw string. If the provider
                                ' rejects it, for example for a numeric or Yes/No column, it is
                                ' tried again with literalWert's Double or Boolean; if that also
                                ' fails, the attribute is dropped without a message.
                                Try
                                    sql = "Update [NC-ProgrammeListe] Set [" & insAttr.Name & "]=? Where IDBearbeitung=" & idBearbeitung & ""
                                    cTmp = New OleDbCommand(sql, connProf)
                                    cTmp.Parameters.AddWithValue("?", insAttr.Value)
                                    cTmp.ExecuteNonQuery()
                                Catch ex As Exception
                                    Try
                                        sql = "Update [NC-ProgrammeListe] Set [" & insAttr.Name & "]=? Where IDBearbeitung=" & idBearbeitung & ""
                                        cTmp = New OleDbCommand(sql, connProf)
                                        cTmp.Parameters.AddWithValue("?", literalWert(insAttr.Value))
                                        cTmp.ExecuteNonQuery()
                                    Catch ex1 As Exception
                                    End Try
                                End Try
                        End Select
                    End If
                Next index
            End If
        Catch ex As Exception
            app.msgBoxComm(ex, app.resStr("Macro nicht angelegt !", "MacroNichtAngelegt") & " " & bezeichnung)
        End Try
        Try
            ' The connection is closed and reopened after every macro.
            If connProf.State = ConnectionState.Open Then
                connProf.Close()
            End If
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function
    ''' <summary>
    ''' Finds or creates a parameter name, links it to the current macro through NC-StdParameter and
    ''' copies the other attributes into either table. Like insMacro, it returns 1 in every case.
    ''' </summary>
    Friend Function insParameter(ByVal xml_namedNodeMap As System.Xml.XmlAttributeCollection) As Long
        Dim insAttr As XmlAttribute
        Dim flag As Integer = 0
        Dim insValue As String = ""
        Dim idxNr As Integer
        Dim index As Integer
        Dim such As String = ""
        Dim bezeichnung As String = ""
        Dim idParameterName As Integer = 0
        insParameter = 1
        insValue = ""
        For index = 0 To xml_namedNodeMap.Count - 1
            insAttr = xml_namedNodeMap.Item(index)
            Select Case insAttr.Name
                Case "Name"
                    bezeichnung = insAttr.Value
                Case "IDParameterName"
                    idParameterName = insAttr.Value
                Case Else
            End Select
        Next index
        If bezeichnung = "" Or idParameterName = 0 Then
            app.msgBoxComm(app.resStr("Parameter nicht angelegt !", "ParameterNichtAngelegt") & " " & bezeichnung)
            Exit Function
        End If
        showStatus(Nothing, "Parameter: " & bezeichnung, False)
        Try
            If openProf() Then Exit Function
        Catch ex As Exception
        End Try
        Try
            ' Lookup order: id and name together, then name alone, whose id is taken over. Only if
            ' both fail is a new name created with id MAX+1, or 1 when CInt fails. Example: name
            ' unknown and MAX 40 gives id 41.
            sql = "Select * from [NC-ParameterNamen] where IDParameterName=" & idParameterName & " and ParameterName='" & Replace(bezeichnung, "'", "''") & "'"
            cTmp = New OleDbCommand(sql, connProf)
            rTmp = cTmp.ExecuteReader()
            If rTmp.HasRows = False Then
                sql = "Select * from [NC-ParameterNamen] where ParameterName='" & Replace(bezeichnung, "'", "''") & "'"
                cTmp = New OleDbCommand(sql, connProf)
                rTmp = cTmp.ExecuteReader()
                If rTmp.HasRows = True Then
                    rTmp.Read()
                    idParameterName = rTmp("IDParameterName")
                    rTmp.Close()
                Else
                    sql = "Select MAX(IDParameterName) as newIDParameterName from [NC-ParameterNamen]"
                    cTmp = New OleDbCommand(sql, connProf)
                    rTmp = cTmp.ExecuteReader()
                    If rTmp.HasRows = True Then
                        rTmp.Read()
                        Try
                            idParameterName = CInt(rTmp("newIDParameterName")) + 1
                        Catch ex As Exception
                            idParameterName = 1
                        End Try
                        rTmp.Close()
                        sql = "Insert into [NC-ParameterNamen] (IDParameterName,ParameterName) Values (" & idParameterName & ", ?)"
                        cTmp = New OleDbCommand(sql, connProf)
                        cTmp.Parameters.AddWithValue("?", bezeichnung)
                        cTmp.ExecuteNonQuery()
                    Else
                        app.msgBoxComm(app.resStr("Parameter nicht angelegt !", "ParameterNichtAngelegt") & " " & bezeichnung)
                        Exit Function
                    End If
                End If
            End If
            ' The link is keyed by aktIdBearbeitung, so a Parameter must come after its Macro;
            ' without one it uses the id left from the last macro handled.
            sql = "Select * from [NC-StdParameter] where IDBearbeitung=" & aktIdBearbeitung & " and IDParameterName=" & idParameterName
            cTmp = New OleDbCommand(sql, connProf)
            rTmp = cTmp.ExecuteReader()
            If rTmp.HasRows = False Then
                'Parameter nicht vorhanden Parameter einfügen und Verkettung im ProfilType eintragen:
                sql = "Insert into [NC-StdParameter] (IDBearbeitung,IDParameterName) Values (" & aktIdBearbeitung & "," & idParameterName & ")"
                cTmp = New OleDbCommand(sql, connProf)
                cTmp.ExecuteNonQuery()
            Else
                rTmp.Read()
                idParameterName = rTmp("IDParameterName")
                'kontrolle einer eindeutigen ID Nummer
                If rTmp.Read Then
                    app.msgBoxComm(app.resStr("Parameter nicht angelegt !", "ParameterNichtAngelegt") & " " & bezeichnung)
                    Exit Function
                End If
            End If
            rTmp.Close()
            If idParameterName <> 0 Then
                For index = 0 To xml_namedNodeMap.Count - 1
                    insAttr = xml_namedNodeMap.Item(index)
                    insValue = insAttr.Value
                    Dim tab As String = ""
                    If insValue <> "" Then
                        ' Bezeichnung and Dim go to NC-ParameterNamen, and every other named
                        ' attribute goes to NC-StdParameter. Name and IDParameterName leave tab
                        ' empty, so they also reach the Case Else cascade below.
                        Select Case insAttr.Name
                            Case "Name"
                            Case "IDParameterName"
                            Case "Bezeichnung", "Dim"
                                tab = "[NC-ParameterNamen]"
                            Case "Wert", "Zusatzbemerkung"
                                tab = "[NC-StdParameter]"
                            Case Else
                                tab = "[NC-StdParameter]"
                        End Select
                        Select Case tab
                            Case "[NC-StdParameter]"
                                Try
                                    ' Keyed by both ids, so this changes the value for the current
                                    ' macro only.
                                    sql = "Update [NC-StdParameter] Set [" & insAttr.Name & "]=? Where IDBearbeitung=" & aktIdBearbeitung & " and IDParameterName=" & idParameterName
                                    cTmp = New OleDbCommand(sql, connProf)
                                    cTmp.Parameters.AddWithValue("?", insValue)
                                    cTmp.ExecuteNonQuery()
                                Catch ex As Exception
                                    Try
                                        sql = "Update [NC-StdParameter] Set [" & insAttr.Name & "]=? Where IDBearbeitung=" & aktIdBearbeitung & " and IDParameterName=" & idParameterName
                                        cTmp = New OleDbCommand(sql, connProf)
                                        cTmp.Parameters.AddWithValue("?", literalWert(insValue))
                                        cTmp.ExecuteNonQuery()
                                    Catch exa As Exception
                                    End Try
                                End Try
                            Case "[NC-ParameterNamen]"
                                Try
                                    ' Keyed by the parameter id alone, so this changes the name
                                    ' entry shared by every macro that uses this parameter.
                                    sql = "Update [NC-ParameterNamen] Set [" & insAttr.Name & "]=? Where IDParameterName=" & idParameterName
                                    cTmp = New OleDbCommand(sql, connProf)
                                    cTmp.Parameters.AddWithValue("?", insValue)
                                    cTmp.ExecuteNonQuery()
                                Catch ex As Exception
                                    Try
                                        sql = "Update [NC-ParameterNamen] Set [" & insAttr.Name & "]=? Where IDParameterName=" & idParameterName
                                        cTmp = New OleDbCommand(sql, connProf)
                                        cTmp.Parameters.AddWithValue("?", literalWert(insValue))
                                        cTmp.ExecuteNonQuery()
                                    Catch exa As Exception
                                    End Try
                                End Try
                            ' Cascade for attributes without a fixed table: NC-StdParameter as a
                            ' string, then as literalWert, then NC-ParameterNamen as a string,
                            ' then as literalWert. The first update that raises no error ends it,
                            ' including one that matches no row; if all four fail, the attribute
                            ' is dropped.
                            Case Else
                                Try
                                    sql = "Update [NC-StdParameter] Set [" & insAttr.Name & "]=? Where IDBearbeitung=" & aktIdBearbeitung & " and IDParameterName=" & idParameterName & ""
                                    cTmp = New OleDbCommand(sql, connProf)
                                    cTmp.Parameters.AddWithValue("?", insValue)
                                    cTmp.ExecuteNonQuery()
                                Catch ex As Exception
                                    Try
                                        sql = "Update [NC-StdParameter] Set [" & insAttr.Name & "]=? Where IDBearbeitung=" & aktIdBearbeitung & " and IDParameterName=" & idParameterName & ""
                                        cTmp = New OleDbCommand(sql, connProf)
                                        cTmp.Parameters.AddWithValue("?", literalWert(insValue))
                                        cTmp.ExecuteNonQuery()
                                    Catch ex1 As Exception
                                        Try
                                            sql = "Update [NC-ParameterNamen] Set [" & insAttr.Name & "]=? Where IDParameterName=" & idParameterName
                                            cTmp = New OleDbCommand(sql, connProf)
                                            cTmp.Parameters.AddWithValue("?", insValue)
                                            cTmp.ExecuteNonQuery()
                                        Catch ex2 As Exception
                                            Try
                                                sql = "Update [NC-ParameterNamen] Set [" & insAttr.Name & "]=? Where IDParameterName=" & idParameterName
                                                cTmp = New OleDbCommand(sql, connProf)
                                                cTmp.Parameters.AddWithValue("?", literalWert(insValue))
                                                cTmp.ExecuteNonQuery()
                                            Catch ex3 As Exception
                                            End Try
                                        End Try
                                    End Try
                                End Try
                        End Select
                    End If
                Next index
            End If

        Catch ex As Exception
            app.msgBoxComm(ex, app.resStr("Parameter nicht angelegt !", "ParameterNichtAngelegt") & " " & bezeichnung)
        End Try
        Try
            If connProf.State = ConnectionState.Open Then
                connProf.Close()
            End If
            connProf.Open()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Function
    ''' <summary>
    ''' Turns attribute text into a typed value for a retried update: a number becomes a Double,
    ''' True or False becomes a Boolean, and anything else stays the same string. Example: 2.5 gives
    ''' 2.5, true gives True, and 2,5 comes back as text.
    ''' </summary>
    Private Function literalWert(ByVal wert As String) As Object
        Dim zahl As Double
        ' Float with the invariant culture allows a sign, a decimal point and an exponent but no
        ' thousands separator, so 1e3 becomes 1000 while 2,5 fails here.
        If Double.TryParse(wert, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, zahl) Then Return zahl
        Dim wahr As Boolean
        If Boolean.TryParse(wert, wahr) Then Return wahr
        Return wert
    End Function
End Module
