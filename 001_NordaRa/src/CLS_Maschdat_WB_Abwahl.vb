' Keeps a set of selection records, each with a name, a selected flag and two numeric ordering
' values, loaded from a Jet database table or from XML and written back to XML or shown in
' WinForms controls. All records live in one dictionary keyed by name. The integer overloads turn
' a number into that key through a format string from Settings, so lookups by number and by string
' must produce the same key. ReadMaschdat merges table rows into the set, while ReadXMLNode
' replaces the whole set.
Imports System.Xml

<Serializable()>
Public Class CLS_Maschdat_WB_Abwahl
  Private _WBs As New Dictionary(Of String, CLS_WB_Abwahl)
  Private _LastWriteTime As Date
  Public Class CLS_WB_Abwahl
    Public Name As String
    Public Angewaehlt As Boolean
    Public PositionImEinfahrmenu As Double
    Public OptimierParameterReihenfolge As Double
    ''' <summary>
    ''' The Name parameter, not the field, becomes the attribute, so the outer writer stores the
    ''' dictionary key.
    ''' </summary>
    Public Sub WriteToXML(ByVal Writer As XmlWriter, ByVal Name As String)
      Writer.WriteStartElement("WB")
      Writer.WriteAttributeString("Name", Name)
      Writer.WriteAttributeString("Angewaehlt", Angewaehlt.ToString)
      Writer.WriteAttributeString("PositionImEinfahrmenu", XML_ValueString(PositionImEinfahrmenu))
      Writer.WriteAttributeString("OptimierParameterReihenfolge", XML_ValueString(OptimierParameterReihenfolge))
      Writer.WriteEndElement()
    End Sub
    Public Sub ReadXMLNode(ByVal XML As XmlNode)
      For Each Att As XmlAttribute In XML.Attributes
        Select Case Att.Name
          Case "Name" : Me.Name = Att.Value
          Case "Angewaehlt" : Angewaehlt = Att.Value = Boolean.TrueString
          Case "PositionImEinfahrmenu" : PositionImEinfahrmenu = XMLVal(Att)
          Case "OptimierParameterReihenfolge" : OptimierParameterReihenfolge = XMLVal(Att)
          Case Else : Throw Texte.AsException("[101]Unbekanntes Attribute '{0}' auf XML-Ebene 'WB_Abwahl'", Att.Name)
        End Select
      Next
    End Sub
  End Class
  Public Property WBs As Dictionary(Of String, CLS_WB_Abwahl)
    Set(ByVal value As Dictionary(Of String, CLS_WB_Abwahl))
      _WBs = value
    End Set
    Get
      Return _WBs
    End Get
  End Property
  Public Sub New()
  End Sub
  Default Public ReadOnly Property Item(ByVal index As Integer) As CLS_WB_Abwahl
    Get
      ' The number is formatted into the key and resolved by the string overload, so a missing
      ' entry also yields a default record.
      Return Item(String.Format(Settings.CNC_WBFile_FormatString, Settings.CNC_WBFile_Starttag, index))
    End Get
  End Property
  Default Public ReadOnly Property Item(ByVal index As String) As CLS_WB_Abwahl
    Get
      ' A missing key returns a new, unselected record that is not stored, so changes made to it
      ' are lost. Its OptimierParameterReihenfolge stays 0.
      If _WBs.ContainsKey(index) Then Return _WBs(index)
      Dim tmp As New CLS_WB_Abwahl
      tmp.Angewaehlt = False
      tmp.PositionImEinfahrmenu = 0
      tmp.Name = index
      Return tmp
    End Get
  End Property
  ''' <summary>
  ''' Dictionary.Add throws on a duplicate key. Ordering follows insertion: with 3 entries present,
  ''' the new one gets OptimierParameterReihenfolge 4 and PositionImEinfahrmenu 100.
  ''' </summary>
  Public Sub Add(ByVal WB As String, ByVal Anwahl As Boolean)
    Dim TMP As New CLS_WB_Abwahl
    TMP.Name = WB
    TMP.Angewaehlt = Anwahl
    TMP.PositionImEinfahrmenu = 100
    TMP.OptimierParameterReihenfolge = _WBs.Count + 1
    _WBs.Add(WB, TMP)
  End Sub
  Public Function ContainsKey(ByVal index As String) As Boolean
    Return _WBs.ContainsKey(index)
  End Function
  Public Function ContainsKey(ByVal index As Integer) As Boolean
    Return _WBs.ContainsKey(String.Format(Settings.CNC_WBFile_FormatString, Settings.CNC_WBFile_Starttag, index))
  End Function
  Public Sub ChangeAnwahl(ByVal WBNummer As String, ByVal Value As Boolean)
    ' Unknown numbers are ignored without error.
    If _WBs.ContainsKey(WBNummer) Then _WBs(WBNummer).Angewaehlt = Value
  End Sub
  Public Sub ChangeAnwahl(ByVal WBNummer As Integer, ByVal Value As Boolean)
    ChangeAnwahl(String.Format(Settings.CNC_WBFile_FormatString, Settings.CNC_WBFile_Starttag, WBNummer), Value)
  End Sub

  Public Sub ReadMaschdat(ByVal Filename As String)
    Dim FI As New IO.FileInfo(Filename)
    If FI.Exists Then
      ' An unchanged write time skips the reload. The field starts at the default Date, so the
      ' first call reads.
      If FI.LastWriteTime = _LastWriteTime Then Exit Sub
      Dim TBCon As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", Filename)
      Dim DBCon As New System.Data.OleDb.OleDbConnection(TBCon)
      Dim TBReader As System.Data.OleDb.OleDbDataReader = Nothing
      Try
      DBCon.Open()
      Dim TBComTXT As String = "SELECT [WB-Abwahl].Ident, [WB-Abwahl].[WB Nummer], [WB-Abwahl].Anwahl, [WB-Abwahl].[OptimierParameterReihenfolge], [WB-Abwahl].[PositionImEinfahrmenu] FROM [WB-Abwahl];"
      Dim TBCom As New System.Data.OleDb.OleDbCommand(TBComTXT, DBCon)
      TBReader = TBCom.ExecuteReader
      Do While TBReader.Read
        Dim tmp As New CLS_WB_Abwahl
        FormatedDataReader(TBReader, "WB Nummer", tmp.Name)
        FormatedDataReader(TBReader, "Anwahl", tmp.Angewaehlt)
        FormatedDataReader(TBReader, "PositionImEinfahrmenu", tmp.PositionImEinfahrmenu)
        FormatedDataReader(TBReader, "OptimierParameterReihenfolge", tmp.OptimierParameterReihenfolge)
        ' Rows replace entries by key but never remove them, so entries missing from the table
        ' remain. Names are normalized: "WB12" becomes "12", then "00012", then "WB00012". A bare
        ' "7" becomes "WB00007". A remainder of five or more characters is kept as is. A shorter
        ' non-numeric remainder makes CInt throw.
        If tmp.Name <> "" Then
          If tmp.Name.ToUpper.StartsWith("WB") Then tmp.Name = tmp.Name.Substring(2)
          If tmp.Name.Length < 5 Then tmp.Name = String.Format("{0:00000}", CInt(tmp.Name))
          tmp.Name = "WB" & tmp.Name
          _WBs(tmp.Name) = tmp
        End If
      Loop
      Finally
        If TBReader IsNot Nothing Then TBReader.Close()
        DBCon.Close()
      End Try
      _LastWriteTime = FI.LastWriteTime
    End If
  End Sub

  Public Sub ToTreeview(ByVal TV As TreeView, ByVal Rootname As String)
    Dim root As New TreeNode(Rootname)
    For Each KV As KeyValuePair(Of String, CLS_WB_Abwahl) In WBs
      ' The placeholders are out of order on purpose: {3} takes the ordering value and {2} the
      ' position, matching the argument order.
      root.Nodes.Add(Texte("{0}: {1}  (OptimierParameterReihenfolge={3} PositionImEinfahrmenu={2})", KV.Key, KV.Value.Angewaehlt, KV.Value.PositionImEinfahrmenu, KV.Value.OptimierParameterReihenfolge))
    Next
    TV.Nodes.Add(root)
  End Sub
  Public Sub ToCheckedListBox(ByVal CLB As CheckedListBox)
    For Each KV As KeyValuePair(Of String, CLS_WB_Abwahl) In WBs
      ' Add returns the new item's index, which is used to set its check state. Existing items are
      ' not cleared.
      Dim curInd As Integer = CLB.Items.Add(KV.Key)
      CLB.SetItemChecked(curInd, KV.Value.Angewaehlt)
    Next
  End Sub

  Public Sub WriteToXML(ByVal Writer As XmlWriter)
    Writer.WriteStartElement("Abwahl")
    For Each KV As KeyValuePair(Of String, CLS_WB_Abwahl) In _WBs
      KV.Value.WriteToXML(Writer, KV.Key)
    Next
    Writer.WriteEndElement()
  End Sub

  Public Sub ReadXMLNode(ByVal XML As XmlNode)
    ' Clearing first makes the XML the full set. Duplicate names keep the last one read.
    WBs.Clear()
    For Each Node As XmlNode In XML.ChildNodes
      Select Case Node.Name
        Case "WB" : Dim tmp As New CLS_WB_Abwahl : tmp.ReadXMLNode(Node) : WBs(tmp.Name) = tmp
        Case Else : Throw Texte.AsException("[100]Unbekannter Node '{0}' auf XML-Ebene 'Maschdat_WB_Abwahl'", Node.Name)
      End Select
    Next
  End Sub
End Class
