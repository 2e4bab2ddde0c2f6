' Builds a C1FlexGrid tree from an XML description of PLC variables, keeps the visible values
' current from the PLC, and exports a chosen symbol to an XML file. GetXMLData walks the XML
' recursively, adding rows and attaching a clsRowNodeData to each value cell. updateFlexValues
' later finds those cells, turns their node back into a PLC symbol path with getVarName (cached in
' plc), and reads the value through cAds. The module fields are shared state, so app, cAds,
' flexFontSize and the permission, context and message fields must be set before the grid is
' built. createWatchData asks for a symbol name and has cAds write it to a file under menuPath.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1TrueDBGrid
Module modShowPLCVars
    ''' <summary>
    ''' Folder where createWatchData writes symbol files, named menuPath\&lt;symbol&gt;.xml.
    ''' </summary>
    Friend menuPath As String
    ''' <summary>
    ''' PLC connection used by updateFlexValues to read values and by createWatchData to export a
    ''' symbol; it must be assigned before either runs.
    ''' </summary>
    Friend cAds As projNetMain.clsADS
    Friend app As projNetMain.clsAppData
    Friend appPath As String
    Friend imEmpty As System.Drawing.Image
    ''' <summary>
    ''' Font size passed to getRowHeight for every row GetXMLData adds.
    ''' </summary>
    Friend flexFontSize As Integer
    ''' <summary>
    ''' This and the next three fields are copied into each value cell's clsRowNodeData when
    ''' GetXMLData creates it, so later changes don't reach rows already built; AllowUpdate also
    ''' decides whether the value row is editable.
    ''' </summary>
    Friend AllowUpdate As Boolean
    Friend AllowRefresh As Boolean
    Friend sContext As String
    Friend sMsg As String

    ''' <summary>
    ''' Maps a font size to a row height in steps: below 8 gives 20, 8 gives 22, 10 gives 28, and 14
    ''' or more gives 45. The checks run in rising order, so the last threshold met wins.
    ''' </summary>
    Function getRowHeight(ByVal Size As Integer) As Integer

        Dim tmp As Integer

        tmp = 20
        Try
            If Size >= 8 Then
                tmp = 22
            End If
            If Size >= 9 Then
                tmp = 25
            End If
            If Size >= 10 Then
                tmp = 28
            End If
            If Size >= 11 Then
                tmp = 30
            End If
            If Size >= 12 Then
                tmp = 35
            End If
            If Size >= 13 Then
                tmp = 40
            End If
            If Size >= 14 Then
                tmp = 45
            End If
        Catch ex As Exception
            tmp = 10
        End Try

        getRowHeight = tmp

    End Function
    ''' <summary>
    ''' Adds grid rows for node and, recursively, its children, returning 1 on the early exits.
    ''' level is the tree depth, and only nodes reached with a level above zero get a row of their
    ''' own.
    ''' </summary>
    Friend Function GetXMLData(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal node As System.Xml.XmlNode, _
                                       ByVal level As Integer, Optional ByVal first As Boolean = True) As Integer

        Dim r As Integer
        Dim tmp As Object
        Dim sText As String
        Dim nod As System.Xml.XmlNode
        Dim rowNodeData As clsRowNodeData

        GetXMLData = 1

        If node Is Nothing Then
            Return GetXMLData
        End If

        If node.NodeType = Xml.XmlNodeType.Comment Then
            Return GetXMLData
        End If

        If node.NodeType = Xml.XmlNodeType.Whitespace Then
            Return GetXMLData
        End If

        ' A node whose only child is "Global." gets no row. That child is walked with level -1, so
        ' neither it nor its direct children (level 0) get rows, and visible rows start with its
        ' grandchildren at level 1.
        If node.ChildNodes.Count = 1 Then
            If node.ChildNodes(0).Name = "Global." Then
                GetXMLData(flex, node.ChildNodes(0), -1, first)
                Exit Function
            End If
        End If

        If level > 0 Then
            r = flex.Rows.Count
            flex.Rows.Add()
            flex.Rows(r).AllowEditing = False
            flex.Rows(r).HeightDisplay = getRowHeight(flexFontSize)
            sText = node.Name.ToUpper
            sText = app.resStr(sText, projNetMain.clsResourceKeys.menueText.ToString("PLCTree", sText))
            flex(r, 0) = sText
            ' An index attribute is shown as Name[index]. If the attribute is missing or not an
            ' integer, the exception is swallowed and the plain name stays.
            If Not node.Attributes Is Nothing AndAlso node.Attributes.Count > 0 Then
                Try
                    Dim index As Integer
                    index = node.Attributes.GetNamedItem("index").Value
                    sText = node.Name.ToUpper
                    sText = app.resStr(sText, projNetMain.clsResourceKeys.menueText.ToString("PLCTree", sText))
                    flex(r, 0) = sText & "[" & index & "]"
                Catch ex As Exception
                End Try
            End If

            ' A text node has no useful name of its own, so its label comes from the parent
            ' element.
            If node.NodeType = Xml.XmlNodeType.Text Then
                sText = node.ParentNode.Name.ToUpper
                sText = app.resStr(sText, projNetMain.clsResourceKeys.menueText.ToString("PLCTree", sText))
                flex(r, 0) = sText

            End If
        End If
        ' Exactly one child that has no children of its own means an element holding just a value,
        ' e.g. <speed>5</speed>. Its row shows "5" in column 1, and the cell carries a
        ' clsRowNodeData pointing at the element, which updateFlexValues uses to locate the PLC
        ' variable.
        If node.ChildNodes.Count = 1 Then
            If node.ChildNodes(0).ChildNodes.Count = 0 Then
                flex(r, 1) = node.InnerText
                rowNodeData = New clsRowNodeData
                rowNodeData.node = node
                rowNodeData.AllowRefresh = AllowRefresh
                rowNodeData.AllowUpdate = AllowUpdate
                rowNodeData.contextMenu = sContext
                rowNodeData.msgBox = sMsg
                flex.Rows(r).AllowEditing = AllowUpdate
                flex.SetUserData(r, 1, rowNodeData)
                flex.SetCellStyle(r, 1, flex.Styles("Data"))
            Else
                ' When the node has no attributes, an extra row labelled with the only child's
                ' name is inserted one level deeper. level is raised, so the children are walked
                ' two levels below the node.
                If node.Attributes.Count > 0 Then
                Else
                    Dim name As String = node.ChildNodes(0).Name
                    r = flex.Rows.Count
                    level = level + 1
                    flex.Rows.Add()
                    flex.Rows(r).AllowEditing = False
                    flex.Rows(r).HeightDisplay = getRowHeight(flexFontSize)
                    flex.Rows(r).IsNode = True
                    flex.Rows(r).Node.Level = level
                    sText = name.ToUpper
                    sText = app.resStr(sText, projNetMain.clsResourceKeys.menueText.ToString("PLCTree", sText))
                    flex(r, 0) = sText
                End If
                Dim bIsFirst As Boolean = True
                For Each nod In node.ChildNodes
                    GetXMLData(flex, nod, level + 1, bIsFirst)
                    bIsFirst = False
                Next
                Exit Function
            End If
        End If


        ' A node with no children (a text node or an empty element) becomes a value cell pointing
        ' at itself; getVarName resolves a text node to its parent's path.
        If node.ChildNodes.Count = 0 Then
            flex(r, 1) = node.InnerText
            rowNodeData = New clsRowNodeData
            rowNodeData.node = node
            rowNodeData.AllowRefresh = AllowRefresh
            rowNodeData.AllowUpdate = AllowUpdate
            rowNodeData.contextMenu = sContext
            rowNodeData.msgBox = sMsg
            flex.Rows(r).AllowEditing = AllowUpdate
            flex.SetUserData(r, 1, rowNodeData)
            flex.SetCellStyle(r, 1, flex.Styles("Data"))
        End If
        ' Marking the row as an outline node at this level lets the grid group the child rows that
        ' follow under it.
        flex.Rows(r).IsNode = True
        flex.Rows(r).Node.Level = level
        If node.ChildNodes.Count > 1 Then
            If node.Attributes.Count > 0 Then
            End If

            Dim bIsFirst As Boolean = True
            For Each nod In node.ChildNodes
                GetXMLData(flex, nod, level + 1, bIsFirst)
                bIsFirst = False
            Next
        End If

    End Function
    ''' <summary>
    ''' Refreshes only the rows currently scrolled into view, from TopRow to BottomRow, so the cost
    ''' depends on the visible area rather than on the whole tree.
    ''' </summary>
    Friend Function updateFlexValues(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid) As Long

        Dim lRow As Integer
        Dim vCol As Column
        Dim sName As String
        Dim sValue As String = ""
        Dim cData As clsRowNodeData
        Dim erg As Long

        updateFlexValues = 1
        erg = 1
        Dim i As Integer
        Dim j As Integer
        Dim firstRow As Integer
        Dim lastRow As Integer
        firstRow = flex.TopRow
        lastRow = flex.BottomRow


        ' Any exception, such as user data of another type or a failing read, silently ends the
        ' whole pass and leaves the remaining visible rows unrefreshed.
        Try
            For i = firstRow To lastRow
                For Each vCol In flex.Cols
                    ' Only cells that GetXMLData gave a clsRowNodeData are read. Their symbol name
                    ' is computed once with getVarName and cached in plc.
                    cData = flex.GetUserData(i, vCol.Index)
                    sName = ""
                    If Not cData Is Nothing Then
                        sName = cData.plc
                        If sName = "" Then
                            sName = getVarName(cData.node)
                            cData.plc = sName
                            flex.SetUserData(i, vCol.Index, cData)
                        End If
                        ' This replaces the cell's shown value with the variable's PLC value.
                        erg = cAds.ReadFromPLC(sName, sValue)
                        flex.Rows(i).Item(vCol.Index) = sValue
                    End If

                Next
            Next


        Catch ex As Exception

        End Try


    End Function
    ''' <summary>
    ''' Builds the PLC symbol path for a node by walking up to the root and prefixing each ancestor
    ''' element's name and [index]. varType returns the node's own VarType attribute or "". Example:
    ''' speed inside Motor index="2" inside MAIN inside Global. gives "speed", then
    ''' "Motor[2].speed", then "MAIN.Motor[2].speed", then ".MAIN.Motor[2].speed".
    ''' </summary>
    Friend Function getVarName(ByVal s As System.Xml.XmlNode, Optional ByRef varType As String = "") As String

        ' Under On Error Resume Next, a failing step is skipped and the path built so far is
        ' returned.
        On Error Resume Next

        Dim tmp As String
        Dim n As System.Xml.XmlNode
        Dim attr As System.Xml.XmlNode
        Dim nodeName As String
        Dim erg As String = ""

        getVarName = ""

        If s Is Nothing Then
            Return ""
        End If

        Err.Clear()

        ' Shallow clones are used only to query the node's own attributes with XPath.
        n = s.CloneNode(False)
        varType = ""
        attr = n.SelectSingleNode("@VarType")
        If Not attr Is Nothing Then
            varType = attr.Value
        End If
        nodeName = ""
        attr = n.SelectSingleNode("@index")
        If Not attr Is Nothing Then
            nodeName = attr.Value
        End If
        If nodeName <> "" Then
            nodeName = "[" & nodeName & "]"
        End If

        ' A text node contributes nothing itself, so the first element above it starts the path
        ' without a trailing dot.
        If n.NodeType = Xml.XmlNodeType.Element Then
            erg = n.Name & nodeName & erg
        Else
            erg = ""
        End If

        ' von unten nach oben
        Do Until s Is Nothing

            s = s.ParentNode
            If Not s Is Nothing Then
                n = s.CloneNode(False)
                If n.Name <> "" Then
                    If n.NodeType = Xml.XmlNodeType.Element Then
                        ' Elements named dataentry are left out of the path, and the document node
                        ' is skipped because it is not an element.
                        If n.Name <> "dataentry" Then
                            nodeName = ""
                            attr = n.SelectSingleNode("@index")
                            If Not attr Is Nothing Then
                                nodeName = attr.Value
                            End If
                            If nodeName <> "" Then
                                nodeName = "[" & nodeName & "]"
                            End If
                            ' Global. adds only a leading dot, not a name.
                            If n.Name = "Global." Then
                                erg = "." & erg
                            Else
                                If erg <> "" Then
                                    Dim bFound As Boolean = False
                                    ' An indexed element whose parent has the same name (ignoring
                                    ' case) and also carries an index is merged with it into one
                                    ' multi-dimensional access. For example, arr index 3 under arr
                                    ' index 1 with erg "x" gives "[3].x" and then "arr[1][3].x",
                                    ' and the walk continues above the outer element.
                                    If nodeName <> "" Then
                                        'überlappt mit tiefer liegender struktur?
                                        If s.ParentNode.Name.ToUpper = n.Name.ToUpper Then
                                            n = s.ParentNode.CloneNode(False)
                                            attr = n.SelectSingleNode("@index")
                                            If Not attr Is Nothing Then
                                                bFound = True
                                            End If
                                        End If
                                    End If
                                    If bFound Then
                                        erg = nodeName & "." & erg
                                        s = s.ParentNode
                                        n = s.CloneNode(False)
                                        nodeName = ""
                                        attr = n.SelectSingleNode("@index")
                                        If Not attr Is Nothing Then
                                            nodeName = attr.Value
                                        End If
                                        If nodeName <> "" Then
                                            nodeName = "[" & nodeName & "]"
                                        End If
                                        erg = n.Name & nodeName & erg
                                    Else
                                        erg = n.Name & nodeName & "." & erg
                                    End If

                                Else
                                    erg = n.Name & nodeName
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        Loop
        getVarName = erg


    End Function
    ''' <summary>
    ''' Asks for a symbol name and has cAds export it to menuPath\&lt;name&gt;.xml. It returns 0 on
    ''' success and 1 when the input is cancelled or empty, or the export fails.
    ''' </summary>
    Friend Function createWatchData() As Long

        On Error Resume Next

        createWatchData = 1
        Dim sName As String
        Dim sFile As String
        sName = InputBox("PLC Symbol:")
        ' InputBox returns "" both on Cancel and on an empty entry, so both end here with result
        ' 1.
        If sName = "" Then
            Exit Function
        End If

        sFile = menuPath & "\" & sName & ".xml"


        ' ret starts at 1 so that, under On Error Resume Next, a call that raises an error is
        ' still treated as failed.
        Dim ret As Long = 1
        Err.Clear()
        ret = cAds.writeSymbolToFile(sName, sFile, "")
        If ret <> 0 Or Err.Number <> 0 Then
            ' The message shows the file path and Err.Description, which is empty when the call
            ' returned nonzero without raising an error.
            MsgBox(sFile & " " & Err.Description, MsgBoxStyle.Exclamation)
        Else
            createWatchData = 0
        End If


    End Function
End Module
