''' <summary>
''' Holds the tool data of one part: a part number and a growing array of CLS_ProfilBearb entries.
''' The data is read from XML with German or English names and written back as XML with German
''' names. It can also be shown in a tree, written to the Prog database or emitted as an XML
''' fragment, and each output walks the entries in array order and delegates to each one.
''' </summary>
<System.Serializable()> Public Class CLS_Werkzeugdaten
    Implements ICloneable
    Private _TeileNr As Integer
    Private _ProfilBearb() As CLS_ProfilBearb = New CLS_ProfilBearb() {}

    Public Property TeileNr() As Integer
        Get
            Return _TeileNr
        End Get
        Set(ByVal value As Integer)
            _TeileNr = value
        End Set
    End Property

    Public Property ProfilBearb() As CLS_ProfilBearb()
        Get
            Return _ProfilBearb
        End Get
        Set(ByVal value As CLS_ProfilBearb())
            _ProfilBearb = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the new array one slot at a time with ReDim Preserve and fills each slot with the
    ''' entry's own Clone, so the copy has the same count and order.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim new_Work As New CLS_Werkzeugdaten
        new_Work.TeileNr = Me.TeileNr
        For Each item In Me._ProfilBearb
            ReDim Preserve new_Work.ProfilBearb(new_Work.ProfilBearb.Length)
            new_Work.ProfilBearb(new_Work.ProfilBearb.Length - 1) = item.Clone
        Next
        Return new_Work
    End Function

    Public Sub ReadXMLNode(ByVal XML As Xml.XmlNode)

        If IsNothing(XML.Attributes) = False Then

            For Each A As Xml.XmlAttribute In XML.Attributes

                Select Case A.Name
                    Case "TeileNr", "PieceNo"
                        ' Val reads the leading number and ignores the rest, and its Double result
                        ' is rounded into the Integer: "12abc" gives 12, "3.7" gives 4, and an
                        ' empty value gives 0.
                        _TeileNr = Val(A.Value)
                    Case Else
                        ' Any other attribute or child node stops the read with an exception, and
                        ' entries already added stay in the array.
                        Throw Texte.AsException("[58]Unbekanntes Attribut '{0}' auf XML-Ebene 'Werkzeugdaten'", A.Name)
                End Select
            Next

        End If


        If IsNothing(XML.ChildNodes) = False Then

            For Each N As Xml.XmlNode In XML.ChildNodes

                Select Case N.Name
                    Case "ProfilBearb", "Treatment"
                        ' Entries are appended to the existing array, so reading a second node
                        ' into the same object adds entries instead of replacing them.
                        ReDim Preserve _ProfilBearb(_ProfilBearb.Length)
                        _ProfilBearb(_ProfilBearb.Length - 1) = New CLS_ProfilBearb
                        _ProfilBearb(_ProfilBearb.Length - 1).ReadXMLNode(N)
                    Case Else
                        Throw Texte.AsException("[59]Unbekannter Node '{0}' auf XML-Ebene 'Werkzeugdaten'", N.Name)
                End Select
            Next

        End If

    End Sub

    Public Sub WriteXMLFile(ByVal Writer As Xml.XmlWriter)

        Writer.WriteStartElement("Werkzeugdaten")

        Writer.WriteAttributeString("TeileNr", _TeileNr)

        For i As Integer = 0 To _ProfilBearb.Length - 1 : _ProfilBearb(i).WriteXMLFile(Writer) : Next

        Writer.WriteEndElement()

    End Sub

    Public Sub ToTreeview(ByRef TN As System.Windows.Forms.TreeNode, ByVal ShowLevel As CLS_Datei.E_TreeviewShowLevel)
        Dim LocalNode As New Windows.Forms.TreeNode("Werkzeugdaten")
        LocalNode.Nodes.Add(GetNodeName("TeileNr", _TeileNr))
        For Each B In _ProfilBearb
            B.ToTreeview(LocalNode, ShowLevel)
        Next
        TN.Nodes.Add(LocalNode)
    End Sub

    Public Function WriteProgMdb(ByVal conn As System.Data.OleDb.OleDbConnection, ByVal Losname As String, ByVal StabNr As Integer, ByVal TeileNr As Integer, ByVal Flags As CLS_Datei.S_WriteProgMdbFlags) As String
        Dim ret As String = Nothing

        Try
            ' Returns Nothing, meaning no error, when the level is below Bearbeitungen, when there
            ' are no entries, or when every entry wrote cleanly. Otherwise the first entry's error
            ' text ends the loop.
            If Flags.Level < CLS_Datei.E_WriteLevel.Bearbeitungen Then Return ret

            If IsNothing(_ProfilBearb) = False AndAlso _ProfilBearb.Length > 0 Then
                For i As Integer = 0 To _ProfilBearb.Length - 1
                    ret = _ProfilBearb(i).WriteProgMdb(conn, Losname, StabNr, TeileNr, Flags)
                    If IsNothing(ret) = False Then
                        Return ret
                    End If
                Next
            End If

        Catch ex As Exception
            ' Exceptions become an error text, so the caller sees only a string or Nothing.
            Return Texte("Fehler beim schreiben von Fertigungsdaten in die Prog.MDB(Ebene:{0}, Msg:{1}", Me.GetType.Name, ex.Message)
        End Try
        Return ret
    End Function
    Public Sub GetXMLString(ByRef writer As System.Xml.XmlWriter)
        For i As Integer = 0 To _ProfilBearb.Count - 1
            ' Each entry gets its zero-based index, so the third entry receives 2.
            _ProfilBearb(i).GetXMLString(writer, (i))
        Next
    End Sub
End Class
