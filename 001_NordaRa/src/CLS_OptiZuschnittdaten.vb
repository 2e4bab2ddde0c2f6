''' <summary>
''' Container für mehrere Optidaten (Optidaten werden als ein LOS interpretiert)
''' </summary>
<Serializable()>
Public Class CLS_OptiZuschnittdaten
    Implements ICloneable

#Region "Declarations"
    ''' <summary>
    ''' Lots of this container, kept as an array that starts empty rather than Nothing, so the
    ''' `Length`-based loops below also work on a fresh instance.
    ''' </summary>
    Private _Optidaten() As CLS_Optidaten = {}
    Private _StahlOptidaten() As CLS_StahlOptidaten = {}
    ''' <summary>
    ''' Starts as True, so a new container counts as selected until a filter update changes it.
    ''' </summary>
    Private _Gefiltert As Boolean = True
#End Region
#Region "Properties"
    Public Property Optidaten() As CLS_Optidaten()
        Get
            Return _Optidaten
        End Get
        Set(ByVal value As CLS_Optidaten())
            _Optidaten = value
        End Set
    End Property
    Public Property StahlOptidaten() As CLS_StahlOptidaten()
        Get
            Return _StahlOptidaten
        End Get
        Set(ByVal value As CLS_StahlOptidaten())
            _StahlOptidaten = value
        End Set
    End Property
    Public Property Gefiltert() As Boolean
        Get
            Return _Gefiltert
        End Get
        Set(ByVal value As Boolean)
            _Gefiltert = value
        End Set
    End Property
#End Region
#Region "Functions"
    ''' <summary>
    ''' Builds a deep copy by cloning each lot and steel lot element by element, so the copy's
    ''' arrays and elements can be changed without touching this instance.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Daten As New CLS_OptiZuschnittdaten
        ' `ReDim Preserve` to `Length - 1` sizes the target array to match; for an empty source
        ' this gives an empty array, since an upper bound of -1 means zero elements.
        ReDim Preserve Daten.Optidaten(Me._Optidaten.Length - 1)
        For i As Integer = 0 To Me._Optidaten.Length - 1
            Daten.Optidaten(i) = Me._Optidaten(i).Clone
        Next
        ReDim Preserve Daten.StahlOptidaten(Me._StahlOptidaten.Length - 1)
        For i As Integer = 0 To Me._StahlOptidaten.Length - 1
            Daten.StahlOptidaten(i) = Me._StahlOptidaten(i).Clone
        Next
        Daten.Gefiltert = Me._Gefiltert
        Return Daten
    End Function
    ''' <summary>
    ''' Adds lots and steel lots to the existing arrays without clearing them first, so reading into
    ''' a filled instance appends to it. Any attribute on this node, or any child with an unknown
    ''' name, raises an exception, so the XML is rejected as a whole.
    ''' </summary>
    Public Sub ReadXMLNode(ByVal XML As Xml.XmlNode)
        'Attribute auslesen...
        If XML.Attributes IsNot Nothing AndAlso XML.Attributes.Count > 0 Then Throw Texte.AsException("[36]Ungültiges Attribut '{0}' auf XML-Ebene 'OptiZuschnittdaten'", XML.Attributes(0).Name)

        'Childnodes auflisten
        If XML.ChildNodes IsNot Nothing Then
            For Each Childnode As Xml.XmlNode In XML.ChildNodes
                Select Case Childnode.Name
                    ' German and English element names are both accepted for the same content.
                    Case "Optidaten", "OptiData"
                        ' Grows the array by one, so the new element lands at index `Length - 1`;
                        ' with 2 entries, `ReDim` to upper bound 2 gives 3 slots and the new lot
                        ' goes into index 2.
                        ReDim Preserve Me._Optidaten(Me._Optidaten.Length)
                        Me._Optidaten(Me._Optidaten.Length - 1) = New CLS_Optidaten
                        Me._Optidaten(Me._Optidaten.Length - 1).ReadXMLNode(Childnode)
                    Case "StahlOptidaten", "SteelOptiData"
                        ReDim Preserve Me._StahlOptidaten(Me._StahlOptidaten.Length)
                        Me._StahlOptidaten(Me._StahlOptidaten.Length - 1) = New CLS_StahlOptidaten
                        Me._StahlOptidaten(Me._StahlOptidaten.Length - 1).ReadXMLNode(Childnode)
                    Case Else
                        Throw Texte.AsException("[37]Unbekannter Node '{0}' auf XML-Ebene 'OptiZuschnittdaten'", Childnode.Name)
                End Select
            Next
        End If
    End Sub
    ''' <summary>
    ''' Only the `Optidaten` lots are written inside the `OptiZuschnittdaten` element; steel lots
    ''' and the `Gefiltert` flag are not written.
    ''' </summary>
    Public Sub WriteXMLFile(ByVal Writer As Xml.XmlWriter)
        Writer.WriteStartElement("OptiZuschnittdaten")
        For i As Integer = 0 To Me._Optidaten.Length - 1
            Me._Optidaten(i).WriteXMLFile(Writer)
        Next
        Writer.WriteEndElement()
    End Sub
    Public Sub toBeladeListe(ByRef TN As TreeNode)
        For Each Lnk As CLS_Optidaten In Me._Optidaten
            If Lnk IsNot Nothing Then Lnk.toBeladeListe(TN)
        Next
    End Sub
    Public Sub ToTreeview(ByRef TN As Windows.Forms.TreeNode, ByVal ShowLevel As CLS_Datei.E_TreeviewShowLevel)
        Dim TNNode As New TreeNode("OptiZuschnittdaten")
        For Each Lnk As CLS_Optidaten In Me._Optidaten
            If Lnk IsNot Nothing Then Lnk.ToTreeview(TNNode, ShowLevel)
        Next
        ' Steel lots are shown only when ShowLevel includes the ShowStahl flag.
        If (ShowLevel And CLS_Datei.E_TreeviewShowLevel.ShowStahl) > 0 Then
            For Each Lnk As CLS_StahlOptidaten In Me._StahlOptidaten
                Lnk.ToTreeview(TNNode, ShowLevel)
            Next
        End If
        TN.Nodes.Add(TNNode)
    End Sub
    ''' <summary>
    ''' Adds one checkable root node per lot, with the lot name as its `Tag`, and lets each lot fill
    ''' in its own child nodes.
    ''' </summary>
    Public Sub ToSelectTreeview(ByRef TV As TreeView)
        For Each OptiDaten As CLS_Optidaten In Me._Optidaten
            If OptiDaten IsNot Nothing Then
                Dim TNLosName As New TreeNode(Texte("Losname: {0}", OptiDaten.Name))
                TNLosName.Checked = OptiDaten.Gefiltert
                TNLosName.Tag = OptiDaten.Name
                OptiDaten.ToSelectTreeview(TNLosName)
                TNLosName.Expand()
                TV.Nodes.Add(TNLosName)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Syncs the check state between the tree and the lots in one direction. Root node i is paired
    ''' with lot i purely by position, so it depends on the tree having been built in the same order
    ''' as the array. Indices without a matching node are skipped.
    ''' </summary>
    Public Sub UpdateSelectTreeview(ByRef TV As TreeView, ByVal Direction As CLS_Datei.E_FilterUpdateDirection)
        If Me._Optidaten Is Nothing Then Exit Sub

        For i As Integer = 0 To Me._Optidaten.Length - 1
            If TV.Nodes.Count > i Then
                Me._Optidaten(i).UpdateSelectTreeview(TV, Direction, i)
                If Direction = CLS_Datei.E_FilterUpdateDirection.ToTreeview Then TV.Nodes(i).Checked = Me._Optidaten(i).Gefiltert
                If Direction <> CLS_Datei.E_FilterUpdateDirection.ToTreeview Then Me._Optidaten(i).Gefiltert = TV.Nodes(i).Checked
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns Nothing on success or an error text otherwise; the first lot that reports an error
    ''' stops the loop, and exceptions are turned into a message instead of being rethrown.
    ''' </summary>
    Public Function WriteProgMdb(ByVal conn As OleDb.OleDbConnection, ByVal Flags As CLS_Datei.S_WriteProgMdbFlags) As String
        Dim ret As String = Nothing
        Try
            ' Below the lot write level nothing is written and Nothing is returned, which callers
            ' read as success.
            If Flags.Level < CLS_Datei.E_WriteLevel.Los Then Return ret
            If Not Me._Optidaten Is Nothing AndAlso Me._Optidaten.Length > 0 Then
                For Each Datei As CLS_Optidaten In Me._Optidaten
                    ret = Datei.WriteProgMdb(conn, Flags)
                    If ret IsNot Nothing Then Return ret
                Next
            End If
        Catch ex As Exception
            Return Texte("Fehler beim schreiben von Fertigungsdaten in die Prog.MDB(Ebene:{0}, Msg:{1}", Me.GetType.Name, ex.Message)
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Like `Clone`, but keeps only lots whose `Gefiltert` is True, each copied through its own
    ''' `CloneGefiltert`. For example, lots flagged True, False, True give a result with 2 lots.
    ''' Steel lots are all copied regardless of their flags.
    ''' </summary>
    Public Function CloneGefiltert() As CLS_OptiZuschnittdaten
        Dim Daten As New CLS_OptiZuschnittdaten
        ReDim Preserve Daten.Optidaten(-1)
        For i As Integer = 0 To Me._Optidaten.Length - 1
            If Me._Optidaten(i).Gefiltert Then
                ReDim Preserve Daten.Optidaten(Daten.Optidaten.Length)
                Daten.Optidaten(Daten.Optidaten.Length - 1) = Me._Optidaten(i).CloneGefiltert
            End If
        Next
        ReDim Preserve Daten.StahlOptidaten(Me._StahlOptidaten.Length - 1)
        For i As Integer = 0 To Me._StahlOptidaten.Length - 1
            Daten.StahlOptidaten(i) = Me._StahlOptidaten(i).Clone
        Next
        Daten.Gefiltert = Me._Gefiltert
        Return Daten
    End Function
    ''' <summary>
    ''' entfernt ein Los mit dem angegebenen Index aus den Optidaten
    ''' </summary>
    ''' <param name="index">Auszufilternder Index</param>
    ''' <remarks>entwickelt für gezielte Steuerdateierzeugung</remarks>
    Public Sub RemoveLosAt(ByVal index As Integer)
        ' Shifts every following lot down one slot with a clone, then drops the last slot. With 3
        ' lots and index 0, slots 0 and 1 receive clones of lots 1 and 2 before the array shrinks
        ' to 2. An index out of range does nothing.
        If index >= 0 And index <= Me._Optidaten.Length - 1 Then
            For i As Integer = index To Me._Optidaten.Length - 2
                Me._Optidaten(i) = Me._Optidaten(i + 1).Clone
            Next
            ReDim Preserve Me._Optidaten(Me._Optidaten.Length - 2)
        End If
    End Sub
    ''' <summary>
    ''' Forwards the call to each lot in order, and each lot handles its own parts.
    ''' </summary>
    Public Sub AddTeileNummerZuBarcode()
        For Each Lnk As CLS_Optidaten In Me._Optidaten
            Lnk.AddTeileNummerZuBarcode()
        Next
    End Sub
#End Region

End Class
