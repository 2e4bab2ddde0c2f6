' Reads settings from the attributes of XML nodes and routes each node into region-specific
' dataset tables. The read helpers match attribute names case-insensitively. They turn values that
' start with "%" into variable paths built from modWatch.getVarName and hand results back through
' ByRef parameters or the return value. Exceptions are swallowed, so defaults or earlier values
' stay in place. addDataset finds the tab for a node's parent, caches it in module-level fields
' across calls, builds the variable name with an optional index suffix, and passes the node to the
' matching add routine for its region.
Imports System.Xml
Partial Module modConnBuilder

    ''' <summary>
    ''' Parent of the node last passed to addDataset, compared by reference so that siblings
    ''' processed one after another reuse the cached tab instead of resolving it again.
    ''' </summary>
    Dim oldParentNode As XmlNode
    ''' <summary>
    ''' Cached copy of the tab resolved for oldParentNode; it is cloned again on each reuse so
    ''' per-node changes such as tab.n never alter the cache.
    ''' </summary>
    Dim lastTab As clsTab

#Region "Read Variables"
    ''' <summary>
    ''' Fills the status, input/variable and output references of a node from its attributes. The
    ''' outputs are not cleared first, so an attribute that is absent or fails leaves the caller's
    ''' value untouched.
    ''' </summary>
    Private Function getManVars(ByVal n As XmlNode, ByRef stat As String, ByRef var1 As String, ByRef var2 As String, ByRef outp1 As String, ByRef outp2 As String) As Integer

        ' index is never assigned after this, so the function returns 0; the useful results come
        ' back through the ByRef parameters.
        Dim index As Integer = 0
        Dim val As String = ""
        Dim varname As String = ""

        Try
            ' XmlNode.Attributes is Nothing for non-element nodes, in which case every output
            ' keeps its incoming value.
            If Not n.Attributes Is Nothing Then
                For Each attribute As XmlAttribute In n.Attributes
                    Select Case attribute.Name.ToUpper

                        Case "STATUS"
                            Try
                                val = attribute.Value.ToString
                                ' A leading "%" marks a path relative to the node. For example,
                                ' STATUS="%Run" becomes the getVarName prefix followed by ".Run",
                                ' while a value without "%" is copied literally.
                                If val.StartsWith("%") Then
                                    val = val.Remove(0, 1)
                                    varname = modWatch.getVarName(n, "", True)
                                    ' getVarName returning "." is treated as no prefix, so the
                                    ' path does not start with a doubled dot.
                                    If varname = "." Then varname = ""
                                    ' The original value was "%%". On a node named Motor with an
                                    ' empty prefix, this yields "Status.Motor".
                                    If val = "%" Then
                                        val = varname & "Status." & n.Name
                                    Else
                                        val = varname & "." & val
                                    End If
                                End If
                                stat = val
                            Catch ex As Exception
                            End Try

                        Case "OUTPUT1"
                            Try
                                val = attribute.Value.ToString
                                If val.StartsWith("%") Then
                                    val = val.Remove(0, 1)
                                    varname = modWatch.getVarName(n, "", True)
                                    If varname = "." Then varname = ""
                                    If val = "%" Then
                                        val = varname & "Output1." & n.Name
                                    Else
                                        val = varname & "." & val
                                    End If
                                End If
                                outp1 = val
                            Catch ex As Exception
                            End Try

                        Case "OUTPUT2"
                            Try
                                val = attribute.Value.ToString
                                If val.StartsWith("%") Then
                                    val = val.Remove(0, 1)
                                    varname = modWatch.getVarName(n, "", True)
                                    If varname = "." Then varname = ""
                                    If val = "%" Then
                                        val = varname & "Output2." & n.Name
                                    Else
                                        val = varname & "." & val
                                    End If
                                End If
                                outp2 = val
                            Catch ex As Exception
                            End Try

                        ' INPUT1 and VAR1 both write var1, so if a node carries both, whichever
                        ' comes later in attribute order wins.
                        Case "INPUT1"
                            Try
                                val = attribute.Value.ToString
                                If val.StartsWith("%") Then
                                    val = val.Remove(0, 1)
                                    varname = modWatch.getVarName(n, "", True)
                                    If varname = "." Then varname = ""
                                    If val = "%" Then
                                        val = varname & "Input1." & n.Name
                                    Else
                                        val = varname & "." & val
                                    End If
                                End If
                                var1 = val
                            Catch ex As Exception
                            End Try

                        Case "VAR1"
                            Try
                                val = attribute.Value.ToString
                                If val.StartsWith("%") Then
                                    val = val.Remove(0, 1)
                                    varname = modWatch.getVarName(n, "", True)
                                    If varname = "." Then varname = ""
                                    If val = "%" Then
                                        val = varname & "Var1." & n.Name
                                    Else
                                        val = varname & "." & val
                                    End If
                                End If
                                var1 = val
                            Catch ex As Exception
                            End Try

                        Case "VAR2"
                            Try
                                val = attribute.Value.ToString
                                If val.StartsWith("%") Then
                                    val = val.Remove(0, 1)
                                    varname = modWatch.getVarName(n, "", True)
                                    If varname = "." Then varname = ""
                                    If val = "%" Then
                                        val = varname & "Var2." & n.Name
                                    Else
                                        val = varname & "." & val
                                    End If
                                End If
                                var2 = val
                            Catch ex As Exception
                            End Try

                        ' INPUT2 shares var2 with VAR2, so the later of the two in attribute order
                        ' decides the result.
                        Case "INPUT2"
                            Try
                                val = attribute.Value.ToString
                                If val.StartsWith("%") Then
                                    val = val.Remove(0, 1)
                                    varname = modWatch.getVarName(n, "", True)
                                    If varname = "." Then varname = ""
                                    If val = "%" Then
                                        val = varname & "Input2." & n.Name
                                    Else
                                        val = varname & "." & val
                                    End If
                                End If
                                var2 = val
                            Catch ex As Exception
                            End Try

                    End Select
                Next
            End If
        Catch ex As Exception
        End Try

        Return index

    End Function

    Private Function getMsgId(ByVal n As XmlNode) As Integer

        ' -1 is returned when the node has no MSGID attribute.
        Dim msgid As Integer = -1

        Try
            If Not n.Attributes Is Nothing Then
                For Each attribute As XmlAttribute In n.Attributes
                    Select Case attribute.Name.ToUpper
                        Case "MSGID"
                            ' Implicit string-to-Integer conversion; a non-numeric value throws,
                            ' the outer Catch ends the loop, and msgid keeps its previous value.
                            msgid = attribute.Value
                    End Select
                Next
            End If
        Catch ex As Exception
        End Try

        Return msgid

    End Function

    ''' <summary>
    ''' Returns the RASTEND attribute text unchanged, or "" when the node has none.
    ''' </summary>
    Private Function getRastendText(ByVal n As XmlNode) As String

        Dim txt As String = ""

        Try
            If Not n.Attributes Is Nothing Then
                For Each attribute As XmlAttribute In n.Attributes
                    Select Case attribute.Name.ToUpper
                        Case "RASTEND"
                            txt = attribute.Value
                    End Select
                Next
            End If
        Catch ex As Exception
        End Try

        Return txt

    End Function

    ''' <summary>
    ''' Reduces the AREA attribute to its last path segment, accepting both separators. For example,
    ''' "Plant\Line/Area3" becomes "\Area3".
    ''' </summary>
    Private Function getManArea(ByVal n As XmlNode) As String

        Dim txt As String = ""
        Dim tmp() As String
        Dim res As String

        Try
            If Not n.Attributes Is Nothing Then
                For Each attribute As XmlAttribute In n.Attributes
                    Select Case attribute.Name.ToUpper
                        Case "AREA"
                            ' The backslash split runs first and the slash split works on its last
                            ' piece, so mixed separators in either order leave only the final
                            ' segment.
                            tmp = attribute.Value.Split("\")
                            res = tmp(tmp.GetUpperBound(0))
                            tmp = res.Split("/")
                            res = tmp(tmp.GetUpperBound(0))
                            ' A value ending in a separator gives an empty last segment, which
                            ' stays "" instead of becoming a lone backslash.
                            If res <> "" Then res = "\" & res
                            txt = res
                    End Select
                Next
            End If
        Catch ex As Exception
        End Try

        Return txt

    End Function

    ''' <summary>
    ''' Returns the node name and reports the visibility rights, lock rights and visibility variable
    ''' through ByRef parameters.
    ''' </summary>
    Private Function getRights(ByVal n As XmlNode, ByRef visibleRights As String, ByRef lockedRights As String, ByRef visibleVar As String) As String

        Dim txt As String = n.Name

        Try
            ' Outputs are cleared before the scan, unlike in getManVars, so a missing attribute
            ' always reports "".
            visibleRights = ""
            lockedRights = ""
            visibleVar = ""
            If Not n.Attributes Is Nothing Then
                For Each attribute As XmlAttribute In n.Attributes
                    Select Case attribute.Name.ToUpper
                        Case "VISIBLEUSERRIGHTS"
                            visibleRights = attribute.Value
                        Case "LOCKEDUSERRIGHTS"
                            lockedRights = attribute.Value
                        Case "VISIBLEVAR"
                            visibleVar = attribute.Value
                            If visibleVar <> "" Then
                                ' Only one leading "%" is removed, and the rest is appended after
                                ' the node's variable prefix. For example, "%Enable" becomes the
                                ' prefix followed by ".Enable".
                                If visibleVar.StartsWith("%") Then
                                    visibleVar = visibleVar.Remove(0, 1)
                                    Dim varname As String = modWatch.getVarName(n, "", False)
                                    If varname = "." Then varname = ""
                                    visibleVar = varname & "." & visibleVar
                                End If
                            End If
                    End Select
                Next
            End If
        Catch ex As Exception
        End Try

        Return txt

    End Function

    ''' <summary>
    ''' Returns the node name and reports the declared TypeCode from the VARTYPE attribute through
    ''' the ByRef parameter.
    ''' </summary>
    Private Function getVarType(ByVal n As XmlNode, ByRef type As TypeCode) As String

        Dim txt As String = n.Name

        Try
            ' DBNull is the value for a node without a VARTYPE attribute or whose value cannot be
            ' converted.
            type = TypeCode.DBNull
            If Not n.Attributes Is Nothing Then
                For Each attribute As XmlAttribute In n.Attributes
                    Select Case attribute.Name.ToUpper
                        Case "VARTYPE"
                            Try
                                ' The number is the TypeCode value; for example, VARTYPE="9" gives
                                ' TypeCode.Int32. A conversion failure is caught here, so later
                                ' attributes are still read.
                                type = CInt(attribute.Value)
                            Catch ex As Exception
                            End Try
                    End Select
                Next
            End If
        Catch ex As Exception
        End Try

        Return txt

    End Function
#End Region

#Region "Add Datasets"

    ''' <summary>
    ''' Adds one node's value to the dataset for its region. It resolves the tab from the parent
    ''' node, derives the variable name, then hands off to the region's add routine.
    ''' </summary>
    Private Sub addDataset(ByVal fname As String, ByRef col As Collection, ByRef ds As DataSet, ByVal region As clsConnBuilder.enumRegion, ByRef n As XmlNode, ByVal val As Object, ByRef nWrite As XmlNode, ByVal index As Integer, ByRef allGlobal As Boolean)

        Dim varname As String
        Dim tab As clsTab = Nothing
        Dim i As Integer = -1

        ' A reference match with the previous parent reuses the cached tab; any other parent calls
        ' getTabName and refreshes both cache fields.
        If oldParentNode Is n.ParentNode Then
            tab = lastTab.clone
        Else
            getTabName(region, n.ParentNode, tab)
            lastTab = tab.clone
        End If
        oldParentNode = n.ParentNode

        varname = n.Name
        Try
            Try
                ' The attribute indexer matches the name "index" case-sensitively, unlike the read
                ' helpers. For example, index="3" on node Speed gives varname "Speed[3]" and i =
                ' 3.
                If n.Attributes("index") Is Nothing Then
                    varname = n.Name
                    i = -1
                Else
                    i = CInt(n.Attributes("index").Value)
                    varname = n.Name & "[" & i & "]"
                End If
            Catch ex As Exception
                varname = n.Name
                i = -1
            End Try
        Catch ex As Exception
        End Try
        ' Set on the clone only, so the cached tab never keeps a reference to a specific node.
        tab.n = n

        ' Regions not listed below add nothing.
        Select Case region
            Case clsConnBuilder.enumRegion.Maschdat
                ' A non-negative tabRow sends the value to addMaschTab; otherwise it goes row-wise
                ' through addMaschRow.
                If tab.tabRow >= 0 Then
                    addMaschTab(val, varname, nWrite, fname, col, ds, tab, allGlobal)
                Else
                    ' Maschdat passes the caller's index, while Maschkonst passes the value parsed
                    ' from the node's own index attribute.
                    addMaschRow(val, varname, index, nWrite, fname, col, ds, tab, allGlobal)
                End If
            Case clsConnBuilder.enumRegion.Maschkonst
                If tab.tabRow >= 0 Then
                    addMaschTab(val, varname, nWrite, fname, col, ds, tab, allGlobal)
                Else
                    addMaschRow(val, varname, i, nWrite, fname, col, ds, tab, allGlobal)
                End If
            Case clsConnBuilder.enumRegion.SPSFehler
                ' Message rows take the caller's index rather than the node attribute.
                addMsgTab(val, varname, index, nWrite, fname, col, ds, tab, allGlobal)
            Case clsConnBuilder.enumRegion.SPSHand
                addManTab(val, varname, nWrite, fname, col, ds, tab, allGlobal)
            Case clsConnBuilder.enumRegion.SPSTexte
                addLocTab(val, varname, nWrite, fname, col, ds, tab, allGlobal)
            Case clsConnBuilder.enumRegion.Watch
                addWatchTab(val, varname, nWrite, fname, col, ds, tab, allGlobal)
        End Select

    End Sub

#End Region

End Module
