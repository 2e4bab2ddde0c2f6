' Collects the names of root symbols whose data reaches the starting properties by walking the
' type graph upward. addAllRootSubs seeds from colProperty and calls addRootSub on each item.
' addRootSub puts every non-pointer symbol of the item's decoration into colRoot. It then follows
' derived types (DataType/Type) and containing types (DataType/SubItem/Type) to their decorations,
' which form the next generation. Generations alternate between two collections until one is empty
' or the pass cap is hit. nSym, nTypes, colRoot and colProperty must be set first, and errors are
' shown through msgBoxComm rather than thrown.
Imports System.Xml
Friend Class clsGetRootNames
    ' result from systemTpy
    Friend nSym As XmlNode
    ''' <summary>
    ''' Its DataType children are matched by decoration, both on their own Type and on their
    ''' SubItem/Type.
    ''' </summary>
    Friend nTypes As XmlNode

    ' action result
    Friend colRoot As Collection

    ''' <summary>
    ''' Set to 1 only when addAllRootSubs passes its round cap, and never reset here.
    ''' </summary>
    Friend scannErr As Integer

    ''' <summary>
    ''' Starting items; the Deco of each clsTpyData seeds the first generation.
    ''' </summary>
    Friend colProperty As Collection

    ' ****************************************************
    ' process action to get rootsubs
    '       using properties and decos
    '       rootsubs = own ( rootname + rootsub)

    ' ****************************************************
    ' get all root subs and junk information
    Friend debugMode As Boolean = False
    ''' <summary>
    ''' Receives trace lines whenever debugMode is True, so it must exist before debugMode is turned
    ''' on.
    ''' </summary>
    Friend sBD As System.Text.StringBuilder

    ''' <summary>
    ''' Each pass turns one generation of decorations into the next, so colRoot gains symbols one
    ''' type level higher per pass. Duplicates are removed only inside a single generation, so a
    ''' type reached again later is processed again.
    ''' </summary>
    Friend Sub addAllRootSubs()
        Dim colS1 As Collection
        Dim colS2 As Collection
        Dim itC As clsTpyData
        Dim itCs1 As clsTpyData
        Dim itCs2 As clsTpyData
        Dim i1 As Integer = 0

        Try
            If colProperty.Count = 0 Then
                Exit Sub
            End If

            ' init
            colS1 = New Collection
            ' add subitems with 
            For Each itC In colProperty
                ' colRoot is filled as a side effect of each addRootSub call; the collections only
                ' carry decorations forward.
                addRootSub(itC, colS1, True)
            Next
            Do
                If colS1.Count = 0 Then
                    Exit Sub
                End If
                ' i1 counts rounds of two passes each, so the cap below fires when i1 reaches 501,
                ' after 1002 passes beyond the seed.
                i1 = i1 + 1

                colS2 = New Collection
                For Each itCs1 In colS1
                    '    Reverse check if there is a rootname for this data
                    addRootSub(itCs1, colS2, True)
                Next
                If colS2.Count = 0 Then
                    Exit Sub
                End If

                ' A new collection is required, because reusing the old one would keep its keys,
                ' Contains would skip those items, and the emptiness test might never see zero.
                colS1 = New Collection
                For Each itCs2 In colS2
                    '    Reverse check if there is a rootname for this data
                    addRootSub(itCs2, colS1, True)
                Next
                If colS1.Count = 0 Then
                    Exit Sub
                End If

                If i1 > 500 Then
                    scannErr = 1
                    msgBoxComm("Error addAllRootSubs. Root Symbol not found !")

                    Exit Sub
                End If
            Loop


        Catch ex As Exception
            msgBoxComm("Error addAllRootSubs !" & vbCrLf & ex.ToString)

        End Try
    End Sub
    ' add records which can be processed for root names
    Friend Sub addRootSub(ByVal itC As clsTpyData, ByRef colSubItems As Collection, Optional ByVal first As Boolean = False)
        ' Adds to colSubItems one clsTpyData per decoration reached from itC, and records symbols
        ' along the way.
        Dim n As XmlNodeList
        Dim nSymType As XmlNode
        Dim it As XmlNode
        Dim itRed As XmlNode
        Dim r As String

        Try
            nSymType = Nothing
            n = Nothing
            r = ""

            ' Reverse check if there is a rootname for this data
            insSymbolDeco(itC)

            ' addDataTypeType may overwrite itC.Deco, so it is restored before the member
            ' query below.
            Dim sDeco As String = itC.Deco
            addDataTypeType(itC, colSubItems)
            itC.Deco = sDeco

            ' synchronize root list and root sublist
            n = nTypes.SelectNodes("DataType/SubItem/Type[@Decoration='" & itC.Deco & "']")
            Try
                For Each it In n
                    Try
                        If debugMode Then
                            ' In debug mode the name grows into a dotted path: name "P", type text
                            ' "INT" and member "nX" give "P.INT(nX)", and new items inherit it.
                            r = itC.name & "." & it.InnerText & "(" & it.ParentNode.SelectSingleNode("Name").InnerText & ")"
                            itC.name = r
                        End If
                        ' Climbs from Type through SubItem to the owning DataType. Without such an
                        ' ancestor, ParentNode ends as Nothing and the member-level Catch reports
                        ' the error.
                        Do
                            If it.Name = "DataType" Then
                                Exit Do
                            End If
                            it = it.ParentNode
                        Loop
                        ' A missing Name or Decoration throws below, and the Catch clears Deco, so
                        ' the later symbol lookup returns False.
                        itRed = it.SelectSingleNode("Name")
                        Try
                            ' reduced pop dec to find root
                            itC.Deco = itRed.SelectSingleNode("@Decoration").Value
                            Try
                                ' Reverse check if there is a rootname for this data
                                sDeco = itC.Deco
                                addDataTypeType(itC, colSubItems)
                                itC.Deco = sDeco
                                ' Keyed by decoration, so each container enters this generation
                                ' once. itC itself is mutated, and after the loop its Deco holds
                                ' the last container's decoration.
                                If Not colSubItems.Contains(itC.Deco) Then
                                    Dim itcN As clsTpyData
                                    itcN = New clsTpyData
                                    itcN.Deco = itC.Deco
                                    itcN.name = itC.name
                                    If debugMode Then
                                        sBD.AppendLine(" Reverse Root: " & itcN.name)
                                    End If
                                    colSubItems.Add(itcN, itC.Deco)

                                End If

                                ' Registers the container's non-pointer symbols in colRoot.
                                If Not insSymbolDeco(itC) Then
                                    If Not colSubItems.Contains(itC.Deco) Then
                                        Dim itcN As clsTpyData
                                        itcN = New clsTpyData
                                        itcN.Deco = itC.Deco
                                        itcN.name = itC.name
                                        If debugMode Then
                                            sBD.AppendLine(" Reverse Root: " & itcN.name)
                                        End If
                                        colSubItems.Add(itcN, itC.Deco)

                                    End If


                                Else

                                End If
                            Catch ex As Exception

                            End Try
                        Catch ex As Exception
                            itC.Deco = ""
                        End Try
                    Catch ex As Exception
                        msgBoxComm("Error addRootSub Deco:" & itC.Deco & vbCrLf & ex.ToString)

                    End Try
                Next
            Catch ex As Exception
                msgBoxComm("Error addRootSub Deco:" & itC.Deco & vbCrLf & ex.ToString)

            End Try

        Catch ex As Exception
            msgBoxComm("Error addRootSub Deco:" & itC.Deco & vbCrLf & ex.ToString)

        End Try
    End Sub

    ' ************************************
    ' handle symbols

    ' add symbol deco if the last child was found
    '    find the symbolname
    Private Function insSymbolDeco(ByVal itC As clsTpyData) As Boolean
        ' Returns True when any symbol's Type carries itC's decoration, even a pointer. Only
        ' non-pointer symbols are added to colRoot, keyed by their own name, so each name is kept
        ' once. An empty decoration returns False without querying.
        insSymbolDeco = False
        Try
            ' get all symbols-types using the porperty/dec
            Dim nt As XmlNodeList = Nothing
            If itC.Deco = "" Then
                Exit Function
            End If
            nt = nSym.SelectNodes("Symbol/Type[@Decoration='" & itC.Deco & "']")
            If nt IsNot Nothing Then
                For Each it In nt
                    Try
                        Dim ns, nt2 As XmlNode
                        Dim ptr As Short = 0
                        ns = it.ParentNode.SelectSingleNode("Name")
                        ' nt2 is the symbol's first Type child, which is the matched element when
                        ' the symbol has a single Type.
                        nt2 = it.ParentNode.SelectSingleNode("Type")
                        Try
                            Dim ns1 As XmlNode
                            ns1 = nt2.SelectSingleNode("@Pointer")
                            If ns1 IsNot Nothing Then
                                ' The Pointer text is converted to Short, and text that cannot
                                ' convert counts as 0. Pointer="1" gives ptr 1: the result is
                                ' True, but the name is not added.
                                ptr = ns1.InnerText
                            End If
                        Catch ex As Exception
                            ptr = 0
                        End Try
                        ' stop if symbolname points to a pointer instead to variable
                        insSymbolDeco = True
                        If ptr = 0 Then
                            '  this was not used so far
                            If Not colRoot.Contains(ns.InnerText) Then
                                If debugMode Then
                                    sBD.AppendLine(" Reverse Rootbase: " & itC.name & "." & ns.InnerText)
                                End If
                                colRoot.Add(ns.InnerText, ns.InnerText)

                            End If

                        End If

                    Catch ex As Exception
                        msgBoxComm("Symbolname not found for Decoration:" & itC.Deco & vbCrLf & ex.ToString)
                    End Try
                Next
            End If

        Catch ex As Exception
            msgBoxComm("Symbolname not found for Decoration:" & itC.Deco & vbCrLf & ex.ToString)

        End Try
    End Function

    ' add data type type if the last child was found
    Friend Function addDataTypeType(ByVal itC As clsTpyData, ByVal col As Collection) As Boolean
        ' Follows types built on itC's type. Each DataType whose own Type carries the decoration
        ' adds its Name's decoration to col and its symbols to colRoot. Returns True once any
        ' match yields a decorated Name. itC.Deco is overwritten on every match, which is why
        ' addRootSub saves and restores it.
        addDataTypeType = False
        Dim nt As XmlNodeList
        Dim nTypeName As XmlNode
        Dim ns As String

        Try
            nTypeName = Nothing
            ns = ""
            ' get all data-types part of a data type specified by the decoration
            nt = nTypes.SelectNodes("DataType/Type[@Decoration='" & itC.Deco & "']")
            Try
                For Each it In nt
                    Try

                        Try
                            nTypeName = it.parentnode.SelectSingleNode("Name")
                            If nTypeName IsNot Nothing Then
                                If debugMode Then
                                    ' Debug path example: name "P", base type text "DINT" and
                                    ' derived type "T_X" give "P.DINT(T_X)".
                                    ns = itC.name & "." & it.InnerText & "(" & nTypeName.InnerText & ")"
                                    itC.name = ns
                                End If
                                itC.Deco = nTypeName.SelectSingleNode("@Decoration").Value
                                addDataTypeType = True
                                ' Records the derived type's symbols in colRoot; the result does
                                ' not change what follows.
                                If Not insSymbolDeco(itC) Then
                                End If
                                If Not col.Contains(itC.Deco) Then
                                    Dim itcN As clsTpyData
                                    itcN = New clsTpyData
                                    itcN.Deco = itC.Deco
                                    itcN.name = itC.name
                                    If debugMode Then
                                        sBD.AppendLine(" Reverse Root: " & itcN.name)
                                    End If
                                    col.Add(itcN, itC.Deco)
                                End If

                                Try

                                Catch ex As Exception
                                    msgBoxComm("Error addRootTypes Deco:" & itC.Deco & vbCrLf & ex.ToString)
                                End Try
                            End If

                        Catch ex As Exception
                            ' A Name without a Decoration attribute throws above. Deco is cleared,
                            ' and the next matched DataType is still tried.
                            itC.Deco = ""
                        End Try



                    Catch ex As Exception

                        msgBoxComm("Error addRootTypes Deco:" & itC.Deco & vbCrLf & ex.ToString)

                    End Try
                Next
            Catch ex As Exception

                msgBoxComm("Error addRootTypes Deco:" & itC.Deco & vbCrLf & ex.ToString)
            End Try
        Catch ex As Exception

            msgBoxComm("Error addRootTypes Deco:" & itC.Deco & vbCrLf & ex.ToString)
        End Try

    End Function


End Class
