' Builds a bar of twelve on-screen function-key buttons (F1 to F12) in a form's panel and drives
' it. Each key position stacks three buttons: a plain one, plus hidden Shift and Ctrl buttons that
' showFktButton swaps in while a modifier is held. Keyboard presses reach handleButton through
' handleFkey, and mouse presses through the nested button classes. handleButton reads the pressed
' button's resource row, applies rights, confirmation and PLC writes, then calls callSystemFunc or
' raises evUserFkt. setFktButtonText and delFktButtonText bind captions, images and user functions
' to buttons through the same rows, and close disposes the controls.
Imports System.IO
Imports projStyleIcons.StyleIcons
Imports projTpyParser.clsTpyParser

Friend Class clsFktButton
    ''' <summary>
    ''' Copied from the form resources and assigned to res.resName before every caption and
    ''' confirmation text is looked up, so those texts come from this resource scope.
    ''' </summary>
    Public subDir As String = ""
    ''' <summary>
    ''' Both nested button classes read this on mouse down: when it is above 0 they keep the down
    ''' event, so dragging the pointer off a pressed button still runs the release handling.
    ''' </summary>
    Public lostFocusAction As Short = 0 '0= nur freigeben, bei >0 wird gefeuert
    ''' <summary>
    ''' Plain-layer buttons, added in key order with string keys "0" to "11" (key number minus one).
    ''' They are also read by 1-based numeric index, and both lookups reach the same button because
    ''' items are added in order.
    ''' </summary>
    Private FKey As Collection
    ''' <summary>
    ''' Shift-layer buttons, keyed and ordered exactly like FKey.
    ''' </summary>
    Private FKeyShft As Collection
    ''' <summary>
    ''' Ctrl-layer buttons, keyed and ordered exactly like FKey.
    ''' </summary>
    Private FKeyCtrl As Collection
    ''' <summary>
    ''' One label per key position, shared by all three layers; read only by 1-based numeric index.
    ''' </summary>
    Private LKey As Collection
    Private frmName As String
    ''' <summary>
    ''' Declared WithEvents, so assigning it hooks the form's key, activation, move and resize
    ''' handlers below, and setting it to Nothing in close detaches them.
    ''' </summary>
    Private WithEvents Mainfrm As Form
    Private pan As Panel
    Private cRes As clsResource
    Private resName As String
    ''' <summary>
    ''' WithEvents so that its SizeChanged re-lays out the buttons; buttons are only built when it
    ''' is a Panel.
    ''' </summary>
    Private WithEvents container As Control
    ''' <summary>
    ''' While this is set, showFktButton returns at once without switching layers.
    ''' </summary>
    Private tab As TabControl
    Private tabPage As TabPage
    Private tabPageShft As TabPage
    Private tabPageCtrl As TabPage
    ''' <summary>
    ''' resizeFktButton does nothing until the constructor sets this after the first build.
    ''' </summary>
    Private isInit As Boolean = False
    Private fRes As clsFormRes
    Private objFocus As Control
    ''' <summary>
    ''' Keys are "fktName~subFktName". handleButton only tests whether a key is present; it never
    ''' reads the stored Boolean. A function with a key here therefore also fires on press, not only
    ''' on release.
    ''' </summary>
    Private colFireUpDown As Collection
    ''' <summary>
    ''' Raised ByRef for button functions that callSystemFunc did not mark as handled.
    ''' </summary>
    Public Event evUserFkt(ByRef e As clsFormRes.evUserFktArgs)
    ''' <summary>
    ''' Pixels added to each button's width in resizeFktButton. With -1 a 1-pixel gap remains
    ''' between neighbours, and the container's border-coloured background shows through it.
    ''' </summary>
    Private ButtonBorderSizeOffset As Short

    ''' <summary>
    ''' Wires the bar to the form described by cFrmRes. Every failure is swallowed, so a missing
    ''' panel or resource yields a form without function buttons rather than an exception.
    ''' </summary>
    Public Sub New(ByVal cFrmRes As clsFormRes, Optional ByVal wunschFocus As Control = Nothing, Optional ByVal lostFocusHandling As Short = 0)

        Try

            Me.lostFocusAction = lostFocusHandling

            Me.subDir = cFrmRes.subDir
            resName = cFrmRes.internalResName
            ' An empty resource name only triggers a warning. Construction continues, but
            ' resizeFktButton will never lay anything out.
            If resName = "" Then
                cLog.msgBoxComm(" ErrorResname (clsFktButtom) = None!", True)
            End If

            ' res is the shared resource object; cRes keeps a reference to it, and all row lookups
            ' below go through res.
            If res Is Nothing Then
                cLog.msgBoxComm("Resources not loaded: " & resName & " !", True)
            End If

            colFireUpDown = New Collection

            cRes = res
            fRes = cFrmRes

            Me.Mainfrm = cFrmRes.getForm
            ' KeyPreview lets the form see key events before the focused control does. All
            ' modifier-layer switching and F-key handling in Mainfrm_KeyDown and Mainfrm_KeyUp
            ' depends on it.
            Mainfrm.KeyPreview = True
            frmName = Mainfrm.Name

            Try
                container = cFrmRes.getFktContainer
                ' The type test is exact, so a class derived from Panel is not accepted. In that
                ' case, or with any other container, no buttons are built and isInit stays False.
                If container.GetType Is GetType(Panel) Then
                    pan = container
                    addFktButton(pan)
                    ' isInit must be True before resizeFktButton runs, otherwise that call returns
                    ' without laying out the buttons.
                    isInit = True
                    resizeFktButton(pan)
                End If
            Catch ex As Exception

            End Try

            Try
                objFocus = wunschFocus
                ' Without a preferred control, focus goes to the form itself, which still receives
                ' keys through KeyPreview.
                If objFocus Is Nothing Then
                    objFocus = Mainfrm
                End If
            Catch ex As Exception

            End Try
            Try
                objFocus.Focus()
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Disposes every label and button of all three layers and empties the collections. Later
    ''' lookups by key then throw, and those exceptions are swallowed by their callers.
    ''' </summary>
    Public Sub close()
        Dim b As Button
        Dim l As Label
        Try

            If LKey IsNot Nothing Then
                For Each l In LKey
                    l.Dispose()
                Next
                LKey.Clear()
            End If
            If FKey IsNot Nothing Then
                For Each b In FKey
                    b.Dispose()
                Next
                FKey.Clear()
            End If

            If FKeyCtrl IsNot Nothing Then
                For Each b In FKeyCtrl
                    b.Dispose()
                Next
                FKeyCtrl.Clear()
            End If

            If FKeyShft IsNot Nothing Then
                For Each b In FKeyShft
                    b.Dispose()
                Next
                FKeyShft.Clear()
            End If
            ' Clearing this drops the press-event registrations, so a reused instance starts with
            ' none.
            If colFireUpDown IsNot Nothing Then
                colFireUpDown.Clear()
            End If
            ' Clearing Mainfrm unhooks the form's events. The container stays hooked, but an
            ' emptied resName makes any later resizeFktButton call stop at its early-return check.
            Mainfrm = Nothing
            resName = ""

        Catch ex As Exception

        End Try
    End Sub

    '*****************************************************************************************************************
    '*****************************************************************************************************************
    '*****************************************************************************************************************
    Private Function addFktButton(ByVal cont As Control) As Long
        ' Fills cont with the twelve label and button columns, using global style settings for
        ' size, colours and flat style. The return value is always 0; errors per key only skip
        ' that key.
        Dim ctl As Control
        Dim i As Short
        Dim keyLabel As Label
        Dim b As Button
        Dim l As Integer
        Dim MyFontSize As Font = Nothing
        Dim bCol As Color
        Dim fCol As Color
        Dim lblFontColor As Color
        Dim borderCol As Color
        Dim lblCol As Color
        Dim btnBorderSizeOffset As Short = 1
        Dim fs As FlatStyle = FlatStyle.Standard
        Dim minSize As Integer
        addFktButton = 0

        Try
            ' The panel height comes from the global fktButtonHeight. Every button height below is
            ' this value minus the label row.
            cont.Height = fktButtonHeight
        Catch ex As Exception

        End Try


        Try
            ' A value of 0 means "not configured": the bar then uses MainBackColor with the
            ' default text colour. Otherwise the value is an ARGB colour, and the text gets a
            ' contrasting colour.
            If fktButtonBackColor <> 0 Then
                bCol = Color.FromArgb(fktButtonBackColor)
                fCol = ContrastColor(bCol)
            Else
                bCol = MainBackColor
                fCol = Control.DefaultForeColor
            End If
        Catch ex As Exception
            bCol = MainBackColor
        End Try

        Try
            ' Without a configured border colour, the text colour of the buttons is used as the
            ' border.
            If fktButtonBorderColor <> 0 Then
                borderCol = Color.FromArgb(fktButtonBorderColor)
            Else
                borderCol = fCol
            End If
        Catch ex As Exception
            borderCol = Color.Gray
        End Try

        Try
            ' fktButtonStyle selects the look: 0 standard buttons, 1 flat with a 1-pixel border, 2
            ' flat without a border, 3 and above flat custom-painted buttons whose key name is
            ' drawn by myButton3.
            Select Case fktButtonStyle
                ' Standard buttons with a dark blue key-label row; no width offset, so neighbours
                ' touch.
                Case 0
                    fs = FlatStyle.Standard
                    lblCol = Color.DarkBlue
                    lblFontColor = Color.White
                    btnBorderSizeOffset = 0
                    ButtonBorderSizeOffset = btnBorderSizeOffset
                    Try
                        If fktLabelBackColor <> 0 Then
                            lblCol = Color.FromArgb(fktLabelBackColor)
                            lblFontColor = ContrastColor(lblCol)
                        End If
                    Catch ex As Exception

                    End Try
                ' Flat buttons draw their own 1-pixel border, so the width offset stays 0.
                Case 1
                    fs = FlatStyle.Flat
                    lblCol = Color.DarkGray
                    lblFontColor = Color.White
                    btnBorderSizeOffset = 1
                    ButtonBorderSizeOffset = 0
                    Try
                        If fktLabelBackColor <> 0 Then
                            lblCol = Color.FromArgb(fktLabelBackColor)
                            lblFontColor = ContrastColor(lblCol)
                        End If
                    Catch ex As Exception

                    End Try
                ' Borderless flat buttons. The -1 width offset leaves a 1-pixel gap of container
                ' colour as the separator.
                Case 2
                    fs = FlatStyle.Flat
                    lblCol = Color.DarkGray
                    lblFontColor = Color.White
                    btnBorderSizeOffset = 0
                    ButtonBorderSizeOffset = -1
                    Try
                        If fktLabelBackColor <> 0 Then
                            lblCol = Color.FromArgb(fktLabelBackColor)
                            lblFontColor = ContrastColor(lblCol)
                        End If
                    Catch ex As Exception

                    End Try
                ' The label takes the button colour, and the global fktLabelBackColor is
                ' overwritten with it. Any later reader of that setting sees the button colour.
                Case Else
                    fs = FlatStyle.Flat
                    lblCol = bCol
                    lblFontColor = ContrastColor(lblCol)
                    btnBorderSizeOffset = 0
                    ButtonBorderSizeOffset = -1
                    fktLabelBackColor = bCol.ToArgb
            End Select
        Catch ex As Exception

        End Try

        Try
            ' Sets the colour of the field container, not of cont. The 1-pixel gaps between
            ' buttons show this border colour.
            container.BackColor = borderCol
        Catch ex As Exception

        End Try

        Try
            ' Tries the form's font, then the container's font, then Arial. If all three fail,
            ' MyFontSize stays Nothing and the label height falls back to 14 below.
            MyFontSize = New Font(Mainfrm.Font.Name, fktLabelFontSize, FontStyle.Bold)
        Catch ex As Exception
            Try
                MyFontSize = New Font(cont.Font.Name, fktLabelFontSize, FontStyle.Bold)
            Catch ex1 As Exception
                Try
                    MyFontSize = New Font("Arial", fktLabelFontSize, FontStyle.Bold)
                Catch ex2 As Exception

                End Try
            End Try
        End Try

        Try
            Try
                ' Label row height: a font line height of 16.4 px gives CInt(16.4) + 3 = 19, so
                ' each button starts 19 px down and is panel height minus 19 tall.
                minSize = CInt(MyFontSize.GetHeight) + 3
            Catch ex As Exception
                minSize = 14
            End Try

            ' Fresh collections on every build; controls removed from cont below are not disposed
            ' here.
            FKey = New Collection
            FKeyShft = New Collection
            FKeyCtrl = New Collection
            LKey = New Collection

            ' Empties the container before the twelve columns are added.
            For Each ctl In cont.Controls
                cont.Controls.Remove(ctl)
            Next

            cont.AutoSize = False

            ' i runs 0 to 11 for F1 to F12. Each key has its own Try, so an error in one column
            ' leaves the others intact.
            For i = 0 To 11

                Try

                    l = minSize

                    keyLabel = New Label
                    keyLabel.Top = 0
                    keyLabel.Height = l
                    keyLabel.Text = "F" & CStr(i + 1)
                    keyLabel.Visible = True
                    keyLabel.Name = "lblF" & Format(i + 1, "00")
                    keyLabel.BackColor = lblCol
                    keyLabel.ForeColor = lblFontColor
                    keyLabel.TextAlign = ContentAlignment.MiddleCenter
                    keyLabel.Font = MyFontSize
                    ' For style 3 and above the label sizes itself and l becomes 0, so the buttons
                    ' cover the full height. The label is then hidden, because myButton3 paints
                    ' the key name inside the button.
                    If fktButtonStyle >= 3 Then
                        keyLabel.AutoSize = True
                        l = 0
                    Else
                        keyLabel.AutoSize = False
                    End If
                    keyLabel.TabIndex = 0
                    cont.Controls.Add(keyLabel)
                    LKey.Add(keyLabel)

                    'FKey:
                    If fktButtonStyle >= 3 Then
                        ' The button class follows the style. handleFkey casts to the same class
                        ' by the same test, so both places must change together.
                        b = New myButton3(Me, "F" & CStr(i + 1))
                        keyLabel.Visible = False
                    Else
                        b = New myButton1(Me, "F" & CStr(i + 1))
                    End If
                    ' handleButton derives key and layer from this name pattern (btnFxx,
                    ' btnShftFxx, btnStrgFxx); renaming breaks that mapping.
                    b.Name = "btnF" & Format(i + 1, "00")
                    b.Text = ""
                    b.Visible = True
                    b.Top = l
                    b.Height = cont.Height - l
                    b.AutoSize = False
                    b.TextAlign = ContentAlignment.MiddleCenter
                    b.ImageAlign = ContentAlignment.MiddleCenter
                    b.TextImageRelation = TextImageRelation.ImageAboveText
                    b.UseVisualStyleBackColor = True
                    b.UseCompatibleTextRendering = True
                    b.TabStop = False
                    b.TabIndex = 0
                    b.BackColor = bCol
                    b.ForeColor = fCol
                    b.FlatAppearance.BorderColor = borderCol
                    b.FlatAppearance.BorderSize = btnBorderSizeOffset
                    b.FlatStyle = fs
                    ' The tag links the button to its key label and layer (0 plain, 1 Shift, 2
                    ' Ctrl). btn_BackColorChanged uses it to recolour the shared label.
                    b.Tag = New clsButtonTag(keyLabel, 0)

                    cont.Controls.Add(b)
                    ' String key is the zero-based index, so F1 is stored under "0".
                    FKey.Add(b, CStr(i))


                    ' ShftFKey:
                    If fktButtonStyle >= 3 Then
                        b = New myButton3(Me, "F" & CStr(i + 1))
                        keyLabel.Visible = False
                    Else
                        b = New myButton1(Me, "F" & CStr(i + 1))
                    End If
                    b.Name = "btnShftF" & Format(i + 1, "00")
                    b.Text = ""
                    ' Shift buttons sit exactly over the plain ones but start hidden;
                    ' showFktButton only toggles Visible.
                    b.Visible = False
                    b.Top = l
                    b.Height = cont.Height - l
                    b.AutoSize = False
                    b.TextAlign = ContentAlignment.MiddleCenter
                    b.ImageAlign = ContentAlignment.MiddleCenter
                    b.TextImageRelation = TextImageRelation.ImageAboveText
                    b.UseVisualStyleBackColor = True
                    b.UseCompatibleTextRendering = True
                    b.TabStop = False
                    b.TabIndex = 0
                    b.BackColor = bCol
                    b.ForeColor = fCol
                    b.FlatAppearance.BorderColor = borderCol
                    b.FlatAppearance.BorderSize = btnBorderSizeOffset
                    b.FlatStyle = fs
                    b.Tag = New clsButtonTag(keyLabel, 1)

                    cont.Controls.Add(b)
                    ' Same zero-based key scheme as FKey, so one index serves every layer.
                    FKeyShft.Add(b, CStr(i))

                    ' StrgFKey:
                    If fktButtonStyle >= 3 Then
                        b = New myButton3(Me, "F" & CStr(i + 1))
                        keyLabel.Visible = False
                    Else
                        b = New myButton1(Me, "F" & CStr(i + 1))
                    End If
                    b.Name = "btnStrgF" & Format(i + 1, "00")
                    b.Text = ""
                    b.Visible = False
                    b.Top = l
                    b.Height = cont.Height - l
                    b.AutoSize = False
                    b.TextAlign = ContentAlignment.MiddleCenter
                    b.ImageAlign = ContentAlignment.MiddleCenter
                    b.TextImageRelation = TextImageRelation.ImageAboveText
                    b.UseVisualStyleBackColor = True
                    b.UseCompatibleTextRendering = True
                    b.TabStop = False
                    b.TabIndex = 0
                    b.BackColor = bCol
                    b.ForeColor = fCol
                    b.FlatAppearance.BorderColor = borderCol
                    b.FlatAppearance.BorderSize = btnBorderSizeOffset
                    b.FlatStyle = fs
                    ' Layer 2 marks the Ctrl button in its tag, matching shift value 2 in
                    ' showFktButton and handleButton.
                    b.Tag = New clsButtonTag(keyLabel, 2)

                    cont.Controls.Add(b)
                    FKeyCtrl.Add(b, CStr(i))

                Catch ex As Exception

                End Try


            Next


        Catch ex As Exception
            ' Reached only for failures outside the per-key Try, for example when the container's
            ' control list cannot be changed.
            cBuild.msgBoxComm(ex, "Error add FktButton!")
        End Try
    End Function

    ''' <summary>
    ''' Binds a caption, image and user function to the button for FktKey on the given layer. The
    ''' binding is stored in the form's resource row, but only when the row is free or already holds
    ''' the same text. It also registers the function's press-event flag.
    ''' </summary>
    Friend Sub setFktButtonText(ByVal FktKey As Keys, ByVal shift As Integer, ByVal text As String, ByVal image As Image, ByVal userFkt As String, ByVal subFkt As String, ByVal fireDownAndUpEvent As Boolean)
        Dim x As Integer
        Dim btn As Button
        Dim cRow As DataRow
        Dim oldText As String
        Dim key As String

        Try
            ' Keys.F1 to Keys.F12 are consecutive enum values. F5 gives x = 4, which selects
            ' collection key "4" and resource row "btnF05".
            x = FktKey - Keys.F1
            If (x < 0) Or (x > 11) Then
                Return
            End If

            btn = Nothing
            ' A shift value other than 0, 1 or 2 leaves btn Nothing. The registration below still
            ' runs before the method returns.
            If shift = 0 Then
                btn = FKey.Item(CStr(x))
            ElseIf shift = 1 Then
                btn = FKeyShft.Item(CStr(x))
            ElseIf shift = 2 Then
                btn = FKeyCtrl.Item(CStr(x))
            End If

            Try
                ' Only the first call for a function stores its flag. Because handleButton only
                ' tests for the key, even a False registered here enables press events.
                If Not colFireUpDown.Contains(userFkt & "~" & subFkt) Then
                    colFireUpDown.Add(fireDownAndUpEvent, userFkt & "~" & subFkt)
                End If
            Catch ex As Exception

            End Try

            If btn Is Nothing Then Return

            Try
                ' The row name never includes the layer, so the Shift and Ctrl buttons of a key
                ' share the resource row of the plain button.
                Dim name As String = "btnF" & Format(x + 1, "00")
                key = "~btn.txt." & Me.resName & "~" & name

                cRow = res.DataRowForm(Me.resName, name)
                If cRow IsNot Nothing Then
                    oldText = cRow.Item("Text").ToString()
                    ' A row already bound to a different text is left untouched, and the button
                    ' then keeps no caption from this call.
                    If (oldText = "") Or (oldText = text) Then
                        'If true then first setting (we take current Resources, if <> ""), then nothing happens...
                        'Interof resources beween different apps: strings are overwritten!!!
                        res.resName = subDir
                        ' The translated text for the resource key becomes the caption; the lookup
                        ' scope is switched to subDir first.
                        oldText = res.resStr(text, key)

                        ' Nothing is written when the translation is empty and no user function is
                        ' given.
                        If (oldText <> "") Or (userFkt <> "") Then
                            btn.Text = oldText
                            ' An image already on the button is kept; the supplied image only
                            ' fills an empty slot.
                            If btn.Image Is Nothing Then
                                btn.Image = image
                                btn.ImageAlign = ContentAlignment.MiddleCenter
                            End If
                            cRow.Item("Text") = text
                            oldText = cRow.Item("UserFkt").ToString()
                            ' The first stored function binding wins; later calls do not replace a
                            ' non-empty UserFkt.
                            If oldText = "" Then
                                cRow.Item("UserFkt") = userFkt & "~" & subFkt
                            End If
                            oldText = cRow.Item("Image").ToString()
                            If oldText = "" Then
                                ' Without a caption, the "fkt~sub" string serves as the name for
                                ' the image lookup.
                                If text = "" Then
                                    text = userFkt & "~" & subFkt
                                End If
                                ' A registered function that has its own default icon gets no
                                ' image entry. An unregistered function (FuncStr Nothing) always
                                ' gets the dynamic-folder lookup.
                                Dim uf As userFktData = res.getUserFkt(userFkt & "~" & subFkt)
                                If uf.FuncStr IsNot Nothing Then
                                    If uf.DefIcon = DefIconNames.NULL Then
                                        cRow.Item("Image") = existImageInDynamicPicFolder(text, image)
                                    End If
                                Else
                                    cRow.Item("Image") = existImageInDynamicPicFolder(text, image)
                                End If
                            End If

                        End If
                    End If
                Else
                    ' Without a resource row nothing is stored. The button still gets the
                    ' translated caption, or an empty one when text is empty, plus the image if it
                    ' has none.
                    oldText = ""
                    If text <> "" Then
                        res.resName = subDir
                        oldText = res.resStr(text, key)
                    End If
                    btn.Text = oldText
                    If btn.Image Is Nothing Then
                        btn.Image = image
                        btn.ImageAlign = ContentAlignment.MiddleCenter
                    End If
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Removes a binding made by setFktButtonText. Row and button are cleared only if the row's
    ''' stored Text equals text, so another binding on the same key survives. Like setFktButtonText,
    ''' it still registers the press-event flag.
    ''' </summary>
    Friend Sub delFktButtonText(ByVal FktKey As Keys, ByVal shift As Integer, ByVal text As String, ByVal image As Image, ByVal userFkt As String, ByVal subFkt As String, ByVal fireDownAndUpEvent As Boolean)
        Dim x As Integer
        Dim btn As Button
        Dim cRow As DataRow

        Try
            x = FktKey - Keys.F1
            If (x < 0) Or (x > 11) Then
                Return
            End If

            btn = Nothing
            ' Three separate Ifs act like an ElseIf chain because shift has exactly one value.
            If shift = 0 Then
                btn = FKey.Item(CStr(x))
            End If
            If shift = 1 Then
                btn = FKeyShft.Item(CStr(x))
            End If
            If shift = 2 Then
                btn = FKeyCtrl.Item(CStr(x))
            End If

            Try
                If Not colFireUpDown.Contains(userFkt & "~" & subFkt) Then
                    colFireUpDown.Add(fireDownAndUpEvent, userFkt & "~" & subFkt)
                End If
            Catch ex As Exception

            End Try

            Try
                Dim name As String = "btnF" & Format(x + 1, "00")

                cRow = res.DataRowForm(Me.resName, name)
                If cRow IsNot Nothing Then

                    ' Text, function and image are all emptied together. The button itself is only
                    ' reset when the layer was valid.
                    If cRow.Item("Text").ToString() = text Then
                        cRow.Item("Text") = ""
                        cRow.Item("UserFkt") = ""
                        cRow.Item("Image") = ""
                        If btn IsNot Nothing Then
                            btn.Text = ""
                            btn.Image = Nothing
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Spreads the twelve columns evenly across the panel width and then resets the bar to the
    ''' plain layer. It does nothing before initialisation or after close.
    ''' </summary>
    Private Function resizeFktButton(Optional ByVal cont As Panel = Nothing) As Long
        ' Static in an instance method, so each instance remembers its own last panel; calls
        ' without an argument reuse it.
        Static oldContainer As Panel = Nothing
        Dim i As Integer
        Dim w As Integer
        Dim l As Integer
        Dim b1 As Button
        Dim b2 As Button
        Dim b3 As Button
        Dim keyLabel As Label

        resizeFktButton = 0

        ' Both guards make the method a no-op before the constructor finishes and after close.
        If Not isInit Then Return resizeFktButton
        If resName = "" Then Return resizeFktButton

        Try
            If cont Is Nothing Then
                cont = oldContainer
            End If
            oldContainer = cont

            ' Rebuilds the columns when none exist yet.
            If FKey Is Nothing Then
                addFktButton(cont)
            Else
                If FKey.Count = 0 Then
                    addFktButton(cont)
                End If
            End If

            cont.AutoSize = False
            ' Width 1000 gives w = Fix(83.33) = 83. Columns start at 0, 83, 166 and so on, up to
            ' 913 for F12.
            w = Fix(cont.Width / FKey.Count)
            l = 0
            For i = 1 To FKey.Count
                keyLabel = LKey.Item(i)
                b1 = FKey.Item(i)
                keyLabel.Left = l
                ' Auto-sized labels of style 3 and above keep their own width.
                If fktButtonStyle < 3 Then
                    keyLabel.Width = w + ButtonBorderSizeOffset
                End If
                b1.Left = l
                b1.Width = w + ButtonBorderSizeOffset
                ' The last column absorbs the rounding rest: with width 1000 it is 1000 - 913 = 87
                ' wide and reaches the right edge exactly.
                If i = LKey.Count Then
                    b1.Width = cont.Width - l
                    keyLabel.Width = cont.Width - l
                End If
                b2 = FKeyShft.Item(i)
                b2.Left = b1.Left
                ' The offset is applied again on top of b1's width. With -1, the Shift and Ctrl
                ' buttons end up one pixel narrower than the plain button.
                b2.Width = b1.Width + ButtonBorderSizeOffset
                b3 = FKeyCtrl.Item(i)
                b3.Left = b1.Left
                b3.Width = b1.Width + ButtonBorderSizeOffset
                l += w
            Next

        Catch ex As Exception

        End Try

        ' Requests the plain layer; this only repaints if another layer was showing.
        showFktButton()

    End Function

    ''' <summary>
    ''' Layer most recently requested. btn_BackColorChanged reads it, so only the visible layer
    ''' recolours the shared labels.
    ''' </summary>
    Dim aktShift As Integer
    ''' <summary>
    ''' Makes the buttons of one layer visible (0 plain, 1 Shift, 2 Ctrl) and hides the other two.
    ''' For style 3 and above it also gives the shared key labels that layer's colours.
    ''' </summary>
    Friend Function showFktButton(Optional ByVal shift As Integer = 0) As Long
        Dim i As Integer
        Dim b1 As Button
        Dim b2 As Button
        Dim b3 As Button
        Dim keyLabel As Label
        ' Set before the early returns, so aktShift follows each request even when nothing is
        ' redrawn.
        aktShift = shift
        showFktButton = 0

        If tab IsNot Nothing Then
            Return showFktButton
        End If

        ' Per-instance static that starts at 0, matching the visibility set in addFktButton.
        ' Repeated requests for the layer already shown return at once.
        Static asstshift As Integer
        If asstshift = shift Then Return showFktButton

        Try

            For i = 1 To LKey.Count
                b1 = FKey.Item(i)
                b2 = FKeyShft.Item(i)
                b3 = FKeyCtrl.Item(i)
                ' With hidden labels of style 3 and above, the label still takes the colours of
                ' the visible layer's button.
                If fktButtonStyle >= 3 Then
                    keyLabel = LKey.Item(i)
                    Select Case shift
                        Case 1
                            keyLabel.BackColor = b2.BackColor
                            keyLabel.ForeColor = b2.ForeColor
                        Case 2
                            keyLabel.BackColor = b3.BackColor
                            keyLabel.ForeColor = b3.ForeColor
                        Case Else
                            keyLabel.BackColor = b1.BackColor
                            keyLabel.ForeColor = b1.ForeColor
                    End Select
                End If
                ' Any value other than 1 or 2 falls back to the plain layer.
                Select Case shift
                    Case 1
                        b1.Visible = False
                        b2.Visible = True
                        b3.Visible = False
                    Case 2
                        b1.Visible = False
                        b2.Visible = False
                        b3.Visible = True
                    Case Else
                        b1.Visible = True
                        b2.Visible = False
                        b3.Visible = False
                End Select

            Next

            ' Recorded only after the loop succeeds, so a failed switch is retried on the next
            ' call.
            asstshift = shift

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' A modifier released while another window is active never reaches this form's KeyUp, so the
    ''' plain layer is restored when the form loses activation.
    ''' </summary>
    Private Sub Mainfrm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mainfrm.Deactivate
        Try
            showFktButton()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles form shortcuts, selects the button layer from the held modifiers, then passes F-key
    ''' presses on as press events.
    ''' </summary>
    Private Sub Mainfrm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Mainfrm.KeyDown
        Try
            ' ... hide function key buttons and display alternate ones according to the modifier pressed
            If e.Control And e.KeyCode = Keys.P Then
                showFktButton(1)
                Try
                    fRes.printIt()
                Catch ex As Exception

                End Try
                ' Keeps the character from reaching the focused control.
                e.SuppressKeyPress = True
            End If
            If e.Control And e.KeyCode = Keys.R Then
                showFktButton(1)
                Try
                    fRes.edit()
                Catch ex As Exception

                End Try
                e.SuppressKeyPress = True
            End If
            If e.Control And e.KeyCode = Keys.L Then
                showFktButton(1)
                Try
                    ' The login request is handed to the refresh timer with a 1 ms interval, so it
                    ' runs from the timer tick and not inside this key handler.
                    flagShowLogin = True
                    fRefresh.tmrRefresh.Interval = 1
                    fRefresh.tmrRefresh.Enabled = True
                Catch ex As Exception

                End Try
                e.SuppressKeyPress = True
            End If
            ' Shift is checked first, so Shift+Ctrl shows the Shift layer. handleFkey, however,
            ' picks the Ctrl collection when both are held. Alt and no modifier both show the
            ' plain layer.
            If e.Shift Then
                showFktButton(1)
            Else
                If e.Control Then
                    showFktButton(2)
                Else
                    If e.Alt Then
                        showFktButton()
                    Else
                        showFktButton()
                    End If
                End If
            End If


            ' ... execute function key actions if needed
            If (e.KeyCode >= Keys.F1) And (e.KeyCode <= Keys.F12) Then
                ' The key becomes a 1-based number: F1 gives 1 and F12 gives 12.
                handleFkey(e.KeyCode - Keys.F1 + 1, e.Shift, e.Control, False)
            End If

        Catch ex As Exception

        End Try

        Try
            ' Kept in its own Try so F10 is marked handled even if the handling above threw.
            If e.KeyCode = Keys.F10 Then
                e.Handled = True
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shows the plain layer again once no modifier key remains held.
    ''' </summary>
    Friend Sub fktKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If e.Modifiers = Keys.None Then
                showFktButton()
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Mainfrm_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Mainfrm.KeyUp
        Try
            ' Clears Handled before the shared resource object sees this key-up.
            e.Handled = False
            ' Every key-up of the form is passed to the shared resource object first.
            res.fktKeyUp(e)

            ' The release of an F key is sent on as the button's release event.
            If (e.KeyCode >= Keys.F1) And (e.KeyCode <= Keys.F12) Then
                handleFkey(e.KeyCode - Keys.F1 + 1, e.Shift, e.Control, True)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs a function button's action for a press (up False) or a release (up True), from the
    ''' keyboard or the mouse. The action is defined by the resource row named after the pressed
    ''' button. The return value is always 0.
    ''' </summary>
    Private Function handleButton(ByVal btnName As String, ByVal up As Boolean, ByVal mouseClick As Boolean) As Long
        Dim cRow As DataRow
        Dim rowRights As String
        Dim fireEvent As Boolean
        Dim mrp As MsgBoxResult
        Dim msg As String
        Dim keyCode As Keys
        Dim shift As Integer
        Dim EvUserFktArg As clsFormRes.evUserFktArgs
        Dim mess As String
        Dim leg As String
        Dim evUserFktArr() As String
        Dim b As Button = Nothing
        Dim lb As Label
        Dim btnT As String

        handleButton = 0

        Static contr As Control

        If Not up Then
            Try
                contr = Mainfrm.ActiveControl
            Catch ex As Exception
                contr = Nothing
            End Try
        End If

        cRow = Nothing
        Try

            'Zuerst ShftCtrl, Shft, Strg handeln:
            shift = 0
            ' The layer comes from the name: "btnShftF05" loses "Shft" and becomes "btnF05" with
            ' shift 1.
            btnT = btnName
            If InStr(btnT, "Shft") > 0 Then
                btnT = btnT.Replace("Shft", "")
                shift = 1
            End If
            ' Strg is checked after Shft, so "btnShftStrgF05" from handleFkey ends as "btnF05"
            ' with shift 2.
            If InStr(btnT, "Strg") > 0 Then
                btnT = btnT.Replace("Strg", "")
                shift = 2
            End If
            ' Alt yields shift 3. It selects no collection of its own and is treated as the plain
            ' layer below.
            If InStr(btnT, "Alt") > 0 Then
                btnT = btnT.Replace("Alt", "")
                shift = 3
            End If

            ' Any unknown name gives Keys.None, so the label and button effects below are skipped
            ' and b stays Nothing.
            Select Case btnT
                Case "btnF01"
                    keyCode = Keys.F1
                Case "btnF02"
                    keyCode = Keys.F2
                Case "btnF03"
                    keyCode = Keys.F3
                Case "btnF04"
                    keyCode = Keys.F4
                Case "btnF05"
                    keyCode = Keys.F5
                Case "btnF06"
                    keyCode = Keys.F6
                Case "btnF07"
                    keyCode = Keys.F7
                Case "btnF08"
                    keyCode = Keys.F8
                Case "btnF09"
                    keyCode = Keys.F9
                Case "btnF10"
                    keyCode = Keys.F10
                Case "btnF11"
                    keyCode = Keys.F11
                Case "btnF12"
                    keyCode = Keys.F12
                Case Else
                    keyCode = Keys.None
            End Select

            Try
                Dim s As Short = 0
                ' The collections are read by 1-based index here, so F5 gives s = 5.
                If keyCode > Keys.None Then
                    s = keyCode - Keys.F1 + 1
                    Try
                        lb = LKey.Item(s)
                        Select Case shift
                            Case 1
                                b = FKeyShft.Item(s)
                            Case 2
                                b = FKeyCtrl.Item(s)
                            Case Else
                                b = FKey.Item(s)
                        End Select

                        ' On release the label gets back its colour by the same rules as in
                        ' addFktButton. On press it turns transparent with a sunken 3D border as a
                        ' pressed cue.
                        If up Then
                            If fktButtonStyle >= 3 Then
                                lb.BackColor = b.BackColor
                            ElseIf fktLabelBackColor <> 0 Then
                                lb.BackColor = Color.FromArgb(fktLabelBackColor)
                            Else
                                lb.BackColor = If(fktButtonStyle = 0, Color.DarkBlue, Color.DarkGray)
                            End If
                            lb.BorderStyle = BorderStyle.None
                        Else
                            lb.BackColor = Color.Transparent
                            lb.BorderStyle = BorderStyle.Fixed3D
                        End If
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try

            Try
                If b IsNot Nothing Then
                    ' A disabled button fires nothing on press or release. The "not released"
                    ' message appears only when the button has no image, and it is looked up in
                    ' the "System" scope.
                    If b.Enabled = False Then
                        Try
                            Dim img As Image = Nothing
                            img = b.Image

                            If img Is Nothing Then
                                res.resName = "System"
                                cLog.msgBoxComm(res.resStr("Funktion nicht freigegeben!"))
                            End If
                            img = Nothing
                        Catch ex As Exception

                        End Try
                        Return handleButton
                    End If
                End If
            Catch ex As Exception

            End Try


            ' The row is looked up under the full button name, layer part included. Without a row,
            ' nothing further happens, not even a PLC write.
            cRow = res.DataRowForm(Me.resName, btnName)
            If cRow Is Nothing Then
                Exit Try
            End If

            ' Press phase: an event is raised only for functions whose key is in colFireUpDown.
            ' The Exit Try after it means messages and PLC writes run only on release.
            If Not up Then
                cRow = res.DataRowForm(Me.resName, btnName)
                If cRow IsNot Nothing Then
                    Try
                        mess = cRow.Item("UserFkt").ToString()
                        If mess <> "" Then
                            EvUserFktArg = New clsFormRes.evUserFktArgs
                            Try
                                ' UserFkt is "fkt~sub~path~parameter". Missing trailing parts
                                ' leave those fields at their defaults, and extra parts beyond the
                                ' fourth are ignored.
                                evUserFktArr = mess.Split("~")
                                EvUserFktArg.fktName = evUserFktArr(0)
                                If evUserFktArr.GetUpperBound(0) > 0 Then EvUserFktArg.subFktName = evUserFktArr(1)
                                If evUserFktArr.GetUpperBound(0) > 1 Then EvUserFktArg.path = evUserFktArr(2)
                                If evUserFktArr.GetUpperBound(0) > 2 Then EvUserFktArg.parameter = evUserFktArr(3)
                                If colFireUpDown.Contains(EvUserFktArg.fktName & "~" & EvUserFktArg.subFktName) Then fireEvent = True
                            Catch ex As Exception

                            End Try
                            If fireEvent Then
                                Try
                                    rowRights = cRow.Item("UserRights").ToString()
                                Catch ex As Exception
                                    rowRights = ""
                                End Try
                                ' An empty rights field means allowed, and a failing rights check
                                ' means denied. The event is still raised, and the handler decides
                                ' using userRightsResult.
                                If rowRights = "" Then
                                    EvUserFktArg.userRightsResult = True
                                Else
                                    Try
                                        EvUserFktArg.userRightsResult = cUser.getUserRightsAccess(rowRights)
                                    Catch ex As Exception
                                        EvUserFktArg.userRightsResult = False
                                    End Try
                                End If
                                EvUserFktArg.keyCode = keyCode
                                EvUserFktArg.shift = shift
                                EvUserFktArg.buttonUp = up
                                EvUserFktArg.mouseClick = mouseClick
                                EvUserFktArg.cFormRes = Me.fRes
                                EvUserFktArg.ctrl = b
                                callSystemFunc(EvUserFktArg)
                                ' callSystemFunc gets the first chance; evUserFkt is raised only
                                ' when it leaves handled False.
                                If Not EvUserFktArg.handled Then
                                    RaiseEvent evUserFkt(EvUserFktArg)
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                End If
                Exit Try
            End If

            ' Release phase: optional confirmation, then the PLC write, then the user function.
            EvUserFktArg = New clsFormRes.evUserFktArgs
            Try
                rowRights = cRow.Item("UserRights").ToString()
            Catch ex As Exception
                rowRights = Nothing
            End Try
            ' Only a failed read leaves rowRights Nothing. An empty UserRights field is still passed to
            ' getUserRightsAccess.
            If rowRights Is Nothing Then
                EvUserFktArg.userRightsResult = True
            Else
                Try
                    EvUserFktArg.userRightsResult = cUser.getUserRightsAccess(rowRights)
                Catch ex As Exception
                    EvUserFktArg.userRightsResult = False
                End Try
            End If

            ' A confirmation text needs both Msg and KeyMsg; it is translated in subDir with
            ' KeyMsg as the resource key.
            msg = ""
            mess = cRow.Item("Msg").ToString()
            leg = cRow.Item("KeyMsg").ToString()
            If Not (leg = "") And Not (mess = "") Then
                res.resName = subDir
                msg = res.resStr(mess, leg)
            End If
            Try
                mess = cRow.Item("MsgDone").ToString()
            Catch ex As Exception
                mess = ""
            End Try
            ' MsgDone "1" suppresses the confirmation even when a text exists.
            If mess = "1" Then msg = ""
            If msg <> "" Then
                'DB-Settings Flags:
                'Confirm / MsgDone: im Dateneditor ist hier in der Combobox folgende Text: 
                'EIN (wenn <"" wird nachgefragt) oder AUS (wenn ="" wird nicht nachgefragt)
                If up Then
                    Dim projName As String = projSettings("ProjectName")
                    ' The plain layer is restored before the modal box takes over input.
                    showFktButton()
                    ' A system-modal OK/Cancel box titled with the project name. Cancel ends the
                    ' handling here, with no PLC write and no function call.
                    mrp = MsgBox(msg, vbSystemModal Or vbOKCancel Or vbQuestion, projName)
                    If mrp = vbOK Then
                        EvUserFktArg.msgBoxResult = MsgBoxResult.Ok
                    Else
                        Exit Try
                    End If
                Else
                    Exit Try
                End If
            End If

            'PLC Fkt handling:
            Try
                ' A non-empty PLCFkt value is passed to cAds.WriteToPLC before the user function.
                ' A failure there is swallowed, so the function still runs.
                mess = cRow.Item("PLCFkt").ToString()
                If mess <> "" Then
                    cAds.WriteToPLC(mess, True, False)
                End If
            Catch ex As Exception

            End Try

            Try
                ' The release always reaches callSystemFunc, even when UserFkt is empty: splitting
                ' "" yields one empty element, so fktName is "".
                mess = cRow.Item("UserFkt").ToString()
                evUserFktArr = mess.Split("~")
                ' The release arguments are built afresh here, so they carry only the fields set
                ' below.
                EvUserFktArg = New clsFormRes.evUserFktArgs
                EvUserFktArg.fktName = evUserFktArr(0)
                If evUserFktArr.GetUpperBound(0) > 0 Then EvUserFktArg.subFktName = evUserFktArr(1)
                If evUserFktArr.GetUpperBound(0) > 1 Then EvUserFktArg.path = evUserFktArr(2)
                If evUserFktArr.GetUpperBound(0) > 2 Then EvUserFktArg.parameter = evUserFktArr(3)
                EvUserFktArg.keyCode = keyCode
                EvUserFktArg.shift = shift
                EvUserFktArg.buttonUp = up
                EvUserFktArg.mouseClick = mouseClick
                EvUserFktArg.cFormRes = Me.fRes
                EvUserFktArg.ctrl = b
                callSystemFunc(EvUserFktArg)
                If Not EvUserFktArg.handled Then
                    RaiseEvent evUserFkt(EvUserFktArg)
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Translates an F-key event (1-based key number and modifier flags) into the button name
    ''' handleButton expects. It then shows the pressed or released state on the matching button.
    ''' The return value is always 0.
    ''' </summary>
    Private Function handleFkey(ByVal keycode As Integer, ByVal shift As Boolean, ByVal contr As Boolean, ByVal up As Boolean) As Long
        Dim cKey As String
        Dim s As Collection = Nothing 'FKey

        handleFkey = 0

        Try

            ' Shift+F3 gives "btnShftF03"; Shift+Ctrl+F3 gives "btnShftStrgF03", with s being the
            ' Ctrl collection.
            cKey = "btn"
            s = Me.FKey
            If shift Then
                cKey = cKey & "Shft"
                s = Me.FKeyShft
            End If
            If contr Then
                cKey = cKey & "Strg"
                s = Me.FKeyCtrl
            End If
            cKey = cKey & "F" & Format(keycode, "00")

            ' The action runs before the visual state changes, so an action that throws inside
            ' handleButton still leaves the button state updated.
            handleButton(cKey, up, False)

            Try
                ' The cast matches the class that addFktButton chose for the same style. keycode
                ' doubles as the 1-based collection index.
                If fktButtonStyle >= 3 Then
                    If up Then
                        CType(s.Item(keycode), myButton3).KeyUpPressed()
                    Else
                        CType(s.Item(keycode), myButton3).KeyDownPressed()
                    End If
                Else
                    If up Then
                        CType(s.Item(keycode), myButton1).KeyUpPressed()
                    Else
                        CType(s.Item(keycode), myButton1).KeyDownPressed()
                    End If
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Registers a user function with the shared resources without an icon. When requested, it also
    ''' enables events on press.
    ''' </summary>
    Public Sub addUserFkt(ByVal fktName As String, ByVal subFktName As String, Optional ByVal fireDownAndUpEvent As Boolean = False)
        Try

            res.addUserFkt(fktName, subFktName, DefIconNames.NULL) 'no icon...

        Catch ex As Exception

        End Try

        Try
            ' The key is added only for True. A second Add for the same key throws and is
            ' swallowed, so the first registration stays.
            If fireDownAndUpEvent Then
                colFireUpDown.Add(fireDownAndUpEvent, fktName & "~" & subFktName)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Enables press events for a function. Duplicate keys are swallowed, as in addUserFkt.
    ''' </summary>
    Public Sub setUpDownEvent(ByVal fktName As String, ByVal subFktName As String)
        Try
            colFireUpDown.Add(True, fktName & "~" & subFktName)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The buttons have TabStop off, but a click can still focus one. Sending Tab moves focus on to
    ''' the next control in tab order.
    ''' </summary>
    Private Sub btn_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            SendKeys.Send("{TAB}")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btn_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            ' Only the left mouse button triggers the button's press handling.
            If e.Button = MouseButtons.Left Then
                Dim b As Button = CType(sender, Button)
                Dim btnName As String = b.Name
                handleButton(btnName, False, True)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btn_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            If e.Button = MouseButtons.Left Then
                Dim b As Button = CType(sender, Button)
                Dim btnName As String = b.Name
                handleButton(btnName, True, True)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Keeps the caption readable after a colour change by deriving a contrasting text colour.
    ''' </summary>
    Private Sub btn_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim btn As Button = CType(sender, Button)
            btn.ForeColor = ContrastColor(btn.BackColor)
            If fktButtonStyle >= 3 Then
                Try
                    Dim t As clsButtonTag = btn.Tag
                    ' Only the button of the layer currently requested recolours the shared key
                    ' label; hidden layers leave it alone.
                    If Me.aktShift = t.shift Then
                        t.l.BackColor = btn.BackColor
                        t.l.ForeColor = btn.ForeColor
                    End If
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btn_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim btn As Button = CType(sender, Button)
            ' A single-space caption is treated as empty. The second TextChanged caused by this
            ' assignment does nothing, because "" is not " ".
            If btn.Text = " " Then btn.Text = ""
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stored in each button's Tag: the key label shared by the button's column, and its layer (0
    ''' plain, 1 Shift, 2 Ctrl).
    ''' </summary>
    Friend Class clsButtonTag
        Public l As Label
        Public shift As Integer 'ShiftKey number
        Public Sub New(ByVal lb As Label, ByVal shft As Integer)
            l = lb
            shift = shft
        End Sub
    End Class

    ''' <summary>
    ''' Re-lays out the columns whenever the panel changes size.
    ''' </summary>
    Private Sub container_SizeChanged(sender As Object, e As EventArgs) Handles container.SizeChanged
        Try
            Me.resizeFktButton(pan)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Mainfrm_Activated(sender As Object, e As EventArgs) Handles Mainfrm.Activated
        Try
            ' Invalidate(True) repaints the panel and all its buttons. myButton3 paints its
            ' background from the panel's colour.
            Me.container.Invalidate(True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Mainfrm_Move(sender As Object, e As EventArgs) Handles Mainfrm.Move
        Try
            ' Repaints the bar after the form moves.
            Me.container.Invalidate(True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Mainfrm_ResizeEnd(sender As Object, e As EventArgs) Handles Mainfrm.ResizeEnd
        Try
            ' Repaints the bar once a resize has finished.
            Me.container.Invalidate(True)
        Catch ex As Exception

        End Try
    End Sub

    '####################################################################################################################

    Friend Class myButton1
        Inherits Button
        ''' <summary>
        ''' Standard button for styles 0 to 2. It tracks hover and pressed flags and forwards its
        ''' mouse, focus, colour and text events to the owning clsFktButton.
        ''' </summary>
        Private cFkt As clsFktButton
        ''' <summary>
        ''' Press event kept only when lostFocusAction is above 0; MouseLeave replays it as a
        ''' release.
        ''' </summary>
        Private eDown As MouseEventArgs

        'PRIVATE VARS
        Protected MouseOver As Boolean
        ''' <summary>
        ''' Set by mouse presses and by KeyDownPressed, cleared on release and click.
        ''' </summary>
        Protected MouseIsDown As Boolean

        Public Sub New(ByVal cFktB As clsFktButton, ByVal lblText As String)
            MyBase.New()
            cFkt = Nothing
            eDown = Nothing

            MouseOver = False
            MouseIsDown = False

            Try
                cFkt = cFktB
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' A completed click clears the pressed flag and counts the pointer as over the button.
        ''' </summary>
        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            MouseOver = True
            MouseIsDown = False
            Me.Invalidate()
            MyBase.OnClick(e)

        End Sub

        Protected Overrides Sub OnMouseUp(ByVal mevent As System.Windows.Forms.MouseEventArgs)
            ' Cleared before the base raises MouseUp, so the MouseLeave that follows does not send
            ' a second release.
            eDown = Nothing
            MyBase.OnMouseUp(mevent)
            MouseIsDown = False
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal mevent As System.Windows.Forms.MouseEventArgs)
            ' The base call raises MouseDown first, so the press handling runs before the event is
            ' stored.
            MyBase.OnMouseDown(mevent)
            MouseIsDown = True
            Me.Invalidate()
            If cFkt.lostFocusAction > 0 Then eDown = mevent 'Reagiert nicht sofort auf MouseDown
        End Sub

        Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
            MyBase.OnMouseEnter(e)
            MouseOver = True
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
            MyBase.OnMouseLeave(e)
            MouseOver = False
            Me.Invalidate()
        End Sub

        ''' <summary>
        ''' Called by handleFkey so a keyboard release sets the same flag as a mouse release.
        ''' </summary>
        Public Sub KeyUpPressed()
            MouseIsDown = False
            Me.Invalidate()
        End Sub

        Public Sub KeyDownPressed()
            MouseIsDown = True
            Me.Invalidate()
        End Sub

        Private Sub myButton1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
            Try
                cFkt.btn_MouseUp(sender, e)
            Catch ex As Exception

            End Try
        End Sub

        Private Sub myButton1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
            Try
                cFkt.btn_MouseDown(sender, e)
            Catch ex As Exception

            End Try
        End Sub

        Private Sub myButton1_GotFocus(sender As Object, e As System.EventArgs) Handles Me.GotFocus
            Try
                cFkt.btn_GotFocus(sender, e)
            Catch ex As Exception

            End Try
        End Sub

        Private Sub myButton1_BackColorChanged(sender As Object, e As System.EventArgs) Handles Me.BackColorChanged
            Try
                cFkt.btn_BackColorChanged(sender, e)
            Catch ex As Exception

            End Try
        End Sub

        Private Sub myButton1_TextChanged(sender As Object, e As System.EventArgs) Handles Me.TextChanged
            Try
                cFkt.btn_TextChanged(sender, e)
            Catch ex As Exception

            End Try
        End Sub

        Private Sub myButton1_MouseLeave(sender As Object, e As System.EventArgs) Handles Me.MouseLeave
            Try
                ' Leaving the button while still pressed replays the stored press event as a
                ' release, which runs handleButton's release phase.
                If eDown IsNot Nothing Then
                    Try
                        cFkt.btn_MouseUp(sender, eDown)
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try
            ' Cleared after any leave, so a replay happens at most once per press.
            eDown = Nothing
        End Sub
    End Class

    '####################################################################################################################

    Friend Class myButton3
        Inherits Button
        ''' <summary>
        ''' Custom-painted button for style 3 and above. It draws a diagonal gradient with the key
        ''' name in the top-left corner, and the caption and/or image over it. It forwards its
        ''' events to clsFktButton like myButton1.
        ''' </summary>
        Private cFkt As clsFktButton
        Private eDown As MouseEventArgs

        ''' <summary>
        ''' Key name such as "F5", painted in the top-left corner in place of the hidden label.
        ''' </summary>
        Public lblText As String

        Public Property GradientColor1 As Color
        Public Property GradientColor2 As Color

        Public Property MouseOverGradientColor1 As Color
        Public Property MouseOverGradientColor2 As Color

        ''' <summary>
        ''' Setting a colour switches the painting mode. Transparent or the configured
        ''' fktButtonBackColor gives the neutral gradient. addFktButton assigns that configured
        ''' colour when it is non-zero, so such buttons start neutral and turn coloured once another
        ''' colour is set.
        ''' </summary>
        Public Overrides Property BackColor As Color
            Get
            End Get
            Set(ByVal value As Color)
                ' The real colour used by OnPaint.
                _BackColor = value
                If value = Color.Transparent Or value = Color.FromArgb(fktButtonBackColor) Then
                    isActive = False
                Else
                    isActive = True
                End If
                Me.Invalidate() 'redraw the control
            End Set
        End Property

        'PRIVATE VARS
        Protected MouseOver As Boolean
        Protected MouseIsDown As Boolean
        Protected isActive As Boolean
        Private _BackColor As Color

        'CREATE THE GRAPHIC
        Public Sub New(ByVal cFktB As clsFktButton, ByVal lblText As String)
            'set some initial values for our custom properties and/or control properties
            MyBase.New()
            cFkt = Nothing
            eDown = Nothing
            Me.lblText = ""
            ' Neutral gradient pair for the inactive look; the hover pair is the same two colours
            ' swapped.
            GradientColor1 = Color.White
            GradientColor2 = Color.FromArgb(255, 178, 188, 197)
            MouseOverGradientColor1 = Color.FromArgb(255, 178, 188, 197)
            MouseOverGradientColor2 = Color.White

            MouseOver = False
            MouseIsDown = False
            isActive = True
            Me._BackColor = BackColor

            Try
                cFkt = cFktB
                Me.lblText = lblText
                ' Starts transparent, so the button is inactive until addFktButton assigns a
                ' colour.
                Me.BackColor = Color.Transparent
                Me.ResizeRedraw = False

                ' add style flags so the control can paint properly:
                '    UserPaint - we need to paint all the pixels inside the borders of the control
                '    SupportsTransparentBackColor - enables semitransparent colors
                Me.DoubleBuffered = True 'Neu
                ' With UserPaint set, OnPaint draws the whole face.
                Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
            Catch ex As Exception

            End Try
        End Sub

        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            MouseOver = True
            MouseIsDown = False
            Me.Invalidate()
            MyBase.OnClick(e)

        End Sub

        Protected Overrides Sub OnMouseUp(ByVal mevent As System.Windows.Forms.MouseEventArgs)
            eDown = Nothing
            MyBase.OnMouseUp(mevent)
            MouseIsDown = False
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal mevent As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseDown(mevent)
            MouseIsDown = True
            Me.Invalidate()
            If cFkt.lostFocusAction > 0 Then eDown = mevent 'Reagiert nicht sofort auf MouseDown
        End Sub

        Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
            MyBase.OnMouseEnter(e)
            MouseOver = True
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
            MyBase.OnMouseLeave(e)
            MouseOver = False
            Me.Invalidate()
        End Sub


        Public Sub KeyUpPressed()
            MouseIsDown = False
            Me.Invalidate()
        End Sub

        Public Sub KeyDownPressed()
            MouseIsDown = True
            Me.Invalidate()
        End Sub


        ''' <summary>
        ''' Paints the button face. Active buttons get a gradient from a lighter variant of
        ''' _BackColor to _BackColor itself; inactive buttons get the neutral pair. Hover swaps the
        ''' ends and pressed fills one flat colour. Errors are swallowed, so a failed paint leaves
        ''' the face partly drawn.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            Try

                ' The base paints first; everything below draws over it.
                MyBase.OnPaint(e) 'Repaint

                'create a graphics object so we can draw on the control
                Dim G As Graphics = e.Graphics
                Dim lblcol As Color = Color.Black
                Dim fontcol As Color = Color.Black
                Dim col1 As Color = GradientColor1
                Dim col2 As Color = GradientColor2
                Dim img As Image = Me.Image

                'set a retangle to be painted, 1 less on each side to be able to paint the borders afterwards
                Dim r As New Rectangle(0, 0, Me.ClientRectangle.Width - 1, Me.ClientRectangle.Height - 1)

                ' Active example: with a mid blue, col1 is GetLighterColor of it and col2 the
                ' blue. Hover reverses them, pressed makes both the blue. Text colours contrast
                ' with each end.
                If isActive Then
                    col1 = GetLighterColor(_BackColor, 200)
                    col2 = _BackColor
                    If MouseOver Then
                        col2 = col1
                        col1 = _BackColor
                    End If
                    If MouseIsDown Then
                        col1 = _BackColor
                        col2 = _BackColor
                    End If
                    lblcol = ContrastForeColor(col1)
                    fontcol = ContrastForeColor(col2)
                Else
                    'manage the mouse events and set the colors/sizes accordingly
                    If MouseOver Then
                        ' Inactive: key name and caption stay black, as initialised above.
                        col1 = MouseOverGradientColor1
                        col2 = MouseOverGradientColor2
                    End If
                    If MouseIsDown Then
                        col1 = GradientColor2
                        col2 = GradientColor2
                    End If
                End If


                ' Fills the face with the parent's colour first; in this bar that is the
                ' container's border colour.
                G.Clear(Me.Parent.BackColor) 'erstmal alles löschen? Dann brauche ich kein Transparent nur Parent Ebene
                'draw the gradient filled rectangle
                G.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                ' The rectangle is one pixel smaller in each direction, so the outermost column
                ' and row keep the parent colour.
                Using gradBrush As New Drawing2D.LinearGradientBrush(r, col1, col2, Drawing2D.LinearGradientMode.ForwardDiagonal)
                    G.FillRectangle(gradBrush, r)
                End Using
                Using lblBrush As New SolidBrush(lblcol)
                    ' The key name is always drawn at the top-left, even over an image.
                    G.DrawString(lblText, Font, lblBrush, 0.0F, 0.0F)
                End Using
                ' 1 means no image: only the caption is drawn, centred on the whole face.
                Select Case If(img Is Nothing, 1, 0)
                    Case 1
                        Dim text As New StringFormat()

                        'Set the parameters for the text placement
                        text.Alignment = StringAlignment.Center
                        text.LineAlignment = StringAlignment.Center
                        text.Trimming = StringTrimming.Character
                        Using textBrush As New SolidBrush(fontcol)
                            G.DrawString(MyBase.Text, Font, textBrush, Me.ClientRectangle, text) 'paint the text
                        End Using
                        text.Dispose()
                    Case 0
                        ' An image without a caption gets the full height, because drawImage
                        ' reserves no text strip.
                        If MyBase.Text = "" Then
                            drawImage(G, img, Me.ClientRectangle)
                        Else
                            drawImageWithText(G, img, MyBase.Text, fontcol, Me.ClientRectangle)
                        End If
                End Select

            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Fits the image into the face minus fktButtonBorderSpace, fktButtonTopSpace and
        ''' fktButtonStringSpace, keeping its aspect ratio. It centres the image on the button and
        ''' writes the caption in a strip at the bottom.
        ''' </summary>
        Public Sub drawImageWithText(ByRef Graphics As Graphics, ByRef img As Image, ByRef txt As String, ByRef StringColor As Color, ByVal rec As Rectangle)
            ' Example with an 80x60 face, border space 4, top space 2 and string space 14: vW =
            ' 76, vH = 40, viewV = 1.9.
            Dim vW As Integer = rec.Width - fktButtonBorderSpace
            Dim vH As Integer = rec.Height - fktButtonBorderSpace - fktButtonTopSpace - fktButtonStringSpace
            Dim viewV As Single = vW / vH
            Dim imW As Integer = img.Width
            Dim imH As Integer = img.Height
            Dim imV As Single = imW / imH
            Dim strFormat As StringFormat
            Dim strRec As Rectangle

            ' Only larger images are scaled. A 64x64 image has imV = 1, which is not above 1.9, so
            ' imW = 64 / (64 / 40) = 40 and imH = 40.
            If (imW > vW) Or (imH > vH) Then
                If (imV <= viewV) Then
                    imW = imW / (imH / vH)
                    imH = vH
                Else
                    imH = imH / (imW / vW)
                    imW = vW
                End If

                Try
                    Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

                    ' Centred on the whole button, not on the reduced area: on the 80x60 face the
                    ' 40x40 image starts at (20, 10).
                    Dim x As Integer = (Me.Width \ 2) - (imW \ 2)
                    Dim y As Integer = (Me.Height \ 2) - (imH \ 2)
                    Graphics.DrawImage(img, New Rectangle(x, y, imW, imH)) 'paint the image (resized from the settings of the original image)
                Catch ex As Exception

                End Try
            Else
                ' The image fits and is drawn at natural size, centred. Me.Image is the same image
                ' OnPaint passed in as img.
                Dim x As Integer = (Me.Width \ 2) - (Me.Image.Width \ 2)
                Dim y As Integer = (Me.Height \ 2) - (Me.Image.Height \ 2)
                Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                Graphics.DrawImage(img, x, y) 'paint the image without resizing it
            End If

            strFormat = New System.Drawing.StringFormat()
            strFormat.FormatFlags = StringFormatFlags.NoClip
            strFormat.Alignment = StringAlignment.Center
            strFormat.LineAlignment = StringAlignment.Center
            strFormat.Trimming = StringTrimming.Character
            ' Caption strip 20 px high that ends 2 px above the bottom edge; NoClip lets longer
            ' text spill past the strip.
            strRec = New Rectangle(rec.Left, rec.Top + rec.Height - 22, rec.Width, 20)
            Using textBrush As New SolidBrush(StringColor)
                Graphics.DrawString(Me.Text, Font, textBrush, strRec, strFormat)
            End Using
            strFormat.Dispose()
        End Sub

        ''' <summary>
        ''' Same fit-and-centre logic as drawImageWithText, but without the caption strip, so the
        ''' image may use more height.
        ''' </summary>
        Public Sub drawImage(ByRef Graphics As Graphics, ByRef img As Image, ByVal rec As Rectangle)
            Dim vW As Integer = rec.Width - fktButtonBorderSpace
            Dim vH As Integer = rec.Height - fktButtonBorderSpace - fktButtonTopSpace
            Dim viewV As Single = vW / vH
            Dim imW As Integer = img.Width
            Dim imH As Integer = img.Height
            Dim imV As Single = imW / imH

            ' Only larger images are scaled, to the limiting side; smaller ones keep their pixel
            ' size.
            If (imW > vW) Or (imH > vH) Then
                If (imV <= viewV) Then
                    imW = imW / (imH / vH)
                    imH = vH
                Else
                    imH = imH / (imW / vW)
                    imW = vW
                End If

                Try
                    Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

                    Dim x As Integer = (Me.Width \ 2) - (imW \ 2)
                    Dim y As Integer = (Me.Height \ 2) - (imH \ 2)
                    Graphics.DrawImage(img, New Rectangle(x, y, imW, imH)) 'paint the image (resized from the settings of the original image)
                Catch ex As Exception

                End Try
            Else
                Dim x As Integer = (Me.Width \ 2) - (Me.Image.Width \ 2)
                Dim y As Integer = (Me.Height \ 2) - (Me.Image.Height \ 2)
                Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                Graphics.DrawImage(img, x, y) 'paint the image without resizing it
            End If
        End Sub

        ''' <summary>
        ''' Release from the mouse goes to the owner's handling, which acts on the left button only.
        ''' </summary>
        Private Sub myButton3_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
            Try
                cFkt.btn_MouseUp(sender, e)
            Catch ex As Exception

            End Try
        End Sub

        Private Sub myButton3_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
            Try
                cFkt.btn_MouseDown(sender, e)
            Catch ex As Exception

            End Try
        End Sub

        Private Sub myButton3_GotFocus(sender As Object, e As System.EventArgs) Handles Me.GotFocus
            Try
                cFkt.btn_GotFocus(sender, e)
            Catch ex As Exception

            End Try
        End Sub

        Private Sub myButton3_BackColorChanged(sender As Object, e As System.EventArgs) Handles Me.BackColorChanged
            Try
                cFkt.btn_BackColorChanged(sender, e)
            Catch ex As Exception

            End Try
        End Sub

        Private Sub myButton3_TextChanged(sender As Object, e As System.EventArgs) Handles Me.TextChanged
            Try
                cFkt.btn_TextChanged(sender, e)
            Catch ex As Exception

            End Try
        End Sub

        Private Sub myButton3_MouseLeave(sender As Object, e As System.EventArgs) Handles Me.MouseLeave
            Try
                ' Same replay as in myButton1: leaving while pressed with lostFocusAction above 0
                ' runs the release handling once.
                If eDown IsNot Nothing Then
                    Try
                        cFkt.btn_MouseUp(sender, eDown)
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try
            ' Cleared on every leave so a later leave cannot replay an old press.
            eDown = Nothing
        End Sub
    End Class

    '####################################################################################################################

End Class
