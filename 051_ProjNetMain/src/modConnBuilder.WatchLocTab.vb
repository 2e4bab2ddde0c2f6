' Turns XML configuration nodes into machine-tree table entries. getTabName climbs from a node
' through its ancestors to build a backslash-separated table path in tab.tab and a display path in
' tab.desc, with [index] suffixes. addWatchTab and addLocTab then take a filled clsTab: each
' creates its fixed table in ds and a clsTreeNode in col the first time, and clears allGlobal when
' the table name lacks "Global.". addWatchTab appends a clsWatchData built from the node's
' attributes to the shared colWatch, up to maxTreeEntrys, while addLocTab adds one label row per
' call. Most steps swallow their own errors, so a failed step leaves its default and the next step
' still runs.
Imports System.Xml
Imports System.IO
Partial Module modConnBuilder

    ''' <summary>
    ''' Adds one watch variable. tab.tab is overwritten with WatchTab, so every watch entry shares
    ''' one table and one tree node. tab.desc is extended with the label and any index, and that
    ''' extended path becomes the entry's Bereich.
    ''' </summary>
    Private Sub addWatchTab(ByVal val As Object, ByVal sBez As String, _
                            ByVal nWrite As XmlNode, _
                            ByVal fname As String, _
                            ByRef col As Collection, ByRef ds As DataSet, _
                            ByVal tab As clsTab, _
                            ByRef allGlobal As Boolean)
        Dim dt As DataTable
        Dim VarName As String = ""
        Dim bez As String = ""
        ' An empty arrayTab means the node has no ARRAYTABLE attribute. arrayDim is copied to the
        ' watch data only together with a non-empty arrayTab.
        Dim arrayTab As String = ""
        Dim arrayDim As Short = 0
        Dim bereich As clsBereichAnzeige = Nothing

        Try
            ' The count is checked before each add, so the collection holds at most maxTreeEntrys
            ' entries. The message is shown once, because the flag is not reset here.
            If colWatch.Count >= maxTreeEntrys Then
                If Not maxWatchMsgDone Then
                    cLog.msgBoxComm("Max count of Watchvariables reached !")
                    maxWatchMsgDone = True
                End If
                ' Leaving here comes before any table or tree node is touched, so once the cap is
                ' reached later calls change nothing.
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        'WatchVar Name
        Try
            VarName = getVarName(tab.n, "", False)
        Catch ex As Exception

        End Try

        'Beschriftung
        Try
            Dim defTxt As String = ""
            defTxt = ""
            defTxt = getDefText(tab.n)
            If defTxt <> "" Then
                ' The text is registered as a System resource only when it is non-empty.
                res.resName = "System"
                res.resStr(defTxt, clsResourceKeys.cellText, True)
            End If
            bez = defTxt
        Catch ex As Exception

        End Try

        'Bereich
        Try
            Dim sbey As String = ""
            sbey = ""
            ' Only the last backslash segment of tab.desc is passed on. For example
            ' "Machine\Axis[1]\Speed" gives "Speed", and a desc without a backslash is used whole.
            Dim sp As String() = tab.desc.Split("\"c)
            sbey = sp(sp.GetUpperBound(0))
            sbey = getBereichText(tab.n, sbey)
            If sbey <> "" Then
                bereich = New clsBereichAnzeige(sbey)
            End If

        Catch ex As Exception

        End Try
        'Spielerein
        Try
            'Datenset erstellen
            'Mit Kopfdaten
            tab.tab = WatchTab
            If Not ds.Tables.Contains(tab.tab) Then
                dt = ds.Tables.Add(tab.tab)
                Dim cTreeNode As New clsTreeNode
                cTreeNode.fname = fname
                cTreeNode.ds = ds
                cTreeNode.n = tab.n
                cTreeNode.tab = tab.tab
                cTreeNode.desc = tab.desc
                cTreeNode.Caption = New clsBereichAnzeige(tab.sNode)
                ' allGlobal is only ever cleared here, never set to True, so the caller must start
                ' it as True and share it across calls.
                If Not cTreeNode.tab.Contains("Global.") Then allGlobal = False

                ' col is keyed by table name. A duplicate key only shows a message, and the
                ' existing node stays.
                If col.Contains(tab.tab) Then
                    cBuild.msgBoxComm("Error add Dataset to Machinetree! Table " & tab.tab & " exists!")
                Else
                    col.Add(cTreeNode, tab.tab)
                End If

                Try
                    ' The splash text has its own handler, so a failure there cannot stop the
                    ' watch entry from being added.
                    splash.info = "Add Table: " & tab.desc & vbNewLine & "File: " & fname
                Catch ex As Exception

                End Try
            Else
                dt = ds.Tables.Item(tab.tab)
            End If

            'Add snap to watchCollection

            Try
                If bez = "" Then bez = sBez
                ' With neither a default text nor sBez, no clsWatchData is created and colWatch is
                ' left unchanged.
                If bez <> "" Then
                    Dim cWatchData As New clsWatchData
                    Dim xA As XmlAttributeCollection = Nothing
                    ' For example, desc "Machine\Axis" and label "Speed" give
                    ' "Machine\Axis\Speed", and an INDEX of 3 later makes it
                    ' "Machine\Axis\Speed[3]".
                    tab.desc = tab.desc & "\" & bez

                    Try
                        xA = Nothing
                        xA = tab.n.Attributes
                        If Not xA Is Nothing Then
                            For Each xAttr As XmlAttribute In xA
                                ' Names are compared upper-cased, so attributes such as "index"
                                ' and "INDEX" both match, and each one found appends its own
                                ' bracket.
                                Select Case xAttr.Name.ToUpper
                                    Case "INDEX"
                                        Try
                                            tab.desc = tab.desc & "[" & xAttr.Value & "]"
                                        Catch ex As Exception

                                        End Try
                                    Case "ARRAYTABLE"
                                        Try
                                            arrayTab = xAttr.Value
                                        Catch ex As Exception

                                        End Try
                                    Case "ARRAYDIM"
                                        Try
                                            ' A non-numeric value, or one outside the Short range,
                                            ' throws here and leaves arrayDim at 0.
                                            arrayDim = CShort(xAttr.Value)
                                        Catch ex As Exception

                                        End Try
                                    Case "ICON"
                                        Try
                                            cWatchData.icon = xAttr.Value.ToString
                                        Catch ex As Exception
                                            cWatchData.icon = ""
                                        End Try
                                    Case "DESCRIPTION"
                                        Try
                                            Dim erklaer As String = xAttr.Value.ToString
                                            If erklaer <> "" Then
                                                res.resName = "System"
                                                res.resStr(erklaer, clsResourceKeys.cellText, True)
                                            End If
                                            cWatchData.erklaerung = erklaer
                                        Catch ex As Exception

                                        End Try
                                    Case "VARTYPE"
                                        Try
                                            ' The value must equal one of these TypeCode names,
                                            ' for example "Int32". Any other value, including
                                            ' names such as Decimal or DateTime, leaves
                                            ' cWatchData.type unchanged.
                                            Select Case xAttr.Value

                                                Case TypeCode.Boolean.ToString
                                                    cWatchData.type = TypeCode.Boolean

                                                Case TypeCode.Int16.ToString
                                                    cWatchData.type = TypeCode.Int16

                                                Case TypeCode.Int32.ToString
                                                    cWatchData.type = TypeCode.Int32

                                                Case TypeCode.Int64.ToString
                                                    cWatchData.type = TypeCode.Int64

                                                Case TypeCode.Byte.ToString
                                                    cWatchData.type = TypeCode.Byte

                                                Case TypeCode.Double.ToString
                                                    cWatchData.type = TypeCode.Double

                                                Case TypeCode.Single.ToString
                                                    cWatchData.type = TypeCode.Single

                                                Case TypeCode.SByte.ToString
                                                    cWatchData.type = TypeCode.SByte

                                                Case TypeCode.String.ToString
                                                    cWatchData.type = TypeCode.String

                                                Case TypeCode.UInt16.ToString
                                                    cWatchData.type = TypeCode.UInt16

                                                Case TypeCode.UInt32.ToString
                                                    cWatchData.type = TypeCode.UInt32

                                                Case TypeCode.UInt64.ToString
                                                    cWatchData.type = TypeCode.UInt64

                                            End Select
                                        Catch ex As Exception

                                        End Try

                                End Select
                            Next
                        End If
                    Catch ex As Exception

                    End Try

                    'get Visible / Locked Rights
                    Try
                        ' getRights receives the node and the three rights fields. If it fails,
                        ' the fields keep their previous values and the entry is still added.
                        getRights(tab.n, cWatchData.visibleRights, cWatchData.lockedRights, cWatchData.visibleVar)
                    Catch ex As Exception

                    End Try

                    Try
                        If arrayTab <> "" Then
                            cWatchData.arrayTab = arrayTab
                            cWatchData.arrayDim = arrayDim
                        End If
                    Catch ex As Exception

                    End Try

                    ' Caption takes sBez, not the resolved default text, while Bereich holds the
                    ' desc path built above.
                    cWatchData.Bereich = tab.desc
                    cWatchData.plcVar = VarName
                    cWatchData.Caption = sBez
                    ' Entries are added without a key, so the same variable can appear more than
                    ' once.
                    colWatch.Add(cWatchData)
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Only failures in the table and tree-node steps reach this handler, because every
            ' inner step catches its own errors.
            cBuild.msgBoxComm(ex, "Error addDataset addManTab")
        End Try
    End Sub

    ''' <summary>
    ''' Adds one row to the LocTab table per call. The row holds a label derived from the node's
    ''' default text, a resource key and nWrite. The default text can carry prefix codes that pick a
    ''' segment of the node's path instead of literal text.
    ''' </summary>
    Private Sub addLocTab(ByVal val As Object, ByVal sBez As String, _
                          ByVal nWrite As XmlNode, _
                          ByVal fname As String, _
                          ByRef col As Collection, ByRef ds As DataSet, _
                          ByVal tab As clsTab, _
                          ByRef allGlobal As Boolean)

        Dim VarName As String = ""
        Dim TabNamePLCLoc As String = ""

        Try
            VarName = getVarName(tab.n, "", False)
            TabNamePLCLoc = clsResourceKeys.plcloc.Key & VarName
        Catch ex As Exception

        End Try

        Dim mtab As String
        Dim LocRow As DataRow
        Dim dt As DataTable

        Try
            mtab = LocTab
            If Not ds.Tables.Contains(mtab) Then

                dt = ds.Tables.Add(mtab)

                Dim cTreeNode As New modConnBuilder.clsTreeNode
                cTreeNode.fname = fname
                cTreeNode.ds = ds
                cTreeNode.n = tab.n
                cTreeNode.tab = mtab
                cTreeNode.desc = tab.desc
                'Caption
                cTreeNode.Caption = New clsBereichAnzeige(tab.sNode)

                ' Unlike addWatchTab, this checks the LocTab name, not tab.tab.
                If Not cTreeNode.tab.Contains("Global.") Then allGlobal = False

                If col.Contains(mtab) Then
                    cBuild.msgBoxComm("Error add Dataset to Machinetree! Table " & mtab & " exists!")
                Else
                    col.Add(cTreeNode, mtab)
                End If

                Try
                    splash.info = "Add Table: " & tab.desc & vbNewLine & "File: " & fname
                Catch ex As Exception

                End Try
            Else
                dt = ds.Tables.Item(mtab)
            End If

            'Daten 
            Dim bez As String

            ' Columns are added only when missing, so the first call defines the schema and later
            ' calls reuse it.
            If Not dt.Columns.Contains("Bezeichnung") Then dt.Columns.Add("Bezeichnung")
            If Not dt.Columns.Contains("ResKey") Then dt.Columns.Add("ResKey")
            If Not dt.Columns.Contains("Node") Then dt.Columns.Add("Node", GetType(Object))

            LocRow = dt.NewRow
            dt.Rows.Add(LocRow)

            Try
                Dim arrayDim As Short = 0
                Dim bdescNext As Boolean = False
                Dim bdescPrev As String = ""
                Dim sR As Integer = 0

                'to allow multiple dimensions
                Dim sp() As String
                Dim ss As Boolean
                Dim useRealTab As Boolean
                Dim bdesc As String

                Dim sF As Boolean

                bez = ""

                'build Locbezeichnung
                bez = getDefText(tab.n)

                ' bdescPrev keeps the raw text so that error labels can show it, for example
                ' "Syntax Error ..\..\X".
                bdescPrev = bez
                Try
                    ' This case is met when the default text equals the node name. The label then
                    ' falls back to the desc path and no resource key is kept.
                    If bez = tab.n.Name Then
                        'Same like Node so use plain text
                        TabNamePLCLoc = ""
                        bez = tab.desc
                        Exit Try
                    End If

                    ' Every "$" is removed, not only the leading one. bdescNext keeps the resource
                    ' key alive even when the label is later taken from the path.
                    If bez.StartsWith("$") Then
                        'get PlainText Var so it can be translated
                        bdescNext = True
                        bez = bez.Replace("$", "")
                        sF = True
                        If bez = "" Then
                            'select same deep
                            bez = tab.desc
                            Exit Try
                        End If
                    End If

                    ' Each "..\" raises sR by one. For example, "..\..\Speed" becomes "##Speed",
                    ' which splits into three parts, so sR is 2 and bez is "Speed". Existing "#"
                    ' characters are first turned into spaces so they are not counted.
                    If bez.StartsWith("..\") Then
                        ''Get Local Expression
                        ''uses many \..\ possible
                        ''as empty last value position number will be added
                        bez = bez.Replace("#", " ")
                        bez = bez.Replace("..\", "#")
                        sp = bez.Split("#"c)
                        sR = sp.GetUpperBound(0)
                        bez = bez.Replace("#", "")
                        sF = True
                        If bez = "" Then
                            ''Auto add last selection whohle tab
                            ss = True
                        End If
                    End If

                    ' The prefixes are tested in a fixed order: $, ..\, *, %, ?. So "*%X" sets
                    ' both ss and useRealTab, while "%$X" keeps the "$" in the text.
                    If bez.StartsWith("*") Then
                        ''use whole structure
                        bez = bez.Substring(1)
                        ss = True
                        sF = True
                    End If
                    ''Overwrites all other
                    If bez.StartsWith("%") Then
                        bez = bez.Substring(1)
                        useRealTab = True
                        sF = True
                    End If
                    If bez.StartsWith("?") Then
                        bez = bez.Substring(1)
                        useRealTab = False
                        sF = True
                    End If


                    If sF Then

                        ' With "%", the path uses tab.tab and the node name. Otherwise it uses
                        ' tab.desc plus either the node name or the remaining text.
                        If useRealTab Then
                            ''use real tabname and real plcVar
                            bdesc = tab.tab & "\" & tab.n.Name
                        Else
                            If bez = "" Then
                                ''do Struct fromExpression
                                bdesc = tab.desc & "\" & tab.n.Name
                            Else
                                ''do parent Desc
                                bdesc = tab.desc & "\" & bez
                            End If
                        End If
                        ' Path-derived labels get no resource key unless a "$" prefix was given.
                        If (Not bdescNext) Then TabNamePLCLoc = ""
                        ' For example, bdesc "A\B\C\Node" with sR 1 keeps segments 0 to 2 and
                        ' gives "\A\B\C". Empty segments are skipped, and each kept segment gets a
                        ' leading backslash.
                        If ss Then

                            sp = bdesc.Split("\"c)
                            bdesc = ""
                            For adesc As Integer = 0 To sp.GetUpperBound(0)
                                If adesc <= (sp.GetUpperBound(0) - sR) Then
                                    If sp(adesc) <> "" Then bdesc = bdesc & "\" & sp(adesc)
                                End If

                            Next
                        Else
                            sp = bdesc.Split("\"c)
                            Try
                                ' A single segment is counted back sR places from the end. For
                                ' example, "A\B\Speed" with sR 2 gives "A". A larger sR gives a
                                ' negative index, which throws and produces the syntax-error
                                ' label.
                                bdesc = sp(sp.GetUpperBound(0) - sR)
                            Catch
                                bdesc = "Syntax Error " & bdescPrev
                                TabNamePLCLoc = ""
                            End Try
                        End If
                        If bdesc <> "" Then
                            bez = bdesc
                        Else
                            bez = "Syntax Error " & bdescPrev
                            TabNamePLCLoc = ""
                        End If

                        Exit Try
                    End If

                    ' This is reached only with no prefix. Non-empty plain text stays as the label
                    ' and keeps its resource key.
                    If bez = "" Then
                        ''Add same depp
                        bez = tab.desc
                        Exit Try
                    End If
                Catch ex As Exception
                    bez = "Syntax Error " & bdescPrev
                    TabNamePLCLoc = ""
                End Try

                If TabNamePLCLoc <> "" Then
                    'standart
                    TabNamePLCLoc = clsResourceKeys.plcloc.Key & bez
                    res.resName = "System"
                    res.resStr(bez, TabNamePLCLoc, True)
                End If

                LocRow.Item("Bezeichnung") = bez
            Catch ex As Exception

            End Try

            LocRow.Item("ResKey") = TabNamePLCLoc
            ' Node stores nWrite, not tab.n.
            LocRow.Item("Node") = nWrite
        Catch ex As Exception
            cBuild.msgBoxComm(ex, "Error addDataset addLocTab")
        End Try
    End Sub

    Private Function getTabName(ByVal regin As clsConnBuilder.enumRegion, ByVal xmlNode As System.Xml.XmlNode, ByRef tab As clsTab) As Long
        Dim nC, sN, nA As System.Xml.XmlNode
        Dim indexArray As String
        Dim defText As String
        Dim tabName As String
        Dim bDesc As String
        Dim bTestArray As Boolean
        Dim FN As String
        Dim bTestIndex As Boolean = False

        On Error Resume Next

        Dim n As System.Xml.XmlNode
        n = xmlNode
        tab = New clsTab
        FN = n.OwnerDocument.BaseURI
        FN = Path.GetFileNameWithoutExtension(FN)

        getTabName = 1
        tabName = ""
        bDesc = ""

        If Not (n Is Nothing) Then

            Err.Clear()
            ' A shallow clone of an element keeps its attributes, so the "@" queries below still
            ' see them without the child nodes.
            nC = n.CloneNode(False)
            indexArray = ""
            sN = nC.SelectSingleNode("@index")
            If Not sN Is Nothing Then
                'array 
                indexArray = sN.Value
            End If

            ' In the SPSTexte region a numeric index is moved into tabRow with tabview 2 and is
            ' kept out of the name.
            If regin = clsConnBuilder.enumRegion.SPSTexte Then
                'hack: no tab, only index brackets and text
                If indexArray = "" Then

                Else
                    tab.tabview = 2
                    tab.tabRow = CInt(indexArray)
                    indexArray = ""
                End If

            End If

            sN = nC.SelectSingleNode("@TABLEVIEW")
            If Not sN Is Nothing Then
                If sN.Value <> "" Then
                    If indexArray = "" Then
                        cLog.msgBoxComm("TableView only after ""Array Of allowed""! Variable:" & tabName)
                    Else
                        Dim sPP As String() = sN.Value.Split("#"c)
                        ' The first character gives the view number, and any rest becomes a
                        ' clsTabDesc. For example, "1Col" gives tabview 1 and the description
                        ' "Col".
                        tab.tabview = CInt(sN.Value.Substring(0, 1))
                        If sN.Value.Length > 1 Then tab.tabDesc = New clsTabDesc(sN.Value.Substring(1))
                        ' A positive view takes over the index as tabRow, so no [index] is added
                        ' to the names. LBOUND is read only in this case.
                        If tab.tabview > 0 Then
                            tab.tabRow = CInt(indexArray)
                            indexArray = ""
                            sN = nC.SelectSingleNode("@LBOUND")
                            If Not sN Is Nothing Then
                                If sN.Value <> "" Then
                                    tab.tabLBOUND = CInt(sN.Value)
                                End If
                            End If
                        Else
                            cLog.msgBoxComm("Wrong TableView Value! Variable:" & tabName)
                        End If
                    End If

                End If
            End If

            defText = ""

            nA = nC.SelectSingleNode("@DEFTEXT")
            If Not nA Is Nothing Then
                'Textbezeichnung
                defText = nA.Value
            Else
                'Im System die Gleiche wie der Name
                defText = nC.Name
            End If

            If indexArray <> "" Then
                indexArray = "[" & indexArray & "]"
            End If


            ' A node that is not an element starts both paths empty, and only its element
            ' ancestors contribute.
            If nC.NodeType = XmlNodeType.Element Then
                tabName = nC.Name & indexArray & tabName
                bDesc = defText & indexArray & bDesc
            Else
                tabName = ""
                bDesc = ""
            End If

            ' sNode keeps only the node's own segment, for example "Speed[2]", before the
            ' ancestors are prefixed.
            tab.sNode = bDesc

            ' The climb ends at the document, whose parent is Nothing. The document node and any
            ' "dataentry" element are skipped, but ancestors above them are still added.
            Do While Not (n Is Nothing)

                n = n.ParentNode
                If Not n Is Nothing Then

                    nC = n.CloneNode(False)
                    If nC.Name <> "" Then
                        If nC.NodeType = XmlNodeType.Element Then

                            'dataentry is the machine root node
                            If nC.Name <> "dataentry" Then
                                indexArray = ""

                                'prüfung nach Index
                                sN = nC.SelectSingleNode("@index")
                                If Not sN Is Nothing Then
                                    'array 
                                    indexArray = sN.Value
                                End If

                                'Textbezeichnung
                                nA = nC.SelectSingleNode("@DEFTEXT")
                                If Not nA Is Nothing Then
                                    'Textbezeichnung
                                    defText = nA.Value
                                Else
                                    'Im System die Gleiche wie der Name
                                    defText = nC.Name
                                End If

                                If indexArray <> "" Then
                                    indexArray = "[" & indexArray & "]"
                                End If

                                ' An element named "Global." adds only a leading backslash and not
                                ' its own name.
                                If nC.Name = "Global." Then
                                    tabName = "\" & tabName
                                    bDesc = "\" & bDesc
                                Else

                                    If tabName <> "" Then

                                        bTestArray = False
                                        If indexArray <> "" Then
                                            ' Two directly nested elements with the same name
                                            ' (compared ignoring case) that both have an index
                                            ' collapse into one segment. For example, an outer
                                            ' Axis with index 1 around an inner Axis with index 2
                                            ' around Speed gives "Axis[1][2]\Speed".
                                            If n.ParentNode.Name.ToUpper = nC.Name.ToUpper Then
                                                nC = n.ParentNode.CloneNode(False)
                                                sN = nC.SelectSingleNode("@index")
                                                If Not sN Is Nothing Then
                                                    bTestArray = True
                                                End If
                                            End If
                                        End If

                                        If bTestArray Then
                                            'hack: only one previous level allowed
                                            tabName = indexArray & "\" & tabName
                                            bDesc = indexArray & "\" & bDesc
                                            ' The walk jumps to the outer element here, so the
                                            ' next loop pass starts above it.
                                            n = n.ParentNode
                                            nC = n.CloneNode(False)

                                            indexArray = ""

                                            sN = nC.SelectSingleNode("@index")
                                            If Not sN Is Nothing Then
                                                'array 
                                                indexArray = sN.Value
                                            End If
                                            nA = nC.SelectSingleNode("@DEFTEXT")
                                            If Not nA Is Nothing Then
                                                'Textbezeichnung
                                                defText = nA.Value
                                            Else
                                                'Im System die Gleiche wie der Name
                                                defText = nC.Name
                                            End If
                                            If indexArray <> "" Then
                                                indexArray = "[" & indexArray & "]"
                                            End If

                                            tabName = nC.Name & indexArray & tabName
                                            bDesc = defText & indexArray & bDesc
                                        Else
                                            tabName = nC.Name & indexArray & "\" & tabName
                                            bDesc = defText & indexArray & "\" & bDesc
                                        End If
                                    Else
                                        'first Element
                                        tabName = nC.Name & indexArray
                                        bDesc = defText & indexArray
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Loop
        End If
        getTabName = 0

        tab.tab = tabName
        ' Every double backslash followed by two dots is removed from the display path only, so
        ' tab.tab keeps it.
        bDesc = bDesc.Replace("\\..", "")

        tab.desc = bDesc
        If bTestIndex Then
            cLog.msgBoxComm("Error Region:" & regin.ToString & " Tab:" & tab.tab & " Name:" & xmlNode.Name & " only index Definitions allowed!")
        End If
    End Function

#Region "Helpers"


    ''' <summary>
    ''' Returns opaque black or white, whichever contrasts with the given background. Alpha is
    ''' ignored, and if anything throws, the default Color value is returned.
    ''' </summary>
    Friend Function ContrastColor(ByVal Col As Drawing.Color) As Drawing.Color
        Try
            '==============================================================
            'function for color the writting like the selected background
            '==============================================================

            Dim cRet As Short = 0
            ' cYIQ is one minus the weighted brightness scaled to 0..1. White gives 0, black gives
            ' 1, and grey 128 gives about 0.498.
            Dim cYIQ As Double = 1.0R - (0.299 * Col.R + 0.587 * Col.G + 0.114 * Col.B) / 255.0R

            ' Bright backgrounds (cYIQ below 0.5) get black text and dark ones get white. Grey 128
            ' therefore gets black.
            If cYIQ < 0.5 Then
                cRet = 0
            Else
                cRet = 255
            End If

            Return Drawing.Color.FromArgb(cRet, cRet, cRet)
        Catch

        End Try

    End Function

#End Region

End Module
