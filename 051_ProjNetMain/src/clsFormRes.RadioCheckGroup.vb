' Each getItem overload applies a per-control settings row to a RadioButton, CheckBox or GroupBox
' and registers the control with the surrounding form-resource object. The row comes from getRow
' keyed by the control name. A new row is first seeded from the control's current font size and
' text. The row's text, back color, fore color and font size are then pushed back onto the
' control. Optional connect variables are handed to cAds.addConnect so BackColor and Enabled can
' follow external values, and a UserFkt entry can attach a shared COM object. Most steps sit in
' their own Try blocks, so a bad value in one column skips only that step.
Option Strict Off
Option Explicit On
Partial Public Class clsFormRes


    ''' <summary>
    ''' Configures a RadioButton from its "Control" row. The three overloads differ only in the key
    ''' prefix ("~rbtn.", "~chk.", "~grp."), so a change to one usually belongs in all three.
    ''' </summary>
    Friend Overridable Function getItem(ByVal ctrl As System.Windows.Forms.RadioButton) As Long
        Dim flagNew As Boolean
        Dim retL As Long
        retL = 0
        '_________________________________
        Try
            ' Mouse-move hooking has its own Try, so a failure there does not stop the settings
            ' from being applied below.
            hookMouseMove(ctrl)
        Catch ex As Exception

        End Try
        '_________________________________
        Try
            If ctrl Is Nothing Then Exit Function
            Dim actType As Type = ctrl.GetType()
            Dim dr As DataRow = Nothing
            ' The code after this call treats flagNew as true when the row was just created for
            ' this control name, and only then seeds the row from the control.
            dr = getRow("Control", ctrl.Name, flagNew)
            dr("Typ") = actType.Name
            Dim s As String
            ' Resource key built from the control kind, resName and the control name; for resName
            ' "Main" and control "rbOpt1" it is "~rbtn.txt.Main~rbOpt1". It is stored in the row's
            ' Key column and used for text lookups.
            Dim key As String = "~rbtn.txt." & resName & "~" & ctrl.Name
            ' Seeding runs once per new row: it records the control's current font size, takes
            ' over the designer text if the row has none, and clears UserRights. flagSave is set
            ' whenever a row is new.
            If flagNew Then
                flagSave = True
                dr("FontSize") = ctrl.Font.Size
                Try
                    If dr("Text").ToString = "" Then
                        If ctrl.Text <> "" Then
                            res.resName = subDir
                            ' The designer text is passed together with the key and "German" to
                            ' getLanguageResStr, and only a non-empty result is stored as the
                            ' row's Text.
                            s = res.getLanguageResStr(ctrl.Text, key, "German")
                            If s <> "" Then
                                dr("Text") = s
                                flagSave = True
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
                ' An empty UserRights string is what getEnabledAccess receives for a freshly
                ' created row further down.
                dr("UserRights") = ""
            End If
            dr("Key") = key
            ' Runs on every call, not just for new rows: trimmed row text goes through res.resStr
            ' with the same key, and empty row text blanks the control. res.resName is set to
            ' subDir before each res call.
            s = dr("text").ToString.Trim
            If s <> "" Then
                res.resName = subDir
                ctrl.Text = res.resStr(s, key)
            Else
                ctrl.Text = ""
            End If
            s = dr("BackColor").ToString
            key = "~rbtn.BColor." & resName & "~" & ctrl.Name
            If s <> "" Then
                Try
                    ' BackColor may hold "number#variable". For "-8355712#VarA", h(0) = "-8355712"
                    ' becomes the ARGB color and h(1) = "VarA" is moved into BackColorConnectVar.
                    ' BackColor is rewritten to the number alone, so later loads take the Else
                    ' branch and read the variable from BackColorConnectVar.
                    Dim h() As String = s.Split("#"c)
                    s = h(0)
                    ctrl.BackColor = Color.FromArgb(Convert.ToInt32(s))
                    ' GetUpperBound(0) > 0 means at least one "#" was present. Anything after a
                    ' second "#" is ignored.
                    If h.GetUpperBound(0) > 0 Then
                        dr("BackColorConnectVar") = h(1)
                        dr("BackColor") = h(0)
                        ' Registers the binding under the key "~rbtn.BColor.<resName>~<name>", so
                        ' an external value can drive BackColor.
                        cAds.addConnect(h(1), key, ctrl, "BackColor", internalResName, 0)
                    Else
                        s = ""
                        s = dr("BackColorConnectVar").ToString
                        If s <> "" Then
                            cAds.addConnect(s, key, ctrl, "BackColor", internalResName, 0)
                        End If
                    End If

                Catch ex As Exception

                End Try

            Else
                ' With no stored color the control takes MainBackColor, but a connect variable can
                ' still bind it.
                ctrl.BackColor = MainBackColor
                s = ""
                s = dr("BackColorConnectVar").ToString
                If s <> "" Then
                    cAds.addConnect(s, key, ctrl, "BackColor", internalResName, 0)
                End If
            End If

            ' An unparsable ForeColor leaves the control's current color in place. An empty value
            ' resets it to the WinForms default.
            s = dr("ForeColor").ToString
            If s <> "" Then
                Try
                    ctrl.ForeColor = Color.FromArgb(Convert.ToInt32(s))
                Catch ex As Exception

                End Try

            Else
                ctrl.ForeColor = System.Windows.Forms.Control.DefaultForeColor
            End If
            ' FontSize is passed through getStrZahl first, and an empty result skips font handling
            ' entirely.
            s = getStrZahl(dr("FontSize").ToString)
            If s <> "" Then
                Try
                    Dim sgr As Single = 0
                    sgr = CSng(s)
                    If Not (sgr = ctrl.Font.Size) Then
                        ' The font is replaced only when the size differs and is positive. It is
                        ' built from the current family and the stored size alone, using that Font
                        ' constructor's default style.
                        If sgr > 0 Then ctrl.Font = New System.Drawing.Font(ctrl.Font.FontFamily, sgr)
                    End If
                Catch exc As Exception

                End Try
            End If
            'User Fkt
            Try
                s = dr("UserFkt").ToString
                If s <> "" Then
                    Try
                        ' UserFkt uses "~" separators, for example
                        ' "Shell~SetCalledObject~MyLib.Handler". The first two parts must match
                        ' exactly, the third is upper-cased into the ProgID "MYLIB.HANDLER", and
                        ' any further parts are ignored.
                        Dim h() As String = s.Split("~"c)
                        If h.GetUpperBound(0) >= 2 Then
                            If h(0) = "Shell" Then
                                If h(1) = "SetCalledObject" Then
                                    s = h(2).ToUpper
                                    Dim obj As Object = Nothing
                                    Try
                                        ' When earlyInitOff is True, obj stays Nothing, so no
                                        ' object is created and SetCalledObject is not called.
                                        If Not earlyInitOff Then

                                            ' colObj caches one instance per upper-cased ProgID,
                                            ' so every control naming the same ProgID shares a
                                            ' single object. Upper-casing makes the lookup
                                            ' independent of the spelling's case.
                                            If colObj.Contains(s) Then
                                                obj = colObj(s)
                                            Else
                                                obj = CreateObject(s, "")
                                                colObj.Add(obj, s)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        cLog.msgBoxComm(ex, "Error Create object :" & s, True)

                                    End Try
                                    ' Late-bound call that hands this control to the object's
                                    ' SetCalledObject method. Failures are caught and logged
                                    ' through cLog.msgBoxComm.
                                    If Not obj Is Nothing Then CallByName(obj, "SetCalledObject", CallType.Method, ctrl)

                                End If
                            End If
                        End If
                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Error Create object :" & s, True)
                    End Try

                End If
            Catch ex As Exception

            End Try
            '----------------------------------------------------------
            ctrl.Enabled = cUser.getEnabledAccess(dr("UserRights").ToString)
            ' Enabled comes from getEnabledAccess on UserRights, outside any inner Try, so an
            ' exception there goes to the outer Catch and skips the steps below. A non-empty
            ' UserRightsConnectVar then binds Enabled under the key
            ' "~rbtn.Enabled.<resName>~<name>".
            Try
                s = ""

                s = dr("UserRightsConnectVar").ToString
                If s <> "" Then
                    key = "~rbtn.Enabled." & resName & "~" & ctrl.Name
                    cAds.addConnect(s, key, ctrl, "Enabled", internalResName, 0)
                End If
            Catch ex As Exception

            End Try
            ' colCtrl is keyed by control name. The Contains check keeps a repeat call for the
            ' same name from raising the duplicate-key error that Collection.Add would throw.
            Try
                'Without Doubles
                If (Not colCtrl.Contains(ctrl.Name)) Then
                    colCtrl.Add(ctrl.Name, ctrl.Name)
                Else
                    'allways skip
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' CheckBox variant of the same flow: row lookup and seeding, text, colors, font, UserFkt
    ''' object, Enabled and registration, with keys prefixed "~chk.".
    ''' </summary>
    Friend Overridable Function getItem(ByVal ctrl As System.Windows.Forms.CheckBox) As Long
        Dim flagNew As Boolean
        Dim retL As Long
        retL = 0
        '_________________________________
        Try
            hookMouseMove(ctrl)
        Catch ex As Exception

        End Try
        '_________________________________
        Try
            If ctrl Is Nothing Then Exit Function
            Dim actType As Type = ctrl.GetType()
            Dim dr As DataRow = Nothing
            dr = getRow("Control", ctrl.Name, flagNew)
            dr("Typ") = actType.Name
            Dim s As String
            ' For resName "Main" and control "chkAll" this gives "~chk.txt.Main~chkAll". The back
            ' color and Enabled keys below use the same scheme with "BColor" and "Enabled".
            Dim key As String = "~chk.txt." & resName & "~" & ctrl.Name
            If flagNew Then
                flagSave = True
                dr("FontSize") = ctrl.Font.Size
                Try
                    If dr("Text").ToString = "" Then
                        If ctrl.Text <> "" Then
                            res.resName = subDir
                            s = res.getLanguageResStr(ctrl.Text, key, "German")
                            If s <> "" Then
                                dr("Text") = s
                                flagSave = True
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
                dr("UserRights") = ""
            End If
            dr("Key") = key
            ' Display text is resolved on every call, so edits to the row's Text show on the next
            ' load without any seeding.
            s = dr("text").ToString.Trim
            If s <> "" Then
                res.resName = subDir
                ctrl.Text = res.resStr(s, key)
            Else
                ctrl.Text = ""
            End If
            s = dr("BackColor").ToString
            key = "~chk.BColor." & resName & "~" & ctrl.Name
            If s <> "" Then
                Try
                    ' The same "number#variable" split applies here. Once the variable is moved
                    ' into BackColorConnectVar, the stored BackColor holds only the number.
                    Dim h() As String = s.Split("#"c)
                    s = h(0)
                    ctrl.BackColor = Color.FromArgb(Convert.ToInt32(s))
                    If h.GetUpperBound(0) > 0 Then
                        dr("BackColorConnectVar") = h(1)
                        dr("BackColor") = h(0)
                        cAds.addConnect(h(1), key, ctrl, "BackColor", internalResName, 0)
                    Else
                        s = ""
                        s = dr("BackColorConnectVar").ToString
                        If s <> "" Then
                            cAds.addConnect(s, key, ctrl, "BackColor", internalResName, 0)
                        End If
                    End If

                Catch ex As Exception

                End Try

            Else
                ctrl.BackColor = MainBackColor
                s = ""
                s = dr("BackColorConnectVar").ToString
                If s <> "" Then
                    cAds.addConnect(s, key, ctrl, "BackColor", internalResName, 0)
                End If
            End If

            s = dr("ForeColor").ToString
            If s <> "" Then
                Try
                    ctrl.ForeColor = Color.FromArgb(Convert.ToInt32(s))
                Catch ex As Exception

                End Try

            Else
                ctrl.ForeColor = System.Windows.Forms.Control.DefaultForeColor
            End If
            ' A stored size equal to the current font size leaves the existing Font object
            ' untouched.
            s = getStrZahl(dr("FontSize").ToString)
            If s <> "" Then
                Try
                    Dim sgr As Single = 0
                    sgr = CSng(s)
                    If Not (sgr = ctrl.Font.Size) Then
                        If sgr > 0 Then ctrl.Font = New System.Drawing.Font(ctrl.Font.FontFamily, sgr)
                    End If
                Catch exc As Exception

                End Try
            End If
            'User Fkt
            Try
                s = dr("UserFkt").ToString
                If s <> "" Then
                    Try
                        Dim h() As String = s.Split("~"c)
                        If h.GetUpperBound(0) >= 2 Then
                            If h(0) = "Shell" Then
                                If h(1) = "SetCalledObject" Then
                                    ' The ProgID taken from the third "~" part is upper-cased to
                                    ' match the colObj cache keys shared with the other overloads.
                                    s = h(2).ToUpper
                                    Dim obj As Object = Nothing
                                    Try
                                        If Not earlyInitOff Then

                                            If colObj.Contains(s) Then
                                                obj = colObj(s)
                                            Else
                                                obj = CreateObject(s, "")
                                                colObj.Add(obj, s)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        cLog.msgBoxComm(ex, "Error Create object :" & s, True)

                                    End Try
                                    ' The CheckBox itself is the argument, so the COM object
                                    ' receives the control and not its row.
                                    If Not obj Is Nothing Then CallByName(obj, "SetCalledObject", CallType.Method, ctrl)

                                End If
                            End If
                        End If
                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Error Create object :" & s, True)
                    End Try

                End If
            Catch ex As Exception

            End Try
            '----------------------------------------------------------
            ctrl.Enabled = cUser.getEnabledAccess(dr("UserRights").ToString)
            Try
                s = ""

                s = dr("UserRightsConnectVar").ToString
                If s <> "" Then
                    ' Enabled binding for check boxes, keyed "~chk.Enabled.<resName>~<name>".
                    key = "~chk.Enabled." & resName & "~" & ctrl.Name
                    cAds.addConnect(s, key, ctrl, "Enabled", internalResName, 0)
                End If
            Catch ex As Exception

            End Try
            Try
                'Without Doubles
                If (Not colCtrl.Contains(ctrl.Name)) Then
                    ' The name is stored as both item and key. Only membership is ever checked
                    ' here.
                    colCtrl.Add(ctrl.Name, ctrl.Name)
                Else
                    'allways skip
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' GroupBox variant of the same flow, with keys prefixed "~grp.". It handles only the group box
    ''' itself, not the controls placed inside it.
    ''' </summary>
    Friend Overridable Function getItem(ByVal ctrl As System.Windows.Forms.GroupBox) As Long
        Dim flagNew As Boolean
        Dim retL As Long
        retL = 0
        '_________________________________
        Try
            hookMouseMove(ctrl)
        Catch ex As Exception

        End Try
        '_________________________________
        Try
            If ctrl Is Nothing Then Exit Function
            Dim actType As Type = ctrl.GetType()
            Dim dr As DataRow = Nothing
            dr = getRow("Control", ctrl.Name, flagNew)
            dr("Typ") = actType.Name
            Dim s As String
            ' For resName "Main" and group "grpOpts" the text key is "~grp.txt.Main~grpOpts".
            Dim key As String = "~grp.txt." & resName & "~" & ctrl.Name
            If flagNew Then
                flagSave = True
                dr("FontSize") = ctrl.Font.Size
                Try
                    If dr("Text").ToString = "" Then
                        If ctrl.Text <> "" Then
                            res.resName = subDir
                            s = res.getLanguageResStr(ctrl.Text, key, "German")
                            If s <> "" Then
                                dr("Text") = s
                                flagSave = True
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
                dr("UserRights") = ""
            End If
            dr("Key") = key
            ' Empty or whitespace-only row text clears the group box caption.
            s = dr("text").ToString.Trim
            If s <> "" Then
                res.resName = subDir
                ctrl.Text = res.resStr(s, key)
            Else
                ctrl.Text = ""
            End If
            s = dr("BackColor").ToString
            key = "~grp.BColor." & resName & "~" & ctrl.Name
            If s <> "" Then
                Try
                    ' A value without "#" yields a single element, so only the color is applied,
                    ' and an existing BackColorConnectVar is used for binding.
                    Dim h() As String = s.Split("#"c)
                    s = h(0)
                    ctrl.BackColor = Color.FromArgb(Convert.ToInt32(s))
                    If h.GetUpperBound(0) > 0 Then
                        dr("BackColorConnectVar") = h(1)
                        dr("BackColor") = h(0)
                        cAds.addConnect(h(1), key, ctrl, "BackColor", internalResName, 0)
                    Else
                        s = ""
                        s = dr("BackColorConnectVar").ToString
                        If s <> "" Then
                            cAds.addConnect(s, key, ctrl, "BackColor", internalResName, 0)
                        End If
                    End If

                Catch ex As Exception

                End Try

            Else
                ctrl.BackColor = MainBackColor
                s = ""
                s = dr("BackColorConnectVar").ToString
                If s <> "" Then
                    cAds.addConnect(s, key, ctrl, "BackColor", internalResName, 0)
                End If
            End If

            s = dr("ForeColor").ToString
            If s <> "" Then
                Try
                    ' Color.FromArgb receives the whole 32-bit value, including its alpha byte.
                    ctrl.ForeColor = Color.FromArgb(Convert.ToInt32(s))
                Catch ex As Exception

                End Try

            Else
                ctrl.ForeColor = System.Windows.Forms.Control.DefaultForeColor
            End If
            s = getStrZahl(dr("FontSize").ToString)
            If s <> "" Then
                Try
                    Dim sgr As Single = 0
                    sgr = CSng(s)
                    If Not (sgr = ctrl.Font.Size) Then
                        If sgr > 0 Then ctrl.Font = New System.Drawing.Font(ctrl.Font.FontFamily, sgr)
                    End If
                Catch exc As Exception

                End Try
            End If
            'User Fkt
            Try
                s = dr("UserFkt").ToString
                If s <> "" Then
                    Try
                        ' Fewer than three "~" parts, or a different first or second part, leaves
                        ' UserFkt without effect.
                        Dim h() As String = s.Split("~"c)
                        If h.GetUpperBound(0) >= 2 Then
                            If h(0) = "Shell" Then
                                If h(1) = "SetCalledObject" Then
                                    s = h(2).ToUpper
                                    Dim obj As Object = Nothing
                                    Try
                                        If Not earlyInitOff Then

                                            If colObj.Contains(s) Then
                                                obj = colObj(s)
                                            Else
                                                obj = CreateObject(s, "")
                                                colObj.Add(obj, s)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        cLog.msgBoxComm(ex, "Error Create object :" & s, True)

                                    End Try
                                    If Not obj Is Nothing Then CallByName(obj, "SetCalledObject", CallType.Method, ctrl)

                                End If
                            End If
                        End If
                    Catch ex As Exception
                        cLog.msgBoxComm(ex, "Error Create object :" & s, True)
                    End Try

                End If
            Catch ex As Exception

            End Try
            '----------------------------------------------------------
            ctrl.Enabled = cUser.getEnabledAccess(dr("UserRights").ToString)
            Try
                s = ""

                s = dr("UserRightsConnectVar").ToString
                If s <> "" Then
                    ' Enabled binding for group boxes, keyed "~grp.Enabled.<resName>~<name>".
                    key = "~grp.Enabled." & resName & "~" & ctrl.Name
                    cAds.addConnect(s, key, ctrl, "Enabled", internalResName, 0)
                End If
            Catch ex As Exception

            End Try
            Try
                'Without Doubles
                If (Not colCtrl.Contains(ctrl.Name)) Then
                    ' Registration happens last, so it is skipped whenever an earlier step throws
                    ' to the outer Catch.
                    colCtrl.Add(ctrl.Name, ctrl.Name)
                Else
                    'allways skip
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Function

End Class
