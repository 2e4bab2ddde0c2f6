' Loads one recipe XML file into a TreeView whose nodes each point, through a clsTreeTag, to a
' DataTable of leaf values, and shows the selected node's table in a C1TrueDBGrid. loadRezept
' clears both controls and calls insTreeNodeFile, which either uses the file as a DataSet or
' parses it with XmlDocument and walks it with AddNode; AddNode creates tree nodes for element
' groups and passes each leaf to addDataset, which adds a row to the shared DataSet ds in a table
' named after the tree node's FullPath. Selecting a node runs showTreeTab, which binds that table
' and sets up the columns. Editing Wert copies the value into the XmlNode kept in the row's Node
' column (save), and write or writeTo put the owning document on disk. When a PLC name is given, a
' timer repaints the Aktuell column, whose cells are read from the PLC while drawing, and labels
' come from app.resStr keyed by the dotted variable path.
Imports System.Xml
Imports C1.Win.C1TrueDBGrid

''' <summary>
''' Holds the controls handed in by the host form and the state of the single recipe currently
''' loaded; a new load replaces aktFname, aktRezept and ds.
''' </summary>
Public Class clsRezeptAnzeige
    Public aktRezept As String
    ''' <summary>
    ''' Text of the root tree node after loading. addDataset, getNodeText and setNodeText strip
    ''' "aktRezeptBez\" from a FullPath to build dotted keys, so it must match the root node's text
    ''' exactly.
    ''' </summary>
    Public aktRezeptBez As String
    ''' <summary>
    ''' Empty means no PLC. addDataset reads it when it creates a table, so Aktuell and VarAktuell
    ''' columns exist only in tables created while it was non-empty; loadRezept sets it before
    ''' building the tree.
    ''' </summary>
    Public aktPLC As String
    ''' <summary>
    ''' Full path of the loaded file, copied into every tag AddNode creates so write can save back
    ''' to it.
    ''' </summary>
    Public aktFname As String

    ''' <summary>
    ''' Value of the last comment found directly under the XML document, or empty; it becomes the
    ''' root node's text.
    ''' </summary>
    Public fileDesc As String

    Public WithEvents grid1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Public WithEvents treeView1 As System.Windows.Forms.TreeView

    ''' <summary>
    ''' Holds every table built for the current file, one per tree path. It is replaced on each
    ''' load, and every tag created during that load points to it.
    ''' </summary>
    Private ds As DataSet

    Private WithEvents fRes As ProjNetMain.clsFormRes

    ''' <summary>
    ''' Recreated by showTreeTab for each bound table and closed before the next; the OwnerDrawCell
    ''' handler calls it, so until a table is shown those calls throw and are swallowed.
    ''' </summary>
    Private gRes As ProjNetMain.clsGridRes

    ''' <summary>
    ''' Counts group nodes that did not reuse the previous tree node and had no index attribute.
    ''' While it is below 2 such groups get no tree node of their own. It is reset to 0 per file and
    ''' never decreased during the walk, so it counts across the whole document rather than per
    ''' depth.
    ''' </summary>
    Private level As Short

    Private WithEvents mnuEditOnOff As ToolStripMenuItem
    Private WithEvents frm As Form
    ''' <summary>
    ''' Drives the periodic repaint of the Aktuell column; it is off until loadRezept has a PLC
    ''' name.
    ''' </summary>
    Private WithEvents tmr As Timer

    ''' <summary>
    ''' Only stores the controls and creates the timer, disabled at 1000 ms; any exception is
    ''' swallowed, leaving later fields Nothing.
    ''' </summary>
    Sub New(ByVal tv As TreeView, grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal formRes As ProjNetMain.clsFormRes, ByVal myForm As Form, mnuEdit As ToolStripMenuItem)
        Try

            treeView1 = tv
            grid1 = grid
            fRes = formRes
            mnuEditOnOff = mnuEdit
            frm = myForm
            aktPLC = ""

            tmr = New System.Windows.Forms.Timer

            tmr.Enabled = False
            tmr.Interval = 1000
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stops the timer and releases the grid helper; call it before the form is discarded so no
    ''' Tick reaches a dead grid.
    ''' </summary>
    Public Sub close()
        Try
            If tmr IsNot Nothing Then tmr.Enabled = False
            If gRes IsNot Nothing Then
                gRes.close()
                gRes = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears the tree and unbinds the grid first, so no tag or table of the previous file stays
    ''' visible. An empty path leaves the tree empty. The PLC name is stored before the tree is
    ''' built because addDataset reads it.
    ''' </summary>
    Public Sub loadRezept(ByVal path As String, Optional PLCNameAktuell As String = "")
        Try
            treeView1.Nodes.Clear()
            grid1.DataSource = Nothing
            grid1.Enabled = False
            treeView1.Enabled = False

            aktPLC = PLCNameAktuell

            tmr.Enabled = False

            If path <> "" Then
                aktRezept = System.IO.Path.GetFileNameWithoutExtension(path)

                insTreeNodeFile(path)
            End If

            treeView1.Enabled = True
            treeView1.Visible = True

            ' Selects the first child of the root; a file whose root has no children throws here
            ' and the error is ignored. Setting SelectedNode raises AfterSelect, so showTreeTab
            ' can run here as well as at the explicit call below.
            Try
                treeView1.SelectedNode = treeView1.Nodes(0).Nodes(0)
            Catch ex As Exception
            End Try
            treeView1.FullRowSelect = True
            treeView1.ExpandAll()
        Catch ex As Exception
        End Try

        Try
            showTreeTab()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

        If aktPLC <> "" Then

            Try
                ' If refreshZyklus cannot be read or is not a valid interval (Timer rejects values
                ' of 0 or below), the timer runs at 1000 ms instead.
                tmr.Interval = cRezept.refreshZyklus
                tmr.Enabled = True
            Catch ex As Exception
                tmr.Interval = 1000
                tmr.Enabled = True
            End Try


        End If

    End Sub

    ''' <summary>
    ''' Only an existing file with extension .xml, in any letter case, is processed; anything else
    ''' is ignored without a message. The root node gets the file name without extension.
    ''' </summary>
    Public Sub insTreeNodeFile(ByVal f As String)
        Dim tab As DataTable

        Dim tag As clsTreeTag
        Dim bOk As Boolean

        Try
            If System.IO.File.Exists(f) And UCase(System.IO.Path.GetExtension(f)) = ".XML" Then


                aktFname = f

                aktRezept = System.IO.Path.GetFileNameWithoutExtension(f)

                ' OwnerDrawText makes treeView1_DrawNode paint every label, which shows resource
                ' texts instead of raw node text.
                treeView1.DrawMode = TreeViewDrawMode.OwnerDrawText

                treeView1.Font = New Font(treeView1.Font.FontFamily, 10)

                Dim actNode As TreeNode

                actNode = treeView1.Nodes.Add(aktRezept)

                level = 0


                bOk = False
                'Try Is ClassDataset

                ds = New DataSet

                Try
                    ds.ReadXml(f)
                Catch ex As Exception
                    bOk = False
                End Try


                ' The DataSet form is accepted only when the last table has an "index" column and
                ' every other table holds exactly one row, e.g. tables 0 and 1 with one row each
                ' and table 2 with the index column.
                If bOk Then

                    tab = ds.Tables(ds.Tables.Count - 1)
                    If tab.Columns.Contains("index") Then
                        For i As Integer = ds.Tables.Count - 2 To 0 Step -1
                            If ds.Tables(i).Rows.Count <> 1 Then bOk = False
                        Next i
                    Else
                        bOk = False
                    End If

                End If
                ' Both branches give the root a tag that carries the DataSet and the file name;
                ' only the DataSet form sets dsSave, which switches save, write and writeTo to
                ' DataSet handling.
                tag = New clsTreeTag
                tag.ds = ds
                tag.fname = f

                If bOk Then
                    tab = ds.Tables(ds.Tables.Count - 1)

                    ' In the DataSet form the root reads "file->LastTable" and its tag names that
                    ' last table, so selecting the root shows it.
                    actNode.Text = actNode.Text & "->" & tab.TableName

                    tag.tab = tab.TableName

                    tag.dsSave = True
                    actNode.Tag = tag
                    aktRezeptBez = actNode.Text
                Else

                    ' A load error is reported, and the walk below then runs on an empty document;
                    ' that failure is caught and reported by the outer handler.
                    Dim xmlDoc As New XmlDocument
                    Try
                        xmlDoc.Load(f)
                    Catch ex As Exception
                        app.msgBoxComm("File:" & f & vbNewLine & ex.Message)
                    End Try

                    fileDesc = ""
                    ' Only comments directly under the document are checked, and the last one
                    ' wins; e.g. <!--Line A--> before the root element renames the root node to
                    ' "Line A", which then also becomes the key prefix aktRezeptBez.
                    For Each x As XmlNode In xmlDoc.ChildNodes
                        If x.GetType Is GetType(XmlComment) Then
                            fileDesc = x.Value
                            actNode.Text = fileDesc
                        End If
                    Next

                    ' A fresh DataSet replaces the one ReadXml filled, so in the XML form all
                    ' tables come from addDataset during the walk.
                    ds = New DataSet
                    tag.tab = actNode.Text
                    tag.ds = ds
                    tag.bereich = actNode.Text
                    actNode.Tag = tag
                    aktRezeptBez = actNode.Text

                    actNode.Name = actNode.Text
                    AddNode(xmlDoc.DocumentElement, actNode, -1, True)
                End If

            Else

            End If
        Catch ex As Exception
            app.msgBoxComm("File:" & f & vbNewLine & ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Adds a node to the treeview. Recursivly calls itsel until the node has is some xml element with no childnodes or an text
    ''' xml element
    ''' </summary>
    Private Sub AddNode(ByRef inXmlNode As XmlNode, ByRef inTreeNode As TreeNode, ByVal index As Integer, Optional first As Boolean = False)
        Dim xNode As XmlNode
        Dim actNode As TreeNode = Nothing


        ' Each child is classified: one text or CDATA child makes a leaf row; one non-text child
        ' or several children make a group that is recursed into; no children makes a leaf row
        ' with the node's own Value (Nothing for an element, the text for a comment).
        If inXmlNode.HasChildNodes Then
            Dim xNodeList As XmlNodeList = inXmlNode.ChildNodes

            ' actNode survives across siblings, so a sibling whose name equals the previous group
            ' node's text reuses that node, e.g. two unindexed <Axis> siblings at level 2 or more
            ' share one "Axis" tree node and its tag is overwritten.
            For x As Integer = 0 To xNodeList.Count - 1
                xNode = inXmlNode.ChildNodes.Item(x)

                If xNode.ChildNodes.Count = 1 Then
                    'or Text
                    Select Case xNode.ChildNodes(0).NodeType
                        'Is CDATA

                        Case XmlNodeType.CDATA
                            ' The text or CDATA node itself is stored as the row's write target,
                            ' so save can set its Value directly.
                            addDataset(inTreeNode, xNode, xNode.ChildNodes(0).Value, xNode.ChildNodes(0), index)
                        Case XmlNodeType.Text
                            addDataset(inTreeNode, xNode, xNode.ChildNodes(0).Value, xNode.ChildNodes(0), index)
                        Case Else
                            Dim bNewNode As Boolean = True

                            If actNode IsNot Nothing Then
                                If actNode.Text = xNode.Name Then bNewNode = False

                            End If

                            Dim iindex As Integer

                            Try
                                ' A missing attribute throws NullReferenceException and a
                                ' non-numeric one InvalidCastException; both give -1. With an
                                ' index, e.g. <Tool index="3">, a child node "Tool[3]" is always
                                ' added, whatever level is.
                                iindex = xNode.Attributes.Item("index").Value
                                actNode = inTreeNode.Nodes.Add(xNode.Name & "[" & iindex & "]")

                                bNewNode = False

                            Catch ex As Exception
                                iindex = -1


                            End Try

                            ' The group's index is passed down so leaf rows record the enclosing
                            ' index; it is reset to -1 after the recursion so the next sibling
                            ' does not inherit it.
                            index = iindex

                            If bNewNode Then
                                ' Below level 2 an unindexed group creates no node: actNode stays
                                ' the node of an earlier sibling, or the parent node for the first
                                ' one, and the children's rows go there.
                                If level < 2 Then
                                    If actNode Is Nothing Then actNode = inTreeNode
                                Else
                                    If xNode.HasChildNodes Then

                                        ' With no parent node the new node is added at top level
                                        ' and the ByRef parameter is rebound, so the caller's
                                        ' variable points to it too.
                                        If inTreeNode Is Nothing Then
                                            actNode = treeView1.Nodes.Add(xNode.Name)
                                            inTreeNode = actNode
                                        Else
                                            actNode = inTreeNode.Nodes.Add(xNode.Name)
                                        End If


                                    End If
                                    If actNode Is Nothing Then actNode = inTreeNode
                                End If


                                level += 1
                            End If


                            If actNode IsNot Nothing Then
                                Dim tag As New clsTreeTag
                                tag.fname = aktFname
                                tag.ds = ds
                                tag.n = xNode
                                ' FullPath is the same string addDataset uses as table name, so
                                ' showTreeTab finds this node's leaf rows through tag.tab.
                                tag.tab = actNode.FullPath
                                tag.bereich = actNode.Text

                                actNode.Tag = tag
                                actNode.Name = actNode.Text

                            End If

                            AddNode(xNode, actNode, index, True)

                            index = -1

                    End Select


                Else


                    ' Covers childless nodes among several siblings, such as an empty element or a
                    ' comment; each becomes its own row, a comment under the name "#comment".
                    If xNode.ChildNodes.Count = 0 Then
                        addDataset(inTreeNode, xNode, xNode.Value, xNode, index)

                    Else
                        ' Same node-reuse, index and level rules as the single non-text child case
                        ' above.
                        Dim bNewNode As Boolean = True

                        If actNode IsNot Nothing Then
                            If actNode.Text = xNode.Name Then bNewNode = False

                        End If

                        Dim iindex As Integer

                        Try
                            iindex = xNode.Attributes.Item("index").Value
                            actNode = inTreeNode.Nodes.Add(xNode.Name & "[" & iindex & "]")

                            bNewNode = False

                        Catch ex As Exception
                            iindex = -1


                        End Try

                        index = iindex

                        If bNewNode Then
                            If level < 2 Then
                                If actNode Is Nothing Then actNode = inTreeNode
                            Else
                                If xNode.HasChildNodes Then

                                    If inTreeNode Is Nothing Then
                                        actNode = treeView1.Nodes.Add(xNode.Name)
                                        inTreeNode = actNode
                                    Else
                                        actNode = inTreeNode.Nodes.Add(xNode.Name)
                                    End If


                                End If


                                If actNode Is Nothing Then actNode = inTreeNode
                            End If

                            level += 1
                        End If

                        If actNode IsNot Nothing Then

                            Dim tag As New clsTreeTag
                            tag.fname = aktFname
                            tag.ds = ds
                            tag.n = xNode

                            tag.tab = actNode.FullPath
                            tag.bereich = actNode.Text


                            actNode.Name = actNode.Text
                            actNode.Tag = tag
                        End If


                        AddNode(xNode, actNode, index, True)

                        index = -1
                    End If


                End If


            Next
        Else

            ' Reached only for the node passed in by insTreeNodeFile when it has no children, e.g.
            ' an empty <Rezept/>, which becomes one row with an empty value.
            If inXmlNode.NodeType = XmlNodeType.Text Then
            Else
                addDataset(inTreeNode, inXmlNode, inXmlNode.InnerXml.Trim, inXmlNode, index)

            End If


        End If


    End Sub

    ''' <summary>
    ''' Creates the table named after the tree node's FullPath on first use, then adds one row per
    ''' leaf. The column set is fixed at creation, so the Aktuell columns depend on aktPLC at that
    ''' moment.
    ''' </summary>
    Private Sub addDataset(ByVal tree As TreeNode, ByVal n As XmlNode, val As Object, ByVal nWrite As XmlNode, index As Integer)
        Dim tab As DataTable


        Dim row As DataRow
        Dim idx As Integer
        Dim nameOut As String = n.Name
        Dim nOuter As String = n.ParentNode.Name

        Dim treePath = tree.FullPath

        Try
            Try
                ' A leaf like <P index="2">5</P> is shown as "P[2]"; without a numeric index
                ' attribute the plain name is used.
                idx = n.Attributes.Item("index").Value
                nameOut = n.Name & "[" & idx & "]"
            Catch ex As Exception
                idx = -1
                nameOut = n.Name
            End Try
        Catch ex As Exception

        End Try


        Try

            If Not ds.Tables.Contains(treePath) Then

                tab = ds.Tables.Add(treePath)

                tab.Columns.Add("index")

                tab.Columns.Add("Bezeichnung")
                tab.Columns.Add("Wert")
                If aktPLC <> "" Then
                    tab.Columns.Add("Aktuell")

                    tab.Columns.Add("VarAktuell")
                End If

                tab.Columns.Add("Dim")
                tab.Columns.Add("Min")
                tab.Columns.Add("Max")
                tab.Columns.Add("Beschreibung")
                tab.Columns.Add("VarSubName")

                ' Holds the XmlNode object for write-back; showTreeTab hides it and save reads it
                ' from the current row.
                tab.Columns.Add("Node", GetType(Object))


            Else
                tab = ds.Tables(treePath)
            End If


            row = tab.NewRow


            ' Stores the index of the enclosing group, not the leaf's own index attribute.
            row("index") = index

            Dim varSub As String

            Try
                ' Example: FullPath "Line A\Axis\Tool[3]", aktRezeptBez "Line A" and nameOut
                ' "P[2]" give "Axis.Tool[3].P[2]". Rows directly under the root keep the prefix,
                ' since the root's FullPath has no trailing backslash: "Line A.P[2]".
                varSub = tree.FullPath
                varSub = Replace(varSub, aktRezeptBez & "\", "", 1, 1, CompareMethod.Text)
                varSub = varSub.Replace("\", ".")
                varSub = varSub & "." & nameOut

            Catch ex As Exception
                varSub = tree.FullPath

            End Try
            row("VarSubName") = varSub
            ' VarSubName is the key suffix the grid handlers use to rebuild these same resource
            ' keys, so any change to its format must be matched there.
            row("Bezeichnung") = app.resStr(nameOut, ProjNetMain.clsResourceKeys.cellText.Key & "rezept.Bezeichnung." & varSub)
            row("Dim") = app.resStr("", ProjNetMain.clsResourceKeys.cellText.Key & "rezept.Dim." & varSub)
            row("Beschreibung") = app.resStr("", ProjNetMain.clsResourceKeys.cellText.Key & "rezept.Beschreibung." & varSub)
            If index >= 0 Then
            End If

            ' "true" or "false" in any letter case become 1 or 0, so an edited boolean is written
            ' back as "1" or "0". A Nothing value throws in ToString and Wert stays empty.
            Try
                Dim x As String = val.ToString.ToUpper

                If x = "TRUE" Then
                    row("Wert") = 1
                ElseIf x = "FALSE" Then
                    row("Wert") = 0
                Else
                    row("Wert") = val
                End If

            Catch ex As Exception

            End Try

            If aktPLC <> "" Then
                row("Aktuell") = ""
                row("VarAktuell") = ""

                varSub = getVarName(n).ToUpper

                ' The first occurrence of the recipe PLC prefix, in any case, is replaced with the
                ' actual-value prefix, giving the variable read for the Aktuell column.
                varSub = Replace(varSub, cRezept.plcRezept.ToUpper, cRezept.plcAktuell.ToUpper, 1, 1, CompareMethod.Text)
                row("VarAktuell") = varSub


            End If


            row("Node") = nWrite

            tab.Rows.Add(row)

        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Copies the current row's Wert into the XmlNode from its Node column, changing the document
    ''' only in memory. Text and CDATA nodes take Value; setting Value on an element throws
    ''' InvalidOperationException, so elements take InnerText instead.
    ''' </summary>
    Public Sub save()
        Dim tag As clsTreeTag = Nothing


        Dim n As XmlNode = Nothing

        Try
            tag = treeView1.SelectedNode.Tag

        Catch ex As Exception

        End Try
        If tag Is Nothing Then Return

        Try
            Try
                ' For DataSet recipes the grid edits the bound DataTable itself, so nothing is
                ' copied here.
                If tag.dsSave Then
                    Try
                        tag = treeView1.SelectedNode.Tag
                    Catch ex As Exception
                    End Try
                Else


                    Try
                        Dim fname As String = ""
                        fname = grid1.Columns("Node").DataField

                        n = grid1.Item(grid1.Row, "Node")

                        Try
                            n.Value = grid1.Item(grid1.Row, "Wert")
                        Catch ex As Exception
                            Try
                                n.InnerText = grid1.Item(grid1.Row, "Wert")

                            Catch ex1 As Exception
                            End Try
                        End Try

                    Catch ex As Exception
                    End Try

                    Try


                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception

            End Try
        Catch ex1 As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Overwrites the loaded file: the DataSet form through WriteXml, the XML form by saving the
    ''' document that owns the current row's node. An empty grid leaves n as Nothing and the error
    ''' is shown.
    ''' </summary>
    Public Sub write()
        Dim tag As clsTreeTag = Nothing

        Dim n As XmlNode = Nothing

        Try
            tag = treeView1.SelectedNode.Tag

        Catch ex As Exception

        End Try
        If tag Is Nothing Then Return

        Try
            Try
                If tag.dsSave Then
                    Try
                        tag = treeView1.SelectedNode.Tag

                        tag.ds.WriteXml(tag.fname)
                    Catch ex As Exception
                        app.msgBoxComm(ex)
                    End Try
                Else
                    Try
                        Dim fname As String = ""
                        fname = grid1.Columns("Node").DataField

                        n = grid1.Item(grid1.Row, "Node")

                    Catch ex As Exception

                    End Try

                    Try
                        n.OwnerDocument.Save(tag.fname)
                    Catch ex As Exception
                        app.msgBoxComm(ex)
                    End Try

                End If
            Catch ex As Exception

            End Try
        Catch ex1 As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Saves the XML form as a copy under rezPath, named after the comment that is the document's
    ''' first child, e.g. &lt;!--Line A--&gt; gives rezPath\Line A.xml. The comment is removed from
    ''' the in-memory document first, and a document whose first child is not a comment, such as an
    ''' XML declaration, is not written.
    ''' </summary>
    Public Sub writeTo()
        Dim tag As clsTreeTag = Nothing

        Dim n As XmlNode = Nothing

        Try
            tag = treeView1.SelectedNode.Tag

        Catch ex As Exception

        End Try
        If tag Is Nothing Then Return

        Try
            Try
                Dim fname As String
                If tag.dsSave Then
                    Try
                        tag = treeView1.SelectedNode.Tag

                        tag.ds.WriteXml(tag.fname)
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        fname = ""
                        fname = grid1.Columns("Node").DataField

                        n = grid1.Item(grid1.Row, "Node")

                    Catch ex As Exception

                    End Try

                    Try
                        Dim doc As XmlDocument = n.OwnerDocument
                        If doc.FirstChild.GetType Is GetType(XmlComment) Then
                            fname = doc.FirstChild.Value
                            doc.RemoveChild(doc.FirstChild)
                            fname = rezPath & "\" & fname & ".xml"
                            doc.Save(fname)

                        End If

                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception

            End Try
        Catch ex1 As Exception

        End Try


    End Sub


    ''' <summary>
    ''' Builds a dotted PLC variable path from the node up to the document, adding "[index]" from
    ''' index attributes and skipping "dataentry" elements; varType returns the node's VarType
    ''' attribute or empty. On Error Resume Next makes any failing statement be skipped.
    ''' </summary>
    Private Function getVarName(ByVal s As XmlNode, Optional ByRef varType As String = "") As String
        On Error Resume Next

        getVarName = ""

        Dim buf As XmlNode
        Dim n As XmlNode
        Dim idx As String
        Dim ret As String = ""
        Dim nLast As String = ""

        If s Is Nothing Then Exit Function

        Err.Clear()
        buf = s.CloneNode(False)

        varType = ""
        n = buf.SelectSingleNode("@VarType")

        If Not n Is Nothing Then
            varType = n.Value

        End If

        idx = ""
        n = buf.SelectSingleNode("@index")
        If Not n Is Nothing Then idx = n.Value

        If idx <> "" Then idx = "[" & idx & "]"
        If buf.NodeType = XmlNodeType.Element Then
            ret = buf.Name & idx & ret
        Else
            ret = ""
        End If


        ' Walks parents up to the document node, which is not an element and is skipped.
        ' Attributes are read from shallow clones, which keep an element's attributes.
        While Not s Is Nothing
            s = s.ParentNode
            If s Is Nothing Then Exit While

            buf = s.CloneNode(False)

            If buf.Name <> "" Then
                If buf.NodeType = XmlNodeType.Element Then


                    If buf.Name <> "dataentry" Then
                        idx = ""
                        n = buf.SelectSingleNode("@index")
                        If Not n Is Nothing Then idx = n.Value

                        If idx <> "" Then idx = "[" & idx & "]"

                        ' An element named "Global." adds no name, only a leading dot, e.g.
                        ' "Speed" becomes ".Speed".
                        If buf.Name = "Global." Then
                            ret = "." & ret
                        Else

                            If ret <> "" Then

                                ' Collapses an indexed element wrapped in a same-named container:
                                ' leaf Speed under <Axis index="1"> gives "Axis[1].Speed" with
                                ' nLast "Axis"; an outer <Axis> then removes the 4 leading
                                ' characters and prepends "Axis", keeping "Axis[1].Speed".
                                If nLast = buf.Name Then
                                    ret = ret.Remove(0, nLast.Length)
                                    ret = buf.Name & idx & ret
                                Else
                                    ret = buf.Name & idx & "." & ret
                                End If

                                If idx <> "" Then
                                    nLast = buf.Name
                                Else
                                    nLast = ""
                                End If
                            Else
                                ret = buf.Name & idx
                                nLast = ""
                            End If

                        End If
                    End If

                End If
            End If


        End While

        getVarName = ret

    End Function

    ''' <summary>
    ''' Picks the selected node, or the first root when none is selected, closes the old grid helper
    ''' and binds the table named in the node's tag.
    ''' </summary>
    Public Sub showTreeTab()

        Dim nCaption As String

        Dim tag As clsTreeTag = Nothing
        Dim tabName As String

        Try
            If treeView1.SelectedNode Is Nothing Then
                treeView1.SelectedNode = treeView1.Nodes(0)
                tag = treeView1.SelectedNode.Tag

            Else
                tag = treeView1.SelectedNode.Tag

            End If
        Catch ex As Exception
        End Try


        Try
            If gRes IsNot Nothing Then
                gRes.close()
                gRes = Nothing
            End If
        Catch ex As Exception
        End Try

        tabName = ""


        grid1.Enabled = False

        Try


            tabName = tag.tab

            ' The DataTableCollection name lookup returns Nothing for an unknown name, so a group
            ' node without its own leaf rows leaves the grid unbound without an error, and no grid
            ' helper is created.
            grid1.DataSource = tag.ds.Tables(tag.tab)

        Catch ex As Exception
            tabName = ""
            app.msgBoxComm(ex)

            grid1.DataSource = Nothing

        End Try

        Try

            If tabName <> "" And Not grid1.DataSource Is Nothing Then

                gRes = New ProjNetMain.clsGridRes(fRes, frm, grid1, "RezeptData-" & frm.Name, "Rezept", False, True)


                Try
                    nCaption = getNodeText(treeView1.SelectedNode)
                    grid1.Caption = nCaption
                Catch ex As Exception
                    Try
                        grid1.Caption = tag.bereich
                    Catch ex1 As Exception
                        grid1.Caption = ""
                    End Try
                End Try
                ' These names match the columns addDataset creates; a table lacking one throws
                ' here, the Catch below reports it, and the rest of this block is skipped.
                grid1.Splits(0).DisplayColumns("Bezeichnung").OwnerDraw = True
                grid1.Splits(0).DisplayColumns("Bezeichnung").Style.HorizontalAlignment = AlignHorzEnum.Center
                grid1.Splits(0).DisplayColumns("Bezeichnung").Locked = True

                grid1.Splits(0).DisplayColumns("Beschreibung").OwnerDraw = True
                grid1.Splits(0).DisplayColumns("Beschreibung").Style.HorizontalAlignment = AlignHorzEnum.Near
                grid1.Splits(0).DisplayColumns("Beschreibung").Locked = True

                grid1.Splits(0).DisplayColumns("Dim").OwnerDraw = True
                grid1.Splits(0).DisplayColumns("Dim").Locked = True
                grid1.Splits(0).DisplayColumns("Dim").Style.HorizontalAlignment = AlignHorzEnum.Center
                grid1.Splits(0).DisplayColumns("Min").OwnerDraw = True
                grid1.Splits(0).DisplayColumns("Min").Style.HorizontalAlignment = AlignHorzEnum.Far
                grid1.Splits(0).DisplayColumns("Min").Locked = True
                grid1.Splits(0).DisplayColumns("Max").OwnerDraw = True
                grid1.Splits(0).DisplayColumns("Max").Style.HorizontalAlignment = AlignHorzEnum.Far
                grid1.Splits(0).DisplayColumns("Max").Locked = True

                If aktPLC <> "" Then
                    grid1.Splits(0).DisplayColumns("Aktuell").OwnerDraw = True
                    grid1.Splits(0).DisplayColumns("Aktuell").Style.HorizontalAlignment = AlignHorzEnum.Far
                End If

            End If
        Catch ex As Exception
            app.msgBoxComm(ex)

        End Try

        'disable edit

        Try
            Dim itt As System.Collections.IEnumerator

            ' Columns are locked unless the edit menu item is checked.
            Dim locked As Boolean = False
            If Not mnuEditOnOff Is Nothing Then
                locked = Not mnuEditOnOff.Checked
            End If

            itt = grid1.Splits(0).DisplayColumns.GetEnumerator
            Dim field As String
            Dim j As Integer

            Dim dCol As C1.Win.C1TrueDBGrid.C1DisplayColumn


            j = 0
            Dim iIndex As Integer

            While itt.MoveNext
                dCol = itt.Current
                field = dCol.DataColumn.DataField
                field = field.ToUpper
                ' Matching is by substring of the upper-cased field, e.g. "VarSubName" is hidden,
                ' and a field containing MIN such as "ADMIN" is locked like Min.
                If InStr(field, "_ID") Then dCol.Visible = False
                If InStr(field, "BEZEICHNUNG") Then dCol.Locked = locked
                If InStr(field, "BESCHREIBUNG") Then dCol.Locked = locked
                If InStr(field, "DIM") Then dCol.Locked = locked

                If InStr(field, "MIN") Then dCol.Locked = locked
                If InStr(field, "MAX") Then dCol.Locked = locked


                If InStr(field, "NODE") Then dCol.Visible = False
                If InStr(field, "DATATYPE") Then dCol.Visible = False
                If InStr(field, "VARTYPE") Then dCol.Visible = False
                If InStr(field, "AREA") Then dCol.Visible = False
                If InStr(field, "VARLENGTH") Then dCol.Visible = False
                If InStr(field, "VARSUBNAME") Then dCol.Visible = False
                If InStr(field, "VARAKTUELL") Then dCol.Visible = False

                ' DataSet tables keep their index column, locked and remembered by position;
                ' XML-form tables hide it.
                If tag.dsSave Then
                    If InStr(field, "INDEX") Then
                        dCol.Locked = True

                        iIndex = j
                    End If

                Else
                    If InStr(field, "INDEX") Then
                        dCol.Visible = False
                    End If

                End If

                j += 1

            End While

            Try
                ' iIndex starts at 0, so the index column is moved to the front only when found at
                ' a later position.
                If iIndex > 0 Then
                    dCol = grid1.Splits(0).DisplayColumns.Item("index")
                    grid1.Splits(0).DisplayColumns.RemoveAt(iIndex)

                    grid1.Splits(0).DisplayColumns.Insert(0, dCol)

                End If

            Catch ex As Exception

            End Try


        Catch ex As Exception
            tabName = ""
            app.msgBoxComm(ex)
        End Try


        ' The grid is re-enabled even after errors above.
        grid1.Enabled = True

    End Sub


    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles treeView1.AfterSelect
        Try

            showTreeTab()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The static flag blocks re-entry while save runs; only edits of Wert are copied into the XML
    ''' node.
    ''' </summary>
    Private Sub grid1_AfterColEdit(sender As Object, e As ColEventArgs) Handles grid1.AfterColEdit
        Static bInSave As Boolean = False
        Try
            If bInSave Then Return
        Catch ex As Exception
        End Try
        bInSave = True
        Try
            If e.Column.DataColumn.DataField = "Wert" Then
                save()
                bInSave = False
                Return
            End If
        Catch ex As Exception

        End Try
        bInSave = False

    End Sub

    ''' <summary>
    ''' Bezeichnung, Beschreibung and Dim edits go to app.resStr with old and new text under the
    ''' same key shape as addDataset. Min and Max go to minMaxSettings under
    ''' "rezept.&lt;column&gt;.&lt;VarSubName&gt;" without the resource key prefix.
    ''' </summary>
    Private Sub grid1_BeforeColUpdate(sender As Object, e As BeforeColUpdateEventArgs) Handles grid1.BeforeColUpdate
        Try

            Dim x As String

            Dim tKey As String
            Dim oldText As String
            Dim newtext As String

            If e.Column.DataColumn.DataField = "Bezeichnung" Then
                Try
                    x = grid1.Item(grid1.Row, "VarSubName").ToString
                    newtext = e.Column.DataColumn.Value.ToString
                    oldText = e.OldValue.ToString
                    tKey = ProjNetMain.clsResourceKeys.cellText.Key & "rezept." & e.Column.DataColumn.DataField & "." & x
                    app.resStr(oldText, tKey, newtext, tKey)

                Catch ex As Exception

                End Try
            End If

            If e.Column.DataColumn.DataField = "Beschreibung" Then
                Try
                    x = grid1.Item(grid1.Row, "VarSubName").ToString
                    newtext = e.Column.DataColumn.Value.ToString
                    oldText = e.OldValue.ToString
                    tKey = ProjNetMain.clsResourceKeys.cellText.Key & "rezept." & e.Column.DataColumn.DataField & "." & x
                    app.resStr(oldText, tKey, newtext, tKey)

                Catch ex As Exception

                End Try
            End If

            If e.Column.DataColumn.DataField = "Dim" Then
                Try
                    x = grid1.Item(grid1.Row, "VarSubName").ToString
                    newtext = e.Column.DataColumn.Value.ToString
                    oldText = e.OldValue.ToString
                    tKey = ProjNetMain.clsResourceKeys.cellText.Key & "rezept." & e.Column.DataColumn.DataField & "." & x
                    app.resStr(oldText, tKey, newtext, tKey)

                Catch ex As Exception

                End Try
            End If

            If e.Column.DataColumn.DataField = "Min" Then
                x = grid1.Item(grid1.Row, "VarSubName").ToString
                newtext = e.Column.DataColumn.Value.ToString
                tKey = "rezept." & e.Column.DataColumn.DataField & "." & x

                minMaxSettings.Item(tKey) = newtext

            End If


            If e.Column.DataColumn.DataField = "Max" Then
                x = grid1.Item(grid1.Row, "VarSubName").ToString
                newtext = e.Column.DataColumn.Value.ToString
                tKey = "rezept." & e.Column.DataColumn.DataField & "." & x

                minMaxSettings.Item(tKey) = newtext
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each text column draws its cell through gRes with the same resource key used when editing;
    ''' Min and Max pass the cell text through minMaxSettings.add and draw the returned string with
    ''' no key.
    ''' </summary>
    Private Sub grid1_OwnerDrawCell(sender As Object, e As OwnerDrawCellEventArgs) Handles grid1.OwnerDrawCell
        Try
            Dim x As String

            Dim tKey As String
            Dim p As String

            If e.Column.DataColumn.DataField = "Bezeichnung" Then
                Try
                    x = grid1.Item(e.Row, "VarSubName").ToString

                    p = grid1.Item(e.Row, e.Col).ToString()
                    tKey = ProjNetMain.clsResourceKeys.cellText.Key & "rezept." & e.Column.DataColumn.DataField & "." & x

                    gRes.OwnerDrawCell(sender, e, tKey, p)
                Catch ex As Exception

                End Try
            End If

            If e.Column.DataColumn.DataField = "Beschreibung" Then
                Try
                    x = grid1.Item(e.Row, "VarSubName").ToString

                    p = grid1.Item(e.Row, e.Col).ToString()
                    tKey = ProjNetMain.clsResourceKeys.cellText.Key & "rezept." & e.Column.DataColumn.DataField & "." & x

                    gRes.OwnerDrawCell(sender, e, tKey, p)
                Catch ex As Exception

                End Try
            End If

            If e.Column.DataColumn.DataField = "Dim" Then
                Try
                    x = grid1.Item(e.Row, "VarSubName").ToString

                    p = grid1.Item(e.Row, e.Col).ToString()
                    tKey = ProjNetMain.clsResourceKeys.cellText.Key & "rezept." & e.Column.DataColumn.DataField & "." & x

                    gRes.OwnerDrawCell(sender, e, tKey, p)
                Catch ex As Exception
                End Try
            End If


            If e.Column.DataColumn.DataField = "Min" Then
                Try
                    x = grid1.Item(e.Row, "VarSubName").ToString


                    p = grid1.Item(e.Row, e.Col).ToString()
                    tKey = "rezept." & e.Column.DataColumn.DataField & "." & x
                    p = minMaxSettings.add(tKey, p)


                    gRes.OwnerDrawCell(sender, e, "", p)

                Catch ex As Exception

                End Try

            End If


            If e.Column.DataColumn.DataField = "Max" Then
                Try
                    x = grid1.Item(e.Row, "VarSubName").ToString

                    p = grid1.Item(e.Row, e.Col).ToString()
                    tKey = "rezept." & e.Column.DataColumn.DataField & "." & x
                    p = minMaxSettings.add(tKey, p)


                    gRes.OwnerDrawCell(sender, e, "", p)

                Catch ex As Exception

                End Try

            End If

            If e.Column.DataColumn.DataField = "Aktuell" Then
                ' Starts as a random number string and is handed to ReadFromPLC with the variable
                ' name. Every paint of the cell reads the PLC again, and the timer forces these
                ' paints.
                Dim p2 As String = New Random().Next.ToString

                Dim res As Long

                Try

                    x = grid1.Item(e.Row, "VarAktuell").ToString

                    res = cRezept.cAds.ReadFromPLC(x, p2, False)
                    ' A nonzero result is drawn as "Error:" and the code; an exception draws its
                    ' full text.
                    If res <> 0 Then p2 = "Error:" & res

                Catch ex As Exception
                    p2 = ex.ToString
                End Try

                gRes.OwnerDrawCell(sender, e, "", p2)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checked means editing is on: a click while checked locks the five columns and unchecks,
    ''' otherwise unlocks and checks, matching the rule showTreeTab uses.
    ''' </summary>
    Private Sub mnuEditOnOff_Click(sender As Object, e As EventArgs) Handles mnuEditOnOff.Click
        Try

            Dim locked As Boolean = mnuEditOnOff.Checked

            grid1.Splits(0).DisplayColumns("Min").Locked = locked
            grid1.Splits(0).DisplayColumns("Max").Locked = locked
            grid1.Splits(0).DisplayColumns("Dim").Locked = locked
            grid1.Splits(0).DisplayColumns("Bezeichnung").Locked = locked
            grid1.Splits(0).DisplayColumns("Beschreibung").Locked = locked
            mnuEditOnOff.Checked = Not locked
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the current row's value into the XML node, then writes the copy named by the leading
    ''' comment.
    ''' </summary>
    Public Sub saveToRezept()
        Try
            save()
            writeTo()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Refetch makes the grid redraw Aktuell, which runs OwnerDrawCell and reads the PLC; without
    ''' that column the error is ignored.
    ''' </summary>
    Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick

        Try
            grid1.Columns("Aktuell").Refetch
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The root returns its plain text; another node, e.g. "Line A\Axis\Tool[3]", is looked up
    ''' under "~node.txt~rezept.Axis.Tool[3]", with its own text as the default.
    ''' </summary>
    Public Function getNodeText(node As TreeNode) As String
        getNodeText = node.Text
        Try
            Try
                Dim key As String = node.FullPath

                If key <> aktRezeptBez Then
                    Try
                        key = Replace(key, aktRezeptBez & "\", "", 1, 1, CompareMethod.Text)
                        key = key.Replace("\", ".")

                        getNodeText = app.resStr(getNodeText, "~node.txt~rezept." & key)
                    Catch ex As Exception
                        getNodeText = node.Text
                    End Try

                End If

            Catch ex As Exception
                getNodeText = node.Text
            End Try

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Passes the new text under the same key getNodeText reads, so the next repaint shows it;
    ''' node.Text stays unchanged and the root is skipped.
    ''' </summary>
    Public Sub setNodeText(node As TreeNode, newText As String)
        Dim key As String

        Dim res As String = node.Text
        Try
            Try
                key = node.FullPath

                If key <> aktRezeptBez Then
                    Try
                        key = Replace(key, aktRezeptBez & "\", "", 1, 1, CompareMethod.Text)
                        key = key.Replace("\", ".")

                        key = "~node.txt~rezept." & key

                        res = app.resStr(res, key, newText, key)
                    Catch ex As Exception
                        res = node.Text
                    End Try

                End If

            Catch ex As Exception
                res = node.Text
            End Try

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each paint calls getNodeText, so resource changes show up on the next redraw. Selected nodes
    ''' are white on blue, others black on white, and a dotted rectangle marks focus.
    ''' </summary>
    Private Sub treeView1_DrawNode(sender As Object, e As DrawTreeNodeEventArgs) Handles treeView1.DrawNode

        Dim tbFont As Font = e.Node.NodeFont

        Dim nodeText As String


        If tbFont Is Nothing Then tbFont = CType(sender, TreeView).Font

        nodeText = getNodeText(e.Node)

        Try


            If e.Node.IsSelected Then
                e.Graphics.FillRectangle(Brushes.Blue, NodeBounds(e.Node, nodeText, tbFont))
                e.Graphics.DrawString(nodeText, tbFont, Brushes.White, e.Bounds.Left - 2, e.Bounds.Top)
            Else
                e.Graphics.FillRectangle(Brushes.White, NodeBounds(e.Node, nodeText, tbFont))
                e.Graphics.DrawString(nodeText, tbFont, Brushes.Black, e.Bounds.Left - 2, e.Bounds.Top)
            End If

            If e.State And TreeNodeStates.Focused Then
                Dim focusPen As New Pen(Color.Black)
                Try
                    focusPen.DashStyle = Drawing2D.DashStyle.Dot
                    Dim focusBounds As Rectangle = NodeBounds(e.Node, nodeText, tbFont)
                    focusBounds.Size = New Size(focusBounds.Width - 1, focusBounds.Height - 1)
                    e.Graphics.DrawRectangle(focusPen, focusBounds)
                Finally
                    focusPen.Dispose()
                End Try
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Keeps the left edge and adds the text width plus 6 px, e.g. Bounds X=20, W=40 and text 50
    ''' px: width 56, offset 28 gives X=48, inflate 28 gives X=20, W=96. Empty text returns the node
    ''' bounds unchanged.
    ''' </summary>
    Private Function NodeBounds(node As TreeNode, text As String, nodefont As Font) As Rectangle
        Dim bounds As Rectangle = node.Bounds
        If text.Length > 0 Then
            Dim g As Graphics = treeView1.CreateGraphics()
            Dim textWidth As Integer = CInt(g.MeasureString(text, nodefont).Width) + 6
            bounds.Offset(textWidth \ 2, 0)
            bounds = Rectangle.Inflate(bounds, textWidth \ 2, 0)
            g.Dispose()
        End If
        Return bounds
    End Function

End Class
