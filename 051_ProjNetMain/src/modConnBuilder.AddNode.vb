' Helpers that turn an XML tree into dataset entries through addDataset and read settings from
' element attributes. AddNode walks the tree recursively and passes each leaf to addDataset; the
' get… functions each read one attribute, matching its name without regard to case. The first call
' to AddNode, with first set to True, reads the first child and resets the three message flags
' that are shared across the whole walk. getStrZahl fits a number string to the current culture's
' decimal separator.
Imports System.Xml
Imports System.IO
Imports System.Collections.Generic
Imports System.Drawing


Partial Module modConnBuilder

    Friend Function getStrZahl(ByVal str As String) As String
        Dim strZahl As String = ""
        Try

            ' The currency decimal separator decides the direction. With ".", "1,5" becomes "1.5";
            ' otherwise "1.5" becomes "1,5". Any failure, such as a Nothing input, is swallowed
            ' and returns "".
            Dim strDef As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
            If strDef = "." Then
                strZahl = str.Replace(",", ".")
            Else
                strZahl = str.Replace(".", ",")
            End If

        Catch ex As Exception

        End Try
        Return strZahl
    End Function

#Region "Dataset builder"

    Friend Sub AddNode(ByVal fname As String, ByRef inXmlNode As XmlNode, ByVal region As clsConnBuilder.enumRegion, _
                       ByRef ds As DataSet, ByRef col As Collection, ByVal index As Integer, ByRef allGlobal As Boolean, Optional ByRef first As Boolean = False)


        ' first is ByRef and is set to False here, so recursive calls and the caller see it
        ' already consumed. This block runs once per walk.
        If first = True Then
            If inXmlNode.HasChildNodes Then
                getIgnoreLevel(inXmlNode.ChildNodes.Item(0))
            End If
            first = False
            maxWatchMsgDone = False
            maxHandMsgDone = False
            maxMaschMsgDone = False
        End If

        Dim tnode As XmlNode
        Dim elist As XmlNodeList
        Dim i As Integer

        Try
            ' Once the table count exceeds maxTableEntrys, every later call exits at once. The
            ' warning shows only once, because maxMaschMsgDone stays True until the next first
            ' call.
            If ds.Tables.Count > maxTableEntrys Then
                If maxMaschMsgDone = False Then
                    cLog.msgBoxComm("Max count of maschdat tables reached !")
                    maxMaschMsgDone = True
                End If
                Exit Sub
            End If
        Catch ex As Exception

        End Try


        If inXmlNode.HasChildNodes Then
            elist = inXmlNode.ChildNodes

            For i = 0 To elist.Count - 1
                tnode = inXmlNode.ChildNodes(i)

                ' An element with exactly one child counts as a leaf only when that child is CDATA
                ' or text. The child's value is then stored. A single element child means a nested
                ' structure, so the walk recurses.
                If tnode.ChildNodes.Count = 1 Then
                    Select Case tnode.ChildNodes(0).NodeType
                        Case XmlNodeType.CDATA
                            addDataset(fname, col, ds, region, tnode, tnode.ChildNodes(0).Value, tnode.ChildNodes(0), index, allGlobal)
                        Case XmlNodeType.Text
                            addDataset(fname, col, ds, region, tnode, tnode.ChildNodes(0).Value, tnode.ChildNodes(0), index, allGlobal)
                        Case Else
                            AddNode(fname, tnode, region, ds, col, index, allGlobal, first)
                            ' After descending into a nested element, every later sibling gets
                            ' index -1. Only entries before the first nesting keep the caller's
                            ' index.
                            index = -1
                    End Select
                Else
                    If tnode.ChildNodes.Count = 0 Then
                        ' Text nodes with no children are skipped. Other childless nodes, such as
                        ' empty elements, go to addDataset with their own Value.
                        If tnode.NodeType = XmlNodeType.Text Then

                        Else
                            addDataset(fname, col, ds, region, tnode, tnode.Value, tnode, index, allGlobal)
                        End If
                    Else
                        AddNode(fname, tnode, region, ds, col, index, allGlobal, first)
                        index = -1
                    End If
                End If
            Next i
        Else
            If inXmlNode.NodeType = XmlNodeType.Text Then

            Else
                ' For a node that has no children at all, the trimmed InnerXml becomes the value.
                addDataset(fname, col, ds, region, inXmlNode, inXmlNode.InnerXml.Trim, inXmlNode, index, allGlobal)
            End If
        End If
    End Sub

    Private Function getIgnoreLevel(ByVal n As XmlNode) As String
        Dim ll As String = ""
        Try
            ' If several attributes match case-insensitively, the last one wins. The result is ""
            ' when none match.
            If Not n.Attributes Is Nothing Then
                Dim att As XmlAttribute
                For Each att In n.Attributes
                    Select Case att.Name.ToUpper
                        Case "IGNORELEVEL"
                            ll = att.Value
                    End Select
                Next

            End If
        Catch ex As Exception

        End Try
        Return ll
    End Function

    Private Function getDefText(ByVal n As XmlNode) As String
        ' The node's name is the default when no DEFTEXT attribute exists.
        Dim bt As String = n.Name
        Try
            If Not n.Attributes Is Nothing Then
                Dim att As XmlAttribute
                For Each att In n.Attributes
                    Select Case att.Name.ToUpper
                        Case "DEFTEXT"
                            bt = att.Value

                    End Select
                Next
            End If
        Catch ex As Exception

        End Try
        Return bt
    End Function

    Private Function getBereichText(ByVal n As XmlNode, Optional ByVal def As String = "") As String
        Dim bt As String = n.Name
        ' A non-empty def replaces the node name as the fallback. A BEREICH attribute overrides
        ' both, even when it is empty.
        If def <> "" Then bt = def
        Try
            If Not n.Attributes Is Nothing Then
                Dim att As XmlAttribute
                For Each att In n.Attributes
                    Select Case att.Name.ToUpper
                        Case "BEREICH"
                            bt = att.Value
                            If bt <> "" Then
                                ' A non-empty BEREICH value is also registered as a resource under
                                ' "System", keyed by the frmMain menu text.
                                res.resName = "System"
                                res.addResourceVal(bt, clsResourceKeys.menueText.ToString("frmMain", bt), False)
                            End If
                    End Select
                Next

            End If
        Catch ex As Exception

        End Try
        Return bt
    End Function

    Private Function getLBound(ByVal n As XmlNode) As Integer
        Dim lb As Integer = 0
        Try
            If Not n.Attributes Is Nothing Then
                Dim att As XmlAttribute
                For Each att In n.Attributes
                    Select Case att.Name.ToUpper
                        Case "LBOUND"
                            ' A non-numeric LBOUND makes CInt throw. The exception is swallowed,
                            ' and the value assigned before it is returned, 0 if nothing was
                            ' assigned.
                            lb = CInt(att.Value)

                    End Select
                Next

            End If
        Catch ex As Exception

        End Try
        Return lb
    End Function


    Private Function getLocalPLCName(ByVal name As String, ByVal val As String, ByRef col As Collection, _
                                     ByVal n As XmlNode) As String
        Dim plcname As String = ""

        Try
            ' A leading "%" makes the value relative to the node's variable path, where "." counts
            ' as empty. With path "A.B", "%Foo" becomes "A.B.Foo". With name "X" and node "Y",
            ' "%%" becomes "A.BX.Y".
            If val.StartsWith("%") Then
                Dim varRest As String = ""
                Dim path As String = modWatch.getVarName(n, varRest, True)
                If path = "." Then path = ""
                val = val.Remove(0, 1)
                If val = "%" Then
                    val = path & name & "." & n.Name
                Else
                    val = path & "." & val
                End If
            End If

            If val <> "" Then
                ' The value is stored under the key name. A duplicate key throws, and the catch
                ' ignores it, so the first entry stays.
                col.Add(val, name)
            End If

        Catch ex As Exception

        End Try

        ' plcname is never assigned, so the result only reaches the caller through col.
        Return plcname
    End Function

#End Region

End Module
