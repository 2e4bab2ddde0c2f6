' Holds one tool-data entry of a steel part: a piece number plus an ordered array of
' CLS_StahlBearb entries. ReadXMLNode, Clone and ToTreeview each handle the number here and hand
' every CLS_StahlBearb entry to that object's own method of the same name.
Imports System.Xml

<Serializable()>
Public Class CLS_StahlWerkzeugdaten
    Implements Icloneable

    ' ---- Private Variablen der Eingenschaften ----
    Private _TeileNr As Integer
    ''' <summary>
    ''' Empty rather than Nothing, so Length and For Each work before anything is read.
    ''' </summary>
    Private _StahlBearb() As CLS_StahlBearb = New CLS_StahlBearb() {}

    Property TeileNr() As Integer
        Get
            Return _TeileNr
        End Get
        Set(Value As Integer)
            _TeileNr = Value
        End Set
    End Property

    Public Property StahlBearb() As CLS_StahlBearb()
        Get
            Return _StahlBearb
        End Get
        Set(Value As CLS_StahlBearb())
            _StahlBearb = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies the number and replaces each CLS_StahlBearb entry with its own Clone, so the copy
    ''' shares no entries with the original; an empty array gives bounds 0 To -1 and no loop passes.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim aStahlWerkz As CLS_StahlWerkzeugdaten = New CLS_StahlWerkzeugdaten
        aStahlWerkz.TeileNr = _TeileNr
        ReDim Preserve aStahlWerkz.StahlBearb(0 To _StahlBearb.Length - 1)
        For i As Integer = 0 To _StahlBearb.Length - 1
            aStahlWerkz.StahlBearb(i) = _StahlBearb(i) _
                .Clone
        Next

        Return aStahlWerkz

    End Function

    ''' <summary>
    ''' The only accepted attribute is the piece number, under its German or English name, read with
    ''' Val so non-numeric text gives 0; anything else throws and stops the read part way.
    ''' </summary>
    Sub ReadXMLNode(ByVal XML As XmlNode)

        If Not XML.Attributes Is Nothing Then
            For Each Attribut As XmlAttribute In XML.Attributes
                Select Case Attribut.Name
                    Case "TeileNr", "PieceNo"
                        _TeileNr = Val(Attribut.Value)

                    Case Else
                        Throw Texte.AsException("[50]Unbekanntes Attribut '{0}' auf XML-Ebene 'StahlWerkzeugdaten'", Attribut.Name)
                End Select
            Next
        End If

        If Not XML.ChildNodes Is Nothing Then
            For Each XMLN As XmlNode In XML.ChildNodes
                Select Case XMLN.Name
                    Case "StahlBearb", "SteelTreatment"
                        ' Grows the array by one per child, so entries keep document order and are
                        ' appended after any already present.
                        ReDim Preserve _StahlBearb(0 To _StahlBearb.Length)
                        _StahlBearb(_StahlBearb.Length - 1) = New CLS_StahlBearb
                        _StahlBearb(_StahlBearb.Length - 1).ReadXMLNode(XMLN)

                    Case Else
                        Throw Texte.AsException("[51]Unbekannter Node '{0}' auf XML-Ebene 'StahlWerkzeugdaten'", XMLN.Name)

                End Select
            Next
        End If

    End Sub

    ''' <summary>
    ''' ShowLevel is only passed on to the CLS_StahlBearb entries.
    ''' </summary>
    Public Sub ToTreeview(ByRef TN As System.Windows.Forms.TreeNode, ByVal ShowLevel As CLS_Datei.E_TreeviewShowLevel)
        Dim XTN As Windows.Forms.TreeNode
        Dim aStahlBerab As CLS_StahlBearb

        XTN = New Windows.Forms.TreeNode("StahlWerkzeugdaten")

        XTN.Nodes.Add(GetNodeName("TeileNr", CStr(_TeileNr)))
        For Each aStahlBerab In _StahlBearb
            aStahlBerab.ToTreeview(XTN, ShowLevel)
        Next
        TN.Nodes.Add(XTN)
    End Sub

End Class
