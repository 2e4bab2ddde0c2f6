' Shows the variables of a compiled PLC project in a tree and lets the user pick one by its dotted
' path. Load_PLC finds the .TPY file beside the chosen project file, deserializes it with
' XmlSerializer into the nested Struct_PLC_* structures and caches it per file name. PLC.Show then
' fills TreeView1 through Symbol.Show and CreateTreeNode. Nodes with a decorated type carry a
' placeholder child whose tag holds decoration and type name; on first expansion BeforeExpand
' replaces it with members, enum values or array elements looked up in the shared PLC.
' SelectSymbol reopens a stored path by expanding nodes along it, and the picked node's tag ends
' up in Selectsymbol.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Wenn Die Startposition geladen ist, so wird die SelectSymbol Funktion aufgerufen.
''' </summary>
''' <remarks></remarks>
Public Class CLS_PlcVarLoader
#Region "XmlStrukturen"
    ''' <summary>
    ''' Root object of the .TPY document; each XmlArray field expects a wrapper element whose items
    ''' are named by the item structure's XmlType, e.g. Symbol elements inside Symbols.
    ''' </summary>
    <XmlType("PlcProjectInfo")> _
    Public Structure Struct_PLC_PLCProjectInfo
        <XmlElement("ProjectInfo")> _
        Dim ProjectInfo As Struct_PLC_ProjectInfo
        <XmlElement("RoutingInfo")> _
        Dim RoutingInfo As Struct_PLC_RoutingInfo
        <XmlElement("CompilerInfo")> _
        Dim CompilerInfo As Struct_PLC_CompilerInfo
        <XmlElement("TargetInfo")> _
        Dim TargetInfo As Struct_PLC_TargetInfo
        <XmlArray("TaskInfos")> _
        Dim TaskInfos() As Struct_PLC_TaskInfo
        <XmlArray("DataTypes")> _
        Dim DataTypes() As Struct_PLC_DataType
        <XmlArray("Symbols")> _
        Dim Symbols() As Struct_PLC_Symbol

        ''' <summary>
        ''' Returns the index of the data type whose name and decoration both match, ignoring case,
        ''' or -1 if none does. Entries without a decoration are skipped, so only decorated types
        ''' can be found, which are the ones CreateTreeNode gives a placeholder.
        ''' </summary>
        Public Function FindDataType(ByVal Decoration As String, ByVal Name As String) As Int16
            FindDataType = -1
            Decoration = Decoration.ToUpper()
            Name = Name.ToUpper()
            For T As Int16 = 0 To DataTypes.Length - 1
                If DataTypes(T).Name.Decoration Is Nothing Then Continue For
                If DataTypes(T).Name.Name.ToUpper() = Name And DataTypes(T).Name.Decoration.ToUpper() = Decoration Then
                    FindDataType = T
                    Exit For
                End If
            Next
        End Function

        ''' <summary>
        ''' Rebuilds the tree from scratch. A blank TreeView of the same size and position stands in
        ''' for TV on the form while TV is hidden, cleared and refilled. It is removed and disposed
        ''' once the wanted symbol is selected and TV is visible again. The data-type branch appears
        ''' only when WithDataType is True; Load_PLC passes False.
        ''' </summary>
        Public Sub Show(ByVal TV As TreeView, ByVal WithDataType As Boolean, ByVal SelectedSymbol As String)
            Dim Helper As New TreeView
            Helper.Location = TV.Location
            Helper.Size = TV.Size
            TV.FindForm.Controls.Add(Helper)
            TV.Visible = False
            TV.Nodes.Clear()
            If WithDataType = True And Not DataTypes Is Nothing Then
                Dim N As New TreeNode("Datentypen")
                ' The tag is a plain text that matches no symbol path, so SelectSymbol never
                ' selects this node.
                N.Tag = "Das ist der Eintrag für die Datentypen= Finger weg von diesem Text"
                For T As Int16 = 0 To DataTypes.Length - 1
                    DataTypes(T).Show(N)
                Next
                TV.Nodes.Add(N)
            End If

            If Not Symbols Is Nothing Then
                For T As Int16 = 0 To Symbols.Length - 1
                    Symbols(T).Show(TV)
                Next
            End If
            SelectSymbol(TV, SelectedSymbol)
            TV.Visible = True
            TV.FindForm.Controls.Remove(Helper)
            Helper.Dispose()
        End Sub

        ''' <summary>
        ''' Turns a dotted path into the chain of node tags from the root down, then walks the tree
        ''' along that chain. Each piece is joined to the previous entry. A piece ending in ']'
        ''' yields two entries, the array variable and then the element, because array nodes carry
        ''' the bare name and their element nodes the indexed one. Example: 'MAIN.Arr[2].x' splits
        ''' to 'MAIN', '.Arr[2]', '.x' and yields 'MAIN', 'MAIN.Arr', 'MAIN.Arr[2]',
        ''' 'MAIN.Arr[2].x'.
        ''' </summary>
        Public Sub SelectSymbol(ByVal Liste As TreeView, ByVal Symb As String)
            ' Nothing becomes an empty path, which splits into one empty piece and produces no
            ' entries, so nothing gets selected.
            If Symb = Nothing Then Symb = ""

            Dim Split() As String = Symb.Split("."c)

            ' Every piece after the first gets its dot back so the entries can be built by plain
            ' concatenation.
            For T As Int16 = 1 To Split.Length - 1
                Split(T) = "." & Split(T)
            Next


            Dim Symbole() As String = {}

            For T As Int16 = 0 To Split.Length - 1
                If Split(T) = "" Then Continue For
                If Split(T).EndsWith("]") Then
                    ReDim Preserve Symbole(Symbole.Length)
                    ' Copying the previous entry first makes each new entry the full path so far.
                    If Symbole.Length > 1 Then Symbole(Symbole.Length - 1) = Symbole(Symbole.Length - 2)
                    Symbole(Symbole.Length - 1) &= Split(T).Substring(0, Split(T).IndexOf("["))

                    ReDim Preserve Symbole(Symbole.Length)
                    ' The element entry starts from the entry before the bare array entry, i.e.
                    ' the parent path, so the indexed piece replaces the bare array name instead
                    ' of extending it.
                    If Symbole.Length > 2 Then Symbole(Symbole.Length - 1) = Symbole(Symbole.Length - 3)
                    Symbole(Symbole.Length - 1) &= Split(T)
                Else
                    ReDim Preserve Symbole(Symbole.Length)
                    If Symbole.Length > 1 Then Symbole(Symbole.Length - 1) = Symbole(Symbole.Length - 2)
                    Symbole(Symbole.Length - 1) &= Split(T)
                End If

            Next

            SelectSymbol(Liste.Nodes, Symbole, 0)

        End Sub
        ''' <summary>
        ''' Looks among Nodes for the one whose tag equals entry StartIndex, ignoring case. If that
        ''' tag equals the last entry, the node is focused, scrolled into view and selected;
        ''' otherwise it is expanded and the search goes one level down with the next entry.
        ''' Expanding first matters: it raises BeforeExpand, which replaces a placeholder with the
        ''' real children the next level must find. A path that stops matching leaves the matched
        ''' part expanded and selects nothing.
        ''' </summary>
        Public Sub SelectSymbol(ByVal Nodes As TreeNodeCollection, ByVal Symbole() As String, ByVal StartIndex As Int16)
            If Symbole.Length = 0 Then Exit Sub
            For Each N As TreeNode In Nodes
                If Not N.Tag Is Nothing Then
                    If CType(N.Tag, String).ToUpper() = Symbole(StartIndex).ToUpper() Then
                        If CType(N.Tag, String).ToUpper() = Symbole(Symbole.Length - 1).ToUpper Then
                            N.TreeView.Focus()
                            N.EnsureVisible()
                            N.TreeView.SelectedNode = N
                            Exit For
                        End If

                        If CType(N.Tag, String).ToUpper() = Symbole(StartIndex).ToUpper() Then
                            N.Expand()
                            SelectSymbol(N.Nodes, Symbole, StartIndex + 1)
                        End If

                    End If
                End If
            Next

        End Sub

    End Structure

    <XmlType("EnumInfo")> _
    Public Structure Struct_PLC_Enum
        <XmlElement("Text")> _
        Dim Enum_Text As String
        <XmlElement("Enum")> _
        Dim Enum_Val As Int16

        Public Sub Show(ByVal RN As TreeNode)
            RN.Nodes.Add(ToString)
        End Sub

        ''' <summary>
        ''' Example: Enum_Val 2 with Enum_Text 'Run' gives '2: Run'; BeforeExpand uses the same text
        ''' for enum value nodes.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Enum_Val & ": " & Enum_Text
        End Function
    End Structure

    <XmlType("ArrayInfo")> _
    Public Structure Struct_PLC_Array
        <XmlElement("LBound")> _
        Dim LBound As Int16
        <XmlElement("Elements")> _
        Dim Elements As Int16

        ''' <summary>
        ''' Shows the inclusive index range: LBound 1 with 10 Elements gives '1..10'. BeforeExpand
        ''' iterates over the same bounds.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return LBound & ".." & (Elements + LBound - 1)
        End Function
    End Structure

    ''' <summary>
    ''' Name is the element text, the rest are attributes; CreateTreeNode treats a Decoration that
    ''' is not Nothing as the sign that the type can be expanded from DataTypes.
    ''' </summary>
    <XmlType("Type")> _
     Public Structure Struct_PLC_Type
        <XmlText()> _
        Dim Name As String
        <XmlAttribute("Decoration")> _
        Dim Decoration As String
        <XmlAttribute("Pointer")> _
        Dim Pointer As Int16

        ''' <summary>
        ''' Builds e.g. 'D: &lt;Pointer&gt; INT' for decoration 'D', Pointer 1 and name 'INT'; an
        ''' absent decoration adds nothing, and neither does any Pointer value other than 1.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim T As String = ""
            If Decoration <> "" Then T = Decoration & ": "
            If Pointer = 1 Then T &= "<Pointer> "
            T &= Name
            Return T
        End Function
    End Structure

    <XmlType("Name")> _
    Public Structure Struct_PLC_Name
        <XmlText()> _
        Dim Name As String
        <XmlAttribute("Decoration")> _
        Dim Decoration As String
        <XmlAttribute("IsDefinedInLibrary")> _
        Dim IsDefinedInLibrary As Int16
        <XmlAttribute("FbParameter")> _
        Dim FbParameter As String
        <XmlAttribute("VarClass")> _
        Dim VarClass As Int16
        <XmlAttribute("Constant")> _
        Dim Constant As Int16
        <XmlAttribute("Persistent")> _
        Dim Persistent As Int16
        <XmlAttribute("TaskPrio")> _
        Dim TaskPrio As Int16
        <XmlAttribute("Static")> _
        Dim Val_Static As String

        ''' <summary>
        ''' Pads the decorated name to 40 characters so the flags that follow line up in a column. A
        ''' library flag of 1 adds ' &lt;LIB&gt;', and a non-empty FbParameter is added together
        ''' with VarClass in parentheses.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim T As String = ""
            If Decoration <> "" Then T = Decoration & ": "
            T &= Name
            T = T.PadRight(40)
            If IsDefinedInLibrary = 1 Then T += " <LIB>"
            If FbParameter <> "" Then T &= " <" & FbParameter & "(" & VarClass & ")>"
            Return T
        End Function
    End Structure

    ''' <summary>
    ''' Comment, BitSize and BitOffs carry no attribute, so they map to elements named like the
    ''' fields.
    ''' </summary>
    <XmlType("SubItems")> _
     Public Structure Struct_PLC_SubItems
        <XmlElement("Name")> _
        Dim Name As Struct_PLC_Name
        <XmlElement("Type")> _
        Dim Type As Struct_PLC_Type
        Dim Comment As String
        Dim BitSize As Long
        Dim BitOffs As Long

        ''' <summary>
        ''' Lists a member as its name padded to 60 characters, then ' as ' and its type, under the
        ''' group node given by DataType.Show.
        ''' </summary>
        Public Sub Show(ByVal RN As TreeNode)
            Dim N As New TreeNode
            N.Text = Name.ToString()
            N.Text = N.Text.PadRight(60)
            N.Text &= " as " & Type.ToString
            RN.Nodes.Add(N)
        End Sub
    End Structure

    ''' <summary>
    ''' Serves both the data-type branch of Show and, through FindDataType, the expansion of
    ''' placeholders. For an array, Type is what BeforeExpand uses as the element type, and Arrays
    ''' holds one range per dimension in order.
    ''' </summary>
    <XmlType("DataType")> _
     Public Structure Struct_PLC_DataType
        <XmlElement("Name")> _
        Dim Name As Struct_PLC_Name
        <XmlElement("Type")> _
        Dim Type As Struct_PLC_Type
        <XmlElement("BitSize")> _
        Dim BitSize As Long
        <XmlElement("SubItem")> _
        Dim SubItems() As Struct_PLC_SubItems
        <XmlElement("ArrayInfo")> _
        Dim Arrays() As Struct_PLC_Array
        <XmlElement("EnumInfo")> _
        Dim Enums() As Struct_PLC_Enum

        ''' <summary>
        ''' Builds one node per data type. It holds the padded name and bit size, a child with the
        ''' type text when that text is not empty, a 'SubItems' group, one 'Array [..]' child per
        ''' dimension and an 'Enums' group.
        ''' </summary>
        Public Sub Show(ByVal RN As TreeNode)
            Dim N As New TreeNode
            Dim U As New TreeNode
            N.Text = Name.ToString.PadRight(40)
            N.Text &= "<BitSize:" & BitSize & ">"
            If Type.ToString() <> "" Then N.Nodes.Add(Type.ToString)
            If Not SubItems Is Nothing Then
                U.Text = "SubItems"
                For T As Int16 = 0 To SubItems.Length - 1
                    SubItems(T).Show(U)
                Next
                N.Nodes.Add(U)
            End If
            If Not Arrays Is Nothing Then
                For T As Int16 = 0 To Arrays.Length - 1
                    N.Nodes.Add("Array [" & Arrays(T).ToString & "]")
                Next
            End If
            If Not Enums Is Nothing Then
                U.Text = "Enums"
                For T As Int16 = 0 To Enums.Length - 1
                    Enums(T).Show(U)
                Next
                N.Nodes.Add(U)
            End If

            RN.Nodes.Add(N)
        End Sub
    End Structure

    ''' <summary>
    ''' This and the following structures down to Library mirror the routing, compiler, target,
    ''' project, task and library sections, so the serializer can map the whole document.
    ''' </summary>
    <XmlType("AdsInfo")> _
    Public Structure Struct_PLC_AdsInfo
        <XmlElement("NetId")> _
        Dim NetId As String
        <XmlElement("Port")> _
        Dim Port As Int16
    End Structure

    <XmlType("RoutingInfo")> _
    Public Structure Struct_PLC_RoutingInfo
        <XmlElement("AdsInfo")> _
        Dim AdsInfo As Struct_PLC_AdsInfo
    End Structure

    <XmlType("CompilerInfo")> _
    Public Structure Struct_PLC_CompilerInfo
        <XmlElement("CpuFamily")> _
        Dim CpuFamily As String
        <XmlElement("CompilerVersion")> _
        Dim CompilerVersion As String
        <XmlElement("TwinCATVersion")> _
        Dim TwinCATVersion As String
        <XmlElement("TCatPlcCtrlVersion")> _
        Dim TCatPlcCtrlVersion As String
    End Structure

    <XmlType("DataAreaInfo")> _
    Public Structure Struct_PLC_DataAreaInfo
        <XmlElement("DataSize")> _
        Dim DataSize As Long
        <XmlElement("RetainSize")> _
        Dim RetainSize As Long
        <XmlElement("MAreaSize")> _
        Dim MAreaSize As Long
        <XmlElement("InputSize")> _
        Dim InputSize As Long
        <XmlElement("OutputSize")> _
        Dim OutputSize As Long
    End Structure

    <XmlType("TargetInfo")> _
     Public Structure Struct_PLC_TargetInfo
        <XmlElement("CpuFamily")> _
        Dim CpuFamily As String
        <XmlElement("DataAreaInfo")> _
        Dim DataAreaInfo As Struct_PLC_DataAreaInfo
    End Structure

    <XmlType("ProjectInfo")> _
     Public Structure Struct_PLC_ProjectInfo
        <XmlElement("Path")> _
        Dim Path As String
        <XmlElement("IsLibrary")> _
        Dim IsLibrary As Boolean
        <XmlElement("ChangeDate")> _
        Dim ChangeDate As String
        <XmlElement("Library")> _
        Dim Librarys() As Struct_PLC_Library
    End Structure

    <XmlType("TaskInfo")> _
     Public Structure Struct_PLC_TaskInfo
        <XmlElement("Name")> _
        Dim Name As String
        <XmlElement("Priority")> _
        Dim Priority As Int16
        <XmlElement("CycleTime")> _
        Dim CycleTime As Int16
        <XmlElement("CycleTimeUs")> _
        Dim CycleTimeUs As Int16
    End Structure

    <XmlType("Library")> _
     Public Structure Struct_PLC_Library
        <XmlElement("Name")> _
        Dim Name As String
        <XmlElement("ChangeDate")> _
        Dim ChangeDate As String
    End Structure

    <XmlType("Symbol")> _
     Public Structure Struct_PLC_Symbol
        <XmlElement("Name")> _
        Dim Name As Struct_PLC_Name
        <XmlElement("Type")> _
        Dim Type As Struct_PLC_Type
        <XmlElement("Comment")> _
        Dim Comment As String
        <XmlElement("IGroup")> _
        Dim IGroup As Long
        <XmlElement("IOffset")> _
        Dim IOffset As Long
        <XmlElement("BitSize")> _
        Dim BitSize As Long

        ''' <summary>
        ''' Adds one symbol to the top level of TV. A name with a dot after its first character,
        ''' such as 'MAIN.x', goes under a group node tagged with the part before the dot ('MAIN'),
        ''' which is created on first use. A name without a dot becomes a top-level node only when
        ''' its type name equals ViewType or no ViewType is set. In both cases CreateTreeNode may
        ''' still return Nothing because of its icon filter; then only the group node is added.
        ''' </summary>
        Public Sub Show(ByVal TV As TreeView)
            Dim N As New TreeNode
            Dim M As New TreeNode
            Dim PosTestwert As Int16 = -1
            ' A ViewType that was never set is treated as no filter; this also keeps FindType in
            ' CreateTreeNode from receiving Nothing.
            If _ViewType = Nothing Then _ViewType = ""
            If Name.Name.IndexOf(".") > 0 Then
                Dim Sname As String = Name.Name.Substring(0, Name.Name.IndexOf("."))
                ' Scans every top-level node and keeps the last one whose tag matches, ignoring
                ' case.
                For T As Int16 = 0 To TV.GetNodeCount(False) - 1
                    If CType(TV.Nodes(T).Tag, String).ToUpper = Sname.ToUpper() Then PosTestwert = T
                Next
                If PosTestwert = -1 Then
                    M = New TreeNode(Sname)
                    M.Tag = Sname
                    TV.Nodes.Add(M)
                    ' The new group node is last in the collection, so its index is the count
                    ' minus one.
                    PosTestwert = TV.GetNodeCount(False) - 1
                End If
                M = CreateTreeNode(Name, Type)
                If Not M Is Nothing Then TV.Nodes(PosTestwert).Nodes.Add(M)
            Else
                If Type.Name.ToUpper() = _ViewType.ToUpper() Or _ViewType = "" Then
                    M = CreateTreeNode(Name, Type)
                    If Not M Is Nothing Then TV.Nodes.Add(M)
                End If
            End If
        End Sub
    End Structure
#End Region

    ''' <summary>
    ''' Pairs an upper-case type name with its image; FindType returns the position in IconListe,
    ''' not the stored ImageIndex.
    ''' </summary>
    Private Structure Struct_IconListe
        Dim Name As String
        Dim ImageIndex As Int16
    End Structure

    ''' <summary>
    ''' Shared by all instances. Load_PLC sets it, and BeforeExpand reads it to look up data types,
    ''' so it belongs to the file loaded last by any instance.
    ''' </summary>
    Private Shared PLC As Struct_PLC_PLCProjectInfo
    Private MyImageList As New ImageList
    ''' <summary>
    ''' Shared, and every InitImageList call appends to it, so each new instance adds another 21
    ''' entries. FindType takes the first match, whose position is the same in each instance's image
    ''' list because every instance adds the images in the same order.
    ''' </summary>
    Private Shared IconListe(-1) As Struct_IconListe
    Private StatusFenster As Form
    ''' <summary>
    ''' Set while Load_PLC writes the combo box text, so the change events this raises don't start
    ''' another load.
    ''' </summary>
    Private CMB_Filenames_DoNotRefresh As Boolean
    ''' <summary>
    ''' File to load on the next Paint; the constructor sets it, and the Paint handler clears it
    ''' after using it once.
    ''' </summary>
    Private LoadFileAtPaint As String = ""

    ''' <summary>
    ''' Returns the cache array itself; handing it to the constructor of a later instance lets that
    ''' instance start with the same file list and parsed projects.
    ''' </summary>
    Public ReadOnly Property Puffer()
        Get
            Return _Puffer
        End Get
    End Property
    ''' <summary>
    ''' File name of the last load that got past reading, or the one given to the constructor before
    ''' any load.
    ''' </summary>
    Public ReadOnly Property LastFileName
        Get
            Return _LastFileName
        End Get
    End Property


    ''' <summary>
    ''' Loads and shows the PLC project belonging to Filename, then selects Selectsymbol in the
    ''' tree. An empty or Nothing name does nothing. A missing .TPY gives a notice and returns. A
    ''' parse error closes the status window and is rethrown to the caller.
    ''' </summary>
    Public Sub Load_PLC(ByVal Filename As String, ByVal Selectsymbol As String)
        If Filename Is Nothing Then Return
        If Filename = "" Then Return
        Dim FI As New FileInfo(Filename)
        ' The symbol file sits beside the project file with the same base name and the extension
        ' '.TPY'; e.g. 'Anlage.pro' becomes 'Anlage.TPY' in the same folder.
        Dim Spsname As String = FI.DirectoryName & "\" & FI.Name.Substring(0, FI.Name.Length - FI.Extension.Length) & ".TPY"
        Application.DoEvents()
        If New FileInfo(Spsname).Exists = False Then
            MsgBox("Die Datei '" & Spsname & "' existiert noch nicht. Sie wird erzeugt, wenn das angegebene SPS-Projekt übersetzt wird!", , "Hinweis")
            Return
        End If

        ' A constructor given Nothing leaves the cache unset; an empty array lets the search loop
        ' below run zero times.
        If _Puffer Is Nothing Then _Puffer = New Struct_Puffer() {}

        Dim GefundenImPuffer As Boolean = False
        Dim NochNichtGeladen As Boolean = False
        ' A small window without a control box tells the user that reading is in progress; the
        ' DoEvents call lets it paint before the blocking parse.
        StatusFenster = New Form
        StatusFenster.StartPosition = FormStartPosition.CenterScreen
        StatusFenster.Size = New Size(300, 150)
        StatusFenster.FormBorderStyle = FormBorderStyle.FixedDialog
        StatusFenster.ShowInTaskbar = False
        StatusFenster.ControlBox = False
        Dim SFL As New Label
        SFL.Dock = DockStyle.Fill
        SFL.Text = "Bitte Warten: Die Datei '" & Spsname & "' wird eingelesen!"
        StatusFenster.Controls.Add(SFL)
        SFL.TextAlign = ContentAlignment.MiddleCenter
        StatusFenster.Show()
        Application.DoEvents()

        'Suchen ob die PLC_Datei schon einmal geladen wurde.
        For T As Int16 = 0 To _Puffer.Length - 1
            ' A file counts as cached by name, ignoring case. An entry whose PLC still equals an
            ' empty structure is parsed again but keeps its entry; an entry rebuilt by
            ' XmlSerializer looks like this, because the serializer skips PLC.
            If _Puffer(T).FileName.ToUpper() = Filename.ToUpper() Then
                If _Puffer(T).PLC.Equals(New Struct_PLC_PLCProjectInfo) = False Then
                    PLC = _Puffer(T).PLC
                    GefundenImPuffer = True
                Else
                    NochNichtGeladen = True
                End If
                Exit For
            End If
        Next

        'Falls die Datei noch nicht geladen wurde.
        If Not GefundenImPuffer Or NochNichtGeladen Then
            ' The reader is opened before Try and closed in Finally, so it is closed whether
            ' deserialization succeeds or fails.
            Dim TR As New StreamReader(Spsname)
            Dim TS As New XmlSerializer(PLC.GetType)
            Try
                PLC = CType(TS.Deserialize(TR), Struct_PLC_PLCProjectInfo)
            Catch
                StatusFenster.Dispose()
                ' Rethrows the original exception after the status window is removed, so the
                ' window doesn't stay on screen.
                Throw
            Finally
                TR.Close()
            End Try

            ' Only files without any cache entry get a new entry and a combo box item, which keeps
            ' names from appearing twice in the list.
            If NochNichtGeladen = False Then
                'Neues PLC-Projekt in die ZwischenSpeicherListe aufnehmen
                ReDim Preserve _Puffer(_Puffer.Length)
                _Puffer(_Puffer.Length - 1).PLC = PLC
                _Puffer(_Puffer.Length - 1).FileName = Filename
                CMB_Filenames.Items.Add(Filename)
            End If
        End If

        'das richtige Projekt in der ComboBox auswählen.
        CMB_Filenames_DoNotRefresh = True
        ' With the guard flag set, the TextChanged and SelectedIndexChanged handlers skip their
        ' load; otherwise they would call Load_PLC again for the same file.
        CMB_Filenames.Text = Filename
        CMB_Filenames_DoNotRefresh = False

        'Merke das aktuell geladene PLC-Projekt.
        _LastFileName = Filename

        SFL.Text = "Anzeige wird gefüllt"
        Application.DoEvents()
        ' Passing False leaves out the data-type branch, so only symbols are shown.
        PLC.Show(TreeView1, False, Selectsymbol)

        StatusFenster.Dispose()

    End Sub

    ''' <summary>
    ''' Shared type-name filter used by Symbol.Show and CreateTreeNode; empty means show all.
    ''' Because it is Shared, setting ViewType on one instance changes the filter for every
    ''' instance.
    ''' </summary>
    Private Shared _ViewType As String

    ''' <summary>
    ''' Accepts any value and converts it to a string. Set it before loading, because the filter is
    ''' applied while nodes are created.
    ''' </summary>
    Public Property ViewType()
        Get
            Return _ViewType
        End Get
        Set(ByVal value)
            _ViewType = CType(value, String)
        End Set
    End Property

    ''' <summary>
    ''' A cache entry: file name and parsed project. XmlIgnore keeps the parsed project out of XML
    ''' serialization of the entry, so only the name survives that way.
    ''' </summary>
    Public Structure Struct_Puffer
        Dim FileName As String
        <XmlIgnore()> _
        Dim PLC As Struct_PLC_PLCProjectInfo
    End Structure
    ''' <summary>
    ''' The constructor replaces this with its argument, which may be Nothing.
    ''' </summary>
    Private _Puffer(-1) As Struct_Puffer

    Private _LastFileName As String

    ''' <summary>
    ''' Dotted path of the chosen variable. Each load reads it as the path to reselect, and every
    ''' tree selection overwrites it; it holds the result after OK.
    ''' </summary>
    Public Selectsymbol As String

    ''' <summary>
    ''' Takes a cache array from an earlier instance (or Nothing) and the file last shown. The combo
    ''' box is filled from the cache, while the file itself is loaded only at the first Paint, once
    ''' the form is on screen.
    ''' </summary>
    Public Sub New(ByVal Puffer() As Struct_Puffer, ByVal LastPLCFileName As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        StartPosition = FormStartPosition.CenterScreen
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        InitImageList()
        TreeView1.ImageList = MyImageList
        _Puffer = Puffer
        _LastFileName = LastPLCFileName

        If _Puffer Is Nothing = False Then
            CMB_Filenames.Items.Clear()
            For T As Int16 = 0 To _Puffer.Length - 1
                CMB_Filenames.Items.Add(_Puffer(T).FileName)
            Next
        End If

        'Beim ersten Start den Update durchführen.
        LoadFileAtPaint = _LastFileName

        ' None, so that only BTN_OK produces an OK result.
        DialogResult = System.Windows.Forms.DialogResult.None
    End Sub

    ''' <summary>
    ''' Maps a PLC type name to its icon position. The name is upper-cased, cut to the element type
    ''' after ' OF ', then matched exactly or as a prefix before '('. Example: 'ARRAY [1..10] OF
    ''' INT' becomes 'INT', position 7, and 'STRING(80)' matches 'STRING', position 1. A name that
    ''' matches nothing falls off the end of the function and returns 0, the 'Big' icon.
    ''' </summary>
    Private Shared Function FindType(ByVal Name As String) As Int16
        Name = Name.ToUpper()
        If Name.IndexOf(" OF ") > -1 Then Name = Name.Substring(Name.IndexOf(" OF ") + 4)
        For T As Int16 = 0 To IconListe.Length - 1
            If Name = IconListe(T).Name Or Name.StartsWith(IconListe(T).Name & "(") Then
                Return CType(T, Int16)
            End If
        Next
    End Function

    ''' <summary>
    ''' Builds the node for a variable path. The text is the path after its first dot, padded to 50
    ''' characters, plus the type name; the tag is the full path, which SelectSymbol and AfterSelect
    ''' rely on. A decorated type gets one placeholder child so the node can be expanded, and the
    ''' child's tag 'decoration;type' is what BeforeExpand looks up; STRING(...) types get none.
    ''' Returns Nothing when ViewType is set and the type's icon differs from ViewType's icon.
    ''' </summary>
    Private Shared Function CreateTreeNode(ByVal Name As String, ByVal Type As Struct_PLC_Type) As TreeNode
        Dim N As New TreeNode
        Dim A As New TreeNode
        Dim T As String

        T = Name
        ' Only the first segment is dropped: 'MAIN.st.a' is shown as 'st.a'.
        If T.IndexOf(".") > 0 Then T = T.Substring(T.IndexOf(".") + 1)
        N.ImageIndex = FindType(Type.Name)
        N.SelectedImageIndex = N.ImageIndex
        If Not Type.Decoration Is Nothing Then
            ' The placeholder text decides in BeforeExpand whether array elements or members are
            ' inserted, so these texts must keep the prefixes tested there.
            If Type.Name.ToUpper().StartsWith("ARRAY ") Then
                A = New TreeNode("Das ist Ein Platzhalter für den Array-Typ: " & Type.Name)
            ElseIf Type.Name.ToUpper().StartsWith("STRING(") Then
                A = Nothing
            Else
                A = New TreeNode("Das ist Ein Platzhalter für den Typ: " & Type.Name)
            End If
            If Not A Is Nothing Then
                A.Tag = Type.Decoration & ";" & Type.Name
                N.Nodes.Add(A)
            End If
        End If
        T = T.PadRight(50)
        T &= Type.Name
        N.Text = T
        N.Tag = Name
        ' Filtering by icon lets ViewType 'INT' keep arrays of INT too, since both map to position
        ' 7. Types without an icon of their own all map to 0 and are kept only when ViewType also
        ' maps to 0.
        If FindType(_ViewType) = N.SelectedImageIndex Or _ViewType = "" Then
            Return N
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Overload for name structures; only the Name text is used, and decoration and flags are
    ''' ignored.
    ''' </summary>
    Private Shared Function CreateTreeNode(ByVal Name As Struct_PLC_Name, ByVal Type As Struct_PLC_Type) As TreeNode
        Return CreateTreeNode(Name.Name, Type)
    End Function

    ''' <summary>
    ''' Registers 21 type icons in a fixed order. FindType's results are positions in this order, so
    ''' inserting or reordering entries changes the icon of every later type.
    ''' </summary>
    Private Sub InitImageList()
        MyImageList.ImageSize = New Size(40, 16)
        MyImageList.ColorDepth = ColorDepth.Depth32Bit
        InitImageList("Big", Color.LightGray)
        InitImageList("String", Color.LightGray)
        InitImageList("Bool", Color.Yellow)
        InitImageList("Byte", Color.Red)
        InitImageList("SInt", Color.Red)
        InitImageList("USInt", Color.Red)
        InitImageList("Word", Color.Blue)
        InitImageList("Int", Color.Blue)
        InitImageList("UInt", Color.Blue)
        InitImageList("Enum", Color.Blue)
        InitImageList("DInt", Color.Green)
        InitImageList("UDInt", Color.Green)
        InitImageList("Real", Color.Green)
        InitImageList("Time", Color.Green)
        InitImageList("TOD", Color.Green)
        InitImageList("Date", Color.Green)
        InitImageList("DT", Color.Green)
        InitImageList("Pointer", Color.Green)
        InitImageList("LInt", Color.BurlyWood)
        InitImageList("ULInt", Color.BurlyWood)
        InitImageList("LReal", Color.BurlyWood)
    End Sub

    ''' <summary>
    ''' Adds the image and records its upper-case name with the image's index.
    ''' </summary>
    Private Sub InitImageList(ByVal Name As String, ByVal Color As Color)
        MyImageList.Images.Add(CreateTypeIcon(Name, Color))
        ReDim Preserve IconListe(IconListe.Length)
        IconListe(IconListe.Length - 1).Name = Name.ToUpper
        IconListe(IconListe.Length - 1).ImageIndex = MyImageList.Images.Count - 1
    End Sub

    ''' <summary>
    ''' Draws a 40×16 capsule: arcs and lines form a rounded outline, filled with a diagonal
    ''' gradient from FillColor to a much lighter tint. The type name is centered on it, shortened
    ''' to fit.
    ''' </summary>
    Private Function CreateTypeIcon(ByVal TypeName As String, ByVal FillColor As Color) As Image
        Dim I As New Bitmap(40, 16, Imaging.PixelFormat.Format32bppArgb)
        Dim HellFarbe As Drawing.Color = ControlPaint.LightLight(ControlPaint.LightLight(FillColor))
        Dim Gr As Drawing.Graphics = Drawing.Graphics.FromImage(I)
        Gr.SmoothingMode = SmoothingMode.AntiAlias

        Dim Gp As New GraphicsPath
        Gp.AddArc(0, 1, 12, 12, 180, 90)
        Gp.AddLine(6, 1, 33, 1)
        Gp.AddArc(27, 1, 12, 12, 270, 90)
        Gp.AddLine(39, 7, 39, 8)
        Gp.AddArc(27, 2, 12, 12, 0, 90)
        Gp.AddLine(33, 14, 6, 14)
        Gp.AddArc(0, 2, 12, 12, 90, 90)
        Gp.AddLine(0, 8, 0, 7)

        Gr.DrawPath(Drawing.Pens.Black, Gp)
        Dim Gb As New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, 39, 15), FillColor, HellFarbe, LinearGradientMode.ForwardDiagonal)

        Gr.FillPath(Gb, Gp)

        Dim SF As New Drawing.SizeF
        Dim F As New Drawing.Font("Times new Roman", 7, Drawing.FontStyle.Regular)
        Dim T As Int16

        ' Finds the longest prefix no wider than 36 pixels. If no prefix is too wide, the For loop
        ' leaves T at TypeName.Length and the whole name is used; e.g. a 6-character name that
        ' fits leaves T = 6.
        For T = 1 To TypeName.Length - 1
            If Gr.MeasureString(TypeName.Substring(0, T), F).Width > 36 Then
                T -= 1 : Exit For
            End If
        Next
        SF = Gr.MeasureString(TypeName.Substring(0, T), F)
        Using HB As New Drawing.SolidBrush(HellFarbe)
            ' The light copy lies one pixel right of and below the black one drawn over it, which
            ' gives an embossed look.
            Gr.DrawString(TypeName.Substring(0, T), F, HB, ((39 - SF.Width) / 2) + 1, ((15 - SF.Height) / 2))
        End Using
        Using SB As New Drawing.SolidBrush(Drawing.Color.Black)
            Gr.DrawString(TypeName.Substring(0, T), F, SB, ((39 - SF.Width) / 2), ((15 - SF.Height) / 2) - 1)
        End Using
        Gb.Dispose()
        Gp.Dispose()
        F.Dispose()
        Gr.Dispose()
        Return I

    End Function

    ''' <summary>
    ''' Fills a node lazily on its first expansion. It acts only when the first child is a
    ''' placeholder, recognized by a tag with exactly two ';'-separated parts. Group nodes and
    ''' already filled nodes have children tagged with plain paths and are left alone. A type that
    ''' FindDataType can't find leaves the placeholder in place.
    ''' </summary>
    Private Sub Treeview1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        If e.Node.GetNodeCount(False) = 0 Then Exit Sub

        'Wenn es sich um einen Platzhalter handelt.
        If e.Node.Nodes(0).Tag Is Nothing Then Exit Sub
        Dim Split() As String = CType(e.Node.Nodes(0).Tag, String).ToUpper().Split(";"c)
        If Split.Length <> 2 Then Exit Sub
        Dim I As Int16 = PLC.FindDataType(Split(0), Split(1))
        If I = -1 Then Exit Sub

        'Datentyp suchen und alle Sub-Typen bzw. Elemente des Arrays einfügen.
        If e.Node.Nodes(0).Text.StartsWith("Das ist Ein Platzhalter für den Typ:") Then
            If Not PLC.DataTypes(I).SubItems Is Nothing Then
                'Einfügen der Sub-Elemente
                For Each Subitem As Struct_PLC_SubItems In PLC.DataTypes(I).SubItems
                    Dim Newnode As TreeNode = CreateTreeNode(Subitem.Name, Subitem.Type)
                    If Not Newnode Is Nothing Then
                        Newnode.Tag = e.Node.Tag & "." & Newnode.Tag
                        e.Node.Nodes.Add(Newnode)
                    End If
                Next
            ElseIf Not PLC.DataTypes(I).Enums Is Nothing Then
                'Einfügen der Enum-Elemente
                For Each ES As Struct_PLC_Enum In PLC.DataTypes(I).Enums
                    ' Enum values get no path of their own: each carries the parent's tag, so
                    ' picking one picks the enum variable.
                    Dim Newnode As New TreeNode(ES.ToString)

                    If Not Newnode Is Nothing Then
                        e.Node.Nodes.Add(Newnode)
                        Newnode.Tag = e.Node.Tag
                    End If
                Next
            End If

            'Wenn es sich um einen Array-Platzhalter handelt.
        ElseIf e.Node.Nodes(0).Text.StartsWith("Das ist Ein Platzhalter für den Array-Typ:") Then
            'Einfügen der Arrayeinträge
            If PLC.DataTypes(I).Arrays.Length = 1 Then
                'Eindimensionales Array
                For I1 As Int16 = PLC.DataTypes(I).Arrays(0).LBound To (PLC.DataTypes(I).Arrays(0).Elements + PLC.DataTypes(I).Arrays(0).LBound) - 1
                    ' Example: Arrays(0) with LBound 1 and 3 Elements under tag 'MAIN.arr' gives
                    ' 'MAIN.arr[1]' to 'MAIN.arr[3]', each typed with the array's element Type.
                    Dim Newnode As TreeNode = CreateTreeNode(CType(e.Node.Tag, String) & "[" & I1 & "]", PLC.DataTypes(I).Type)
                    If Not Newnode Is Nothing Then e.Node.Nodes.Add(Newnode)
                Next
            ElseIf PLC.DataTypes(I).Arrays.Length = 2 Then
                'Zweidimensionales Array
                For I2 As Int16 = PLC.DataTypes(I).Arrays(1).LBound To (PLC.DataTypes(I).Arrays(1).Elements + PLC.DataTypes(I).Arrays(1).LBound) - 1
                    ' The first index runs innermost, so a 2×2 array starting at 0 lists [0,0],
                    ' [1,0], [0,1], [1,1].
                    For I1 As Int16 = PLC.DataTypes(I).Arrays(0).LBound To (PLC.DataTypes(I).Arrays(0).Elements + PLC.DataTypes(I).Arrays(0).LBound) - 1
                        Dim Newnode As TreeNode = CreateTreeNode(CType(e.Node.Tag, String) & "[" & I1 & "," & I2 & "]", PLC.DataTypes(I).Type)
                        If Not Newnode Is Nothing Then e.Node.Nodes.Add(Newnode)
                    Next
                Next
            ElseIf PLC.DataTypes(I).Arrays.Length = 3 Then
                'Dreidimensionales Array
                For I3 As Int16 = PLC.DataTypes(I).Arrays(2).LBound To (PLC.DataTypes(I).Arrays(2).Elements + PLC.DataTypes(I).Arrays(2).LBound) - 1
                    For I2 As Int16 = PLC.DataTypes(I).Arrays(1).LBound To (PLC.DataTypes(I).Arrays(1).Elements + PLC.DataTypes(I).Arrays(1).LBound) - 1
                        For I1 As Int16 = PLC.DataTypes(I).Arrays(0).LBound To (PLC.DataTypes(I).Arrays(0).Elements + PLC.DataTypes(I).Arrays(0).LBound) - 1
                            ' Index text has no spaces, as in 'MAIN.arr[1,2,3]'; SelectSymbol must
                            ' be given this form to reach the element. Arrays with more than three
                            ' dimensions get no elements.
                            Dim Newnode As TreeNode = CreateTreeNode(CType(e.Node.Tag, String) & "[" & I1 & "," & I2 & "," & I3 & "]", PLC.DataTypes(I).Type)
                            If Not Newnode Is Nothing Then e.Node.Nodes.Add(Newnode)
                        Next
                    Next
                Next
            End If
        End If

        ' New children were appended after the placeholder, so it is still at index 0. Removing it
        ' also marks the node as filled for later expansions.
        e.Node.Nodes(0).Remove()
    End Sub

    Private Sub BTN_Such_SPS_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Such_SPS.Click
        'SPS-Datei Einlesen und Struktur auslesen.
        Dim OFD As New OpenFileDialog
        ' Only project files are offered; Load_PLC then looks for the matching .TPY beside the
        ' chosen file.
        OFD.Filter = "Sps-Projekt (*.PRO;*.PR6;*.PRX)|*.PRO;*.PR6;*.PRX"
        OFD.ShowHelp = False
        OFD.Title = "Bitte SPS-Datei aussuchen"
        OFD.Multiselect = False
        OFD.AddExtension = True
        OFD.CheckFileExists = True

        If OFD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Load_PLC(OFD.FileName, Selectsymbol)
        End If

    End Sub

    Private Sub CMB_Filenames_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMB_Filenames.SelectedIndexChanged
        ' Refresh and DoEvents repaint the form before the blocking load; the load is skipped
        ' while Load_PLC itself sets the text.
        If CMB_Filenames_DoNotRefresh = False Then
            Refresh()
            Application.DoEvents()
            Load_PLC(CMB_Filenames.Text, Selectsymbol)
        End If
    End Sub

    Private Sub CLS_SYRINEX_PlcVarLoader_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Application.DoEvents()
        ' Loads the constructor's file once: setting the combo text raises TextChanged, which
        ' starts Load_PLC while the box has no focus.
        If LoadFileAtPaint <> "" Then
            CMB_Filenames.Text = LoadFileAtPaint
            LoadFileAtPaint = ""
        End If
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' The tag of a variable node is its full dotted path, so the textbox and Selectsymbol show
        ' what a caller gets after OK.
        TB_SeletedName.Text = CType(e.Node.Tag, String)
        Selectsymbol = CType(e.Node.Tag, String)
    End Sub

    Private Sub BTN_Abbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Abbruch.Click
        ' Closes without setting OK, so the caller sees no OK result.
        Me.Close()
    End Sub

    Private Sub BTN_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_OK.Click
        ' After this OK result, Selectsymbol holds the chosen path.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' A text that the code sets (the first Paint) starts a load at once; a path typed into the box starts one when
    ''' the box is left (Validated), not at every key.
    ''' </summary>
    Private Sub CMB_Filenames_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMB_Filenames.TextChanged
        If CMB_Filenames.ContainsFocus = False Then Call CMB_Filenames_SelectedIndexChanged(sender, e)
    End Sub

    Private Sub CMB_Filenames_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMB_Filenames.Validated
        ' Leaving the box reloads only when its text names a different file than the one loaded
        ' last.
        If CMB_Filenames.Text <> _LastFileName Then Call CMB_Filenames_SelectedIndexChanged(sender, e)
    End Sub

End Class
