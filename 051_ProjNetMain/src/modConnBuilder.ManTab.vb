' Turns one table description from an XML configuration into a row of a named DataTable inside a
' shared DataSet, and registers the matching tree entry and manual-control data. On the first
' visit to a table name, the table is created and a clsTreeNode for it is added to the caller's
' collection. Later calls with the same name reuse both. Each call fills one row with the variable
' path, caption, Rastend flag and rights. When a caption exists, the call also builds a
' clsHandTreeData, stores it in the row's Cls column and appends it to colHand, up to
' maxTreeEntrys entries. Most steps run in their own Try block, so a failing lookup leaves that
' field at its default and processing continues.
Imports System.Xml

Partial Module modConnBuilder

#Region "Add Tabled"
    ''' <summary>
    ''' Adds or updates one row for tab in ds and keeps col, allGlobal, colHand and tab.tabRow in
    ''' step with it. col and ds must be the same pair on every call, because a table that already
    ''' exists in ds is looked up again in col by its name. allGlobal is only ever set to False
    ''' here, so the caller has to start it as True.
    ''' </summary>
    Private Sub addManTab(ByVal val As Object, ByVal sBez As String, ByVal nWrite As XmlNode, ByVal fname As String, ByRef col As Collection, ByRef ds As DataSet, ByVal tab As clsTab, ByRef allGlobal As Boolean)
        Dim dt As DataTable
        Dim dr As DataRow
        Dim sPathVar As String = ""
        Dim sName As String = ""
        Dim sCaption As String = ""
        Dim sInp1 As String = ""
        Dim sInp2 As String = ""
        Dim sAd1 As String = ""
        Dim sAd2 As String = ""

        Dim Rastend As Boolean = False
        Dim DisplBereich As clsBereichAnzeige = Nothing
        Dim trNode As clsTreeNode = Nothing

        Dim sx As String
        Try
            ' Any error while building the variable path leaves sPathVar as "". The empty value
            ' then also reaches PlcVarName and the status variable.
            Dim n As XmlNode = tab.n
            sx = ""
            sPathVar = getVarName(n, sx, False) 'get Anschluss.Schritt.....
        Catch ex As Exception
        End Try

        Dim sBer As String
        Try
            sBer = ""
            sBer = tab.desc
            ' DisplBereich is created only when getBereichText returns text; otherwise it stays
            ' Nothing, and the Bereich column later stays empty.
            sBer = getBereichText(tab.n, sBer)
            If sBer <> "" Then DisplBereich = New clsBereichAnzeige(sBer)
        Catch ex As Exception
        End Try

        Try
            ' Table names act as keys in both ds and col, so the tree node is created only once
            ' per table name.
            If Not ds.Tables.Contains(tab.tab) Then
                dt = ds.Tables.Add(tab.tab)
                trNode = New clsTreeNode
                trNode.fname = fname
                trNode.ds = ds
                trNode.n = tab.n
                trNode.tab = tab.tab
                trNode.desc = tab.desc
                trNode.Caption = New clsBereichAnzeige(tab.desc)
                Try
                    ' The tree node takes its rights from the parent of tab.n, whereas the hand
                    ' data further down reads them from tab.n itself.
                    getRights(tab.n.ParentNode, trNode.visibleRights, trNode.lockedRights, trNode.visibleVar)
                Catch ex As Exception
                End Try
                Try
                    Dim sIcon As String = ""
                    ' Only the parent's ICON attribute is used; if it is missing or empty, the
                    ' icon is "".
                    Dim nIcon As XmlNode = tab.n.ParentNode.SelectSingleNode("@ICON")
                    If nIcon IsNot Nothing Then
                        If nIcon.Value <> "" Then sIcon = nIcon.Value
                    End If
                    trNode.icon = sIcon
                Catch ex As Exception
                End Try
                ' A single table whose name lacks "Global." is enough to turn allGlobal off for
                ' the whole build.
                If Not trNode.tab.Contains("Global.") Then allGlobal = False
                ' The table is new to ds but its name is already in col, so the message is shown
                ' and the existing entry in col is kept. The new table is still used for the row.
                If col.Contains(tab.tab) Then
                    cBuild.msgBoxComm("Error add Dataset to Machinetree! Table " & tab.tab & " exists!")
                Else
                    col.Add(trNode, tab.tab)
                End If

                Try
                    splash.info = "Add Table: " & tab.desc & vbNewLine & "File: " & fname
                Catch ex As Exception
                End Try
            Else
                ' If col has no entry for this name, the cast throws and trNode stays Nothing; the
                ' later trNode.input assignment then fails silently.
                dt = ds.Tables(tab.tab)
                Try
                    trNode = CType(col(tab.tab), clsTreeNode)
                Catch ex As Exception
                End Try
            End If

            'Columns aufbauen soweit nicht vorhanden
            If Not dt.Columns.Contains("ID") Then dt.Columns.Add("ID", System.Type.GetType("System.Int32"))
            If Not dt.Columns.Contains("Bereich") Then dt.Columns.Add("Bereich", GetType(clsBereichAnzeige))
            If Not dt.Columns.Contains("Funktion") Then dt.Columns.Add("Funktion")
            If Not dt.Columns.Contains("Rastend") Then dt.Columns.Add("Rastend")
            If Not dt.Columns.Contains("Input") Then dt.Columns.Add("Input")
            If Not dt.Columns.Contains("Picture") Then dt.Columns.Add("Picture")
            If Not dt.Columns.Contains("IDAggregat") Then dt.Columns.Add("IDAggregat")
            If Not dt.Columns.Contains("IDAggrHand") Then dt.Columns.Add("IDAggrHand")
            If Not dt.Columns.Contains("PictureStatusTrue") Then dt.Columns.Add("PictureStatusTrue")
            If Not dt.Columns.Contains("PictureStatusFalse") Then dt.Columns.Add("PictureStatusFalse")
            If Not dt.Columns.Contains("Besonderheit") Then dt.Columns.Add("Besonderheit")
            If Not dt.Columns.Contains("PLCVarName") Then dt.Columns.Add("PLCVarName")
            If Not dt.Columns.Contains("PLCVarNameStat") Then dt.Columns.Add("PLCVarNameStat")
            If Not dt.Columns.Contains("Node") Then dt.Columns.Add("Node", GetType(Object))
            If Not dt.Columns.Contains("VisibleRights") Then dt.Columns.Add("VisibleRights", GetType(Short))
            If Not dt.Columns.Contains("VisibleVar") Then dt.Columns.Add("VisibleVar")
            If Not dt.Columns.Contains("LockedRights") Then dt.Columns.Add("LockedRights")
            If Not dt.Columns.Contains("Cls") Then dt.Columns.Add("Cls", GetType(Object))

            ' A negative tabRow means no row is assigned yet. The new row's index is the row count
            ' before the add, so for a table with 3 rows, tabRow becomes 3 and matches the row's
            ' position.
            If tab.tabRow < 0 Then
                dr = dt.NewRow
                tab.tabRow = dt.Rows.Count
                dt.Rows.Add(dr)
            Else 'for special nodes, bypass rows on the node
                ' With a tabRow inside the table, that existing row is overwritten field by field.
                ' With a tabRow past the end, a new row is appended and tabRow keeps its given
                ' value, which is also what the ID column receives.
                If dt.Rows.Count > tab.tabRow Then
                    dr = dt.Rows(tab.tabRow)
                Else
                    dr = dt.NewRow
                    dt.Rows.Add(dr)
                End If
            End If

            Try
                Dim s As String = ""
                s = ""

                ' A non-empty default text is passed to res.resStr under resource name System with
                ' key clsResourceKeys.cellText. The same text becomes the caption that decides
                ' whether hand data is built.
                s = getDefText(tab.n)
                If s <> "" Then
                    res.resName = "System"
                    res.resStr(s, clsResourceKeys.cellText, True)
                End If

                sCaption = s
                dr("Funktion") = s
            Catch ex As Exception
            End Try

            Try
                ' When DisplBereich is Nothing, the call throws, the error is swallowed and
                ' Bereich stays DBNull.
                dr("Bereich") = New clsBereichAnzeige(DisplBereich.toStringLast)
            Catch ex As Exception
            End Try

            Try
                Dim sRastend As String = ""
                sRastend = ""

                sRastend = getRastendText(tab.n)
                dr("Rastend") = sRastend

                ' Only the first character matters: "1", "R" or "r" sets Rastend. For example, "R"
                ' and "10" give True, while "0", " R" and "" give False.
                If sRastend.StartsWith("1") Then Rastend = True
                If sRastend.StartsWith("R") Then Rastend = True
                If sRastend.StartsWith("r") Then Rastend = True
            Catch ex As Exception
            End Try

            Try
                ' sName, sInp1, sInp2, sAd1 and sAd2 keep their "" defaults unless getManVars sets
                ' them.
                getManVars(tab.n, sName, sInp1, sInp2, sAd1, sAd2)
            Catch ex As Exception
            End Try

            dr("ID") = tab.tabRow
            dr("Node") = tab.n.ParentNode
            dr("PlcVarName") = sPathVar
            dr("Input") = ""

            ' The status variable falls back to the main variable path when no separate name was
            ' found. The same choice is made again for tcls.plcStatus.
            If sName = "" Then
                dr("PlcVarNameStat") = sPathVar
            Else
                dr("PlcVarNameStat") = sName
            End If

            Try
                ' These are defaults for every row; "0" is converted into the Short column. Rows
                ' with a caption may overwrite them below.
                dr("VisibleRights") = "0"
                dr("LockedRights") = ""
                dr("VisibleVar") = ""
            Catch ex As Exception
            End Try
            Try
                ' Without a caption, the row keeps only its basic fields. It gets no Cls object,
                ' no Input flag and no entry in colHand.
                If sCaption <> "" Then
                    Dim tcls As New clsHandTreeData
                    Dim attr As XmlAttributeCollection = Nothing
                    Try
                        attr = Nothing
                        attr = tab.n.ParentNode.Attributes
                        If attr IsNot Nothing Then
                            ' Each attribute named INDEX, compared case-insensitively, appends a
                            ' space and its value to tab.desc. For example, "Pump" with INDEX="2"
                            ' becomes "Pump 2". Because tab.desc itself is changed, the caller's
                            ' tab object keeps the longer text.
                            For Each xa As XmlAttribute In attr
                                Dim sName1 As String = xa.Name.ToUpper
                                Select Case sName1
                                    Case "INDEX"
                                        Try
                                            tab.desc &= " " & xa.Value
                                        Catch ex As Exception
                                        End Try
                                End Select
                            Next
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        getRights(tab.n, tcls.visibleRights, tcls.lockedRights, tcls.visibleVar)
                    Catch ex As Exception
                    End Try

                    Try
                        ' An empty visibleRights keeps the default "0". Locked rights and the
                        ' visibility variable are always copied, even when empty.
                        If tcls.visibleRights <> "" Then dr("VisibleRights") = tcls.visibleRights
                        dr("LockedRights") = tcls.lockedRights
                        dr("VisibleVar") = tcls.visibleVar
                    Catch ex As Exception
                    End Try
                    Try
                        Dim sIcon As String = ""
                        Dim nIcon As XmlNode = tab.n.ParentNode.SelectSingleNode("@ICON")
                        If nIcon IsNot Nothing Then
                            If nIcon.Value <> "" Then sIcon = nIcon.Value
                        End If
                        tcls.icon = sIcon
                    Catch ex As Exception
                    End Try
                    tcls.Bereich = tab.desc
                    tcls.plcVar = sPathVar
                    tcls.Caption = sCaption
                    tcls.rastend = Rastend
                    ' plcOffset starts at -1 for every new entry.
                    tcls.plcOffset = -1
                    tcls.inp1 = sInp1
                    tcls.inp2 = sInp2
                    tcls.outp1 = sAd1
                    tcls.outp2 = sAd2
                    tcls.DisplBereich = DisplBereich
                    tcls.tab = tab.tab

                    If sName = "" Then
                        tcls.plcStatus = sPathVar
                    Else
                        tcls.plcStatus = sName
                    End If

                    Try
                        If sCaption <> "" Then
                            res.resName = "System"
                            res.resStr(sCaption, clsResourceKeys.cellText, True)
                        End If
                        If sInp1 <> "" Then
                            ' Inputs and outputs are split on "#", and only the second part is
                            ' registered as resource text. For example, "X#Start" registers
                            ' "Start". A value without "#" yields a single part and is skipped.
                            Dim sExtmp() As String = sInp1.Split("#"c)
                            If sExtmp.Count >= 2 Then
                                Try
                                    If sExtmp(1) <> "" Then
                                        res.resName = "System"
                                        res.resStr(sExtmp(1), clsResourceKeys.cellText, True)
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        End If

                        If sInp2 <> "" Then
                            Dim sExtmp() As String = sInp2.Split("#"c)
                            If sExtmp.Count >= 2 Then
                                Try
                                    If sExtmp(1) <> "" Then
                                        res.resName = "System"
                                        res.resStr(sExtmp(1), clsResourceKeys.cellText, True)
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        End If

                        If sAd1 <> "" Then
                            Dim sExtmp() As String = sAd1.Split("#"c)
                            If sExtmp.Count >= 2 Then
                                Try
                                    If sExtmp(1) <> "" Then
                                        res.resName = "System"
                                        res.resStr(sExtmp(1), clsResourceKeys.cellText, True)
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        End If

                        If sAd2 <> "" Then
                            Dim sExtmp() As String = sAd2.Split("#"c)
                            If sExtmp.Count >= 2 Then
                                Try
                                    If sExtmp(1) <> "" Then
                                        res.resName = "System"
                                        res.resStr(sExtmp(1), clsResourceKeys.cellText, True)
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                    ' overCap stays False if the count check itself throws, so the entry is then
                    ' added as if below the cap.
                    Dim overCap As Boolean = False
                    Try
                        ' The cap is checked after the row has been added and filled, so a row
                        ' over the cap stays in the table without a Cls object, but still gets
                        ' the VisibleVar check. With maxTreeEntrys = 100, adds happen while the
                        ' count is 0..99, so 100 entries get in. The message shows only while
                        ' maxHandMsgDone is still False.
                        If colHand.Count >= maxTreeEntrys Then
                            If Not maxHandMsgDone Then
                                cLog.msgBoxComm("Max count of manual variables reached !")
                                maxHandMsgDone = True
                            End If
                            overCap = True
                        End If
                    Catch ex As Exception
                    End Try

                    If Not overCap Then
                        Try
                            dr("Cls") = tcls
                        Catch ex As Exception
                        End Try

                        ' Either input alone is enough to mark the row and its tree node as having
                        ' input.
                        If sInp1 <> "" Or sInp2 <> "" Then
                            dr("Input") = "1"
                            Try
                                trNode.input = True
                            Catch ex As Exception
                            End Try
                        End If

                        ' colHand grows only here, and its count is what the cap above is compared
                        ' against.
                        colHand.Add(tcls)
                    End If

                End If
                Try
                    ' This check runs for every row, but a row without a caption has an empty
                    ' VisibleVar and is left unchanged. A variable listed in
                    ' fMain.colInvisibleVars replaces the rights with VisibleRightsNone.
                    If dr("VisibleVar").ToString <> "" Then
                        If fMain.colInvisibleVars.Contains(dr("VisibleVar").ToString) Then
                            dr("VisibleRights") = VisibleRightsNone
                        End If
                    End If
                Catch ex As Exception
                End Try

            Catch ex As Exception
            End Try


        Catch ex As Exception
            ' This handler catches failures not caught inside, such as adding the table, adding
            ' columns or selecting the row. Those failures end the call with a message and without
            ' a filled row.
            cBuild.msgBoxComm(ex, "Error addDataset addManTab")
        End Try


    End Sub
#End Region

End Module
