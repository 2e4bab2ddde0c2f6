' Turns XML-described variables into DataSet tables for the machine tree and the message list.
' addMaschTab writes one value into the row of a per-table grid chosen by the variable's array
' row, and addMsgTab writes one message definition into the single table named by MsgTab, at the
' row given by its message id. Both create a table on first use, register a clsTreeNode in col
' under the table name, clear allGlobal when that name lacks "Global.", and add each column only
' if it is missing, so repeated calls for the same table build it up. Shown texts are registered
' with modResource.res under the resource name "System", and addMsgTab also sets the module flags
' flagAddMsgTask and flagInsMsgIdWrite.
Imports System.Xml
Imports System.Data
Imports ProjStyleIcons.modIcons
Imports TwinCAT.Ads


Partial Module modConnBuilder


#Region "Füllen der Msgs"


#End Region

#Region "addMaschTab"

    ''' <summary>
    ''' Stores val in column sBez of the row for tab.tabRow in table tab.tab, and fills in that
    ''' row's caption, ident, source node and optional drop-down map. Steps sit in separate Try
    ''' blocks, so a failing step does not stop the later ones.
    ''' </summary>
    Private Sub addMaschTab(ByVal val As Object, ByVal sBez As String, ByVal nWrite As XmlNode, ByVal fname As String, ByRef col As Collection, ByRef ds As DataSet, ByVal tab As clsTab, ByRef allGlobal As Boolean)
        Dim dt As DataTable
        Dim dr As DataRow
        Dim label As clsBereichAnzeige = Nothing
        Dim sText As String = ""

        Try
            Dim sBereich As String = ""
            sBereich = tab.desc
            sBereich = getBereichText(tab.n, sBereich)
            If sBereich <> "" Then label = New clsBereichAnzeige(sBereich)
        Catch ex As Exception
        End Try

        Try
            Dim defText As String = ""
            ' The column header resource is keyed by columnText.Key plus the column name. If
            ' getDefText gives no text, sBez itself is registered as the header text.
            defText = getDefText(tab.n)
            If defText = "" Then
                defText = sBez
                modResource.res.resName = "System"
                modResource.res.addResourceVal(defText, clsResourceKeys.columnText.Key & sBez, True)
            Else
                ' When the definition text is exactly "Bezeichnung", the value is written into the
                ' caption column instead of a column of its own, and the resource key uses that
                ' name.
                If defText = "Bezeichnung" Then sBez = defText
                modResource.res.resName = "System"
                modResource.res.addResourceVal(defText, clsResourceKeys.columnText.Key & sBez, True)
            End If
        Catch ex As Exception
        End Try

        Try
            ' Only the first call for a table creates it and its tree node. Later calls for the
            ' same table reuse the existing DataTable and add no further tree node.
            If Not ds.Tables.Contains(tab.tab) Then
                dt = ds.Tables.Add(tab.tab)
                Dim treeNode As New clsTreeNode()
                treeNode.fname = fname
                treeNode.ds = ds
                treeNode.n = tab.n
                treeNode.tab = tab.tab
                treeNode.desc = tab.desc
                treeNode.Caption = New clsBereichAnzeige(tab.desc)
                treeNode.updateType = clsTreeNode.enumUpdateType.Table
                Try
                    getRights(tab.n.ParentNode, treeNode.visibleRights, treeNode.lockedRights, treeNode.visibleVar)
                Catch ex As Exception
                End Try
                If Not treeNode.tab.Contains("Global.") Then allGlobal = False
                ' Collection.Add throws on a key that already exists, so a duplicate table name is
                ' reported through msgBoxComm instead.
                If col.Contains(tab.tab) Then
                    Call cBuild.msgBoxComm("Error add Dataset to Machinetree! Table " & tab.tab & " exists!")
                Else
                    col.Add(treeNode, tab.tab)
                End If
                Try
                    splash.info = "Add Table: " & tab.desc & ControlChars.NewLine & "File: " & fname
                Catch ex As Exception
                End Try
            Else
                dt = ds.Tables(tab.tab)
            End If

            ' Ident is typed Integer, and Node and DropDown hold objects. The other columns,
            ' including sBez, default to String.
            If Not dt.Columns.Contains("Ident") Then dt.Columns.Add("Ident", GetType(Integer))
            If Not dt.Columns.Contains("Bezeichnung") Then dt.Columns.Add("Bezeichnung")
            If Not dt.Columns.Contains(sBez) Then dt.Columns.Add(sBez)
            If Not dt.Columns.Contains("Node") Then dt.Columns.Add("Node", GetType(Object))
            If Not dt.Columns.Contains("DropDown") Then dt.Columns.Add("DropDown", GetType(Object))

            ' The row offset is tabRow minus tabLBOUND. Empty rows are appended until the offset
            ' is a valid index, so entries may arrive in any order. For example, tabLBOUND 1 and
            ' tabRow 3 give offset 2, and rows 0 and 1 are created if missing.
            While Not dt.Rows.Count > tab.tabRow - tab.tabLBOUND
                dr = dt.NewRow
                dt.Rows.Add(dr)
            End While
            dr = dt.Rows(tab.tabRow - tab.tabLBOUND)

            Try
                If tab.n.Attributes IsNot Nothing Then
                    ' Attribute names are compared in upper case, so "DropDown" and "dropdown"
                    ' both match.
                    For Each att As XmlAttribute In tab.n.Attributes
                        Select Case att.Name.ToUpper
                            Case "DROPDOWN"
                                Try
                                    Dim parts() As String
                                    Dim dict As New Dictionary(Of String, String)
                                    sText = att.Value
                                    ' The attribute lists entries separated by '#', each as
                                    ' value=text. For example "0=Off#1=On" gives 0→Off and 1→On.
                                    ' An entry without '=' or with an empty side is skipped, and
                                    ' in "a=b=c" everything after the second part is ignored.
                                    parts = sText.Split("#"c)
                                    If parts.Count > 0 Then
                                        For Each entry As String In parts
                                            Dim pair() As String = entry.Split("="c)
                                            If Not pair.Count < 2 Then
                                                If pair(0) <> "" And pair(1) <> "" Then
                                                    ' A repeated value replaces the earlier text for
                                                    ' that value.
                                                    dict(pair(0)) = pair(1)
                                                    Try
                                                        modResource.res.resName = "System"
                                                        modResource.res.resStr(pair(1), clsResourceKeys.cellText)
                                                    Catch ex As Exception
                                                    End Try
                                                End If
                                            End If
                                        Next
                                    End If
                                    ' The row's DropDown cell holds a Collection keyed by column
                                    ' name, so each column of the row can carry its own map. A map
                                    ' already stored for sBez is replaced.
                                    If dict.Keys.Count > 0 Then
                                        Dim colDropDown As Collection = Nothing
                                        Try
                                            ' A freshly added row has DBNull in DropDown, so its
                                            ' type name is not "Collection" and a new Collection
                                            ' is started.
                                            Dim dropType As Type = dr("DropDown").GetType
                                            If dropType.Name = "Collection" Then
                                                colDropDown = CType(dr("DropDown"), Collection)
                                            Else
                                                colDropDown = New Collection
                                            End If
                                        Catch ex As Exception
                                            colDropDown = New Collection
                                        End Try
                                        If colDropDown.Contains(sBez) Then colDropDown.Remove(sBez)
                                        colDropDown.Add(dict, sBez)
                                        dr("DropDown") = colDropDown
                                    End If
                                Catch ex As Exception
                                End Try
                        End Select
                    Next
                End If
            Catch ex As Exception
                Call cBuild.msgBoxComm(ex, "Error addDataset")
            End Try

            Try
                ' An empty caption defaults to sNode plus a 1-based row number. For example, sNode
                ' "Axis" with tabRow 0 and tabLBOUND 0 gives "Axis 1", and so does tabRow 1 with
                ' tabLBOUND 1. The Catch writes the same default.
                sText = dr("Bezeichnung").ToString
                If sText = "" Then
                    If tab.tabLBOUND = 0 Then
                        dr("Bezeichnung") = tab.sNode & " " & CStr(tab.tabRow + 1)
                    Else
                        dr("Bezeichnung") = tab.sNode & " " & CStr(tab.tabRow)
                    End If
                End If
            Catch ex As Exception
                Try
                    If tab.tabLBOUND = 0 Then
                        dr("Bezeichnung") = tab.sNode & " " & CStr(tab.tabRow + 1)
                    Else
                        dr("Bezeichnung") = tab.sNode & " " & CStr(tab.tabRow)
                    End If
                Catch ex2 As Exception
                End Try
            End Try

            ' tabDesc is indexed by the raw tabRow, not by the row offset. A non-empty description
            ' overrides the caption, and val is still written unless sBez is the caption column
            ' itself.
            If tab.tabDesc IsNot Nothing Then
                sText = tab.tabDesc(tab.tabRow)
                If sText <> "" Then
                    dr("Bezeichnung") = sText
                    If sBez <> "Bezeichnung" Then dr(sBez) = val
                Else
                    dr(sBez) = val
                End If
            Else
                dr(sBez) = val
            End If

            ' Ident keeps the raw tabRow rather than the row offset, and Node keeps the XML parent
            ' of the variable node.
            dr("Ident") = tab.tabRow
            dr("Node") = tab.n.ParentNode
            ' The final caption, whether a default, a description or a value, is registered as a
            ' cell text resource.
            sText = dr("Bezeichnung").ToString
            If sText <> "" Then
                modResource.res.resName = "System"
                modResource.res.resStr(sText, clsResourceKeys.cellText, True)
            End If
        Catch ex As Exception
            Call cBuild.msgBoxComm(ex, "Error addDataset addMaschTab")
        End Try
    End Sub

#End Region

#Region "addMsgTab"

    ''' <summary>
    ''' Adds the message defined by tab.n to the shared message table, one row per message id. The
    ''' row holds the text, area label, array caption, PLC variable name and further parameters.
    ''' </summary>
    Private Sub addMsgTab(ByVal val As Object, ByVal sBez As String, ByVal index As Integer, ByVal nWrite As XmlNode, ByVal fname As String, ByRef col As Collection, ByRef ds As DataSet, ByVal tab As clsTab, ByRef allGlobal As Boolean)
        Dim dt As DataTable
        Dim dr As DataRow

        Dim sTab As String



        '------------------------------------------------------------------------------------------------------------------------------------------
        '                           For Messages
        '------------------------------------------------------------------------------------------------------------------------------------------

        Dim varName As String = ""
        Dim label As clsBereichAnzeige = Nothing
        Try
            varName = getVarName(tab.n, "", False)
        Catch ex As Exception
        End Try

        Try
            Dim msgId As Integer = getMsgId(tab.n)
            ' A negative id from getMsgId means the node defines no message, so nothing is added
            ' and no flag is set.
            If msgId < 0 Then Exit Sub

            sTab = MsgTab

            If Not ds.Tables.Contains(sTab) Then
                dt = ds.Tables.Add(sTab)
                Dim treeNode As New clsTreeNode()
                treeNode.fname = fname
                treeNode.ds = ds
                treeNode.n = tab.n
                treeNode.tab = sTab
                treeNode.desc = tab.desc
                ' The caption comes from tab.sNode, while addMaschTab uses tab.desc.
                treeNode.Caption = New clsBereichAnzeige(tab.sNode)
                If Not treeNode.tab.Contains("Global.") Then allGlobal = False
                If col.Contains(sTab) Then
                    Call cBuild.msgBoxComm("Error add Dataset to Machinetree! Table " & sTab & " exists!")
                Else
                    col.Add(treeNode, sTab)
                End If
                Try
                    splash.info = "Add Table: " & tab.desc & ControlChars.NewLine & "File: " & fname
                Catch ex As Exception
                End Try
            Else
                dt = ds.Tables(sTab)
            End If



            ' Bereich is typed clsBereichAnzeige, and Stringargument and Node hold objects. All
            ' other message columns default to String.
            If Not dt.Columns.Contains("MsgId") Then dt.Columns.Add("MsgId")
            If Not dt.Columns.Contains("TAB") Then dt.Columns.Add("TAB")
            If Not dt.Columns.Contains("PLCVarName") Then dt.Columns.Add("PLCVarName")
            If Not dt.Columns.Contains("Bereich") Then dt.Columns.Add("Bereich", GetType(clsBereichAnzeige))
            If Not dt.Columns.Contains("Meldetext") Then dt.Columns.Add("Meldetext")
            If Not dt.Columns.Contains("Picture") Then dt.Columns.Add("Picture")
            If Not dt.Columns.Contains("Prior") Then dt.Columns.Add("Prior")
            If Not dt.Columns.Contains("Stringargument") Then dt.Columns.Add("Stringargument", GetType(Object))
            If Not dt.Columns.Contains("WriteLog") Then dt.Columns.Add("WriteLog")
            If Not dt.Columns.Contains("MsgBoxOutput") Then dt.Columns.Add("MsgBoxOutput")
            If Not dt.Columns.Contains("MsgBoxFrameFunc") Then dt.Columns.Add("MsgBoxFrameFunc")
            If Not dt.Columns.Contains("Reset") Then dt.Columns.Add("Reset")
            If Not dt.Columns.Contains("Node") Then dt.Columns.Add("Node", GetType(Object))

            ' Rows are appended until msgId is a valid index. For example, msgId 5 in an empty
            ' table creates rows 0 to 5, and the unused ones stay blank.
            While Not dt.Rows.Count > msgId
                dr = dt.NewRow
                dt.Rows.Add(dr)
            End While
            dr = dt.Rows(msgId)

            Try

                Dim msgText As String = ""
                msgText = getDefText(tab.n)
                ' The two-character sequence backslash n in the definition text becomes a real
                ' line break before the text is registered and stored.
                msgText = msgText.Replace("\n", ControlChars.NewLine)
                If msgText <> "" Then
                    modResource.res.resName = "System"
                    modResource.res.resStr(msgText, clsResourceKeys.cellText, True)
                End If
                dr("Meldetext") = msgText
            Catch ex As Exception
            End Try

            Try
                Dim sBereich As String = ""
                sBereich = tab.desc
                sBereich = getBereichText(tab.n, sBereich)
                If sBereich <> "" Then label = New clsBereichAnzeige(sBereich)
                ' When getBereichText gives an empty text, label stays Nothing, this line throws
                ' into the Catch, and Bereich stays unset.
                dr("Bereich") = label.clsObject()
            Catch ex As Exception
            End Try

            dr("MsgId") = msgId
            dr("Node") = tab.n.ParentNode
            ' Like the caption in addMaschTab, this adds one to tabRow only when tabLBOUND is 0.
            If tab.tabLBOUND = 0 Then
                dr("TAB") = tab.sNode & " " & CStr(tab.tabRow + 1)
            Else
                dr("TAB") = tab.sNode & " " & CStr(tab.tabRow)
            End If

            ' A DataRow lookup by name falls back to a case-insensitive match, so "PlcVarName"
            ' reaches the "PLCVarName" column.
            dr("PlcVarName") = varName
            Try
                ' getMsgPara is given the row itself, so it writes straight into this message's
                ' columns.
                getMsgPara(tab.n, dr)
            Catch ex As Exception
            End Try



            Try
                ' Inner text that parses as a positive integer sets flagInsMsgIdWrite. Text that
                ' is not a number makes CInt throw, and the flag stays as it was.
                Dim sVal As String = CStr(tab.n.InnerText)
                If CInt(sVal) > 0 Then
                    flagInsMsgIdWrite = True
                End If
            Catch ex As Exception
            End Try

            ' Set for every message that reaches this point, meaning its id was not negative and
            ' no earlier step in the outer Try failed.
            flagAddMsgTask = True
        Catch ex As Exception
            Call cBuild.msgBoxComm(ex, "Error addDataset MsgTab")
        End Try

    End Sub

#End Region


End Module
