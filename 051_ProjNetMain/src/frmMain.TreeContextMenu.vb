' Handlers and helpers on the main form for the connection tree grid `flex`, its context menu and
' the main splitter. The grid's row selection drives `aktClsConn`. The delete and export commands
' read that connection's XML nodes through the `grid1` accessor. Import merges a chosen file into
' a region list and then rescans every region. `changeSel` and `changeTabSel` keep the grid's
' highlighted and current row in step with the active connection. Static flags stop either one
' from running again while a call is still in progress.
Imports System.Resources
Imports System
Imports projStyleIcons.modStyleIcons
Imports C1.TouchToolKit.Action
Imports System.Xml
Imports C1.Win.C1TrueDBGrid
Imports System.Windows.Forms
Imports TwinCAT.Ads
Imports ProjNetMain.modPublic
Imports ProjNetMain.modConnBuilder
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Remembers a splitter distance for later restoring. While not blocked, each non-zero distance
    ''' is stored, so a collapse to 0 never overwrites it. While blocked, a distance is taken only
    ''' if none has been stored yet.
    ''' </summary>
    Private Sub SplitMain_SplitterMoved(sender As Object, e As System.Windows.Forms.SplitterEventArgs) Handles SplitMain.SplitterMoved
        Try
            If Not blockSplit Then
                If SplitMain.SplitterDistance <> 0 Then splitMainDist = SplitMain.SplitterDistance
            Else
                If splitMainDist = 0 Then splitMainDist = SplitMain.SplitterDistance
            End If
        Catch ex As Exception

        End Try
        Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs the pending tree layout once. It fires when the grid becomes visible and `showTree` is
    ''' set. The tree is opened to `treeLevel`, then `collapsNodes` collapses nodes again. Clearing
    ''' `showTree` stops later visibility changes from resetting what the user expanded.
    ''' </summary>
    Private Sub flex_VisibleChanged(sender As Object, e As System.EventArgs) Handles flex.VisibleChanged
        Try
            Dim senderGrid As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
            If senderGrid.Visible And showTree Then
                Try
                    flex.Tree.Show(modConnBuilder.treeLevel)
                Catch ex As Exception
                End Try
                Try
                    modConnBuilder.collapsNodes(flex.Nodes)
                Catch ex As Exception

                End Try
                showTree = False

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Highlights the first cell of the selected row with the "Select" style and gives the
    ''' previously highlighted cell back its saved style. For example, if row 3 is highlighted and
    ''' row 5 is selected, row 3 gets its old style back, and row 5's style is saved and then
    ''' replaced.
    ''' </summary>
    Public Sub changeSel(Optional ByVal delete As Boolean = False)
        ' Static re-entry guard: a call made while another is still running returns at once.
        Static Dim flagChange As Boolean = False
        Try
            If flagChange Then Exit Sub
        Catch ex As Exception
        End Try
        flagChange = True
        Try
            ' These statics keep the last highlighted row and its original style across calls; -1
            ' means no row is highlighted.
            Static Dim oldCs As C1.Win.C1FlexGrid.CellStyle = Nothing
            Dim i As Integer
            Static Dim lastRow As Integer = -1
            If lastRow >= 0 Then
                Try
                    flex.SetCellStyle(lastRow, 0, oldCs)
                Catch ex As Exception
                End Try
            End If
            If delete Then
                ' After a delete nothing is highlighted. Only the remembered row index is cleared.
                lastRow = -1
            Else
                i = flex.RowSel
                If i >= 0 Then
                    lastRow = i
                    oldCs = flex.GetCellStyle(i, 0)
                    flex.SetCellStyle(i, 0, "Select")
                End If

            End If

        Catch ex As Exception

        End Try
        flagChange = False
    End Sub
    ''' <summary>
    ''' Removes the selected entries from the connection's XML document and saves that document to
    ''' the connection's file. If there is no active connection, nothing happens.
    ''' </summary>
    Private Sub mnuContextTreeDelSelect_Click(sender As System.Object, e As System.EventArgs) Handles mnuContextTreeDelSelect.Click
        Try

            Dim rowNode As XmlNode = Nothing
            Dim pNode As XmlNode
            Dim cClsConn As clsConn = modConnBuilder.aktClsConn
            If cClsConn Is Nothing Then Exit Sub
            ' Row 0's node is the reference for the Table case and the fallback node for saving.
            rowNode = grid1(0, "Node")
            Try
                Select Case cClsConn.updateType
                    ' A row node is removed only when it is its parent's only child. In that case
                    ' the whole parent element is removed from the grandparent.
                    Case clsConn.enumUpdateType.Wert
                        Dim intI As Integer
                        For intI = 0 To modConnBuilder.aktClsConn.rowCount - 1
                            rowNode = grid1(intI, "Node")
                            If rowNode.ParentNode.ChildNodes.Count = 1 Then
                                pNode = rowNode.ParentNode
                                pNode.ParentNode.RemoveChild(pNode)
                            End If
                        Next
                    Case clsConn.enumUpdateType.Value

                    ' Removes every sibling that has the same element name as row 0's node.
                    Case clsConn.enumUpdateType.Table
                        Dim nodes As XmlNodeList = rowNode.ParentNode.ChildNodes
                        Dim nodeName As String = rowNode.Name
' `ChildNodes` is a live list, so removing a node during For Each would shift the items still to
' be visited. The loop restarts from the top after each removal and ends when no sibling with that
' name is left.
nextNode:
                        For Each pNode In nodes
                            If pNode.Name = nodeName Then
                                pNode.ParentNode.RemoveChild(pNode)
                                GoTo nextNode
                            End If
                        Next
                End Select
            Catch ex As Exception

            End Try
            ' Removed nodes keep their `OwnerDocument`. Saving through `rowNode` therefore writes
            ' the changed document even when `rowNode` itself was detached.
            Try
                'Save the XML-File
                rowNode.OwnerDocument.Save(cClsConn.FileName)
            Catch ex As Exception
                cLog.msgBoxComm(ex, "Error Update DOM-File:" & cClsConn.FileName, True)
            End Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Copies the selected entries into a new XML tree and lets the user save it as a file. The
    ''' export uses the same selection rules as the delete command.
    ''' </summary>
    Private Sub mnuContextExportSelection_Click(sender As System.Object, e As System.EventArgs) Handles mnuContextExportSelection.Click
        Try

            Dim rowNode As XmlNode = Nothing
            Dim pNode As XmlNode
            Dim cClsConn As clsConn = modConnBuilder.aktClsConn
            Dim retNode As XmlNode = Nothing
            Dim fName As String = ""
            If cClsConn Is Nothing Then Exit Sub
            rowNode = grid1(0, "Node")
            Try
                Select Case cClsConn.updateType
                    Case clsConn.enumUpdateType.Wert
                        Dim intI As Integer
                        For intI = 0 To modConnBuilder.aktClsConn.rowCount - 1
                            rowNode = grid1(intI, "Node")
                            If rowNode.ParentNode.ChildNodes.Count = 1 Then
                                pNode = rowNode.ParentNode
                                ' The matching parents go under copies of their ancestors (without
                                ' other children) up to the root, as in the list the import merges
                                ' into. The file name joins their names, e.g. A, B and C give "A#B#C".
                                If retNode Is Nothing Then
                                    ' Shallow clones of the grandparent and each ancestor above it
                                    ' are chained upward until the parent is no longer an element,
                                    ' that is, the document. `AppendChild(cNode).ParentNode`
                                    ' returns the new ancestor copy, which becomes the next
                                    ' `cNode`.
                                    retNode = pNode.ParentNode.CloneNode(False)
                                    Dim aNode As XmlNode = pNode.ParentNode
                                    Dim cNode As XmlNode = retNode
                                    Do While aNode.ParentNode.NodeType = XmlNodeType.Element
                                        aNode = aNode.ParentNode
                                        cNode = aNode.CloneNode(False).AppendChild(cNode).ParentNode
                                    Loop
                                    fName = pNode.Name
                                Else
                                    fName &= "#" & pNode.Name

                                End If
                                ' Deep copies hold the whole matching parent. Every match goes
                                ' under the same copied grandparent.
                                retNode.AppendChild(pNode.CloneNode(True))
                            End If
                        Next
                    Case clsConn.enumUpdateType.Value

                    ' The first matching sibling is deep-cloned, and later matches are appended
                    ' inside that first copy. `fName` stays empty here, so the save dialog opens
                    ' without a suggested name.
                    Case clsConn.enumUpdateType.Table
                        Dim nodes As XmlNodeList = rowNode.ParentNode.ChildNodes
                        Dim nodeName As String = rowNode.Name
                        For Each pNode In nodes
                            If pNode.Name = nodeName Then
                                If retNode Is Nothing Then
                                    retNode = pNode.CloneNode(True)
                                Else
                                    retNode.AppendChild(pNode.CloneNode(True))
                                End If
                            End If
                        Next
                End Select
                ' Climbs from `retNode` to the top copy, so the saved file holds the full copied
                ' ancestor chain.
                If retNode IsNot Nothing Then
                    Do While retNode.ParentNode IsNot Nothing
                        retNode = retNode.ParentNode
                    Loop
                    Try
                        Dim SaveFileDialog1 As New SaveFileDialog()
                        SaveFileDialog1.FileName = fName
                        SaveFileDialog1.InitialDirectory = modConnBuilder.importExportPath
                        SaveFileDialog1.Filter = "xml files (*.xml)|*.xml"
                        SaveFileDialog1.DefaultExt = "xml"
                        SaveFileDialog1.OverwritePrompt = True
                        SaveFileDialog1.CheckPathExists = True
                        SaveFileDialog1.CheckFileExists = False
                        Dim res As DialogResult = SaveFileDialog1.ShowDialog()
                        If res = Windows.Forms.DialogResult.OK Then


                            ' Only the machine-data and machine-constants regions write a file.
                            ' For any other region, confirming the dialog saves nothing.
                            Select Case (modConnBuilder.aktClsConn.region)
                                Case clsConnBuilder.enumRegion.Maschdat
                                    Dim pDoc As New XmlDocument
                                    ' Loading OuterXml gives the clone a document of its own, so
                                    ' the file has the copied root as its root element.
                                    pDoc.LoadXml(retNode.OuterXml)
                                    pDoc.Save(SaveFileDialog1.FileName)
                                Case clsConnBuilder.enumRegion.Maschkonst
                                    Dim pDoc As New XmlDocument
                                    pDoc.LoadXml(retNode.OuterXml)
                                    pDoc.Save(SaveFileDialog1.FileName)
                            End Select
                        End If
                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Error Export Selection", True)
                    End Try

                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Merges a user-chosen XML file into the active region's list. The TwinCAT version is set on
    ''' the parser before merging.
    ''' </summary>
    Private Sub mnuContextImportDataFromMedia_Click(sender As System.Object, e As System.EventArgs) Handles mnuContextImportDataFromMedia.Click
        Try
            Dim OpenFileDialog1 As New OpenFileDialog()
            OpenFileDialog1.InitialDirectory = modConnBuilder.importExportPath
            OpenFileDialog1.Filter = "xml files (*.xml)|*.xml"
            OpenFileDialog1.DefaultExt = "xml"
            OpenFileDialog1.CheckFileExists = True
            OpenFileDialog1.CheckPathExists = True

            Dim res As DialogResult = OpenFileDialog1.ShowDialog()
            If res = Windows.Forms.DialogResult.OK Then
                Dim cTpy As New projTpyParser.clsTpyParser
                Try
                    cTpy.TwinCATVersion = modConnBuilder.TwinCATVersion
                Catch ex As Exception
                End Try

                If IO.File.Exists(OpenFileDialog1.FileName) Then
                    ' The selected file is merged into the machine-data list or the constants' list, the
                    ' files clsWriteMaschdat reads back into.
                    Select Case (modConnBuilder.aktClsConn.region)
                        Case clsConnBuilder.enumRegion.Maschdat
                            cTpy.mergeTpyFiles(modPublic.appPath + "\Maschdat\MData.xml", OpenFileDialog1.FileName)
                        Case clsConnBuilder.enumRegion.Maschkonst
                            cTpy.mergeTpyFiles(modPublic.appPath + "\MaschKonst\CData.xml", OpenFileDialog1.FileName)

                    End Select
                End If
            End If
        Catch ex As Exception

        End Try
        ' The rescan and the "TpyScanDone" event run after the dialog whether it was confirmed or
        ' cancelled. Each is wrapped in its own Try, so a failure in one does not skip the other.
        Try
            modConnBuilder.cBuild.rescanAllRegion()
        Catch ex As Exception

        End Try
        Try
            modConnBuilder.cBuild.fireUserTextEvent("TpyScanDone", modConnBuilder.plcTpyFile)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub mnuVisibleOnOff_Click(sender As System.Object, e As System.EventArgs) Handles mnuVisibleOnOff.Click
        Try
            showVisible(True)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shows the visibility menu item only when `cBuild` reports admin rights. With `change`,
    ''' non-admins (per `modUserList.cUser`) are forced to unchecked and admins toggle the check.
    ''' Unchecking sets `flagRefreshVisible` before `reInit(False)`. The item's image is then set
    ''' from the check state on every call, with or without `change`.
    ''' </summary>
    Public Sub showVisible(Optional ByVal change As Boolean = False)
        Try

            Try
                mnuVisibleOnOff.Visible = modConnBuilder.cBuild.isAdmin()
                If change Then
                    If Not modUserList.cUser.isAdmin() Then
                        mnuVisibleOnOff.Checked = False
                    Else
                        mnuVisibleOnOff.Checked = Not mnuVisibleOnOff.Checked
                    End If
                    If Not mnuVisibleOnOff.Checked Then flagRefreshVisible = True
                    reInit(False)
                End If
            Catch ex As Exception

            End Try
            Try
                If mnuVisibleOnOff.Checked Then
                    mnuVisibleOnOff.Image = modPublic.getImageDef("checked", "")
                Else
                    mnuVisibleOnOff.Image = modPublic.getImageDef("unchecked", "")
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Moves the grid's current row to the row whose connection has the same `uBereich` as
    ''' `aktClsConn`. Only the first match is used.
    ''' </summary>
    Public Sub changeTabSel()
        Static Dim flagFlex_SelChange As Boolean = False
        Dim myClsConn As clsConn
        Dim gefunden As Boolean = False
        Dim intI As Integer
        Static actRowStyle As C1.Win.C1FlexGrid.CellStyle
        Static actRow As Integer
        ' Static re-entry guard like the one in `changeSel`; it is cleared at the end so the next
        ' call can run.
        If flagFlex_SelChange Then Exit Sub
        flagFlex_SelChange = True
        Try
            Try
            Catch ex As Exception

            End Try
            Try 'Search entry with given name
                For intI = 0 To flex.Rows.Count - 1
                    myClsConn = CType(flex.GetUserData(intI, 0), clsConn)
                    If myClsConn IsNot Nothing And Not modConnBuilder.aktClsConn Is Nothing Then
                        If myClsConn.uBereich = aktClsConn.uBereich Then
                            gefunden = True
                            Try
                                If actRow > 0 Then
                                    Try

                                    Catch ex As Exception

                                    End Try

                                End If
                                ' `actRow` stores the row index plus one, so after any match it is
                                ' above 0, including a match at row 0.
                                actRow = intI + 1
                                actRowStyle = flex.GetCellStyle(intI, 0)

                                flex.Row = intI
                                flex.ShowCell(intI, 0)

                                Dim treeLevel As Integer = flex.Rows(intI).Node.Level
                                ' If the row still reports collapsed after `EnsureVisible`, the
                                ' tree is reopened at level 1.
                                If flex.Rows(intI).IsCollapsed Then flex.Rows(intI).Node.EnsureVisible()
                                If flex.Rows(intI).IsCollapsed Then flex.Tree.Show(1)

                            Catch ex As Exception
                                cLog.msgBoxComm(ex, "Error Selecting Flex!", True)
                            End Try
                            Exit For
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try
            Try
                ' When no row matches and the grid has rows beyond the fixed ones, the active
                ' connection is cleared and the grid is rebound.
                If Not gefunden Then
                    If flex.Rows.Count > flex.Rows.Fixed Then
                        aktClsConn = Nothing
                        rebind()
                    End If
                End If
            Catch ex As Exception

            End Try
            ' Focus returns to the grid whether or not a match was found.
            Try
                flex.Focus()
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
        flagFlex_SelChange = False
    End Sub
End Class
