' Turns machine-parameter XML nodes into DataSet tables, one row per value, and registers each
' newly created table as a tree node in a keyed collection. addMaschRow is the entry point: a
' non-empty @TAB attribute sends the value to addMaschArray, which builds an array table;
' otherwise it goes into a flat table with a fixed column set for label, value, unit, limits,
' description, rights and drop-down. Both methods use the table name in tab.tab as the key in ds
' and col, create the table and tree node only on first use, and keep the written XmlNode in a
' Node column. Both clear the ByRef allGlobal flag when they create a table whose name lacks
' "Global.". Most steps sit in their own Try block, so a bad attribute or lookup skips only that
' step.
Imports System.Data
Imports System.Linq
Imports System.Xml

Partial Module modConnBuilder

#Region "Maschpars Build"


    ''' <summary>
    ''' Adds one value as a row to the table named tab.tab. val becomes Wert, index goes to the
    ''' index column, and nWrite is stored in Node. col and ds are shared across calls and collect
    ''' tables and tree nodes. allGlobal is only ever set to False here, so the caller still sees
    ''' True only if every table created in its calls had "Global." in the name.
    ''' </summary>
    Private Sub addMaschRow(ByVal val As Object, _
        ByVal sBez As String, _
        ByVal index As Integer, _
        ByVal nWrite As XmlNode, _
        ByVal fname As String, _
        ByRef col As Collection, _
        ByRef ds As DataSet, _
        ByVal tab As clsTab, _
        ByRef allGlobal As Boolean)

        Dim cla As clsBereichAnzeige = Nothing

        Try
            Dim vs As String = ""
            vs = tab.desc

            vs = getBereichText(tab.n, vs)
            If vs <> "" Then
                cla = New clsBereichAnzeige(vs)
            End If
        Catch ex As Exception

        End Try

        'Array ?

        Try
            ' A non-empty @TAB marks the value as an array element, so it goes to a separate array
            ' table instead of this flat table.
            Dim nVAr As XmlNode = tab.n.SelectSingleNode("@TAB")
            If Not nVAr Is Nothing Then
                Dim sBaseName As String = ""
                If nVAr.Value <> "" Then
                    ' Example: tab.tab "Axis" with @TAB "Motor" and @BASE "Drive" gives table
                    ' "Axis\Motor", a desc ending in "\Drive", and sNode "Drive". When @BASE is
                    ' missing or empty, "Motor" is used for both. These changes are made on tab
                    ' before the hand-off, so addMaschArray sees the extended path.
                    tab.tab &= "\" & nVAr.Value
                    sBaseName = nVAr.Value

                    nVAr = tab.n.SelectSingleNode("@BASE")

                    If Not nVAr Is Nothing Then
                        If nVAr.Value <> "" Then
                            sBaseName = nVAr.Value
                        End If
                    End If

                    tab.desc &= "\" & sBaseName
                    tab.sNode = sBaseName

                    'Index
                    nVAr = tab.n.SelectSingleNode("@index")
                    If Not nVAr Is Nothing Then
                        If nVAr.Value <> "" Then
                            Try
                                ' A non-numeric @index is ignored and tabRow keeps its previous
                                ' value, which addMaschArray then writes to Ident.
                                tab.tabRow = CInt(nVAr.Value)
                            Catch ex As Exception
                            End Try
                        End If
                    End If

                    'auf Array weiterleiten
                    addMaschArray(val, sBez, nWrite, fname, col, ds, tab, allGlobal)

                    ' Returning here keeps an array element from also being added as a flat row;
                    ' an empty @TAB falls through to the flat table below.
                    Exit Sub
                End If

            End If
        Catch ex As Exception

        End Try

        Try
            Dim dt As DataTable

            ' The table name keys both ds.Tables and col, so only the first value for a given
            ' tab.tab creates the table and tree node; later values just append rows.
            If Not ds.Tables.Contains(tab.tab) Then
                'Neue Tabelle anlegen
                dt = ds.Tables.Add(tab.tab)

                'Spalten anlegen
                dt.Columns.Add("index")
                dt.Columns.Add("Bezeichnung")
                dt.Columns.Add("Wert")
                dt.Columns.Add("Dim")
                dt.Columns.Add("Min")
                dt.Columns.Add("Max")
                dt.Columns.Add("Erklärung")
                ' DropDown holds a Dictionary and Node holds the XmlNode, so both are Object
                ' columns; VisibleRights is Int16, and the columns added without a type are
                ' String.
                dt.Columns.Add("DropDown", GetType(Object))
                dt.Columns.Add("VisibleRights", GetType(Int16))
                dt.Columns.Add("VisibleVar")
                dt.Columns.Add("LockedRights")
                dt.Columns.Add("VarType")
                dt.Columns.Add("Node", GetType(Object))

                'Im Tree abspeichern
                Dim cn As New clsTreeNode
                ' The tree node carries the DataSet, source node and table name, so the tree entry
                ' can find its table by name; Wert and the grid resource name set it apart from
                ' array tables, which use Value and set no grid resource name.
                cn.fname = fname
                cn.ds = ds
                cn.n = tab.n
                cn.tab = tab.tab
                cn.desc = tab.desc
                cn.Caption = New clsBereichAnzeige(tab.desc)
                cn.updateType = clsTreeNode.enumUpdateType.Wert
                cn.gridResName = "MaschdatEinheitprofil"

                'userrights
                Try
                    ' Rights are read from the parent of tab.n and apply to the whole table; the
                    ' per-row rights come from the attributes further down.
                    getRights(tab.n.ParentNode, cn.visibleRights, cn.lockedRights, cn.visibleVar)
                Catch ex As Exception

                End Try

                ' Tested only when a table is created, so rows added to an existing table never
                ' change allGlobal.
                If cn.tab.Contains("Global.") = False Then
                    allGlobal = False
                End If

                'Zusatzinfos
                Try
                    Dim picName As String = ""
                    ' PICTURE, ICON and WINDOWID also come from the parent node; a missing or
                    ' empty attribute gives an empty string, and a failing lookup leaves the field
                    ' unset.
                    Dim runNode As XmlNode = tab.n.ParentNode.SelectSingleNode("@PICTURE")
                    If Not runNode Is Nothing Then
                        If runNode.Value <> "" Then
                            picName = runNode.Value
                        End If
                    End If

                    cn.picture = picName
                Catch ex As Exception

                End Try

                'Zusatzinfos
                Try
                    Dim picName As String = ""
                    Dim runNode As XmlNode = tab.n.ParentNode.SelectSingleNode("@ICON")
                    If Not runNode Is Nothing Then
                        If runNode.Value <> "" Then
                            picName = runNode.Value
                        End If
                    End If

                    cn.icon = picName
                Catch ex As Exception

                End Try

                Try
                    Dim icoName As String = ""
                    Dim runNode As XmlNode = tab.n.ParentNode.SelectSingleNode("@WINDOWID")
                    If Not runNode Is Nothing Then
                        If runNode.Value <> "" Then
                            icoName = runNode.Value
                        End If
                    End If

                    cn.WindowID = icoName
                Catch ex As Exception

                End Try

                ' A key already in col is reported and not added again, so the table stays in ds
                ' without a tree node of its own.
                If col.Contains(tab.tab) Then
                    cBuild.msgBoxComm("Error add Dataset to Machinetree! Table " & tab.tab & " exists!")
                Else
                    col.Add(cn, tab.tab, Nothing, Nothing)
                End If

                Try
                    ' Progress text for the splash screen; a failure here is ignored so it cannot
                    ' stop the build.
                    splash.info = "Add Table: " & tab.desc & vbNewLine & "File: " & fname
                Catch ex As Exception

                End Try


            Else
                dt = ds.Tables.Item(tab.tab)
            End If

            'Neue Zeile anlegen
            Dim newRow As DataRow = dt.NewRow

            ' Defaults come first so each column has a value even when no attribute sets it; the
            ' string "0" is stored into the Int16 VisibleRights column.
            newRow("index") = index
            newRow("Bezeichnung") = ""
            newRow("Wert") = val
            newRow("Node") = nWrite
            newRow("Dim") = ""
            newRow("Min") = ""
            newRow("Max") = ""
            newRow("Erklärung") = ""
            newRow("VisibleRights") = "0"
            newRow("VisibleVar") = ""
            newRow("LockedRights") = ""
            newRow("DropDown") = Nothing


            Try
                If Not tab.n.Attributes Is Nothing Then

                    'Bezeichnung
                    For Each na As XmlAttribute In tab.n.Attributes
                        ' Attribute names are upper-cased and compared with upper-cased labels, so
                        ' matching ignores case. When both MaxValue and Max (or MinValue and Min)
                        ' are present, the attribute that comes later on the node wins.
                        Select Case na.Name.ToUpper
                            Case "DEFTEXT" 'auswerten
                                Try
                                    Dim txt As String = na.Value
                                    If txt <> "" Then
                                        modResource.res.resName = "System"
                                        modResource.res.resStr(txt, clsResourceKeys.cellText, True)
                                    End If
                                    ' An empty DEFTEXT skips the resource call but still sets the
                                    ' label to empty, which lets the getDefText fallback below
                                    ' take over.
                                    newRow("Bezeichnung") = txt
                                Catch ex As Exception

                                End Try
                            Case "DIM" 'auswerten
                                Try
                                    Dim txt As String = na.Value
                                    If txt <> "" Then
                                        modResource.res.resName = "System"
                                        modResource.res.resStr(txt, clsResourceKeys.cellText, True)
                                    End If
                                    newRow("Dim") = txt
                                Catch ex As Exception

                                End Try
                            Case ("MaxValue").ToUpper
                                newRow("Max") = na.Value
                            Case ("VarType").ToUpper
                                newRow("VarType") = na.Value
                            Case ("MinValue").ToUpper
                                newRow("Min") = na.Value
                            Case ("MAX").ToUpper
                                newRow("Max") = na.Value
                            Case ("MIN").ToUpper
                                newRow("Min") = na.Value
                            Case ("DESCRIPTION").ToUpper
                                Try
                                    Dim txt As String = na.Value
                                    If txt <> "" Then
                                        modResource.res.resName = "System"
                                        modResource.res.resStr(txt, clsResourceKeys.cellText, True)
                                    End If
                                    newRow("Erklärung") = txt
                                Catch ex As Exception

                                End Try
                            Case ("VISIBLEUSERRIGHTS").ToUpper
                                Try
                                    ' Only a positive value replaces the default 0. Zero or
                                    ' negative text leaves 0, and non-numeric text also leaves 0
                                    ' because the conversion error is caught.
                                    If CInt(na.Value.ToString) > 0 Then
                                        newRow("VisibleRights") = CInt(na.Value.ToString)
                                    End If
                                Catch ex As Exception

                                End Try
                            Case ("VISIBLEVAR").ToUpper
                                Try
                                    Dim sVar As String = na.Value
                                    Dim sVis As String = ""
                                    If sVar <> "" Then
                                        ' A leading % makes the name relative to the variable path
                                        ' of the written node, or of its parent when nWrite is not
                                        ' an element. Example: "%Enable" with path "Axis1" gives
                                        ' "Axis1.Enable", while a path of "." is cleared first and
                                        ' gives ".Enable". Names without % are stored as given.
                                        If sVar.StartsWith("%") = True Then
                                            sVar = sVar.Remove(0, 1)
                                            'Var erweitern
                                            If nWrite.NodeType <> XmlNodeType.Element Then
                                                sVis = modWatch.getVarName(nWrite.ParentNode, "", True)
                                            Else
                                                sVis = modWatch.getVarName(nWrite, "", True)
                                            End If
                                            If sVis = "." Then sVis = ""

                                            sVar = sVis & "." & sVar

                                        End If
                                        newRow("VisibleVar") = sVar
                                    End If
                                Catch ex As Exception

                                End Try
                            Case ("LOCKEDUSERRIGHTS").ToUpper
                                newRow("LockedRights") = na.Value
                            Case ("DROPDOWN").ToUpper
                                Try
                                    Dim sVar As String = na.Value
                                    Dim dropvars() As String
                                    Dim derg As New Dictionary(Of String, String)
                                    ' Example: "1=On#0=Off" gives {"1": "On", "0": "Off"}. Pieces
                                    ' without "=" or with an empty side are skipped, and in
                                    ' "a=b=c" only "a" and "b" are used.
                                    dropvars = sVar.Split(CType("#", Char))

                                    'Auswerten
                                    'Choose Value=Text#Value=Text
                                    'add list
                                    If dropvars.Count > 0 Then
                                        For Each s In dropvars
                                            Dim vals() As String
                                            vals = s.Split(CType("=", Char))
                                            If vals.Count >= 2 Then
                                                If vals(0) <> "" And vals(1) <> "" Then
                                                    ' A repeated value replaces the earlier text for
                                                    ' that value.
                                                    derg(vals(0)) = vals(1)

                                                    Try
                                                        modResource.res.resName = "System"
                                                        modResource.res.resStr(vals(1), clsResourceKeys.cellText)
                                                    Catch ex As Exception

                                                    End Try

                                                End If
                                            End If
                                        Next
                                    End If

                                    ' DropDown stays Nothing when no valid pair was found, never
                                    ' an empty dictionary.
                                    If derg.Keys.Count > 0 Then
                                        newRow("DropDown") = derg
                                    End If

                                Catch ex As Exception

                                End Try
                            Case ("Defvalue").ToUpper
                                Try
                                    ' The default replaces the passed value only when that value
                                    ' reads "0" or empty, so a non-zero value from the data is
                                    ' kept.
                                    If newRow("Wert").ToString = "0" Then
                                        newRow("Wert") = na.Value
                                    End If
                                    If newRow("Wert").ToString = "" Then
                                        newRow("Wert") = na.Value
                                    End If
                                Catch ex As Exception

                                End Try
                            Case "LCID-1036"
                                Try
                                    Dim vName As String = ""

                                    vName = na.Value
                                Catch ex As Exception
                                End Try
                            Case "LCID-1033"
                            Case Else

                        End Select
                    Next
                End If
            Catch ex As Exception
                ' An error outside the per-attribute Try blocks ends the loop early, but the row
                ' is still completed and added below.
                cBuild.msgBoxComm(ex, "Error addDataset")
            End Try
            Try
                ' When DEFTEXT supplied no label, getDefText on the same node is used, and its
                ' result is stored even if it is empty.
                If newRow("Bezeichnung").ToString = "" Then
                    Dim s As String = sBez
                    s = ""
                    s = getDefText(tab.n)
                    If s <> "" Then
                        modResource.res.resName = "System"
                        modResource.res.resStr(s, clsResourceKeys.cellText, True)
                    End If
                    newRow("Bezeichnung") = s
                End If
            Catch ex As Exception

            End Try
            'dropdown für Machpars und linoPars

            Try
                ' This runs after the attribute loop, so a variable listed in
                ' fMain.colInvisibleVars overrides any VISIBLEUSERRIGHTS value with
                ' VisibleRightsNone.
                If newRow("VisibleVar").ToString <> "" Then
                    If fMain.colInvisibleVars.Contains(newRow("VisibleVar").ToString) = True Then
                        newRow("VisibleRights") = VisibleRightsNone
                    End If
                End If
            Catch ex As Exception

            End Try

            'Zeile anhängen
            dt.Rows.Add(newRow)
        Catch ex As Exception
            ' A failure before Rows.Add means no row is added for this value, while a table and
            ' tree node created earlier in this call remain.
            cBuild.msgBoxComm(ex, "Error addDataset addMaschRow")
        End Try
    End Sub

    Private Sub addMaschArray(ByVal val As Object, _
       ByVal sBez As String, _
       ByVal nWrite As XmlNode, _
       ByVal fname As String, _
       ByRef col As Collection, _
       ByRef ds As DataSet, _
       ByVal tab As clsTab, _
       ByRef allGlobal As Boolean)

        Dim cla As clsBereichAnzeige = Nothing
        Dim sDescription As String = ""

        Try
            Dim vs As String = ""
            vs = tab.desc

            vs = getBereichText(tab.n, vs)
            If vs <> "" Then
                cla = New clsBereichAnzeige(vs)
            End If
        Catch ex As Exception

        End Try

        ' Registers a column caption under the System resources: getDefText of the node when it
        ' gives text, else sBez. When the text is exactly "Bezeichnung", sBez takes that value
        ' before the key is built from it.
        Try
            Dim s As String = ""
            s = getDefText(tab.n)
            If s = "" Then
                s = sBez

                modResource.res.resName = "System"
                modResource.res.addResourceVal(s, clsResourceKeys.columnText.ToString("", sBez), True)
            Else
                If s = "Bezeichnung" Then
                    sBez = s
                End If
                modResource.res.resName = "System"
                modResource.res.addResourceVal(s, clsResourceKeys.columnText.ToString("", sBez), True)
            End If

        Catch ex As Exception

        End Try

        Try
            Dim dt As DataTable
            ' Table and tree node are created by name as in addMaschRow, but the node is marked
            ' Value and gets no picture, icon, window ID or grid resource name.
            If Not ds.Tables.Contains(tab.tab) Then
                'Neue Tabelle anlegen
                dt = ds.Tables.Add(tab.tab)

                Dim cn As New clsTreeNode
                cn.fname = fname
                cn.ds = ds
                cn.n = tab.n
                cn.tab = tab.tab
                cn.desc = tab.desc
                cn.Caption = New clsBereichAnzeige(tab.desc)
                cn.updateType = clsTreeNode.enumUpdateType.Value

                Try
                    getRights(tab.n.ParentNode, cn.visibleRights, cn.lockedRights, cn.visibleVar)
                Catch ex As Exception

                End Try

                If cn.tab.Contains("Global.") = False Then
                    allGlobal = False
                End If

                If col.Contains(tab.tab) Then
                    cBuild.msgBoxComm("Error add Dataset to Machinetree! Table " & tab.tab & " exists!")
                Else
                    col.Add(cn, tab.tab, Nothing, Nothing)
                End If

                Try
                    splash.info = "Add Table: " & tab.desc & vbNewLine & "File: " & fname
                Catch ex As Exception

                End Try

            Else
                dt = ds.Tables.Item(tab.tab)
            End If

            'Columns
            If dt.Columns.Contains("Ident") = False Then
                dt.Columns.Add("Ident", GetType(Integer))
            End If
            If dt.Columns.Contains("Bezeichnung") = False Then
                dt.Columns.Add("Bezeichnung")
            End If
            If dt.Columns.Contains("Value") = False Then
                dt.Columns.Add("Value")
            End If
            If dt.Columns.Contains("Node") = False Then
                dt.Columns.Add("Node", GetType(Object))
            End If
            If dt.Columns.Contains("DropDown") = False Then
                dt.Columns.Add("DropDown", GetType(Object))
            End If

            'Daten
            Dim newRow As DataRow = dt.NewRow

            ' The row is attached before it is filled, so the assignments below go straight into
            ' the table. A later failure leaves a partly filled row in place.
            dt.Rows.Add(newRow)

            Try
                If Not tab.n.Attributes Is Nothing Then

                    ' Only DROPDOWN is read here, parsed the same Value=Text#Value=Text way as in
                    ' addMaschRow; the node's other attributes are ignored.
                    For Each na As XmlAttribute In tab.n.Attributes
                        Select Case na.Name.ToUpper
                            Case "DROPDOWN".ToUpper
                                Try
                                    Dim sVar As String = na.Value
                                    Dim dropvars() As String
                                    Dim derg As New Dictionary(Of String, String)
                                    sDescription = sVar
                                    dropvars = sVar.Split(CType("#", Char))

                                    'Auswerten
                                    'Choose Value=Text#Value=Text
                                    'add list
                                    If dropvars.Count > 0 Then
                                        For Each s In dropvars
                                            Dim vals() As String
                                            vals = s.Split(CType("=", Char))
                                            If vals.Count >= 2 Then
                                                If vals(0) <> "" And vals(1) <> "" Then
                                                    derg(vals(0)) = vals(1)

                                                    Try
                                                        modResource.res.resName = "System"
                                                        modResource.res.resStr(vals(1), clsResourceKeys.cellText)
                                                    Catch ex As Exception

                                                    End Try

                                                End If
                                            End If
                                        Next
                                    End If

                                    If derg.Keys.Count > 0 Then
                                        newRow("DropDown") = derg
                                    End If

                                Catch ex As Exception

                                End Try
                            Case Else

                        End Select
                    Next
                End If
            Catch ex As Exception
                cBuild.msgBoxComm(ex, "Error addDataset")
            End Try

            ' The label is the base name, and a non-empty label is passed to resStr under System
            ' after the row is filled.
            newRow("Bezeichnung") = tab.sNode
            newRow("Value") = val
            newRow("Ident") = tab.tabRow
            newRow("Node") = nWrite
            sDescription = newRow("Bezeichnung").ToString
            If sDescription <> "" Then
                modResource.res.resName = "System"
                modResource.res.resStr(sDescription, clsResourceKeys.cellText, True)
            End If

        Catch ex As Exception
            ' Errors in table setup or row filling are reported here; a row already attached at
            ' that point stays in the table.
            cBuild.msgBoxComm(ex, "Error addDataset addMaschTab")
        End Try


    End Sub

#End Region


End Module
