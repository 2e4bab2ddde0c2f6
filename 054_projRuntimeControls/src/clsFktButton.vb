' Builds and runs a strip of twelve function-key buttons on a panel. Each key gets a caption label
' and three stacked buttons, one each for plain, Shift and Ctrl, and only one layer is visible at
' a time. The constructor fills the panel with addFktButton, lays it out with resizeFktButton,
' applies each button's DataTable row in showIT and binds PLC-driven properties in reConnect. Key
' events on the host form switch layers through showFktButton and send F1–F12 presses through
' handleFkey to handleButton, which runs the row's ClickEvent. Mouse presses follow the same path.
' Each button's Tag holds a clsButtonTag linking it to its label, layer and row.
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports ProjNetMain

''' <summary>
''' Kapseln aller Button für die Funktionstasten F1-F12
''' </summary>
''' <remarks></remarks>
Friend Class clsFktButton
    ''' <summary>
    ''' Called only in tmr_Tick, to poll the left mouse button.
    ''' </summary>
    Private Declare Function GetAsyncKeyState Lib "user32.dll" (ByVal vKey As Integer) As Integer
    ' Gibt das handle zur Anwendung zurück die im Vordergrund läuft
    Private Declare Function GetForegroundWindow Lib "user32" () As Long

    Private Const VK_RBUTTON = 2
    ''' <summary>
    ''' Win32 virtual-key code passed to GetAsyncKeyState in tmr_Tick.
    ''' </summary>
    Private Const VK_LBUTTON = 1

    ''' <summary>
    ''' Ereignis wenn das Control ein Speichern erfordert
    ''' </summary>
    ''' <remarks></remarks>
    Public Event save()

    ''' <summary>
    ''' When False, handleButton runs no action, mouse-down writes no PLC bit and reConnect returns
    ''' at once. Set by the constructor and by aktiv.
    ''' </summary>
    Private flagOnOff As Boolean

    ''' <summary>
    ''' Each tick releases a held PLC bit once the left mouse button reads as up.
    ''' </summary>
    Private WithEvents tmr As Timer
    ''' <summary>
    ''' Holds the binding keys already registered in the current reConnect pass, in the form
    ''' "form#button#property". The collection is cleared at the start of each pass, so each binding
    ''' is added at most once per pass.
    ''' </summary>
    Private colConnect As New Collection
    ''' <summary>
    ''' Collects every button created by addFktButton, three per key. This is the set that reConnect
    ''' walks.
    ''' </summary>
    Private colControlConnect As New Collection

    ''' <summary>
    ''' Holds the PLC address written True by a SetPLCBit mouse-down that asked to be held. An empty
    ''' string means nothing is held. releaseTast writes False to it and clears it.
    ''' </summary>
    Private checkTast As String


    ''' <summary>
    ''' Set when addFktButton creates a missing row or the property dialog returns OK. close raises
    ''' save once and then resets it.
    ''' </summary>
    Private flagSave As Boolean

    ''' <summary>
    ''' FKey, FKeyShft and FKeyCtrl hold the plain, Shift and Ctrl buttons under string keys
    ''' "0".."11". Positional access is 1-based, so Item(1) is F1. LKey holds the matching labels,
    ''' one per key.
    ''' </summary>
    Private FKey As Collection
    Private FKeyShft As Collection
    Private FKeyCtrl As Collection
    Private LKey As Collection
    Private frmName As String

    ''' <summary>
    ''' Host form whose KeyDown, KeyUp and Resize events drive layer switching, F-key handling and
    ''' layout.
    ''' </summary>
    Private WithEvents Mainfrm As Form
    ''' <summary>
    ''' Buttons created at runtime are wired to the same handlers with AddHandler in addFktButton,
    ''' not through this field.
    ''' </summary>
    Private WithEvents btn As Button
    Private pan As Panel

    Private resName As String

    ''' <summary>
    ''' Set to "btn" &amp; resName. Passed both to close and to addConnect in reConnect, so all
    ''' bindings of this strip share one name.
    ''' </summary>
    Private adsSettingName As String

    ''' <summary>
    ''' Control worauf der Button platziert werden soll
    ''' </summary>
    ''' <remarks></remarks>
    Private container As Control

    ''' <summary>
    ''' Holds one row per button, found with Rows.Find by button name, so ID must be the primary
    ''' key. Columns used are ID, Picture, Text, BackColor, ForeColor, ClickEvent, PLCBackColor,
    ''' PLCReadText and MDBWriteText.
    ''' </summary>
    Private tFkt As DataTable

    ''' <summary>
    ''' Owner object, called for save after setFktButtonText fills a row and for delFktButton from
    ''' the context menu.
    ''' </summary>
    Private cRCtrl As clsHandleRuntimeControls

    ''' <summary>
    ''' One menu shared by all buttons. Its SourceControl tells mnuCtrlSetProp_Click which button
    ''' was right-clicked.
    ''' </summary>
    Private WithEvents mnuCtrlContext As New ContextMenuStrip
    Private WithEvents mnuCtrlSetConnect As New myToolStripMenuItem
    Private WithEvents mnuCtrlSetProp As New myToolStripMenuItem
    Private WithEvents mnuCtrlDelete As New myToolStripMenuItem

    ''' <summary>
    ''' Stops resizeFktButton from laying anything out until the constructor has built the buttons
    ''' and set the default F12. It is cleared just before the first resize.
    ''' </summary>
    Private flagInit As Boolean = True

    ''' <summary>
    ''' Added to every button width in resizeFktButton. It is 0 for styles 0 and 1 and -1 for the
    ''' other styles.
    ''' </summary>
    Private ButtonBorderSizeOffset As Short

    ''' <summary>
    ''' Layer last requested from showFktButton (0 plain, 1 Shift, 2 Ctrl). btn_BackColorChanged
    ''' reads it to decide whether a label should follow a button's color.
    ''' </summary>
    Private aktShift As Short

    ''' <summary>
    ''' Runs in this order: hide the panel, build the menu, store references, build the buttons, set
    ''' the F12 default, clear flagInit, resize, apply rows with showIT, bind with reConnect, then
    ''' show the panel. Each step has its own Try, so a failure skips only that step.
    ''' </summary>
    Friend Sub New(runtimeCtrl As clsHandleRuntimeControls, frm As Form, cont As Panel, fktBtnTable As DataTable, resourceName As String, OnOff As Boolean)
        flagOnOff = OnOff
        ' Kept hidden while its controls are rebuilt. It is made visible again at the end only
        ' when pan was set.
        cont.Visible = False
        pan = Nothing
        '*************************************
        'Kontextmenu F-Tasten

        '
        'mnuCtrlSetProp
        '
        Try

            mnuCtrlSetProp.Name = "mnuCtrlSetProp"
            mnuCtrlSetProp.Size = New System.Drawing.Size(213, 22)
            mnuCtrlSetProp.Text = "Set Propertys"
            mnuCtrlSetProp.Visible = True
            '
            'mnuCtrlSetConnect
            '
            mnuCtrlSetConnect.Name = "mnuCtrlSetConnect"
            mnuCtrlSetConnect.Size = New System.Drawing.Size(213, 22)
            mnuCtrlSetConnect.Text = "Propertys"
            mnuCtrlSetConnect.Visible = True
            '
            'mnuCtrlDelete
            '
            mnuCtrlDelete.Name = "mnuCtrlDelete"
            mnuCtrlDelete.Size = New System.Drawing.Size(213, 22)
            mnuCtrlDelete.Text = "Delete 12 Funktions-Button"
            mnuCtrlDelete.Visible = True
            '
            'mnuCtrlContext
            '

            Try
                ' Only the property and delete items are placed in the menu.
                mnuCtrlContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {mnuCtrlSetProp, mnuCtrlDelete})
                mnuCtrlContext.Name = "CtrlContextMenuStrip1"
                mnuCtrlContext.Size = New System.Drawing.Size(209, 92)

            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try


        Try
            resName = resourceName
            adsSettingName = "btn" & resName
            ' An empty resource name or missing resources only show a message box; construction
            ' carries on.
            If resName = "" Then
                VB.MsgBox(" ErrorResname (clsFktButtom) = None!", MsgBoxStyle.SystemModal)
            End If
            If cBuild Is Nothing Then
                VB.MsgBox("Resources not loaded: ", MsgBoxStyle.SystemModal)
            End If

            cRCtrl = runtimeCtrl
            Mainfrm = frm
            ' Lets the form see key events before the focused child control does. F-keys and
            ' modifier changes therefore reach Mainfrm_KeyDown and Mainfrm_KeyUp whatever control
            ' has focus.
            Mainfrm.KeyPreview = True
            frmName = Mainfrm.Name
            tFkt = fktBtnTable

            container = cont

            ' This is an exact type match, so a class derived from Panel fails it. In that case
            ' pan stays Nothing, no buttons are created and the container stays hidden.
            If container.GetType() Is GetType(Panel) Then
                pan = container
                '***********************************************************
                'hier eine Klasse für die Funktionstastenbutton injezieren
                '***********************************************************
                addFktButton(pan)
                ' Gives the plain F12 button the text "Ende" and, if its row has no ClickEvent
                ' yet, the action "DynForm#Ende".
                setFktButtonText(Keys.F12, 0, "Ende", fRefresh.iml.Images.Item("Exit"), "DynForm", "Ende")

                ' Cleared here so the following resize actually lays out the new buttons.
                flagInit = False
                resizeFktButton(pan)
            End If
            Mainfrm.Focus()

        Catch ex As Exception

        End Try

        Try
            showIT()

        Catch ex As Exception

        End Try

        Try
            reConnect()
        Catch ex As Exception

        End Try
        Try
            If pan IsNot Nothing Then pan.Visible = True
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Switches actions and PLC binding on or off. When OnOff is False, reConnect returns at once,
    ''' so bindings that already exist are left as they are.
    ''' </summary>
    Public Sub aktiv(OnOff As Boolean)
        flagOnOff = OnOff
        Try
            reConnect()

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Raises save first if anything changed. It then detaches the four handlers from every button
    ''' in the three layer collections, disposes the buttons and empties the collections.
    ''' </summary>
    Public Sub close()
        Try
            If flagSave Then
                ' Reset before raising, so a second close does not raise save again.
                flagSave = False
                RaiseEvent save()
            End If

        Catch ex As Exception

        End Try
        Dim b As Button

        Try
            If FKey IsNot Nothing Then
                For Each b In FKey
                    RemoveHandler b.MouseUp, AddressOf btn_MouseUp
                    RemoveHandler b.MouseDown, AddressOf btn_MouseDown
                    RemoveHandler b.GotFocus, AddressOf btn_GotFocus
                    RemoveHandler b.BackColorChanged, AddressOf btn_BackColorChanged
                    b.Dispose()
                Next
                FKey.Clear()
            End If
            If FKeyCtrl IsNot Nothing Then
                For Each b In FKeyCtrl
                    RemoveHandler b.MouseUp, AddressOf btn_MouseUp
                    RemoveHandler b.MouseDown, AddressOf btn_MouseDown
                    RemoveHandler b.GotFocus, AddressOf btn_GotFocus
                    RemoveHandler b.BackColorChanged, AddressOf btn_BackColorChanged
                    b.Dispose()
                Next
                FKeyCtrl.Clear()
            End If
            If FKeyShft IsNot Nothing Then
                For Each b In FKeyShft
                    RemoveHandler b.MouseUp, AddressOf btn_MouseUp
                    RemoveHandler b.MouseDown, AddressOf btn_MouseDown
                    RemoveHandler b.GotFocus, AddressOf btn_GotFocus
                    RemoveHandler b.BackColorChanged, AddressOf btn_BackColorChanged
                    b.Dispose()
                Next
                FKeyShft.Clear()
            End If

        Catch ex As Exception

        End Try
    End Sub






    ''' <summary>
    ''' Maximal 12 Funktionsbutton platzieren
    ''' </summary>
    ''' <param name="cont"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function addFktButton(cont As Control) As Long

        Dim myLbl As Label
        Dim myButton As Button
        Dim colr As Color
        Dim ftColor As Color
        Dim shftColor As Color
        Dim frgColor As Color
        Dim bdgColor As Color

        Dim numMittel As Short = 1
        Dim lftStyle As FlatStyle = FlatStyle.Standard

        addFktButton = 0

        Dim f As Font = Nothing
        Dim i As Short
        Dim topP As Integer

        Dim Ctrl As Control

        Try
            cont.Height = fktButtonHeight

        Catch ex As Exception

        End Try

        '************************************************
        '*** Allgemeine Festlegung - Farben und Style ***
        '************************************************
        Try
            ' A setting of 0 counts as unset. In that case the buttons get light gray
            ' (244,244,244) and the default control text color.
            If fktButtonBackColor <> 0 Then
                colr = Color.FromArgb(fktButtonBackColor)     'Hintergrundfarbe des Control
                frgColor = ContrastColor(colr)          'Kontrastfarbe zu Hintergrundfarbe als Schriftfarbe
            Else
                colr = Color.FromArgb(255, 244, 244, 244)
                frgColor = Control.DefaultForeColor
            End If
        Catch ex As Exception
            colr = Color.FromArgb(255, 244, 244, 244)
        End Try

        Try
            If fktButtonBorderColor <> 0 Then
                bdgColor = Color.FromArgb(fktButtonBorderColor)     'Hintergrundfarbe des Control
            Else
                ' Without a border setting, the border uses the text color.
                bdgColor = frgColor
            End If
        Catch ex As Exception
            bdgColor = Color.Gray
        End Try

        Try
            ' Style 0 is standard buttons with dark-blue labels. Style 1 is flat with a 1-pixel
            ' border and dark-gray labels. Style 2 is flat without a border, with width offset -1.
            ' Any higher style gives labels the button background and auto-sizes them. In styles
            ' 0–2, a nonzero fktLabelBackColor replaces the label color, and its contrast color
            ' becomes the label text color.
            Select Case fktButtonStyle
                Case 0
                    lftStyle = FlatStyle.Standard
                    shftColor = Color.DarkBlue
                    ftColor = Color.White
                    numMittel = 0
                    ButtonBorderSizeOffset = 0
                    Try
                        If fktLabelBackColor <> 0 Then
                            shftColor = Color.FromArgb(fktLabelBackColor)
                            ftColor = ContrastColor(shftColor)
                        End If
                    Catch ex As Exception

                    End Try
                Case 1
                    lftStyle = FlatStyle.Flat
                    shftColor = Color.DarkGray
                    ftColor = Color.White
                    numMittel = 1
                    ButtonBorderSizeOffset = 0
                    Try
                        If fktLabelBackColor <> 0 Then
                            shftColor = Color.FromArgb(fktLabelBackColor)
                            ftColor = ContrastColor(shftColor)
                        End If
                    Catch ex As Exception

                    End Try
                Case 2
                    lftStyle = FlatStyle.Flat
                    shftColor = Color.DarkGray
                    ftColor = Color.White
                    numMittel = 0
                    ButtonBorderSizeOffset = -1
                    Try
                        If fktLabelBackColor <> 0 Then
                            shftColor = Color.FromArgb(fktLabelBackColor)
                            ftColor = ContrastColor(shftColor)
                        End If
                    Catch ex As Exception

                    End Try
                Case Else
                    lftStyle = FlatStyle.Flat
                    fktLabelBackColor = Color.Transparent.ToArgb
                    shftColor = colr
                    ftColor = ContrastColor(shftColor)
                    numMittel = 0
                    ButtonBorderSizeOffset = -1
                    ' Stores the button background in the fktLabelBackColor setting, so labels
                    ' share the button color in this style.
                    fktLabelBackColor = colr.ToArgb
            End Select
        Catch ex As Exception

        End Try

        '******
        Try
            ' The container background shows wherever buttons do not cover it, for example the
            ' one-pixel gaps left by a -1 width offset.
            container.BackColor = bdgColor
        Catch ex As Exception

        End Try

        ' Verwenden des standard Fonts des Form
        'Font als Textgröße 6 und fett
        Try
            ' Uses a 6-point bold font, trying the form's font name first, then the container's,
            ' then Arial. If every attempt fails, f stays Nothing.
            f = New Font(Mainfrm.Font.Name, 6, FontStyle.Bold)
        Catch ex As Exception
            Try
                f = New Font(cont.Font.Name, 6, FontStyle.Bold)
            Catch ex1 As Exception
                Try
                    f = New Font("Arial", 6, FontStyle.Bold)
                Catch ex0 As Exception

                End Try
            End Try

        End Try

        Try
            'neue Höhe
            topP = 14
            FKey = New Collection
            FKeyShft = New Collection
            FKeyCtrl = New Collection
            LKey = New Collection

            ' Controls are copied to a list first, because removing them while enumerating
            ' cont.Controls would change the collection being walked.
            Dim listC As List(Of Control) = New List(Of Control)
            ' Alle Elemente am Panel pan löschen
            For Each Ctrl In cont.Controls
                listC.Add(Ctrl)
            Next
            For Each Ctrl In listC
                cont.Controls.Remove(Ctrl)
            Next
            cont.AutoSize = False
            i = 0
            ' i runs from 0 to 11, and Format(i + 1, "00") builds the names. For example, i = 0
            ' gives "lblF01" with text "F1" and the buttons "btnF01", "btnShftF01" and
            ' "btnStrgF01".
            Do While i <= 11 ' maximal 12
                topP = 14
                '******************************************************************
                'hier Funktionstasten platzieren
                '******************************************************************
                myLbl = New Label
                '**** Label ********
                myLbl.Top = 0
                myLbl.Height = topP
                myLbl.Text = "F" & i + 1
                myLbl.Visible = True
                myLbl.Name = "lblF" & Format(i + 1, "00")
                myLbl.BackColor = shftColor
                myLbl.ForeColor = ftColor
                myLbl.TextAlign = ContentAlignment.MiddleCenter
                myLbl.Font = f

                ' In these styles the label auto-sizes and topP becomes 0, so the buttons start at
                ' the top and take the full panel height.
                If fktButtonStyle >= 3 Then
                    myLbl.AutoSize = True
                    topP = 0
                Else
                    myLbl.AutoSize = False
                End If

                myLbl.TabIndex = 0
                cont.Controls.Add(myLbl)
                LKey.Add(myLbl)
                '**** Buttons ******************
                myButton = New Button
                AddHandler myButton.MouseUp, AddressOf btn_MouseUp
                AddHandler myButton.MouseDown, AddressOf btn_MouseDown
                AddHandler myButton.GotFocus, AddressOf btn_GotFocus
                AddHandler myButton.BackColorChanged, AddressOf btn_BackColorChanged

                myButton.Name = "btnF" & Format(i + 1, "00")
                myButton.Text = ""
                myButton.Visible = True
                myButton.Top = topP
                ' Buttons fill the height below the label. With a panel 50 high and topP 14, each
                ' button is 36 high.
                myButton.Height = cont.Height - topP
                myButton.AutoSize = False
                myButton.TextAlign = ContentAlignment.MiddleCenter
                myButton.ImageAlign = ContentAlignment.MiddleCenter
                myButton.TextImageRelation = TextImageRelation.ImageAboveText
                myButton.UseVisualStyleBackColor = True
                myButton.UseCompatibleTextRendering = True
                myButton.TabStop = False
                myButton.TabIndex = 0
                myButton.BackColor = colr
                myButton.ForeColor = frgColor
                myButton.FlatAppearance.BorderColor = bdgColor
                myButton.FlatAppearance.BorderSize = numMittel
                myButton.FlatStyle = lftStyle
                myButton.ContextMenuStrip = mnuCtrlContext
                cont.Controls.Add(myButton)
                ' The Short key is stored as the string "0".."11". setFktButtonText looks buttons
                ' up with CStr of the same index.
                FKey.Add(myButton, Key:=i)

                '**********************************************************
                'hier alle PLC ButtonControls deren Eigenschaften abgreifen
                '**********************************************************
                Try
                    colControlConnect.Add(myButton)
                Catch ex As Exception

                End Try

                Dim r As DataRow = Nothing
                ' A button without a row gets a new one with beige background, black text and
                ' empty Text and Picture. flagSave is then set so close raises save.
                r = tFkt.Rows.Find(myButton.Name)
                If r Is Nothing Then
                    r = tFkt.NewRow
                    r.Item("ID") = myButton.Name
                    r.Item("Picture") = ""
                    r.Item("Text") = ""
                    r.Item("BackColor") = Color.Beige.ToArgb
                    r.Item("ForeColor") = Color.Black.ToArgb

                    tFkt.Rows.Add(r)
                    flagSave = True
                End If
                ' All three buttons of one key share this label. The second argument records the
                ' layer: 0 plain, 1 Shift, 2 Ctrl.
                myButton.Tag = New clsButtonTag(myLbl, 0, r)

                myButton = New Button
                AddHandler myButton.MouseUp, AddressOf btn_MouseUp
                AddHandler myButton.MouseDown, AddressOf btn_MouseDown
                AddHandler myButton.GotFocus, AddressOf btn_GotFocus
                AddHandler myButton.BackColorChanged, AddressOf btn_BackColorChanged

                ' The Shift layer copies the plain button's geometry and styling but starts
                ' hidden.
                myButton.Name = "btnShftF" & Format(i + 1, "00")
                myButton.Text = ""
                myButton.Visible = False
                myButton.Top = topP
                myButton.Height = cont.Height - topP
                myButton.AutoSize = False
                myButton.TextAlign = ContentAlignment.MiddleCenter
                myButton.ImageAlign = ContentAlignment.MiddleCenter
                myButton.TextImageRelation = TextImageRelation.ImageAboveText
                myButton.UseVisualStyleBackColor = True
                myButton.UseCompatibleTextRendering = True
                myButton.TabStop = False
                myButton.TabIndex = 0
                myButton.BackColor = colr
                myButton.ForeColor = frgColor
                myButton.FlatAppearance.BorderColor = bdgColor
                myButton.FlatAppearance.BorderSize = numMittel
                myButton.FlatStyle = lftStyle
                myButton.ContextMenuStrip = mnuCtrlContext
                cont.Controls.Add(myButton)

                FKeyShft.Add(myButton, Key:=i)

                '**********************************************************
                'hier alle PLC ButtonControls deren Eigenschaften abgreifen
                '**********************************************************
                Try
                    colControlConnect.Add(myButton)
                Catch ex As Exception

                End Try


                r = Nothing
                r = tFkt.Rows.Find(myButton.Name)
                If r Is Nothing Then
                    r = tFkt.NewRow
                    r.Item("ID") = myButton.Name
                    r.Item("Picture") = ""
                    r.Item("Text") = ""
                    r.Item("BackColor") = Color.Beige.ToArgb
                    r.Item("ForeColor") = Color.Black.ToArgb

                    tFkt.Rows.Add(r)
                    flagSave = True
                End If
                myButton.Tag = New clsButtonTag(myLbl, 1, r)

                myButton = New Button
                AddHandler myButton.MouseUp, AddressOf btn_MouseUp
                AddHandler myButton.MouseDown, AddressOf btn_MouseDown
                AddHandler myButton.GotFocus, AddressOf btn_GotFocus
                AddHandler myButton.BackColorChanged, AddressOf btn_BackColorChanged

                ' The Ctrl layer is named with "Strg", which is the spelling handleFkey builds and
                ' handleButton strips.
                myButton.Name = "btnStrgF" & Format(i + 1, "00")
                myButton.Text = ""
                myButton.Visible = False
                myButton.Top = topP
                myButton.Height = cont.Height - topP
                myButton.AutoSize = False
                myButton.TextAlign = ContentAlignment.MiddleCenter
                myButton.ImageAlign = ContentAlignment.MiddleCenter
                myButton.TextImageRelation = TextImageRelation.ImageAboveText
                myButton.UseVisualStyleBackColor = True
                myButton.UseCompatibleTextRendering = True
                myButton.TabStop = False
                myButton.TabIndex = 0
                myButton.BackColor = colr
                myButton.ForeColor = frgColor
                myButton.FlatAppearance.BorderColor = bdgColor
                myButton.FlatAppearance.BorderSize = numMittel
                myButton.FlatStyle = lftStyle
                myButton.ContextMenuStrip = mnuCtrlContext
                cont.Controls.Add(myButton)

                FKeyCtrl.Add(myButton, Key:=i)

                '**********************************************************
                'hier alle PLC ButtonControls deren Eigenschaften abgreifen
                '**********************************************************
                Try
                    colControlConnect.Add(myButton)
                Catch ex As Exception

                End Try

                r = Nothing
                r = tFkt.Rows.Find(myButton.Name)
                If r Is Nothing Then
                    r = tFkt.NewRow
                    r.Item("ID") = myButton.Name
                    r.Item("Picture") = ""
                    r.Item("Text") = ""
                    r.Item("BackColor") = Color.Beige.ToArgb
                    r.Item("ForeColor") = Color.Black.ToArgb

                    tFkt.Rows.Add(r)
                    flagSave = True
                End If
                myButton.Tag = New clsButtonTag(myLbl, 2, r)

                i += 1
            Loop

        Catch ex As Exception
            ' An error here stops creation of the remaining keys and leaves the collections partly
            ' filled.
            cBuild.msgBoxComm(ex, "Error add FktButton!")
        End Try

        Return addFktButton

    End Function


    ''' <summary>
    ''' Sets a default caption, image and action for one key and layer. FktKey - 112 maps
    ''' Keys.F1..Keys.F12 to 0..11; for example, Keys.F12 (123) gives 11. Any other key returns at
    ''' once. Text and image are set only when the button's are empty, and the text is then replaced
    ''' by the resource lookup below.
    ''' </summary>
    Friend Sub setFktButtonText(FktKey As Keys, shift As Integer, text As String, image As Image, userFkt As String, subFkt As String)
        Try
            Dim key = FktKey - 112
            If key < 0 Or key > 11 Then Exit Sub
            Dim b As Button = Nothing

            If shift = 0 Then
                ' Looks up the button by string key. An unknown key throws, and the outer Try
                ' catches it.
                b = FKey(CStr(key))
            End If
            If shift = 1 Then
                b = FKeyShft(CStr(key))
            End If
            If shift = 2 Then
                b = FKeyCtrl(CStr(key))
            End If

            If b Is Nothing Then Exit Sub

            If b.Text = "" Then
                b.Text = text
            End If

            If b.Image Is Nothing Then
                b.Image = image
                b.ImageAlign = ContentAlignment.MiddleCenter
            End If

            Try
                ' The row filled below is always the plain-layer row "btnFnn", whatever shift was
                ' passed.
                Dim btnName = "btnF" & Format(key + 1, "00")
                Dim key1 = clsResourceKeys.buttonText.ToString(resName, btnName)
                Try
                    ' Falls back to the given text when the resource lookup throws.
                    b.Text = cApp.resStr(text, key1)
                Catch ex As Exception
                    b.Text = text
                End Try

                Dim r As DataRow
                r = tFkt.Rows.Find(btnName)
                If r IsNot Nothing Then
                    Dim s = r.Item("ClickEvent").ToString
                    ' Only a row without a ClickEvent is filled, so an action already stored is
                    ' never overwritten. The action is stored as userFkt & "#" & subFkt, for
                    ' example "DynForm#Ende", and Text and Picture are filled only if empty.
                    If s = "" Then
                        r.Item("ClickEvent") = userFkt & "#" & subFkt
                        s = r.Item("Text").ToString
                        If s = "" Then
                            r.Item("Text") = text
                        End If
                        s = r.Item("Picture").ToString
                        If s = "" Then
                            ' Looks for appPathPicture\Dynamic\<text>.bmp and writes the given
                            ' image there if the file is missing. The row stores the path relative
                            ' to appPathPicture, "Dynamic\<text>.bmp", and showBTN prefixes it
                            ' again.
                            s = appPathPicture & "\Dynamic\" & text & ".bmp"
                            If System.IO.File.Exists(s) Then
                                s = "Dynamic\" & text & ".bmp"
                                r.Item("Picture") = s
                            Else
                                image.Save(s)
                                If System.IO.File.Exists(s) Then
                                    s = "Dynamic\" & text & ".bmp"
                                    r.Item("Picture") = s
                                End If
                            End If
                        End If
                        cRCtrl.save()
                    End If
                End If

            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Festlegung Resize auf Panel
    ''' </summary>
    ''' <param name="cont"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function resizeFktButton(Optional cont As Panel = Nothing) As Long
        Static pa As Panel = Nothing
        resizeFktButton = 0
        ' Returns before any layout, including showFktButton, while the constructor is still
        ' building.
        If flagInit Then Return resizeFktButton

        Try
            If cont Is Nothing Then cont = pa
            pa = cont

            Dim i As Integer
            Dim bw As Integer
            Dim left As Integer

            Dim myLbl As Label

            Dim myButton As Button
            Dim myButtonShft As Button
            Dim myButtonCtrl As Button

            ' Builds the buttons first if they do not exist yet.
            If FKey Is Nothing Then
                addFktButton(cont)
            End If

            cont.AutoSize = False
            bw = Fix(cont.Width / FKey.Count)

            left = 0
            For i = 1 To LKey.Count
                myLbl = LKey.Item(i)
                myButton = FKey.Item(i)
                myLbl.Left = left
                If fktButtonStyle < 3 Then
                    myLbl.Width = bw + ButtonBorderSizeOffset
                End If
                myButton.Left = left
                myButton.Width = bw + ButtonBorderSizeOffset
                If i = LKey.Count Then
                    myButton.Width = cont.Width - left
                    myLbl.Width = cont.Width - left
                End If

                myButtonShft = FKeyShft.Item(i)
                myButtonShft.Left = myButton.Left
                ' Shift and Ctrl widths add the offset once more to the plain width. With an
                ' offset of -1, they end up two pixels narrower than bw.
                myButtonShft.Width = myButton.Width + ButtonBorderSizeOffset

                myButtonCtrl = FKeyCtrl.Item(i)
                myButtonCtrl.Left = myButton.Left
                myButtonCtrl.Width = myButton.Width + ButtonBorderSizeOffset
                left += bw

            Next


        Catch ex As Exception

        End Try
        ' Always asks for the plain layer after a layout.
        showFktButton()

        Return resizeFktButton
    End Function

    ''' <summary>
    ''' Shows one layer: 0 plain, 1 Shift, any other value treated as in the Case branches below.
    ''' The static ActualShift starts at 0 and makes a call for the layer already shown return at
    ''' once. aktShift is updated before that check, even when nothing changes. In styles 3 and up,
    ''' labels take the colors of the layer being shown.
    ''' </summary>
    Private Function showFktButton(Optional shift As Integer = 0) As Long
        showFktButton = 0

        aktShift = shift
        Static ActualShift As Integer

        If ActualShift = shift Then Return showFktButton

        Try
            Dim i As Integer

            Dim myLbl As Label

            Dim myButton As Button
            Dim myButtonShft As Button
            Dim myButtonCtrl As Button
            For i = 1 To LKey.Count
                myButton = FKey.Item(i)
                myButtonShft = FKeyShft.Item(i)
                myButtonCtrl = FKeyCtrl.Item(i)
                If fktButtonStyle >= 3 Then
                    myLbl = LKey.Item(i)

                    Select Case shift
                        Case 1
                            myLbl.BackColor = myButtonShft.BackColor
                            myLbl.ForeColor = myButtonShft.ForeColor
                        Case 2
                            myLbl.BackColor = myButtonCtrl.BackColor
                            myLbl.ForeColor = myButtonCtrl.ForeColor
                        Case Else
                            myLbl.BackColor = myButton.BackColor
                            myLbl.ForeColor = myButton.ForeColor
                    End Select
                End If

                Select Case shift
                    Case 1
                        myButton.Visible = False
                        myButtonShft.Visible = True
                        myButtonCtrl.Visible = False
                    Case 2
                        myButton.Visible = False
                        myButtonShft.Visible = False
                        myButtonCtrl.Visible = True
                    Case Else
                        myButton.Visible = True
                        myButtonShft.Visible = False
                        myButtonCtrl.Visible = False
                End Select
            Next

            ActualShift = shift

        Catch ex As Exception

        End Try

        Return showFktButton
    End Function

    ''' <summary>
    ''' Shift takes priority over Ctrl, and Alt or no modifier shows the plain layer. KeyCode
    ''' 112..123 (Keys.F1..Keys.F12) is turned into 1..12; for example, Shift+F3 gives 114, then 3,
    ''' then "btnShftF03".
    ''' </summary>
    Private Sub Mainfrm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Mainfrm.KeyDown
        If e.Shift Then
            showFktButton(1)
        Else
            If e.Control Then
                showFktButton(2)
            Else
                If e.Alt Then
                    showFktButton(0)
                Else
                    showFktButton()
                End If
            End If
        End If

        If e.KeyCode >= 112 And e.KeyCode <= 123 Then
            handleFkey(e.KeyCode - 112 + 1, e.Shift, e.Control, False)
        End If
    End Sub

    ''' <summary>
    ''' Any key release switches back to the plain layer, even while a modifier is still held. The
    ''' released F-key is passed on with up True.
    ''' </summary>
    Private Sub Mainfrm_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Mainfrm.KeyUp

        Try
            e.Handled = False
            '*********************************************
            'Funktion showFktButton(0) reset Shift Status *
            '*********************************************
            showFktButton()

            If e.KeyCode >= 112 And e.KeyCode <= 123 Then
                ' handleButton is also called on release, with up set to True, and runs no action then.
                handleFkey(e.KeyCode - 112 + 1, e.Shift, e.Control, True)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs a button's stored action. It returns at once when switched off or on release, so
    ''' actions run only on press. The row is found by the full button name, and its ClickEvent goes
    ''' to doClickEvent together with the form and the owner. A null ClickEvent makes CStr throw,
    ''' which is caught, so no action runs. The return value is always 0.
    ''' </summary>
    Private Function handleButton(btnName As String, up As Boolean, mouseClick As Boolean) As Long

        handleButton = 0
        If flagOnOff = False Or up Then Return handleButton

        Dim r As DataRow = Nothing

        Try

            Dim TsType As Integer = 0

            Dim Suchen As String = btnName
            'Feststellung shift oder ctrl
            If InStr(Suchen, "Shft") > 0 Then
                Suchen = Suchen.Replace("Shft", "")
                TsType = 1
            End If
            If InStr(Suchen, "Strg") > 0 Then
                Suchen = Suchen.Replace("Strg", "")
                TsType = 2
            End If
            If InStr(Suchen, "Alt") > 0 Then
                Suchen = Suchen.Replace("Alt", "")
                TsType = 3
            End If

            Dim key As Keys

            Select Case Suchen
                Case "btnF01"
                    key = Keys.F1
                Case "btnF02"
                    key = Keys.F2
                Case "btnF03"
                    key = Keys.F3
                Case "btnF04"
                    key = Keys.F4
                Case "btnF05"
                    key = Keys.F5
                Case "btnF06"
                    key = Keys.F6
                Case "btnF07"
                    key = Keys.F7
                Case "btnF08"
                    key = Keys.F8
                Case "btnF09"
                    key = Keys.F9
                Case "btnF10"
                    key = Keys.F10
                Case "btnF11"
                    key = Keys.F11
                Case "btnF12"
                    key = Keys.F12
                Case Else
                    key = Keys.None
            End Select

            r = tFkt.Rows.Find(btnName)
            If r IsNot Nothing Then
                Try

                    Dim s As String = CStr(r.Item("ClickEvent"))
                    doClickEvent(s, Mainfrm, cRCtrl)
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception

        End Try

        Return handleButton
    End Function

    ''' <summary>
    ''' Builds the button name from the F-key number and modifiers; for example, keycode 5 with
    ''' Shift gives "btnShftF05". Shift and Ctrl together give "btnShftStrgFnn", which matches none
    ''' of the created button names.
    ''' </summary>
    Private Function handleFkey(keycode As Integer, shift As Boolean, contr As Boolean, up As Boolean) As Long
        handleFkey = 0

        Try
            Dim btnName = "btn"
            If shift Then
                btnName &= "Shft"
            End If
            If contr Then
                btnName &= "Strg"
            End If

            btnName &= "F" & Format(keycode, "00")

            handleButton(btnName, up, False)
        Catch ex As Exception

        End Try

        Return handleFkey
    End Function


    ''' <summary>
    ''' Lays the strip out again on every form resize. If pan is Nothing, resizeFktButton falls back
    ''' to its remembered panel.
    ''' </summary>
    Private Sub Mainfrm_Resize(sender As Object, e As System.EventArgs) Handles Mainfrm.Resize
        Try
            resizeFktButton(pan)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Any button that receives focus passes it on at once with a Tab keystroke. The buttons are
    ''' also created with TabStop False.
    ''' </summary>
    Private Sub btn_GotFocus(sender As Object, e As System.EventArgs) Handles btn.GotFocus
        Try
            SendKeys.Send("{TAB}")
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Handles a left press while switched on. The row's ClickEvent is split on "#", and if the
    ''' first field is "SetPLCBit", True is written to the address in the second field. If a third
    ''' field has a numeric value above 0, the address is kept in checkTast so the bit is written
    ''' False on release. Thus "SetPLCBit#X#1" holds the bit while "SetPLCBit#X" only sets it.
    ''' handleButton then also runs the action.
    ''' </summary>
    Private Sub btn_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btn.MouseDown

        Try

            If e.Button = Windows.Forms.MouseButtons.Left AndAlso flagOnOff Then
                ' Late-bound access to the clsButtonTag field r. A button without such a tag
                ' throws here and skips the PLC part.
                Dim r As DataRow = sender.tag.r
                Dim s As String = r.Item("ClickEvent")

                Dim split = s.Split("#")
                If split.GetUpperBound(0) >= 1 Then
                    'Zuerst den Button setzen
                    Dim Fkt = split(0)
                    Select Case Fkt
                        Case "SetPLCBit"
                            cAdsCtrl.cAds.WriteToPLC(split(1), True, False)
                            If split.GetUpperBound(0) >= 2 Then
                                If Val(split(2)) > 0 Then
                                    checkTast = split(1)
                                End If
                            End If
                    End Select
                End If
            End If
        Catch ex As Exception

        End Try


        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim btn As Button = sender
                Dim btnName As String = btn.Name
                handleButton(btnName, False, True)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Releases any held PLC bit on release of any mouse button. The call to handleButton with up
    ''' True runs no action.
    ''' </summary>
    Private Sub btn_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles btn.MouseUp
        Dim btnName As String
        Dim btn As Button
        Try
            'es gibt SetPLCBit die schon mit dem down gesetzt wurden und dann sofort
            releaseTast()

        Catch ex As Exception

        End Try

        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                btn = sender
                btnName = btn.Name
                handleButton(btnName, True, True)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Finds the right-clicked button through the menu's SourceControl (late bound) and edits its
    ''' row in a modal property dialog. Bindings are rebuilt if the dialog asks for it, and flagSave
    ''' is set on OK. The buttons' appearance is then applied again from their rows.
    ''' </summary>
    Private Sub mnuCtrlSetProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCtrlSetProp.Click

        Dim r As DataRow = Nothing

        'hier verfügbar
        Try
            r = sender.GetCurrentParent.sourcecontrol.tag.r

        Catch ex As Exception

        End Try
        If r Is Nothing Then Exit Sub

        Try
            Dim frmProp As New frmEditProp
            frmProp.r = r
            frmProp.rBase = Nothing
            frmProp.file = ""
            frmProp.frmName = ""
            frmProp.cAdsProp = Nothing
            Try
                frmProp.ctrl = sender.GetCurrentParent.sourcecontrol
            Catch ex As Exception

            End Try

            frmProp.ShowDialog()
            If frmProp.flagReconnect Then
                reConnect()
            End If
            If frmProp.flagOk Then
                flagSave = True
            End If
            frmProp.Dispose()
        Catch ex As Exception

        End Try

        Try
            showFktButton()
        Catch ex As Exception

        End Try

        Try
            showIT()
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Applies each key's row to all three layers. In styles 3 and up, the label background follows
    ''' the plain button.
    ''' </summary>
    Private Sub showIT()
        Dim i As Integer
        Try
            Dim ctrl As Button


            For i = 1 To LKey.Count
                ctrl = FKey.Item(i)
                showBTN(ctrl)
                Try
                    If fktButtonStyle >= 3 Then
                        Dim l As Label = LKey.Item(i)
                        l.BackColor = ctrl.BackColor
                    End If
                Catch ex As Exception

                End Try

                ctrl = FKeyShft.Item(i)
                showBTN(ctrl)

                ctrl = FKeyCtrl.Item(i)
                showBTN(ctrl)

            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Applies one row to its button. A Tag without a field r exits at once. BackColor is taken
    ''' from the row only when PLCBackColor is empty, and Text only when PLCReadText is empty,
    ''' because otherwise reConnect binds those properties to the PLC.
    ''' </summary>
    Private Sub showBTN(b As Button)
        Dim r As DataRow
        Try
            r = b.Tag.r

        Catch ex As Exception
            Exit Sub
        End Try
        'Hintergrundfarbe ist per Tastenstatus gesteuert
        Try
            ' ForeColor is set before BackColor. A BackColor change below raises
            ' btn_BackColorChanged, which replaces ForeColor with the contrast color.
            b.ForeColor = Color.FromArgb(CInt(r.Item("ForeColor")))
        Catch ex As Exception
            b.ForeColor = Color.Black
        End Try
        Dim t = ""
        Try
            ' A null column fails the conversion to String, lands in the Catch and counts as
            ' empty.
            t = r.Item("PLCBackColor")
        Catch ex As Exception
            t = ""
        End Try
        If t = "" Then
            Try
                b.BackColor = Color.FromArgb(CInt(r.Item("BackColor")))
            Catch ex As Exception
                b.BackColor = Color.Beige
            End Try
        End If

        t = ""
        Try
            t = r.Item("PLCReadText")
        Catch ex As Exception
            t = ""
        End Try
        If t = "" Then
            Try
                t = r.Item("Text")
            Catch ex As Exception
                t = ""
            End Try
            b.Text = t
        End If


        Try

            If System.IO.File.Exists(appPathPicture & "\" & r.Item("Picture").ToString) Then
                Dim oldImg As Image = b.Image
                ' The picture is copied into a new Bitmap and the loaded image is disposed, so the
                ' file is not held open. The previous image is disposed only after it has been
                ' replaced.
                Using img As Image = Image.FromFile(appPathPicture & "\" & r.Item("Picture").ToString)
                    b.Image = New Bitmap(img)
                End Using
                If oldImg IsNot Nothing Then oldImg.Dispose()
            Else
                ' With no picture file, or on any load error, the current image is disposed and
                ' cleared.
                Try
                    b.Image.Dispose()
                Catch ex As Exception

                End Try
                b.Image = Nothing
            End If

        Catch ex As Exception
            Try
                b.Image.Dispose()
            Catch ex2 As Exception

            End Try
            b.Image = Nothing
        End Try

        Try
            b.Refresh()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds PLC bindings. It does nothing when switched off. Otherwise it closes all bindings
    ''' under adsSettingName and clears colConnect, then registers PLCBackColor to BackColor and
    ''' PLCReadText to Text for each button whose row names an address. MDBWriteText is not bound;
    ''' its value is read once through readMDBVal and written into Text.
    ''' </summary>
    Private Sub reConnect()

        If flagOnOff = False Then Exit Sub
        Try
            cAdsCtrl.cAds.close(adsSettingName)
            colConnect.Clear()
        Catch ex As Exception

        End Try

        Try
            Dim b As Control
            Dim r As DataRow
            Dim t As String
            Dim k As String
            For Each b In colControlConnect
                r = b.Tag.r

                Try
                    t = r.Item("PLCBackColor")
                    ' The key is unique per form, button and property, for example
                    ' "frmMain#btnF03#BackColor", so the Contains check blocks duplicates within a
                    ' pass.
                    k = frmName & "#" & b.Name & "#" & "BackColor"
                    If t <> "" Then
                        If colConnect.Contains(k) = False Then
                            cAdsCtrl.cAds.addConnect(t, k, b, "BackColor", adsSettingName, 0)
                            colConnect.Add(k, k)
                        End If
                    End If
                Catch ex As Exception

                End Try

                Try
                    t = r.Item("PLCReadText")
                    k = frmName & "#" & b.Name & "#" & "PLCReadText"
                    If t <> "" Then
                        If colConnect.Contains(k) = False Then
                            cAdsCtrl.cAds.addConnect(t, k, b, "Text", adsSettingName, 0)
                            colConnect.Add(k, k)
                        End If
                    End If
                Catch ex As Exception

                End Try

                Try
                    t = r.Item("MDBWriteText")
                    If t <> "" Then
                        b.Text = readMDBVal(t)
                        b.Refresh()
                    End If
                Catch ex As Exception

                End Try

            Next

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Writes False to the held address and clears it. With checkTast empty, nothing happens.
    ''' </summary>
    Public Sub releaseTast()
        Try

            If checkTast <> "" Then
                cAdsCtrl.cAds.WriteToPLC(checkTast, False, False)
                checkTast = ""
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub tmr_Tick(sender As Object, e As System.EventArgs) Handles tmr.Tick
        Dim pS As Integer

        Try
            ' A result of 0 means the left button is up and was not pressed since the previous
            ' query. The held bit is then released even if no MouseUp arrived.
            pS = GetAsyncKeyState(VK_LBUTTON)
        Catch ex As Exception
            pS = 0
        End Try

        If pS = 0 Then

            If checkTast <> "" Then
                releaseTast()
            End If
        End If

    End Sub


    Private Sub mnuCtrlDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCtrlDelete.Click


        Try
            ' Deletion is handled entirely by the owner.
            cRCtrl.delFktButton()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Whenever a button's background changes, through showBTN or a PLC binding, its text color
    ''' becomes the contrast color. In styles 3 and up, the shared label follows only when that
    ''' button's layer matches aktShift, so hidden layers do not recolor it.
    ''' </summary>
    Private Sub btn_BackColorChanged(sender As Object, e As System.EventArgs)
        Try
            Dim b As Button = sender
            b.ForeColor = projRuntimeControls.ContrastColor(b.BackColor)

            If fktButtonStyle >= 3 Then
                Try
                    Dim t As clsButtonTag = b.Tag
                    If aktShift = t.shift Then
                        t.l.BackColor = b.BackColor
                        t.l.ForeColor = b.ForeColor
                    End If
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Klasse die sich im Tag.tag einheängen
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class clsButtonTag

        ''' <summary>
        ''' Holds the label shared by a key's three buttons, the layer (0 plain, 1 Shift, 2 Ctrl)
        ''' and the button's row. Other methods read these late-bound as Tag.r, Tag.l and Tag.shift,
        ''' so the field names must stay as they are.
        ''' </summary>
        Public Sub New(lb As Label, shft As Integer, dr As DataRow)
            l = lb
            shift = shft
            r = dr
        End Sub
        Public l As Label
        Public shift As Integer
        Public r As DataRow
    End Class
End Class
