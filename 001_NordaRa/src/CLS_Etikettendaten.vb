' Holds the label data for one part: the text for foil transfer printing, the text for inkjet
' printing, and the part and label numbers. It moves this data between XML, a TreeView and the
' Druckdaten table of an OLE DB database. ReadXMLNode and WriteXMLFile form a round trip over the
' element "Etikettendaten", and ReadXMLNode also accepts English names. WriteProgMdb stores a
' record only when the write level allows it and there is print text.
Imports System.Xml
Imports System.Data.OleDb

''' <exclude />
<Serializable()>
Public Class CLS_Etikettendaten : Implements ICloneable

#Region "Members"

    Private _TeileNr As Integer = 0
    Private _EtikettNr As Integer = 0
    Private _Druckdaten As String = ""
    Private _TintenDruckdaten As String = ""

#End Region

#Region "Properties"
    ''' <summary>Nummer des Teiles</summary>
    Public Property TeileNr() As Integer
        Get
            Return _TeileNr
        End Get
        Set(value As Integer)
            _TeileNr = value
        End Set
    End Property
    ''' <summary>Die Daten, welche auf den Folientransferdruck gehen</summary>
    Public Property Druckdaten() As String
        Get
            Return _Druckdaten
        End Get
        Set(value As String)
            _Druckdaten = value
        End Set
    End Property
    ''' <summary>Die Daten, welche im Tintenstrahl gehen, falls vorhanden</summary>
    Public Property TintenDruckdaten() As String
        Get
            Return _TintenDruckdaten
        End Get
        Set(value As String)
            _TintenDruckdaten = value
        End Set
    End Property
    ''' <summary>Nummer des Teiles</summary>
    Public Property EtikettNr() As Integer
        Get
            Return _EtikettNr
        End Get
        Set(value As Integer)
            _EtikettNr = value
        End Set
    End Property

#End Region

#Region "Own Functions"

#End Region

#Region "Overrides"

#End Region

#Region "XML - File - Functions"
    ''' <summary>
    ''' Copies each field one by one; all fields are Integer or String, so the copy shares no
    ''' mutable state with the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim ret As New CLS_Etikettendaten
        ret.TeileNr = _TeileNr
        ret.EtikettNr = _EtikettNr
        ret.Druckdaten = _Druckdaten
        ret.TintenDruckdaten = _TintenDruckdaten
        Return ret
    End Function
    Public Sub ReadXMLNode(ByVal XML As XmlNode)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Attribute einlesen
        If Not XML.Attributes Is Nothing Then
            For Each attrib As XmlAttribute In XML.Attributes
                Select Case attrib.Name
                    ' Val reads the leading number of the text, so a non-numeric value yields 0
                    ' instead of an error.
                    Case "TeileNr", "PieceNo" : _TeileNr = Val(attrib.Value)
                    Case "EtikettNr", "EtikettNo" : _EtikettNr = Val(attrib.Value)
                    Case Else
                        ' Any attribute other than these four names aborts the read with an
                        ' exception, so files must not carry extra attributes.
                        Throw Texte.AsException("[32]Unbekanntes Attribut '{0}' auf XML-Ebene 'Etikettendaten'", attrib.Name)
                End Select
            Next
        End If
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Nodes einlesen
        If Not XML.ChildNodes Is Nothing Then
            For Each Node As XmlNode In XML.ChildNodes
                Select Case Node.Name
                    ' Inner text is trimmed, so whitespace and line breaks around the print data
                    ' are lost.
                    Case "Druckdaten", "PrintData" : _Druckdaten = Node.InnerText.Trim
                    Case "TintenDruckdaten", "InkJetPrintData" : _TintenDruckdaten = Node.InnerText.Trim
                    Case Else
                        Throw Texte.AsException("[33]Unbekannter Node '{0}' auf XML-Ebene 'Etikettendaten'", Node.Name)
                End Select
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds one "Etikettendaten" node below TN, with one child node for each of the four fields.
    ''' </summary>
    Public Sub ToTreeview(ByRef TN As TreeNode, ByVal ShowLevel As CLS_Datei.E_TreeviewShowLevel)
        Dim MyTN As New TreeNode("Etikettendaten")
        MyTN.Nodes.Add(GetNodeName("TeileNr", _TeileNr))
        MyTN.Nodes.Add(GetNodeName("EtikettNr", _EtikettNr))
        MyTN.Nodes.Add(GetNodeName("Druckdaten", _Druckdaten))
        MyTN.Nodes.Add(GetNodeName("TintenDruckdaten", _TintenDruckdaten))
        TN.Nodes.Add(MyTN)
    End Sub
    Public Sub WriteXMLFile(ByVal Writer As XmlWriter)
        Writer.WriteStartElement("Etikettendaten")
        Writer.WriteAttributeString("TeileNr", _TeileNr)
        Writer.WriteAttributeString("EtikettNr", _EtikettNr)
        ' Empty print texts are not written, and reading such an element back leaves the field at
        ' its default empty string.
        If Not _Druckdaten Is Nothing AndAlso _Druckdaten <> "" Then
            Writer.WriteStartElement("Druckdaten")
            Writer.WriteValue(_Druckdaten)
            Writer.WriteEndElement()
        End If
        If Not _TintenDruckdaten Is Nothing AndAlso _TintenDruckdaten <> "" Then
            Writer.WriteStartElement("TintenDruckdaten")
            Writer.WriteValue(_TintenDruckdaten)
            Writer.WriteEndElement()
        End If

        Writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Returns Nothing when the record was written or skipped, and returns an error message instead
    ''' of throwing when the insert fails.
    ''' </summary>
    Public Function WriteProgMdb(ByVal conn As OleDbConnection, ByVal Losname As String, ByVal Flags As CLS_Datei.S_WriteProgMdbFlags) As String
        Dim ret As String = Nothing
        Try
            'Nur in die DB Tragen, falls Ebene 5 eingeschalten ist
            If Flags.Level < CLS_Datei.E_WriteLevel.Etiketten Then Return ret
            'Kann nur geschrieben werden, falls die Daten da sind
            If String.IsNullOrEmpty(_Druckdaten) And String.IsNullOrEmpty(_TintenDruckdaten) Then Return ret
            'Der Datensatz kann eingetragen werden
            Dim MySQL As New CLS_SQLStringBuilder
            MySQL.AddValueParameter("LosName", Losname)
            MySQL.AddValueParameter("Etikettendaten", _Druckdaten)
            MySQL.AddValueParameter("Tintendruckdaten", _TintenDruckdaten)
            ' LadeDatum is the local time at the moment of writing.
            MySQL.AddValueParameter("LadeDatum", Date.Now)
            'Sicher stellen, das die EtikettNr der Teilenummer entspricht
            If _EtikettNr = 0 And _TeileNr <> 0 Then _EtikettNr = _TeileNr
            ' The EtikettNr default set just above changes this object itself, so later clones and
            ' XML output carry the part number as the label number; only TeileNr goes into the
            ' record.
            MySQL.AddValueParameter("TeileNr", _TeileNr)
            ' The command text for table Druckdaten comes from the builder, and the collected
            ' values are attached as the builder's parameters.
            Dim Com As New OleDbCommand(MySQL.GetInsertString("Druckdaten"), conn)
            Com.Parameters.AddRange(MySQL.Parameters)
            Com.ExecuteNonQuery()
            Com.Dispose()
            MySQL.Clear()
            Com.Dispose()
        Catch ex As Exception
            Return Texte("Fehler beim schreiben von Fertigungsdaten in die Prog.MDB(Ebene:{0}, Msg:{1}", Me.GetType.Name, ex.Message)
        End Try
        Return ret
    End Function

#End Region


End Class
