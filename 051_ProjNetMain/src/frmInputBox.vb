''' <summary>
''' Shows one queued message with up to five combo-box inputs and up to five function buttons,
''' configured from the keyed collection in the message data. showMsg stores the message in cMsgData
''' and builds clsMultiMsgBox, which resets every optional control and then applies the keys it
''' finds. showMsg then picks the button panel or the OK panel and shows the form without blocking.
''' Every way of closing (OK, function buttons, F-keys, the delete menu, the timer's PLC watch) sets
''' xClose and xButtonClose before Me.Close and notifies cLog afterwards. On a confirming close, the
''' input texts and the pressed button's flag are first written back to PLC variables. Most handlers
''' read cMsgData and cMultiMsg, so showMsg must run before the form is used, and failures are
''' swallowed by the surrounding Try blocks.
''' </summary>
Friend Class frmInputBox
    ''' <summary>
    ''' Turns the keyed collection into control settings on the owning form and keeps the PLC
    ''' variable names that frmCloseOK later writes to.
    ''' </summary>
    Private Class clsMultiMsgBox
        ''' <summary>
        ''' Each element is driven by its own key, so a key that is missing leaves that element
        ''' hidden and its field at "". Key groups are applied in a fixed order: INPUT, DROPDOWN,
        ''' TXTINPUT, BUTTON, PICBUTTON, TXTBUTTON, BACKCOLORBUTTON.
        ''' </summary>
        Public Sub New(fInpBox As frmInputBox, col As Collection)
            ' varName is scratch space, reused for PLC reads and for resource lookups.
            Dim varName As String = ""
            frm = fInpBox
            firstButton = Nothing
            ' The form instance is reused across messages, so every optional element is cleared
            ' and hidden first; otherwise text, labels or buttons from the previous message would
            ' still show.
            Try
                frm.txtInput1.Text = ""
                frm.lblInput1.Text = ""
                frm.txtInput1.Visible = False
                frm.lblInput1.Visible = False
                frm.txtInput2.Text = ""
                frm.lblInput2.Text = ""
                frm.txtInput2.Visible = False
                frm.lblInput2.Visible = False
                frm.txtInput3.Text = ""
                frm.lblInput3.Text = ""
                frm.txtInput3.Visible = False
                frm.lblInput3.Visible = False
                frm.txtInput4.Text = ""
                frm.lblInput4.Text = ""
                frm.txtInput4.Visible = False
                frm.lblInput4.Visible = False
                frm.txtInput5.Text = ""
                frm.lblInput5.Text = ""
                frm.txtInput5.Visible = False
                frm.lblInput5.Visible = False
                frm.btnFunc1.Visible = False
                frm.btnFunc2.Visible = False
                frm.btnFunc3.Visible = False
                frm.btnFunc4.Visible = False
                frm.btnFunc5.Visible = False
                frm.PanButton.Visible = False
            Catch ex As Exception

            End Try
            ' One exception anywhere in this block abandons all the keys after it. The DROPDOWN,
            ' PICBUTTON and BACKCOLORBUTTON keys have their own inner Try, so a bad value there
            ' only skips that one key. A Nothing collection fails on the first Contains, which
            ' leaves everything hidden and both flags False.
            Try
                ' The INPUTn value is a PLC variable name. It is stored so frmCloseOK can write
                ' the edited text back, and it is read now to prefill the box.
                If col.Contains("INPUT1") Then
                    input1 = col.Item("INPUT1")
                    hasInput = True
                    frm.txtInput1.Visible = True
                    ' Only a return of 0 copies the value read into varName into the box. On any
                    ' other result the box keeps the "" set by the reset.
                    If cAds.ReadFromPLC(input1, varName, False) = 0 Then
                        frm.txtInput1.Text = varName
                    End If
                    ' The checks run from 1 to 5, so the highest-numbered input that is present
                    ' sets the panel height. For example, Top 100 and Height 24 give 204.
                    frm.PanInput.Height = frm.txtInput1.Top + frm.txtInput1.Height + 80
                End If

                If col.Contains("INPUT2") Then
                    input2 = col.Item("INPUT2")
                    hasInput = True
                    frm.txtInput2.Visible = True
                    If cAds.ReadFromPLC(input2, varName, False) = 0 Then
                        frm.txtInput2.Text = varName
                    End If
                    frm.PanInput.Height = frm.txtInput2.Top + frm.txtInput2.Height + 80
                End If

                If col.Contains("INPUT3") Then
                    input3 = col.Item("INPUT3")
                    hasInput = True
                    frm.txtInput3.Visible = True
                    If cAds.ReadFromPLC(input3, varName, False) = 0 Then
                        frm.txtInput3.Text = varName
                    End If
                    frm.PanInput.Height = frm.txtInput3.Top + frm.txtInput3.Height + 80
                End If

                If col.Contains("INPUT4") Then
                    input4 = col.Item("INPUT4")
                    hasInput = True
                    frm.txtInput4.Visible = True
                    If cAds.ReadFromPLC(input4, varName, False) = 0 Then
                        frm.txtInput4.Text = varName
                    End If
                    frm.PanInput.Height = frm.txtInput4.Top + frm.txtInput4.Height + 80
                End If

                If col.Contains("INPUT5") Then
                    input5 = col.Item("INPUT5")
                    hasInput = True
                    frm.txtInput5.Visible = True
                    If cAds.ReadFromPLC(input5, varName, False) = 0 Then
                        frm.txtInput5.Text = varName
                    End If
                    frm.PanInput.Height = frm.txtInput5.Top + frm.txtInput5.Height + 80
                End If

                ' Choices are added even when the matching INPUTn key is absent, and in that case
                ' the box stays hidden. A value that is not a String array throws inside the inner
                ' Try and is ignored.
                If col.Contains("DROPDOWN1") Then
                    Try
                        frm.txtInput1.Items.AddRange(CType(col.Item("DROPDOWN1"), String()))
                    Catch ex As Exception
                    End Try
                End If

                If col.Contains("DROPDOWN2") Then
                    Try
                        frm.txtInput2.Items.AddRange(CType(col.Item("DROPDOWN2"), String()))
                    Catch ex As Exception
                    End Try
                End If

                If col.Contains("DROPDOWN3") Then
                    Try
                        frm.txtInput3.Items.AddRange(CType(col.Item("DROPDOWN3"), String()))
                    Catch ex As Exception

                    End Try
                End If

                If col.Contains("DROPDOWN4") Then
                    Try
                        frm.txtInput4.Items.AddRange(CType(col.Item("DROPDOWN4"), String()))
                    Catch ex As Exception

                    End Try
                End If

                If col.Contains("DROPDOWN5") Then
                    Try
                        frm.txtInput5.Items.AddRange(CType(col.Item("DROPDOWN5"), String()))
                    Catch ex As Exception

                    End Try
                End If


                ' Label captions go through the "System" resource table. Only label 1's result is
                ' also kept in txtInput1, and showMsg uses that to align the message text.
                If col.Contains("TXTINPUT1") Then
                    varName = col.Item("TXTINPUT1")
                    res.resName = "System"
                    varName = res.resStr(varName, clsResourceKeys.cellText, True)
                    txtInput1 = varName
                    frm.lblInput1.Text = varName & ":"
                    frm.lblInput1.Visible = True
                End If

                ' Unlike labels 3 to 5, labels 1 and 2 look up the resource even for an empty key.
                If col.Contains("TXTINPUT2") Then
                    varName = col.Item("TXTINPUT2")
                    res.resName = "System"
                    varName = res.resStr(varName, clsResourceKeys.cellText, True)
                    frm.lblInput2.Text = varName & ":"
                    frm.lblInput2.Visible = True
                End If

                If col.Contains("TXTINPUT3") Then
                    varName = col.Item("TXTINPUT3")
                    ' An empty key skips the lookup, so the label shows just ":".
                    If varName <> "" Then
                        res.resName = "System"
                        varName = res.resStr(varName, clsResourceKeys.cellText, True)
                    End If
                    frm.lblInput3.Text = varName & ":"
                    frm.lblInput3.Visible = True
                End If

                If col.Contains("TXTINPUT4") Then
                    varName = col.Item("TXTINPUT4")
                    If varName <> "" Then
                        res.resName = "System"
                        varName = res.resStr(varName, clsResourceKeys.cellText, True)
                    End If
                    frm.lblInput4.Text = varName & ":"
                    frm.lblInput4.Visible = True
                End If

                If col.Contains("TXTINPUT5") Then
                    varName = col.Item("TXTINPUT5")
                    If varName <> "" Then
                        res.resName = "System"
                        varName = res.resStr(varName, clsResourceKeys.cellText, True)
                    End If
                    frm.lblInput5.Text = varName & ":"
                    frm.lblInput5.Visible = True
                End If

                ' The BUTTONn value is the name of a PLC variable that is set True when that
                ' button closes the box.
                If col.Contains("BUTTON1") Then
                    button1 = col.Item("BUTTON1")
                    frm.btnFunc1.Visible = True
                    ' firstButton ends up as the lowest-numbered visible button, which showMsg
                    ' makes the form's Enter-key button. For example, with BUTTON2 and BUTTON4
                    ' present it is btnFunc2.
                    firstButton = frm.btnFunc1
                    hasButton = True
                End If
                If col.Contains("BUTTON2") Then
                    button2 = col.Item("BUTTON2")
                    frm.btnFunc2.Visible = True
                    If firstButton Is Nothing Then
                        firstButton = frm.btnFunc2
                    End If
                    hasButton = True
                End If
                If col.Contains("BUTTON3") Then
                    button3 = col.Item("BUTTON3")
                    frm.btnFunc3.Visible = True
                    If firstButton Is Nothing Then
                        firstButton = frm.btnFunc3
                    End If
                    hasButton = True
                End If
                If col.Contains("BUTTON4") Then
                    button4 = col.Item("BUTTON4")
                    frm.btnFunc4.Visible = True
                    If firstButton Is Nothing Then
                        firstButton = frm.btnFunc4
                    End If
                    hasButton = True
                End If
                If col.Contains("BUTTON5") Then
                    button5 = col.Item("BUTTON5")
                    frm.btnFunc5.Visible = True
                    If firstButton Is Nothing Then
                        firstButton = frm.btnFunc5
                    End If
                    hasButton = True
                End If

                ' PICBUTTONn is a file path. A file that is missing or unreadable leaves the
                ' button without an image, and the path is still kept in the field.
                If col.Contains("PICBUTTON1") Then
                    picButton1 = col.Item("PICBUTTON1")
                    Try
                        frm.btnFunc1.Image = Image.FromFile(picButton1)
                    Catch ex As Exception
                    End Try
                End If

                If col.Contains("PICBUTTON2") Then
                    picButton2 = col.Item("PICBUTTON2")
                    Try
                        frm.btnFunc2.Image = Image.FromFile(picButton2)
                    Catch ex As Exception
                    End Try
                End If

                If col.Contains("PICBUTTON3") Then
                    picButton3 = col.Item("PICBUTTON3")
                    Try
                        frm.btnFunc3.Image = Image.FromFile(picButton3)
                    Catch ex As Exception
                    End Try
                End If

                If col.Contains("PICBUTTON4") Then
                    picButton4 = col.Item("PICBUTTON4")
                    Try
                        frm.btnFunc4.Image = Image.FromFile(picButton4)
                    Catch ex As Exception
                    End Try
                End If

                If col.Contains("PICBUTTON5") Then
                    picButton5 = col.Item("PICBUTTON5")
                    Try
                        frm.btnFunc5.Image = Image.FromFile(picButton5)
                    Catch ex As Exception
                    End Try
                End If


                ' An empty caption key sets the button text to "" without a resource lookup.
                If col.Contains("TXTBUTTON1") Then
                    varName = col.Item("TXTBUTTON1")
                    If varName <> "" Then
                        res.resName = "System"
                        varName = res.resStr(varName, clsResourceKeys.cellText, True)
                    End If
                    frm.btnFunc1.Text = varName
                End If
                If col.Contains("TXTBUTTON2") Then
                    varName = col.Item("TXTBUTTON2")
                    If varName <> "" Then
                        res.resName = "System"
                        varName = res.resStr(varName, clsResourceKeys.cellText, True)
                    End If
                    frm.btnFunc2.Text = varName
                End If
                If col.Contains("TXTBUTTON3") Then
                    varName = col.Item("TXTBUTTON3")
                    If varName <> "" Then
                        res.resName = "System"
                        varName = res.resStr(varName, clsResourceKeys.cellText, True)
                    End If
                    frm.btnFunc3.Text = varName
                End If
                If col.Contains("TXTBUTTON4") Then
                    varName = col.Item("TXTBUTTON4")
                    If varName <> "" Then
                        res.resName = "System"
                        varName = res.resStr(varName, clsResourceKeys.cellText, True)
                    End If
                    frm.btnFunc4.Text = varName
                End If
                If col.Contains("TXTBUTTON5") Then
                    varName = col.Item("TXTBUTTON5")
                    If varName <> "" Then
                        res.resName = "System"
                        varName = res.resStr(varName, clsResourceKeys.cellText, True)
                    End If
                    frm.btnFunc5.Text = varName
                End If

                ' The value goes through CInt before getColor. A value that cannot be converted
                ' throws and is ignored, so the button keeps its current BackColor.
                If col.Contains("BACKCOLORBUTTON1") Then
                    Try
                        frm.btnFunc1.BackColor = getColor(CInt(col.Item("BACKCOLORBUTTON1")))
                    Catch ex As Exception
                    End Try
                End If
                If col.Contains("BACKCOLORBUTTON2") Then
                    Try
                        frm.btnFunc2.BackColor = getColor(CInt(col.Item("BACKCOLORBUTTON2")))
                    Catch ex As Exception
                    End Try
                End If
                If col.Contains("BACKCOLORBUTTON3") Then
                    Try
                        frm.btnFunc3.BackColor = getColor(CInt(col.Item("BACKCOLORBUTTON3")))
                    Catch ex As Exception
                    End Try
                End If
                If col.Contains("BACKCOLORBUTTON4") Then
                    Try
                        frm.btnFunc4.BackColor = getColor(CInt(col.Item("BACKCOLORBUTTON4")))
                    Catch ex As Exception
                    End Try
                End If
                If col.Contains("BACKCOLORBUTTON5") Then
                    Try
                        frm.btnFunc5.BackColor = getColor(CInt(col.Item("BACKCOLORBUTTON5")))
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception

            End Try
        End Sub

        Public var1 As String = ""
        Public var2 As String = ""
        Public var3 As String = ""
        ''' <summary>
        ''' PLC variable names for the five inputs. frmCloseOK writes the matching box text only
        ''' when the name is not "".
        ''' </summary>
        Public input1 As String = ""
        Public input2 As String = ""
        Public input3 As String = ""
        Public input4 As String = ""
        Public input5 As String = ""
        ''' <summary>
        ''' Resolved caption of label 1. A non-empty value makes showMsg center the message.
        ''' </summary>
        Public txtInput1 As String = ""
        ''' <summary>
        ''' PLC variable names that receive True when the matching button is used to close.
        ''' </summary>
        Public button1 As String = ""
        Public button2 As String = ""
        Public button3 As String = ""
        Public button4 As String = ""
        Public button5 As String = ""
        ''' <summary>
        ''' Image paths as given in the collection. Only the first key group's load attempt uses
        ''' them.
        ''' </summary>
        Public picButton1 As String = ""
        Public picButton2 As String = ""
        Public picButton3 As String = ""
        Public picButton4 As String = ""
        Public picButton5 As String = ""


        Private frm As frmInputBox
        ''' <summary>
        ''' Set when any BUTTONn key is present. It selects the button panel instead of the OK
        ''' panel, both in showMsg and in the Activated height calculation.
        ''' </summary>
        Public hasButton As Boolean = False
        ''' <summary>
        ''' Set when any INPUTn key is present. It controls whether the input panel is visible.
        ''' </summary>
        Public hasInput As Boolean = False
        Public firstButton As Button = Nothing
    End Class

    ''' <summary>
    ''' The result is always 0. The form is shown with Show, so the call returns while the message
    ''' stays open, and the outcome is reported through cLog when it closes.
    ''' </summary>
    Public Function showMsg(c As clsMsgBoxData) As Long
        showMsg = 0
        Try
            cMsgData = c
        Catch ex As Exception
        End Try
        Try
            ' A fresh helper per message, so the PLC names and flags never carry over from the
            ' previous message.
            cMultiMsg = New clsMultiMsgBox(Me, c.multiMsg)
        Catch ex As Exception
        End Try
        Try
            PanInput.Visible = cMultiMsg.hasInput
            If cMultiMsg.hasButton Then
                PanButton.Visible = True
                PanOK.Visible = False
                ' Enter activates the first visible function button, so it writes that button's
                ' PLC flag just as a click would.
                Me.AcceptButton = cMultiMsg.firstButton
            Else
                PanButton.Visible = False
                PanOK.Visible = True
                Me.AcceptButton = btnOK
            End If
        Catch ex As Exception
        End Try
        Try
            lblSource.Text = c.source
            lblMsg.Text = c.msg
            ' Without inputs, or with a first label caption, the message is centered. When there
            ' are inputs but no first caption, the message sits bottom-left, just above the
            ' fields.
            If cMultiMsg.hasInput Then
                If cMultiMsg.txtInput1 <> "" Then
                    lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
                Else
                    lblMsg.TextAlign = System.Drawing.ContentAlignment.BottomLeft
                End If
            Else
                lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            End If
            Me.Text = c.lType.ToString & " MsgBox " & c.msgType.ToString

            Try
                Me.Show()
                ' Resizing runs after Show, so the form's actual size is the one adapted to the
                ' screen.
                cBuild.resizeToScreen(Me)
            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try
        Try
            ' Only a count above 1 shows the hint. For example, 3 queued boxes give "3 Pending
            ' Messages !".
            If cLog.colInpBox.Count > 1 Then
                lblPending.Text = cLog.colInpBox.Count & " Pending Messages !"
            Else
                lblPending.Text = ""
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Me.Close also reports UserClosing, so xButtonClose is what separates the title-bar X (still
    ''' True) from the code's own close paths, which clear it first.
    ''' </summary>
    Private Sub frmInputBox_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing Then
                If xButtonClose Then
                    'Wenn MsgFenster geschlossen wird, dann immer FehlerMsg im Hintergrund belassen
                    cLog.frmMsg_HideForAMoment()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnOK_Click(sender As Object, e As System.EventArgs) Handles btnOK.Click
        Call frmCloseOK()
    End Sub

    ''' <summary>
    ''' Closes this box and asks cLog to discard every queued message, not just this one.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles mnuDelete.Click
        Call frmCloseAll()
    End Sub

    Private Sub frmMsgBox_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        ' The static flag blocks re-entry while the handler runs and is cleared at the end, so
        ' each later activation recalculates the height.
        Static bActivated As Boolean = False
        If bActivated Then Exit Sub
        bActivated = True
        Try
            ' The position is captured once per form instance, on the first activation.
            If Not myPos Then
                myLeft = Me.Left
                myTop = Me.Top
                myPos = True
            End If
        Catch ex As Exception
        End Try
        Try
            If cMultiMsg.hasButton Then
                ' The form is fitted to whichever bottom panel is in use. For example, Top 200,
                ' Height 40 and a 24-pixel menu give 276.
                Me.Height = PanButton.Top + PanButton.Height + MenuStrip1.Height + 12
            Else
                Me.Height = PanOK.Top + PanOK.Height + MenuStrip1.Height + 12
            End If
        Catch ex As Exception
        End Try
        bActivated = False
    End Sub
    Private Sub frmMsgBox_Deactivate(sender As Object, e As System.EventArgs) Handles Me.Deactivate
        Try
            ' xClose is set before every closing call, so losing focus while closing is not
            ' reported to cLog.
            If Not xClose Then
                cLog.frmDeactivate(Me)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub frmMsgBox_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Any function key from F1 to F12 hides the box for a moment through frmHide, instead of
        ' confirming or deleting it.
        If (e.KeyCode >= Keys.F1) And (e.KeyCode <= Keys.F12) Then
            frmHide()
        End If
        If e.KeyCode <> Keys.Escape Then e.Handled = False
    End Sub

    Private Sub frmMsgBox_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' Cleared on load, so the Deactivate handler reports focus loss for a newly loaded
            ' form.
            xClose = False
        Catch ex As Exception
        End Try
    End Sub



#Region "var+const"
    ''' <summary>
    ''' Set by showMsg and passed back to cLog on close, so cLog knows which message was answered.
    ''' </summary>
    Private cMsgData As clsMsgBoxData
    Private myLeft As Integer = 0
    Private myTop As Integer = 0
    Private myPos As Boolean = False
    Private newPos As Integer = 0
    Private cMultiMsg As clsMultiMsgBox
    ''' <summary>
    ''' Stays True until a code path closes the form. While True, a user close through the X only
    ''' hides the messages for a moment.
    ''' </summary>
    Private xButtonClose As Boolean = True
    ''' <summary>
    ''' True while the form is being closed by code, so Deactivate stays silent.
    ''' </summary>
    Private xClose As Boolean = False

#End Region

    ''' <summary>
    ''' Each tick toggles bBlink, so the OK button alternates between two colors and appears to
    ''' blink.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        Try
            If Not Me.Visible Then Exit Sub
            Static bBlink As Boolean
            If Not cMsgData.cFktKey Is Nothing Then
                ' btnFunc1 blinks too, but only when the function-key data maps the OK key to
                ' function 1.
                If cMsgData.cFktKey.OKButtonMappingFkt1 Then
                    If bBlink Then
                        btnFunc1.BackColor = Color.PapayaWhip
                    Else
                        btnFunc1.BackColor = Color.Khaki
                    End If
                End If
            End If
            If bBlink Then
                btnOK.BackColor = Color.PapayaWhip
            Else
                btnOK.BackColor = Color.Khaki
            End If
            bBlink = Not bBlink
        Catch ex As Exception

        End Try
        Try
            If cLog.colInpBox.Count > 1 Then
                lblPending.Text = cLog.colInpBox.Count & " Pending Messages !"
            Else
                lblPending.Text = ""
            End If
        Catch ex As Exception

        End Try
        ' bValue starts True, so a failed read (non-zero result) never closes the box. Only a
        ' successful read of False confirms it. In that case the inputs are written and cLog gets
        ' the OK, just as if OK had been pressed.
        Try
            If cMsgData.plcVar <> "" Then
                Dim bValue As Boolean = True
                Dim lr As Long
                lr = cAds.ReadFromPLC(cMsgData.plcVar, bValue, False)
                If lr = 0 And Not bValue Then
                    Call frmCloseOK()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As System.EventArgs) Handles btnHelp.Click
        Try
            ' The help file path is built as appPath\Help\ plus helpDatei and resolved by
            ' getHelpFileName. It is then opened with its default handler. An empty name does
            ' nothing.
            If helpDatei <> "" Then
                Dim sDatei As String = appPath & "\Help\" & helpDatei
                sDatei = getHelpFileName(sDatei)
                Call Process.Start(sDatei)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each function button passes its index, 1 to 5, so frmCloseOK writes that button's PLC flag.
    ''' </summary>
    Private Sub btnFunc1_Click(sender As System.Object, e As System.EventArgs) Handles btnFunc1.Click
        Try
            Call frmCloseOK(1)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnFunc2_Click(sender As System.Object, e As System.EventArgs) Handles btnFunc2.Click
        Try
            Call frmCloseOK(2)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnFunc3_Click(sender As System.Object, e As System.EventArgs) Handles btnFunc3.Click
        Try
            Call frmCloseOK(3)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnFunc4_Click(sender As System.Object, e As System.EventArgs) Handles btnFunc4.Click
        Try
            Call frmCloseOK(4)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnFunc5_Click(sender As System.Object, e As System.EventArgs) Handles btnFunc5.Click
        Try
            Call frmCloseOK(5)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' button 0 comes from OK, Enter on the OK panel, or the timer, and writes only the inputs.
    ''' Values 1 to 5 also set the named flag. For example, pressing btnFunc3 with BUTTON3 set
    ''' writes True to that variable after all input texts.
    ''' </summary>
    Sub frmCloseOK(Optional button As Short = 0)
        Try
            If Not cMultiMsg Is Nothing Then
                If cMultiMsg.input1 <> "" Then
                    ' The box text is passed as a String, and WriteToPLC handles any conversion to
                    ' the variable's type.
                    Call cAds.WriteToPLC(cMultiMsg.input1, txtInput1.Text, False)
                End If
                If cMultiMsg.input2 <> "" Then
                    Call cAds.WriteToPLC(cMultiMsg.input2, txtInput2.Text, False)
                End If
                If cMultiMsg.input3 <> "" Then
                    Call cAds.WriteToPLC(cMultiMsg.input3, txtInput3.Text, False)
                End If
                If cMultiMsg.input4 <> "" Then
                    Call cAds.WriteToPLC(cMultiMsg.input4, txtInput4.Text, False)
                End If
                If cMultiMsg.input5 <> "" Then
                    Call cAds.WriteToPLC(cMultiMsg.input5, txtInput5.Text, False)
                End If
                ' A pressed button whose BUTTONn key was absent still closes the box but writes no
                ' flag.
                If button > 0 Then
                    Select Case button
                        Case 1
                            If cMultiMsg.button1 <> "" Then Call cAds.WriteToPLC(cMultiMsg.button1, True, False)
                        Case 2
                            If cMultiMsg.button2 <> "" Then Call cAds.WriteToPLC(cMultiMsg.button2, True, False)
                        Case 3
                            If cMultiMsg.button3 <> "" Then Call cAds.WriteToPLC(cMultiMsg.button3, True, False)
                        Case 4
                            If cMultiMsg.button4 <> "" Then Call cAds.WriteToPLC(cMultiMsg.button4, True, False)
                        Case 5
                            If cMultiMsg.button5 <> "" Then Call cAds.WriteToPLC(cMultiMsg.button5, True, False)
                    End Select
                End If
            End If
        Catch ex As Exception
            ' The dialog stays open so the entries can be confirmed again.
            Exit Sub
        End Try

        Try
            ' Both flags are set before Close, so FormClosing skips the hide call and Deactivate
            ' does not report the closing form.
            xButtonClose = False
            xClose = True
            Me.Close()
        Catch ex As Exception
        End Try
        Try
            ' cLog is told only after the form has closed, and it receives the same message data
            ' showMsg stored.
            cLog.frmInpBox_OKButton(cMsgData)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Closes without writing any inputs and asks cLog to delete just this message.
    ''' </summary>
    Sub frmClose()
        Try
            xButtonClose = False
            xClose = True
            Me.Close()
        Catch ex As Exception
        End Try
        Try
            cLog.frmInpBox_DeleteMsg(cMsgData)
        Catch ex As Exception
        End Try
    End Sub
    Sub frmCloseAll()
        Try
            xButtonClose = False
            xClose = True
            Me.Close()
        Catch ex As Exception
        End Try
        Try
            cLog.frmInpBox_DeleteAll()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Used by the F-key handler. Closes without writing inputs and leaves the message for cLog to
    ''' show again.
    ''' </summary>
    Sub frmHide()
        Try
            xButtonClose = False
            xClose = True
            Me.Close()
        Catch ex As Exception
        End Try
        Try
            cLog.frmInpBox_HideForAMoment()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmInputBox_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        Try
            ' Images loaded from PICBUTTON paths are released when the form is disposed.
            For Each b As Button In New Button() {btnFunc1, btnFunc2, btnFunc3, btnFunc4, btnFunc5}
                releaseImage(b)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmInputBox_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        Try
            ' A modal box cannot stay minimized. Minimizing it restores the normal state at once.
            If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
                If Me.Modal Then Me.WindowState = System.Windows.Forms.FormWindowState.Normal
            End If
        Catch ex As Exception
        End Try
    End Sub 'frmInputBox_Resize
End Class
