' Fills one DataRow from the attributes of an XML message node and returns the node's name
' unchanged. The row gets a logging flag, a message box mode, a priority, a picture, a reset flag
' and a keyed Collection of string arguments. getMsgPara first writes defaults, then reads the
' attributes in document order, so an earlier attribute can override or block a later one. Input,
' button and multi-item dropdown attributes switch the row to dialog mode (MsgBoxOutput = -1) and
' set a local flag that makes later MSGBOX attributes ignored. Variable parts go to
' getLocalPLCName together with the shared collection, and the '#'-separated extras are stored
' under keys such as TXTBUTTON1.
Imports ADODB

Partial Module modConnBuilder
#Region "Definitionen"


#End Region



    ''' <summary>
    ''' Requires a row with the columns WriteLog, MsgBoxOutput, Prior, Picture, Reset and
    ''' Stringargument; a missing or mistyped column only makes the matching step fail silently. A
    ''' Nothing node throws at the next line, before any Try, so that exception reaches the caller.
    ''' </summary>
    Private Function getMsgPara(ByVal n As Xml.XmlNode, ByVal r As DataRow) As String
        ' The return value is set here and never changed, so callers get the element name whatever
        ' the attributes hold and even when parsing fails.
        Dim retVal As String = n.Name
        Dim attName As String

        ' Set to True by the first attribute that makes the message a dialog. After that, MSGBOX
        ' attributes are ignored and RESET no longer forces 1, so a later attribute cannot undo
        ' dialog mode.
        Dim msgBoxSetAsUserSettings As Boolean = False
        ' Keyed argument bag shared with getLocalPLCName; this method adds keys such as TXTINPUT1,
        ' PICBUTTON2 or DROPDOWN3. Collection.Add throws on a duplicate key, and that ends the
        ' rest of the current attribute's case.
        Dim vas As New Collection

        Try
            ' Defaults for a node without attributes. If one assignment throws, the rest of this
            ' block is skipped; the Stringargument assignment after the loop covers that column
            ' when there are arguments to store.
            Try 'initial

                r.Item("WriteLog") = 1
                r.Item("MsgBoxOutput") = 0
                r.Item("Prior") = 1
                r.Item("Picture") = ""

                r.Item("Reset") = 0
                ' When the column accepts the object, the row holds a reference to vas, so entries
                ' added during the loop show through the row.
                r.Item("Stringargument") = vas
            Catch ex As Exception
            End Try

            ' Non-element nodes such as text nodes return Nothing here, which leaves only the
            ' defaults.
            If n.Attributes IsNot Nothing Then
                For Each attr As Xml.XmlAttribute In n.Attributes
                    ' Matching ignores case because the name is upper-cased. The upper-cased name
                    ' is also the key passed to getLocalPLCName in the VAR, INPUT and BUTTON
                    ' cases.
                    attName = attr.Name.ToUpper
                    Select Case attName
                        Case "LOGGING"
                            Try
                                ' The raw attribute string is assigned, and the column type
                                ' decides whether it converts; any failure falls back to logging
                                ' on (1).
                                r.Item("WriteLog") = attr.Value
                            Catch ex As Exception
                                r.Item("WriteLog") = 1
                            End Try
                        Case "MSGBOX"
                            Try
                                ' Example: MSGBOX="1" followed by BUTTON1 ends at -1 because
                                ' BUTTON1 overwrites it; BUTTON1 followed by MSGBOX="1" also ends
                                ' at -1 because the flag makes this branch skip the MSGBOX value.
                                If Not msgBoxSetAsUserSettings Then
                                    r.Item("MsgBoxOutput") = attr.Value
                                End If
                            Catch ex As Exception
                                ' A value the column rejects turns the message box on (1) rather
                                ' than leaving it off.
                                r.Item("MsgBoxOutput") = 1
                            End Try
                        Case "PRIOR"
                            Try
                                r.Item("Prior") = attr.Value
                            Catch ex As Exception
                                r.Item("Prior") = 1
                            End Try
                        ' The picture is stored as written, without the appPath prefix that button
                        ' pictures get.
                        Case "PICTURE"
                            Try
                                r.Item("Picture") = attr.Value
                            Catch ex As Exception
                                r.Item("Picture") = ""
                            End Try
                        Case "RESET"
                            Try
                                ' The reset value is stored as given, with 0 as the fallback on
                                ' failure.
                                r.Item("Reset") = attr.Value
                            Catch ex As Exception
                                r.Item("Reset") = 0
                            End Try
                            Try
                                ' This XPath lookup is case-sensitive, unlike the upper-cased
                                ' Select Case. Only an attribute named exactly MSGBOX stops the
                                ' forced pop-up. Without one, a RESET message pops up unless it
                                ' is already a dialog.
                                If n.SelectSingleNode("@MSGBOX") Is Nothing AndAlso Not msgBoxSetAsUserSettings Then
                                    r.Item("MsgBoxOutput") = 1
                                End If
                            Catch ex As Exception
                            End Try
                        Case "VAR1"
                            Try
                                ' VARn depends on order: it counts as a dialog input only if
                                ' MsgBoxOutput is already -1 when it is reached, either from an
                                ' earlier dialog attribute or from an earlier MSGBOX="-1".
                                ' Example: VAR1="x" before INPUT2="y" registers x under VAR1;
                                ' after INPUT2 it registers x under INPUT1. A value CInt cannot
                                ' convert makes the whole case fail silently.
                                If CInt(r.Item("MsgBoxOutput")) = -1 Then
                                    ' The variable is registered as INPUT1 so it joins the
                                    ' dialog's input fields. Writing -1 again changes nothing, but
                                    ' setting the flag blocks later MSGBOX attributes.
                                    getLocalPLCName("INPUT1", attr.Value.ToString, vas, n)
                                    r.Item("MsgBoxOutput") = -1
                                    msgBoxSetAsUserSettings = True
                                Else
                                    ' Outside dialog mode the variable keeps its VARn key.
                                    getLocalPLCName(attName, attr.Value.ToString, vas, n)
                                End If
                            Catch ex As Exception
                            End Try
                        ' Same rule as VAR1, with INPUT2 as the dialog key.
                        Case "VAR2"
                            Try
                                If CInt(r.Item("MsgBoxOutput")) = -1 Then
                                    getLocalPLCName("INPUT2", attr.Value.ToString, vas, n)
                                    r.Item("MsgBoxOutput") = -1
                                    msgBoxSetAsUserSettings = True
                                Else
                                    getLocalPLCName(attName, attr.Value.ToString, vas, n)
                                End If
                            Catch ex As Exception
                            End Try
                        ' Same rule as VAR1, with INPUT3 as the dialog key.
                        Case "VAR3"
                            Try
                                If CInt(r.Item("MsgBoxOutput")) = -1 Then
                                    getLocalPLCName("INPUT3", attr.Value.ToString, vas, n)
                                    r.Item("MsgBoxOutput") = -1
                                    msgBoxSetAsUserSettings = True
                                Else
                                    getLocalPLCName(attName, attr.Value.ToString, vas, n)
                                End If
                            Catch ex As Exception
                            End Try

                        Case "INPUT1"
                            Try
                                ' The value has the form name#caption. The part before the first
                                ' '#' goes to getLocalPLCName under INPUT1, and an optional second
                                ' part becomes the caption. Example: "a#b" splits into "a" and "b"
                                ' with upper bound 1, while "a" alone has upper bound 0 and adds
                                ' no caption. Any parts after the second are ignored.
                                Dim parts() As String = attr.Value.ToString.Split("#"c)
                                getLocalPLCName(attName, parts(0), vas, n)
                                If parts.GetUpperBound(0) > 0 Then
                                    res.resName = "System"
                                    ' resName is set just before this call, so the call runs with
                                    ' System whatever earlier code left there. The call's return
                                    ' value is not used, and vas receives parts(1) as written.
                                    res.resStr(parts(1), clsResourceKeys.cellText, True)
                                    vas.Add(parts(1), "TXTINPUT1")
                                End If
                                ' Any INPUTn attribute turns the message into a dialog, even one
                                ' with no caption, but only if the steps above did not throw; a
                                ' duplicate TXTINPUT1 key ends the case before this line.
                                r.Item("MsgBoxOutput") = -1
                                msgBoxSetAsUserSettings = True
                            Catch ex As Exception
                            End Try

                        ' INPUT2 to INPUT5 repeat the INPUT1 steps under their own TXTINPUTn keys.
                        Case "INPUT2"
                            Try
                                Dim parts() As String = attr.Value.ToString.Split("#"c)
                                getLocalPLCName(attName, parts(0), vas, n)
                                If parts.GetUpperBound(0) > 0 Then
                                    res.resName = "System"
                                    res.resStr(parts(1), clsResourceKeys.cellText, True)
                                    vas.Add(parts(1), "TXTINPUT2")
                                End If
                                r.Item("MsgBoxOutput") = -1
                                msgBoxSetAsUserSettings = True
                            Catch ex As Exception
                            End Try
                        Case "INPUT3"
                            Try
                                Dim parts() As String = attr.Value.ToString.Split("#"c)
                                getLocalPLCName(attName, parts(0), vas, n)
                                If parts.GetUpperBound(0) > 0 Then
                                    res.resName = "System"
                                    res.resStr(parts(1), clsResourceKeys.cellText, True)
                                    vas.Add(parts(1), "TXTINPUT3")
                                End If
                                r.Item("MsgBoxOutput") = -1
                                msgBoxSetAsUserSettings = True
                            Catch ex As Exception
                            End Try
                        Case "INPUT4"
                            Try
                                Dim parts() As String = attr.Value.ToString.Split("#"c)
                                getLocalPLCName(attName, parts(0), vas, n)
                                If parts.GetUpperBound(0) > 0 Then
                                    res.resName = "System"
                                    res.resStr(parts(1), clsResourceKeys.cellText, True)
                                    vas.Add(parts(1), "TXTINPUT4")
                                End If
                                r.Item("MsgBoxOutput") = -1
                                msgBoxSetAsUserSettings = True
                            Catch ex As Exception
                            End Try

                        Case "INPUT5"
                            Try
                                Dim parts() As String = attr.Value.ToString.Split("#"c)
                                getLocalPLCName(attName, parts(0), vas, n)
                                If parts.GetUpperBound(0) > 0 Then
                                    res.resName = "System"
                                    res.resStr(parts(1), clsResourceKeys.cellText, True)
                                    vas.Add(parts(1), "TXTINPUT5")
                                End If
                                r.Item("MsgBoxOutput") = -1
                                msgBoxSetAsUserSettings = True
                            Catch ex As Exception
                            End Try
                        Case "BUTTON1"
                            Try
                                ' The value has the form name#caption#picture#color. Example:
                                ' "a#Go#go.png#" has upper bound 3; TXTBUTTON1 gets Go, PICBUTTON1
                                ' gets appPath\Bilder\go.png, and the empty fourth part adds no
                                ' BACKCOLORBUTTON1 entry.
                                Dim parts() As String = attr.Value.ToString.Split("#"c)
                                getLocalPLCName(attName, parts(0), vas, n)
                                If parts.GetUpperBound(0) > 0 Then
                                    res.resName = "System"
                                    res.resStr(parts(1), clsResourceKeys.cellText, True)
                                    vas.Add(parts(1), "TXTBUTTON1")
                                End If
                                ' An upper bound above 1 means a third part exists. An empty third
                                ' part, as in "a#Go##Red", is skipped, so no path is built from
                                ' the folder alone.
                                If parts.GetUpperBound(0) > 1 Then
                                    If Len(parts(2)) > 0 Then
                                        ' Only the file name comes from the XML; it is placed in
                                        ' the Bilder folder under appPath, joined with a
                                        ' backslash.
                                        vas.Add(appPath & "\Bilder\" & parts(2), "PICBUTTON1")
                                    End If
                                End If
                                If parts.GetUpperBound(0) > 2 Then
                                    If Len(parts(3)) > 0 Then
                                        ' The color text is stored without parsing; whatever reads
                                        ' BACKCOLORBUTTON1 must interpret it.
                                        vas.Add(parts(3), "BACKCOLORBUTTON1")
                                    End If
                                End If
                                ' As with inputs, a BUTTONn attribute that has only a name part
                                ' still makes the message a dialog.
                                r.Item("MsgBoxOutput") = -1
                                msgBoxSetAsUserSettings = True
                            Catch ex As Exception
                            End Try

                        ' BUTTON2 to BUTTON5 repeat the BUTTON1 steps under their own TXT, PIC and
                        ' BACKCOLOR keys.
                        Case "BUTTON2"
                            Try
                                Dim parts() As String = attr.Value.ToString.Split("#"c)
                                getLocalPLCName(attName, parts(0), vas, n)
                                If parts.GetUpperBound(0) > 0 Then
                                    res.resName = "System"
                                    res.resStr(parts(1), clsResourceKeys.cellText, True)
                                    vas.Add(parts(1), "TXTBUTTON2")
                                End If
                                If parts.GetUpperBound(0) > 1 Then
                                    If Len(parts(2)) > 0 Then
                                        vas.Add(appPath & "\Bilder\" & parts(2), "PICBUTTON2")
                                    End If
                                End If
                                If parts.GetUpperBound(0) > 2 Then
                                    If Len(parts(3)) > 0 Then
                                        vas.Add(parts(3), "BACKCOLORBUTTON2")
                                    End If
                                End If
                                r.Item("MsgBoxOutput") = -1
                                msgBoxSetAsUserSettings = True
                            Catch ex As Exception
                            End Try
                        Case "BUTTON3"
                            Try
                                Dim parts() As String = attr.Value.ToString.Split("#"c)
                                getLocalPLCName(attName, parts(0), vas, n)
                                If parts.GetUpperBound(0) > 0 Then
                                    res.resName = "System"
                                    res.resStr(parts(1), clsResourceKeys.cellText, True)
                                    vas.Add(parts(1), "TXTBUTTON3")
                                End If
                                If parts.GetUpperBound(0) > 1 Then
                                    If Len(parts(2)) > 0 Then
                                        vas.Add(appPath & "\Bilder\" & parts(2), "PICBUTTON3")
                                    End If
                                End If
                                If parts.GetUpperBound(0) > 2 Then
                                    If Len(parts(3)) > 0 Then
                                        vas.Add(parts(3), "BACKCOLORBUTTON3")
                                    End If
                                End If
                                r.Item("MsgBoxOutput") = -1
                                msgBoxSetAsUserSettings = True
                            Catch ex As Exception
                            End Try


                        Case "BUTTON4"
                            Try
                                Dim parts() As String = attr.Value.ToString.Split("#"c)
                                getLocalPLCName(attName, parts(0), vas, n)
                                If parts.GetUpperBound(0) > 0 Then
                                    res.resName = "System"
                                    res.resStr(parts(1), clsResourceKeys.cellText, True)
                                    vas.Add(parts(1), "TXTBUTTON4")
                                End If
                                If parts.GetUpperBound(0) > 1 Then
                                    If Len(parts(2)) > 0 Then
                                        vas.Add(appPath & "\Bilder\" & parts(2), "PICBUTTON4")
                                    End If
                                End If
                                If parts.GetUpperBound(0) > 2 Then
                                    If Len(parts(3)) > 0 Then
                                        vas.Add(parts(3), "BACKCOLORBUTTON4")
                                    End If
                                End If
                                r.Item("MsgBoxOutput") = -1
                                msgBoxSetAsUserSettings = True
                            Catch ex As Exception
                            End Try


                        Case "BUTTON5"
                            Try
                                Dim parts() As String = attr.Value.ToString.Split("#"c)
                                getLocalPLCName(attName, parts(0), vas, n)
                                If parts.GetUpperBound(0) > 0 Then
                                    res.resName = "System"
                                    res.resStr(parts(1), clsResourceKeys.cellText, True)
                                    vas.Add(parts(1), "TXTBUTTON5")
                                End If
                                If parts.GetUpperBound(0) > 1 Then
                                    If Len(parts(2)) > 0 Then
                                        vas.Add(appPath & "\Bilder\" & parts(2), "PICBUTTON5")
                                    End If
                                End If
                                If parts.GetUpperBound(0) > 2 Then
                                    If Len(parts(3)) > 0 Then
                                        vas.Add(parts(3), "BACKCOLORBUTTON5")
                                    End If
                                End If
                                r.Item("MsgBoxOutput") = -1
                                msgBoxSetAsUserSettings = True
                            Catch ex As Exception
                            End Try


                        Case "DROPDOWN1"
                            Try
                                Dim items() As String = attr.Value.ToString.Split("#"c)
                                ' A dropdown needs at least two '#'-separated items. "A#B" has
                                ' upper bound 1 and is stored; "A" alone has upper bound 0 and is
                                ' dropped entirely, without switching to dialog mode. Unlike
                                ' inputs and buttons, no part of a dropdown goes to
                                ' getLocalPLCName.
                                If items.GetUpperBound(0) > 0 Then
                                    ' The whole string array is stored as one entry, not one entry
                                    ' per item, and it keeps empty items such as the middle one in
                                    ' "A##B".
                                    vas.Add(items, "DROPDOWN1")
                                    r.Item("MsgBoxOutput") = -1
                                    msgBoxSetAsUserSettings = True
                                End If
                            Catch ex As Exception
                            End Try
                        ' DROPDOWN2 to DROPDOWN5 follow the DROPDOWN1 rule under their own keys.
                        Case "DROPDOWN2"
                            Try
                                Dim items() As String = attr.Value.ToString.Split("#"c)
                                If items.GetUpperBound(0) > 0 Then
                                    vas.Add(items, "DROPDOWN2")
                                    r.Item("MsgBoxOutput") = -1
                                    msgBoxSetAsUserSettings = True
                                End If
                            Catch ex As Exception
                            End Try
                        Case "DROPDOWN3"
                            Try
                                Dim items() As String = attr.Value.ToString.Split("#"c)
                                If items.GetUpperBound(0) > 0 Then
                                    vas.Add(items, "DROPDOWN3")
                                    r.Item("MsgBoxOutput") = -1
                                    msgBoxSetAsUserSettings = True
                                End If
                            Catch ex As Exception
                            End Try
                        Case "DROPDOWN4"
                            Try
                                Dim items() As String = attr.Value.ToString.Split("#"c)
                                If items.GetUpperBound(0) > 0 Then
                                    vas.Add(items, "DROPDOWN4")
                                    r.Item("MsgBoxOutput") = -1
                                    msgBoxSetAsUserSettings = True
                                End If
                            Catch ex As Exception
                            End Try
                        Case "DROPDOWN5"
                            Try
                                Dim items() As String = attr.Value.ToString.Split("#"c)
                                If items.GetUpperBound(0) > 0 Then
                                    vas.Add(items, "DROPDOWN5")
                                    r.Item("MsgBoxOutput") = -1
                                    msgBoxSetAsUserSettings = True
                                End If
                            Catch ex As Exception
                            End Try
                    End Select
                Next
            End If

            ' Assigns the same collection again when it holds arguments, which covers a row where
            ' the defaults block threw before reaching Stringargument. An empty collection leaves
            ' the column as it was.
            If vas.Count <> 0 Then r.Item("Stringargument") = vas

        Catch ex As Exception

        End Try


        ' This line is reached even after a swallowed exception, so the result is still n.Name.
        Return retVal
    End Function


End Module
