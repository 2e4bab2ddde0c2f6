' Scans the child nodes of a type-list XML node and collects each type entry and sub-item whose
' DataType property equals a requested value, together with any PresetDef definitions met along
' the way. findProps walks each type's own Properties/Property list, then each SubItem's list. It
' builds a clsTpyData per match and hands each PresetDef property to setPresetDefs, which keeps
' one definition per upper-cased Value key. Parse errors inside a type are reported through
' msgBoxComm, and scanning goes on with the next type.
Imports System.Xml
Public Module modTpy

    ''' <summary>
    ''' prop must already be upper case because the compared Value text is upper-cased. hasPropertys
    ''' is only ever set to True here, so the caller's starting value survives when nothing matches.
    ''' </summary>
    Friend Sub findProps(ByVal nTypes As XmlNode, ByVal prop As String, ByRef colProperty As Collection, ByRef hasPropertys As Boolean, ByRef colPresetDefs As Collection)
        Dim name As String = ""
        Dim id As String = ""
        Dim dec As String = ""
        Dim nnName As XmlNode = Nothing
        Dim nnType As XmlNode = Nothing


        ' colProperty is replaced on every call, so earlier results are dropped, while
        ' colPresetDefs is kept and added to.
        colProperty = New Collection

        Try
            For Each n As XmlNode In nTypes.ChildNodes
                Try
                    nnName = n.SelectSingleNode("Name")
                    nnType = n.SelectSingleNode("Type")
                Catch ex As Exception
                    msgBoxComm(ex.ToString)
                End Try
                Try
                    ' If the type has no Name element, nnName is Nothing and the exception from
                    ' this line leaves dec empty.
                    Dim nnAtt As XmlNode = nnName.SelectSingleNode("@Decoration")
                    If nnAtt IsNot Nothing Then
                        dec = nnAtt.InnerText
                    Else
                        dec = ""
                    End If
                Catch ex As Exception
                    dec = ""
                End Try


                Try
                    'Parse Properties
                    Try

                        For Each nProp As XmlNode In n.SelectNodes("Properties/Property")
                            Dim nName As XmlNode = nProp.SelectSingleNode("Name")
                            ' Property names match ignoring case and surrounding blanks. A Value
                            ' of 'alarm' with prop 'ALARM' gives a record whose prop is 'ALARM'
                            ' and whose subName is empty.
                            If nName.InnerText.ToUpper.Trim = "DATATYPE" Then
                                Dim tpyProp As clsTpyData = Nothing
                                Dim nVal As XmlNode = nProp.SelectSingleNode("Value")
                                Dim nDesc As XmlNode = nProp.SelectSingleNode("Desc")
                                If nVal IsNot Nothing Then
                                    If nVal.InnerText.ToUpper = prop Then

                                        tpyProp = New clsTpyData
                                        tpyProp.name = nnName.InnerText
                                        tpyProp.prop = nVal.InnerText.ToUpper.Trim
                                        tpyProp.subName = ""
                                        ' A type-level match stores the type's Name element,
                                        ' whereas a sub-item match stores the SubItem node itself.
                                        tpyProp.node = nnName
                                        tpyProp.Deco = dec
                                        If nDesc IsNot Nothing Then
                                            tpyProp.propDesc = nDesc.InnerText.Trim
                                        End If
                                        colProperty.Add(tpyProp)
                                        hasPropertys = True
                                    End If

                                End If


                            End If

                            If nName.InnerText.ToUpper.Trim = "PRESETDEF" Then
                                Try
                                    setPresetDefs(nProp, colPresetDefs)
                                Catch ex As Exception

                                End Try

                            End If
                        Next
                    Catch ex As Exception
                        msgBoxComm(ex.ToString)
                    End Try

                Catch ex As Exception
                    msgBoxComm(ex.ToString)
                End Try

                Try
                    For Each nSub As XmlNode In n.SelectNodes("SubItem")
                        Try


                            'SubItem
                            For Each nProp As XmlNode In nSub.SelectNodes("Properties/Property")
                                Dim nName As XmlNode = nProp.SelectSingleNode("Name")
                                If nName.InnerText.ToUpper.Trim = "DATATYPE" Then
                                    Dim nVal As XmlNode = nProp.SelectSingleNode("Value")
                                    Dim nDesc As XmlNode = nProp.SelectSingleNode("Desc")
                                    Dim tpyProp As clsTpyData = Nothing
                                    If nVal IsNot Nothing Then
                                        ' Here the Value is also trimmed before comparing.
                                        If nVal.InnerText.ToUpper.Trim = prop Then


                                            tpyProp = New clsTpyData
                                            tpyProp.name = nnName.InnerText
                                            tpyProp.prop = nVal.InnerText.ToUpper.Trim
                                            ' The record keeps the parent type's name in name and
                                            ' the sub-item's Name in subName. A SubItem without
                                            ' Name throws, which is reported, and scanning moves
                                            ' on to the next SubItem.
                                            tpyProp.subName = nSub.SelectSingleNode("Name").InnerText
                                            tpyProp.node = nSub
                                            If nDesc IsNot Nothing Then
                                                tpyProp.propDesc = nDesc.InnerText.Trim
                                            End If
                                            tpyProp.Deco = dec
                                            colProperty.Add(tpyProp)
                                            hasPropertys = True
                                        End If
                                    End If


                                End If
                                If nName.InnerText.ToUpper.Trim = "PRESETDEF" Then
                                    Try
                                        setPresetDefs(nProp, colPresetDefs)
                                    Catch ex As Exception

                                    End Try

                                End If
                            Next
                        Catch ex As Exception
                            msgBoxComm(ex.ToString)
                        End Try

                    Next
                Catch ex As Exception
                    msgBoxComm(ex.ToString)
                End Try


                '<Property>
                '<Name>PresetDef</Name>
                '<Value>DEFINPUTMESSAGE</Value>
                '<Desc>#BOOL_READ</Desc>
                '</Property>


            Next

        Catch ex As Exception
            msgBoxComm(ex.ToString)
        End Try


    End Sub

    ''' <summary>
    ''' Stores one PresetDef property as a clsTpyData keyed by its upper-cased, trimmed Value, with
    ''' the Desc text split at colons into prop and propDesc. A property lacking Value or Desc is
    ''' ignored, and any error, such as a Nothing collection, is swallowed.
    ''' </summary>
    Friend Sub setPresetDefs(ByVal nProp As XmlNode, ByRef colPresetDefs As Collection)
        Try


            Dim vNode As XmlNode = nProp.SelectSingleNode("Value")
            Dim tNode As XmlNode = nProp.SelectSingleNode("Desc")
            Dim tpyProp As clsTpyData = Nothing
            If vNode IsNot Nothing And tNode IsNot Nothing Then
                tpyProp = New clsTpyData
                tpyProp.name = vNode.InnerText.ToUpper.Trim
                tpyProp.prop = tNode.InnerText
                If tpyProp.prop.Contains(":") Then
                    ' Only the first two parts are kept: '#BOOL_READ:Door open:x' gives prop
                    ' '#BOOL_READ' and propDesc 'Door open'.
                    Dim ary() As String = tpyProp.prop.Split(":"c)
                    tpyProp.prop = ary(0)
                    tpyProp.propDesc = ary(1)
                End If

                ' Removing an existing key first makes the last PresetDef seen win, since
                ' Collection.Add throws on a duplicate key.
                If colPresetDefs.Contains(tpyProp.name) Then
                    colPresetDefs.Remove(tpyProp.name)
                End If
                colPresetDefs.Add(tpyProp, tpyProp.name)
            End If
        Catch ex As Exception

        End Try
    End Sub

End Module
