' Applies per-control settings stored in the "Control" table of the DataSet ds to text boxes,
' buttons and labels on a form, and records each control it handles. Each getItem overload fetches
' the control's row through getRow, seeds default columns when flagDefault comes back True, and
' hooks mouse handlers with a remove-then-add pair so repeated walks don't stack them. It then
' sets text, colors, image, font size and Enabled from the row. Columns ending in ConnectVar go to
' cAds.addConnect, which binds a control property to a variable under a key built from resName and
' the control name. The small helpers expose the table for binding and drop rows of controls
' inside excluded containers.
#Region "Imports"
Imports System.Web
#End Region

Partial Public Class clsFormRes
    Inherits Object


    ' Ctrl Objekt speichern


    Friend Function Name() As String
        ' resName is also the middle part of the keys built below, such as "~btn.msg." & resName &
        ' "~" & name.
        Return resName
    End Function

    ''' <summary>
    ''' The default of Nothing stays in place both when Find has no match and when Find throws, for
    ''' example when the table is missing or has no primary key. Callers therefore see a single
    ''' Nothing result for every failure.
    ''' </summary>
    Friend Function DataRow(ByVal ctrlName As String) As DataRow
        DataRow = Nothing
        Try
            DataRow = ds.Tables("Control").Rows.Find(ctrlName)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' The result is always True, whether or not a row was found or an exception was swallowed.
    ''' Callers cannot use it to tell whether a row was actually removed.
    ''' </summary>
    Friend Function DelDataRow(ByVal ctrlName As String) As Boolean
        DelDataRow = True
        Try
            Dim dro As DataRow = Nothing

            ' Find looks up the primary key of the "Control" table, which getItem fills with the
            ' control name through getRow.
            dro = ds.Tables("Control").Rows.Find(ctrlName)
            If dro IsNot Nothing Then
                ds.Tables("Control").Rows.Remove(dro)
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' DataSource and DataMember form a pair for data binding: the whole DataSet plus the "Control"
    ''' table name inside it.
    ''' </summary>
    Friend Function DataSource() As DataSet
        Return ds
    End Function
    Friend Function DataMember() As String
        Return "Control"
    End Function

    ''' <summary>
    ''' Returns False, and deletes the control's stored row, when the control is found in the
    ''' Controls collection of any container listed in exclCtrl. Otherwise, and also when exclCtrl
    ''' is Nothing or an exception occurs, it returns True. ControlCollection.Contains checks only
    ''' direct children, so a control nested one level deeper inside such a container is not
    ''' excluded.
    ''' </summary>
    Private Function testIncl(ByVal ctrl As System.Windows.Forms.Control) As Boolean
        testIncl = True
        Try
            'Control is Member of a other tab, group
            If Not exclCtrl Is Nothing Then
                Dim x As System.Windows.Forms.Control
                For Each x In exclCtrl
                    If x.Controls.Contains(ctrl) Then
                        DelDataRow(ctrl.Name)
                        Return False
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Compares by reference (Is), not by name, so two distinct controls with the same Name are
    ''' both listed. The scan is linear over colMouseMoveCtrl.
    ''' </summary>
    Private Function inMouseMoveCol(ByVal ctrl As Object) As Boolean
        For Each o As Object In colMouseMoveCtrl
            If o Is ctrl Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Joins the item's MouseMove to MouseMoveCtrl once, also when refresh or reload walks the form
    ''' again, and records the item in colMouseMoveCtrl.
    ''' </summary>
    Private Sub hookMouseMove(ByVal ctrl As Control)
        ' RemoveHandler does nothing when the handler is not attached. The pair therefore leaves
        ' exactly one MouseMove subscription however often the form is walked.
        RemoveHandler ctrl.MouseMove, AddressOf MouseMoveCtrl
        AddHandler ctrl.MouseMove, AddressOf MouseMoveCtrl
        If Not inMouseMoveCol(ctrl) Then colMouseMoveCtrl.Add(ctrl)
    End Sub
    Private Sub hookMouseMove(ByVal ctrl As ToolStripItem)
        RemoveHandler ctrl.MouseMove, AddressOf MouseMoveCtrl
        AddHandler ctrl.MouseMove, AddressOf MouseMoveCtrl
        If Not inMouseMoveCol(ctrl) Then colMouseMoveCtrl.Add(ctrl)
    End Sub

    ''' <summary>
    ''' Returns a Long that is 0 on every path, since 0 is also the default for a Long function.
    ''' </summary>
    Friend Overridable Function getItem(ByVal ctrl As TextBox) As Long
        Dim flagDefault As Boolean
        Try
            ' MouseMove is removed first and the control is listed once in colMouseMoveCtrl.
            ' This runs before the Nothing check, so a Nothing control
            ' throws here and the exception is swallowed.
            hookMouseMove(ctrl)
        Catch ex As Exception
        End Try

        Try
            If ctrl Is Nothing Then
                Exit Function
            End If
            Dim typ As Type = ctrl.GetType()
            Dim dr As DataRow = Nothing
            Dim resStr As String

            ' getRow can set flagDefault by reference. When it is True, the row's settings are
            ' seeded from the control's current state and flagSave is raised so the table is
            ' written back later.
            dr = getRow("Control", ctrl.Name, flagDefault)
            dr!Typ = typ.Name

            If flagDefault = True Then
                flagSave = True
                dr!FontSize = ctrl.Font.Size
                dr!UserRights = ""
            End If


            'Add Mouse Click
            RemoveHandler ctrl.Click, AddressOf textbox_Click
            ' The same remove-then-add pair keeps one Click subscription per text box on repeated
            ' calls.
            AddHandler ctrl.Click, AddressOf textbox_Click
            colTextbox.Add(ctrl)


            ' getStrZahl extracts the numeric text from the stored size. Example: a stored "12" on
            ' a control at 8.25 yields a new Font of 12 points. "0", a negative value or the
            ' current size leave the font untouched. The new Font is built from the family and
            ' size only, so it uses the regular style.
            resStr = getStrZahl(dr!FontSize.ToString)
            If resStr <> "" Then
                Try
                    Dim sz As Single = 0
                    sz = CSng(resStr)
                    If sz <> ctrl.Font.Size Then
                        If sz > 0 Then
                            ctrl.Font = New Drawing.Font(ctrl.Font.FontFamily, sz)
                        End If
                    End If

                Catch ex As Exception

                End Try
            End If

            'UserFkt Call load with init
            Try
                resStr = dr!UserFkt.ToString
                If resStr <> "" Then
                    Try
                        ' UserFkt has the form "Shell~SetCalledObject~<progid>". At least three
                        ' '~'-separated parts are needed, because GetUpperBound(0) >= 2. Example:
                        ' "Shell~SetCalledObject~abc.cls" gives the cache key "ABC.CLS".
                        Dim fktL() As String = resStr.Split(New Char() {CChar("~")})
                        If fktL.GetUpperBound(0) >= 2 Then
                            If fktL(0) = "Shell" Then
                                If fktL(1) = "SetCalledObject" Then
                                    resStr = fktL(2).ToUpper
                                    Dim obj As Object = Nothing

                                    Try
                                        If earlyInitOff = False Then
                                            ' colObj caches one late-bound object per uppercased
                                            ' program id. Every control naming the same id
                                            ' receives the same instance rather than a new one.
                                            If colObj.Contains(resStr) Then
                                                obj = colObj.Item(resStr)
                                            Else
                                                ' While earlyInitOff is True, no object is created
                                                ' or looked up, obj stays Nothing, and
                                                ' SetCalledObject is not called.
                                                obj = CreateObject(resStr)
                                                colObj.Add(obj, resStr)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        cLog.msgBoxComm(ex, "Error Create object :" & resStr, True)
                                    End Try
                                    If obj IsNot Nothing Then
                                        ' The control itself is passed to the object's
                                        ' SetCalledObject method through late binding.
                                        CallByName(obj, "SetCalledObject", CallType.Method, ctrl)
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Error Create object :" & resStr, True)
                    End Try
                End If
            Catch ex As Exception
            End Try

            'Rights Enablesetting
            ctrl.Enabled = cUser.getEnabledAccess(dr!UserRights.ToString)


            'Save all Ctrls of this form or control
            Try
                ' colCtrl is keyed by control name, and the Contains check avoids the
                ' duplicate-key exception Add would raise when the same form is walked again.
                If Not colCtrl.Contains(ctrl.Name) Then
                    colCtrl.Add(ctrl.Name, ctrl.Name)
                Else
                End If
            Catch ex As Exception
            End Try

            getItem = 0
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns 0 on every path, since the function never assigns a result.
    ''' </summary>
    Friend Overridable Function getItem(ByVal ctrl As Button) As Long
        Dim flagDefault As Boolean

        Try
            hookMouseMove(ctrl)
        Catch ex As Exception
        End Try

        Try
            Dim keySearching As String
            Dim typ As Type
            Dim dr As DataRow
            Dim resStr As String = ""
            Dim lastKey As Integer = 0
            Dim btnF As Boolean = False

            If ctrl Is Nothing Then
                Exit Function
            End If

            typ = ctrl.GetType()
            dr = Nothing


            dr = getRow("Control", ctrl.Name, flagDefault)
            dr!Typ = typ.Name

            ' Marks function-key buttons by name prefix. Example: "btnF05" and "btnShftF3" match,
            ' while "btnF2" does not, because only "btnF0" and "btnF1" are tested. These buttons
            ' keep their own colors when the row leaves them empty, start with no stored text, and
            ' get their image above the text.
            If ctrl.Name.StartsWith("btnF0") Then
                btnF = True
            ElseIf ctrl.Name.StartsWith("btnF1") Then
                btnF = True
            ElseIf ctrl.Name.StartsWith("btnShftF") Then
                btnF = True
            ElseIf ctrl.Name.StartsWith("btnStrgF") Then
                btnF = True
            End If

            keySearching = clsResourceKeys.buttonText.ToString(resName, ctrl.Name)

            'Create entry standard values
            If flagDefault = True Then
                flagSave = True
                dr!FontSize = ctrl.Font.Size
                If btnF Then
                    dr!Text = ""
                Else
                    'Einemal übertragen vom alten Feld
                    Try
                        ' Copies designer text into the row only when the row has no text yet.
                        ' getLanguageResStr is called with "German" as the language of the text
                        ' found on the control.
                        If dr!Text.ToString = "" Then
                            If ctrl.Text <> "" Then
                                ' res is shared, so its resName is set to subDir before every res
                                ' lookup in this class.
                                res.resName = subDir
                                resStr = res.getLanguageResStr(ctrl.Text, keySearching, "German")
                                If resStr <> "" Then
                                    dr!Text = resStr
                                    flagSave = True
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If

                If ctrl.Image Is Nothing Then
                    dr!Image = ""
                Else
                    ' "-1" records that the designer image is to be kept. Later in this method
                    ' that value skips setIconToCtrl.
                    dr!Image = "-1"
                End If

                dr!Msg = ""
                dr!MsgDone = ""
                dr!PlcFkt = ""
                dr!UserFkt = ""
                dr!UserRights = ""
            End If

            'Add Mouse End Click
            RemoveHandler ctrl.MouseUp, AddressOf button_MouseUp
            AddHandler ctrl.MouseUp, AddressOf button_MouseUp
            ' colButton.Add runs on every call, without the membership check used for
            ' colMouseMoveCtrl.
            colButton.Add(ctrl)

            '' Button Key
            dr!Key = keySearching


            ''Ctrl Text  / Key 
            resStr = dr!text.ToString.Trim
            If resStr <> "" Then
                res.resName = subDir
                ' Stored text is resolved through res.resStr under the button key. An empty stored
                ' text clears the button text instead of keeping the designer value.
                ctrl.Text = res.resStr(resStr, keySearching)
            Else
                ctrl.Text = ""
            End If

            '' text Connect Var instead Key
            resStr = ""
            resStr = dr!textConnectVar.ToString
            If resStr <> "" Then
                cAds.addConnect(resStr, keySearching, ctrl, "Text", internalResName, 0)
            End If

            'msg Key
            keySearching = "~btn.msg." & resName & "~" & ctrl.Name
            ' Example: resName "frmMain" and button "btnStart" give the key
            ' "~btn.msg.frmMain~btnStart", which is stored in KeyMsg.
            dr!KeyMsg = keySearching
            ''Ctrl Text  / Key msg Text
            resStr = dr!Msg.ToString
            If resStr <> "" Then
                res.resName = subDir
                resStr = res.resStr(resStr, keySearching)
            End If


            'Image laden
            ' =0 invisible, >0 visible, = -1 Text in Image, = -2 (<-1) Text und Bild
            resStr = dr!Image.ToString
            ' Val returns 0 for an empty or non-numeric ImageSize, and that 0 is what
            ' setIconToCtrl receives.
            lastKey = Val(dr!ImageSize.ToString)
            If resStr <> "" Then
                If resStr <> "-1" Then
                    setIconToCtrl(resStr, ctrl.Image, lastKey)
                    If btnF Then
                        ctrl.TextImageRelation = Windows.Forms.TextImageRelation.ImageAboveText
                    Else
                        ' For ordinary buttons with a loaded icon, ImageAboveText is flipped to
                        ' TextAboveImage. TextAboveImage and every other relation stay as they
                        ' are.
                        Select Case ctrl.TextImageRelation
                            Case System.Windows.Forms.TextImageRelation.ImageAboveText
                                ctrl.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
                            Case System.Windows.Forms.TextImageRelation.TextAboveImage
                        End Select
                    End If
                End If
            Else
                ctrl.Image = Nothing
            End If

            'textImage
            resStr = dr!ImageConnectVar.ToString
            If resStr <> "" Then
                keySearching = "~btn.Image." & resName & "~" & ctrl.Name
                cAds.addConnect(resStr, keySearching, ctrl, "Image", internalResName, 0)
            End If

            'BackColorConnectVar
            resStr = dr!BackColor.ToString
            keySearching = "~btn.BColor." & resName & "~" & ctrl.Name
            If resStr <> "" Then
                Try
                    Dim colorParts As String()
                    ' BackColor holds either "<argb>" or "<argb>#<variable>". Example: "-256#Var1"
                    ' sets the color from -256 and rewrites the row as BackColor "-256" and
                    ' BackColorConnectVar "Var1". On later loads the value then takes the
                    ' single-part path. If the number does not convert, the Catch skips the
                    ' binding as well.
                    colorParts = resStr.Split(New Char() {CChar("#")})
                    resStr = colorParts(0)
                    ctrl.BackColor = Color.FromArgb(Convert.ToInt32(resStr))
                    If colorParts.GetUpperBound(0) > 0 Then
                        dr("BackColorConnectVar") = colorParts(1)
                        dr("BackColor") = colorParts(0)
                        If btnF Then
                            ' Function-key buttons bind only "BackColor", while other buttons bind
                            ' the "BackForeColor" target.
                            cAds.addConnect(colorParts(1), keySearching, ctrl, "BackColor", internalResName, 0)
                        Else
                            cAds.addConnect(colorParts(1), keySearching, ctrl, "BackForeColor", internalResName, 0)
                        End If
                    Else
                        resStr = ""
                        resStr = dr!BackColorConnectVar.ToString
                        If resStr <> "" Then

                            If btnF Then
                                cAds.addConnect(resStr, keySearching, ctrl, "BackColor", internalResName, 0)
                            Else
                                cAds.addConnect(resStr, keySearching, ctrl, "BackForeColor", internalResName, 0)
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            Else
                If btnF = False Then
                    ' An empty BackColor resets ordinary buttons to the application's
                    ' MainBackColor. Function-key buttons keep whatever color they already have.
                    ctrl.BackColor = modPublic.MainBackColor
                End If
                resStr = ""
                resStr = dr!BackColorConnectVar.ToString
                If resStr <> "" Then
                    If btnF Then
                        cAds.addConnect(resStr, keySearching, ctrl, "BackColor", internalResName, 0)
                    Else
                        cAds.addConnect(resStr, keySearching, ctrl, "BackForeColor", internalResName, 0)
                    End If
                End If
            End If

            resStr = dr!ForeColor.ToString
            If resStr <> "" Then
                Try
                    ctrl.ForeColor = Color.FromArgb(Convert.ToInt32(resStr))
                Catch ex As Exception
                End Try
            Else
                If btnF = False Then
                    ' An empty ForeColor resets ordinary buttons to the system default;
                    ' function-key buttons keep their current fore color.
                    ctrl.ForeColor = Windows.Forms.Control.DefaultForeColor
                End If
            End If

            resStr = getStrZahl(dr!FontSize.ToString)
            If resStr <> "" Then
                Try
                    Dim sz As Single = 0
                    sz = CSng(resStr)
                    If sz <> ctrl.Font.Size Then
                        If sz > 0 Then
                            ctrl.Font = New Drawing.Font(ctrl.Font.FontFamily, sz)
                        End If
                    End If

                Catch ex As Exception

                End Try
            End If

            'UserFkt Call load with init
            Try
                resStr = dr!UserFkt.ToString
                If resStr <> "" Then
                    Try
                        Dim fktL() As String = resStr.Split(New Char() {CChar("~")})
                        If fktL.GetUpperBound(0) >= 2 Then
                            If fktL(0) = "Shell" Then
                                If fktL(1) = "SetCalledObject" Then
                                    resStr = fktL(2).ToUpper
                                    Dim obj As Object = Nothing
                                    ' Unlike the TextBox and Label overloads, the button overload
                                    ' switches cLog.firstChangeLogOnOff off while the object is
                                    ' created and on again afterwards. The reset also runs when
                                    ' creation fails, because the Catch is inside.
                                    cLog.firstChangeLogOnOff = False
                                    Try
                                        If earlyInitOff = False Then
                                            If colObj.Contains(resStr) Then
                                                obj = colObj.Item(resStr)
                                            Else
                                                obj = CreateObject(resStr)
                                                colObj.Add(obj, resStr)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        cLog.msgBoxComm(ex, "Error Create object :" & resStr, True)
                                    End Try
                                    cLog.firstChangeLogOnOff = True
                                    If obj IsNot Nothing Then
                                        CallByName(obj, "SetCalledObject", CallType.Method, ctrl)
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Error Create object :" & resStr, True)
                    End Try
                End If
            Catch ex As Exception
            End Try

            'Rights Enablesetting
            ctrl.Enabled = cUser.getEnabledAccess(dr!UserRights.ToString)

            'Rights Connectvar
            Try
                resStr = ""
                ' UserRightsConnectVar binds Enabled to a variable, so the value set from cUser
                ' just above can be overridden at run time.
                resStr = dr!UserRightsConnectVar.ToString
                If resStr <> "" Then
                    keySearching = "~btn.Enabled." & resName & "~" & ctrl.Name
                    cAds.addConnect(resStr, keySearching, ctrl, "Enabled", internalResName, 0)
                End If
            Catch ex As Exception

            End Try

            'Save all Ctrls of this form or control
            Try
                If Not colCtrl.Contains(ctrl.Name) Then
                    colCtrl.Add(ctrl.Name, ctrl.Name)
                Else
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Returns 0 on every path, since the function never assigns a result.
    ''' </summary>
    Friend Overridable Function getItem(ByVal ctrl As Label) As Long
        Dim flagDefault As Boolean
        Try
            hookMouseMove(ctrl)
        Catch ex As Exception
        End Try

        Try
            Dim keySearching As String
            Dim typ As Type
            Dim dr As DataRow
            Dim resStr As String = ""
            Dim lastKey As Integer = 0

            If ctrl Is Nothing Then
                Exit Function
            End If

            ' Labels whose names start with "lblF", for example "lblF1", get no row, handlers or
            ' settings. The MouseMove hook has already been attached above, though.
            If ctrl.Name.StartsWith("lblF") Then
                Exit Function
            End If

            typ = ctrl.GetType()
            dr = Nothing


            dr = getRow("Control", ctrl.Name, flagDefault)
            dr!Typ = typ.Name

            ' The label key comes from clsResourceKeys.labelText. Text, textConnectVar and the key
            ' stored in the row all use it.
            keySearching = clsResourceKeys.labelText.ToString(resName, ctrl.Name)

            'Create entry standard values
            If flagDefault = True Then
                flagSave = True

                dr!FontSize = ctrl.Font.Size
                'Einemal übertragen vom alten Feld
                Try
                    If dr!Text.ToString = "" Then
                        If ctrl.Text <> "" Then
                            res.resName = subDir
                            resStr = res.getLanguageResStr(ctrl.Text, keySearching, "German")
                            If resStr <> "" Then
                                dr!Text = resStr
                                flagSave = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
                ' Unlike the button overload, no Image default is seeded here, so Image keeps
                ' whatever the row already holds.
                dr!Msg = ""
                dr!MsgDone = ""
                dr!PlcFkt = ""
                dr("UserFkt") = ""
                dr!UserRights = ""
            End If


            'Mouse: Add End -  
            RemoveHandler ctrl.MouseUp, AddressOf label_MouseUp
            AddHandler ctrl.MouseUp, AddressOf label_MouseUp
            ' colLabel.Add runs on every call, without a membership check.
            colLabel.Add(ctrl)


            ''Ctrl Text  / Key
            dr!Key = keySearching


            'some labels with text from dynDBase
            resStr = dr!text.ToString.Trim
            If resStr <> "" Then
                res.resName = subDir
                ctrl.Text = res.resStr(resStr, keySearching)
            Else
                ctrl.Text = ""
            End If

            ' text ConnectVar
            resStr = ""
            resStr = dr!textConnectVar.ToString
            If resStr <> "" Then
                cAds.addConnect(resStr, keySearching, ctrl, "Text", internalResName, 0)
            End If


            'BackColorConnectVar
            resStr = dr!BackColor.ToString
            keySearching = "~lbl.BColor." & resName & "~" & ctrl.Name
            If resStr <> "" Then
                Try
                    Dim colorParts As String()
                    ' Labels use the same "<argb>#<variable>" format as buttons, but always bind
                    ' "BackColor". An empty BackColor leaves the label's current color unchanged
                    ' instead of resetting it.
                    colorParts = resStr.Split(New Char() {CChar("#")})
                    resStr = colorParts(0)
                    ctrl.BackColor = Color.FromArgb(Convert.ToInt32(resStr))
                    If colorParts.GetUpperBound(0) > 0 Then
                        dr("BackColorConnectVar") = colorParts(1)
                        dr("BackColor") = colorParts(0)
                        cAds.addConnect(colorParts(1), keySearching, ctrl, "BackColor", internalResName, 0)
                    Else
                        resStr = ""
                        resStr = dr!BackColorConnectVar.ToString
                        If resStr <> "" Then
                            cAds.addConnect(resStr, keySearching, ctrl, "BackColor", internalResName, 0)
                        End If
                    End If
                Catch ex As Exception
                End Try
            Else
                resStr = ""
                resStr = dr!BackColorConnectVar.ToString
                If resStr <> "" Then
                    cAds.addConnect(resStr, keySearching, ctrl, "BackColor", internalResName, 0)
                End If
            End If

            resStr = dr!ForeColor.ToString
            If resStr <> "" Then
                Try
                    ctrl.ForeColor = Color.FromArgb(Convert.ToInt32(resStr))
                Catch ex As Exception
                End Try
            Else
                ' An empty ForeColor always resets a label to the system default fore color.
                ctrl.ForeColor = Windows.Forms.Control.DefaultForeColor
            End If

            'Image laden
            resStr = dr!Image.ToString
            lastKey = Val(dr!ImageSize.ToString)
            If resStr <> "" Then
                ' Any non-empty Image value, "-1" included, is passed to setIconToCtrl. Labels
                ' have no special case for keeping the designer image.
                setIconToCtrl(resStr, ctrl.Image, lastKey)
            Else
                ctrl.Image = Nothing
            End If

            'textImage
            resStr = dr!ImageConnectVar.ToString
            If resStr <> "" Then
                keySearching = "~lbl.Image." & resName & "~" & ctrl.Name
                cAds.addConnect(resStr, keySearching, ctrl, "Image", internalResName, 0)
            End If

            ' The font size is applied after the image here, whereas text boxes and buttons set it
            ' before loading the UserFkt object.
            resStr = getStrZahl(dr!FontSize.ToString)
            If resStr <> "" Then
                Try
                    Dim sz As Single = 0
                    sz = CSng(resStr)
                    If sz <> ctrl.Font.Size Then
                        If sz > 0 Then
                            ctrl.Font = New Drawing.Font(ctrl.Font.FontFamily, sz)
                        End If
                    End If

                Catch ex As Exception

                End Try
            End If

            'UserFkt Call load with init
            Try
                resStr = dr!UserFkt.ToString
                If resStr <> "" Then
                    Try
                        Dim fktL() As String = resStr.Split(New Char() {CChar("~")})
                        If fktL.GetUpperBound(0) >= 2 Then
                            If fktL(0) = "Shell" Then
                                If fktL(1) = "SetCalledObject" Then
                                    ' Same UserFkt format and colObj cache as the TextBox
                                    ' overload, without the cLog switching done for buttons.
                                    resStr = fktL(2).ToUpper
                                    Dim obj As Object = Nothing

                                    Try
                                        If earlyInitOff = False Then
                                            If colObj.Contains(resStr) Then
                                                obj = colObj.Item(resStr)
                                            Else
                                                obj = CreateObject(resStr)
                                                colObj.Add(obj, resStr)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        cLog.msgBoxComm(ex, "Error Create object :" & resStr, True)
                                    End Try
                                    If obj IsNot Nothing Then
                                        CallByName(obj, "SetCalledObject", CallType.Method, ctrl)
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Error Create object :" & resStr, True)
                    End Try
                End If
            Catch ex As Exception
            End Try

            'Rights Enablesetting
            ctrl.Enabled = cUser.getEnabledAccess(dr!UserRights.ToString)

            'Rights Connectvar
            Try
                resStr = ""
                resStr = dr!UserRightsConnectVar.ToString
                If resStr <> "" Then
                    keySearching = "~lbl.Enabled." & resName & "~" & ctrl.Name
                    cAds.addConnect(resStr, keySearching, ctrl, "Enabled", internalResName, 0)
                End If
            Catch ex As Exception

            End Try


            'Save all Ctrls of this form or control
            Try
                ' colCtrl holds each name once. A label, button and text box sharing a name are
                ' recorded as a single entry.
                If Not colCtrl.Contains(ctrl.Name) Then
                    colCtrl.Add(ctrl.Name, ctrl.Name)
                Else
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

    End Function

End Class
