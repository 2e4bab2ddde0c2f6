' Shows one message from a clsMsgBoxData record, sets up the OK, help and up to five function
' buttons, sizes itself and reports every way of leaving back to cLog. showMsg fills the controls,
' stores the computed height in myHeight and shows the form. The Activated handler then applies
' the vOK/vFkt/vMsg visibility flags. A timer blinks the OK button, refreshes the pending count
' and polls an optional PLC variable that can close the box on its own. The four close routines
' set xButtonClose and xClose before calling Close, so FormClosing and Deactivate do not send
' their own report; each routine then notifies cLog with its own action.
Option Explicit On

Imports System.Windows.Forms

Partial Friend Class frmMsgBox
#Region "Konstante"
#End Region
#Region "Membervars"
    ''' <summary>
    ''' Height in pixels given to picMsg when a picture loads; lblMsg and txtMsg are moved down by
    ''' the same amount so they sit below it.
    ''' </summary>
    Const PIC_HEIGHT = 150
    ''' <summary>
    ''' The message being shown. It is set by showMsg and read by the timer, the buttons and the
    ''' detail toggle; until showMsg runs it is Nothing, and those handlers end up in their catch
    ''' blocks.
    ''' </summary>
    Dim cMsgData As clsMsgBoxData
    ''' <summary>
    ''' myLeft, myTop and myWidth are recorded once, on the first activation, and myPos marks that
    ''' this has happened. myHeight comes from showMsg. showDetail uses myHeight and myWidth to
    ''' restore the size when the detail view is collapsed.
    ''' </summary>
    Dim myLeft As Integer = 0
    Dim myTop As Integer = 0
    Dim myHeight As Integer = 0
    Dim myWidth As Integer = 0
    Dim myPos As Boolean = False
    Dim newPos As Integer = 0
    ''' <summary>
    ''' Stays True until one of the frm* close routines runs. While it is True, a user close through
    ''' the title bar or Alt+F4 is reported as "hide for a moment".
    ''' </summary>
    Dim xButtonClose As Boolean = True
    ''' <summary>
    ''' Set just before a programmatic close so the Deactivate handler does not report the form to
    ''' cLog. The Load handler resets it.
    ''' </summary>
    Dim xClose As Boolean = False
    ''' <summary>
    ''' The detail state the form was last centered for; lblMsg_ClientSizeChanged compares it with
    ''' mnuDetail.Checked.
    ''' </summary>
    Dim oldChecked As Boolean = False
    ''' <summary>
    ''' Visibility flags worked out in showMsg and applied to panKeyLayout, panFkt and panMsg on
    ''' each activation.
    ''' </summary>
    Dim vOK As Boolean = True
    Dim vFkt As Boolean = True
    Dim vMsg As Boolean = True
#End Region
#Region "Funktionen"
    ''' <summary>
    ''' Order matters here: store the data, configure the buttons and compute myHeight, set the
    ''' height, fill the texts, show the form, fit it to the screen, then set the pending count.
    ''' Every step has its own catch, so a failure leaves that part at its designer default. The
    ''' return value is 0 on every path.
    ''' </summary>
    Public Function showMsg(ByVal c As clsMsgBoxData) As Long
        Dim vKey As String
        Dim ret As Long = 0
        Try
            cMsgData = c
        Catch ex As Exception

        End Try
        Try
            oldChecked = False
            mnuDetail.Checked = False
            mnuPopUpDetail.Checked = False
            btnOK.Image = cBuild.getImageDef(projStyleIcons.StyleIcons.DefIconNames.ok, 32)
            btnOK.Text = cBuild.resStr("Ok")
            btnHelp.Image = cBuild.getImageDef(projStyleIcons.StyleIcons.DefIconNames.help, 32)
            btnHelp.Text = cBuild.resStr("Hilfe")
            vOK = True
            vMsg = True
            ' Without function keys, only the OK panel, the message panel and the menu count
            ' toward the height.
            If (c.cFktKey Is Nothing) Then
                vFkt = False
                myHeight = Me.panKeyLayout.Height + Me.panMsg.Height + Me.MenuStrip1.Height
                Me.AcceptButton = btnOK
            Else
                Try
                    Dim sPic As String = c.cFktKey.msgPicture
                    ' The picture path is treated as absolute when its second character is ":"
                    ' (drive) or when it starts with "\\" (UNC). Anything else is relative to
                    ' appPath, so "pics\a.png" becomes appPath & "\pics\a.png". A path shorter
                    ' than two characters throws here and skips the picture.
                    If (sPic.Substring(1, 1) = ":") Then
                        ' Drive
                    ElseIf (sPic.StartsWith("\\")) Then
                        ' UnC
                    Else
                        sPic = modPublic.appPath & "\" & sPic
                    End If
                    ' A file that does not exist clears sPic, so the load and the layout shift
                    ' below are skipped.
                    If (sPic <> "") Then
                        If (Not IO.File.Exists(sPic)) Then
                            sPic = ""
                        End If
                    End If
                    If (sPic <> "") Then
                        Try
                            ' The Bitmap copy is made so the source file's handle is released when
                            ' the Using block disposes the loaded image. The file is therefore not
                            ' held open while the box is shown.
                            Using img As Image = Image.FromFile(sPic)
                                picMsg.Image = New Bitmap(img)
                            End Using
                        Catch ex As Exception
                            sPic = ""
                        End Try
                    End If
                    ' Only a picture that actually loaded enlarges picMsg and pushes the text down
                    ' by PIC_HEIGHT.
                    If (sPic <> "") Then
                        picMsg.Height = PIC_HEIGHT
                        lblMsg.Top += PIC_HEIGHT
                        txtMsg.Top += PIC_HEIGHT
                    End If
                Catch ex As Exception

                End Try

                Try
                    vFkt = c.cFktKey.visible
                    panFkt.Visible = vFkt
                    ' With OKButtonMappingFkt1 set, the OK panel is hidden and function buttons 1
                    ' and 5 take over the OK and help roles. AcceptButton is cleared so that the
                    ' first prompted function button further down can become the Enter key target.
                    vOK = Not c.cFktKey.OKButtonMappingFkt1
                    panKeyLayout.Visible = vOK
                    If (vOK) Then
                        AcceptButton = btnOK
                    Else
                        AcceptButton = Nothing
                    End If
                    If (vFkt = False) Then
                        myHeight = Me.panKeyLayout.Height + Me.panMsg.Height + Me.MenuStrip1.Height
                    Else
                        ' Each function button is visible only when its callback is set. Buttons 1
                        ' and 5 may be forced visible again just below.
                        btnFunc1.Visible = (c.cFktKey.fkt1Callback IsNot Nothing)
                        btnFunc2.Visible = (c.cFktKey.fkt2Callback IsNot Nothing)
                        btnFunc3.Visible = (c.cFktKey.fkt3Callback IsNot Nothing)
                        btnFunc4.Visible = (c.cFktKey.fkt4Callback IsNot Nothing)
                        btnFunc5.Visible = (c.cFktKey.fkt5Callback IsNot Nothing)
                        If (c.cFktKey.OKButtonMappingFkt1) Then
                            ' The OK panel is hidden in this case, so its height is left out of
                            ' the sum.
                            myHeight = Me.panMsg.Height + Me.panFkt.Height + Me.MenuStrip1.Height
                            Try
                                btnFunc1.Text = cBuild.resStr("Ok")
                                btnFunc1.Image = cBuild.getImageDef(projStyleIcons.StyleIcons.DefIconNames.ok, 32)
                                btnFunc5.Text = cBuild.resStr("Hilfe")
                                btnFunc5.Image = cBuild.getImageDef(projStyleIcons.StyleIcons.DefIconNames.help, 32)
                                btnFunc1.Visible = True
                                btnFunc5.Visible = True
                            Catch ex As Exception

                            End Try
                        Else
                            ' The OK panel and the function panel are both visible, so all three
                            ' panels and the menu are added up.
                            myHeight = Me.panKeyLayout.Height + Me.panMsg.Height + Me.panFkt.Height + Me.MenuStrip1.Height
                            Try
                                btnFunc1.Text = ""
                                btnFunc1.Image = Nothing
                                btnFunc5.Text = ""
                                btnFunc5.Image = Nothing
                            Catch ex As Exception

                            End Try
                        End If
                        ' Each non-empty prompt replaces its button text with the "System"
                        ' resource lookup for that prompt, which also overrides the "Ok"/"Hilfe"
                        ' text on buttons 1 and 5. The first prompted button becomes AcceptButton
                        ' only when none is set, which happens only in the mapped case. Example:
                        ' mapped, with prompts only for 2 and 3, gives AcceptButton btnFunc2.
                        If (c.cFktKey.fkt1Prompt <> "") Then
                            vKey = clsResourceKeys.buttonText.ToString(Me.Name, c.cFktKey.fkt1Prompt)
                            res.resName = "System"
                            btnFunc1.Text = res.resStr(c.cFktKey.fkt1Prompt, vKey)
                            If (Me.AcceptButton Is Nothing) Then
                                Me.AcceptButton = btnFunc1
                            End If
                        End If
                        If (c.cFktKey.fkt2Prompt <> "") Then
                            vKey = clsResourceKeys.buttonText.ToString(Me.Name, c.cFktKey.fkt2Prompt)
                            res.resName = "System"
                            btnFunc2.Text = res.resStr(c.cFktKey.fkt2Prompt, vKey)
                            If (Me.AcceptButton Is Nothing) Then
                                Me.AcceptButton = btnFunc2
                            End If
                        End If
                        If (c.cFktKey.fkt3Prompt <> "") Then
                            vKey = clsResourceKeys.buttonText.ToString(Me.Name, c.cFktKey.fkt3Prompt)
                            res.resName = "System"
                            btnFunc3.Text = res.resStr(c.cFktKey.fkt3Prompt, vKey)
                            If (Me.AcceptButton Is Nothing) Then
                                Me.AcceptButton = btnFunc3
                            End If
                        End If
                        If (c.cFktKey.fkt4Prompt <> "") Then
                            vKey = clsResourceKeys.buttonText.ToString(Me.Name, c.cFktKey.fkt4Prompt)
                            res.resName = "System"
                            btnFunc4.Text = res.resStr(c.cFktKey.fkt4Prompt, vKey)
                            If (Me.AcceptButton Is Nothing) Then
                                Me.AcceptButton = btnFunc4
                            End If
                        End If
                        If (c.cFktKey.fkt5Prompt <> "") Then
                            vKey = clsResourceKeys.buttonText.ToString(Me.Name, c.cFktKey.fkt5Prompt)
                            res.resName = "System"
                            btnFunc5.Text = res.resStr(c.cFktKey.fkt5Prompt, vKey)
                            If (Me.AcceptButton Is Nothing) Then
                                Me.AcceptButton = btnFunc5
                            End If
                        End If
                        ' Images supplied by the caller replace the default icons set above.
                        If (c.cFktKey.fkt1Image IsNot Nothing) Then
                            btnFunc1.Image = c.cFktKey.fkt1Image
                        End If
                        If (c.cFktKey.fkt2Image IsNot Nothing) Then
                            btnFunc2.Image = c.cFktKey.fkt2Image
                        End If
                        If (c.cFktKey.fkt3Image IsNot Nothing) Then
                            btnFunc3.Image = c.cFktKey.fkt3Image
                        End If
                        If (c.cFktKey.fkt4Image IsNot Nothing) Then
                            btnFunc4.Image = c.cFktKey.fkt4Image
                        End If
                        If (c.cFktKey.fkt5Image IsNot Nothing) Then
                            btnFunc5.Image = c.cFktKey.fkt5Image
                        End If
                    End If
                Catch ex As Exception
                    ' Hier kein Fehler weitermelden !!
                End Try
            End If
        Catch ex As Exception
            ' hier keinen Fehler auslösen
        End Try
        Try
            ' The form is never shrunk. If the computed height is below the current one, the
            ' current height plus 10 is used instead, so a current 250 with a computed 200 gives
            ' 260. This value is also the one showDetail restores later.
            If (myHeight < Me.Height) Then
                myHeight = Me.Height + 10
            End If
            Me.Height = myHeight
        Catch ex As Exception

        End Try
        Try

            Me.lblSource.Text = c.source
            Me.lblMsg.Text = c.msg
            ' The title is built from the log type and the message type, for example "<lType>
            ' MsgBox <msgType>".
            Me.Text = c.lType.ToString() & " MsgBox " & c.msgType.ToString()
            Try
                mnuDetail.Visible = False
                mnuPopUpDetail.Visible = False
                ' The detail menu items are offered only when the message has detail text.
                If (cMsgData.detail <> "") Then
                    mnuDetail.Visible = True
                    mnuPopUpDetail.Visible = True
                End If
            Catch ex As Exception

            End Try

            Try
                ' The form is shown first and then fitted to the screen, so the fit works on the
                ' final size set above.
                Me.Show()
            Catch ex As Exception

            End Try
            Try
                cBuild.resizeToScreen(Me)
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        Try
            ' Shows how many messages are still queued in cLog, or nothing when none are.
            If (cLog.colMsg.Count > 0) Then
                lblPending.Text = cLog.colMsg.Count & " Pending Messages !"
            Else
                lblPending.Text = ""
            End If
        Catch ex As Exception

        End Try

        Return ret
    End Function
    ''' <summary>
    ''' OK closes the form and reports the OK action for this message to cLog.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Call frmCloseOK()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Closes the form and asks cLog to delete all messages, not just this one.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        Try
            Call frmCloseAll()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The Static flag blocks re-entry while the body runs. It is cleared only at the end, and both
    ''' Try blocks keep exceptions from skipping that reset.
    ''' </summary>
    Private Sub frmMsgBox_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Static bInActivate As Boolean = False
        If bInActivate Then
            Exit Sub
        End If
        bInActivate = True

        Try
            ' The position and width are captured only on the first activation, so later moves do
            ' not overwrite the values showDetail restores.
            If (myPos = False) Then
                myLeft = Me.Left
                myTop = Me.Top
                myWidth = Me.Width
                myPos = True
            End If
        Catch ex As Exception

        End Try

        Try
            If (vFkt = False) Then
                ' Without function keys, panFkt is removed from the Controls collection entirely
                ' rather than just hidden.
                If (Me.Controls.Contains(panFkt)) Then
                    Me.Controls.Remove(panFkt)
                End If
            End If
            Me.panFkt.Visible = vFkt
            Me.panMsg.Visible = vMsg
            Me.panKeyLayout.Visible = vOK
        Catch ex As Exception

        End Try
        bInActivate = False
    End Sub
    ''' <summary>
    ''' Loss of focus is reported to cLog only when the form is not being closed by one of the frm*
    ''' routines.
    ''' </summary>
    Private Sub frmMsgBox_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        Try
            If (xClose = False) Then
                cLog.frmDeactivate(Me)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only a user close that did not come from a frm* routine, such as the title-bar X, counts as
    ''' hiding the message for a moment.
    ''' </summary>
    Private Sub frmMsgBox_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            If (e.CloseReason = CloseReason.UserClosing) Then
                If (xButtonClose = True) Then
                    cLog.frmMsg_HideForAMoment()
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            ' Releases the Bitmap copy made in showMsg. The reference is taken out of picMsg first
            ' so the control no longer points to a disposed image.
            If (picMsg.Image IsNot Nothing) Then
                Dim img As Image = picMsg.Image
                picMsg.Image = Nothing
                img.Dispose()
            End If
        Catch ex As Exception

        End Try

    End Sub
    Private Sub frmMsgBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Solange es eine KeyState-Taste ist, nicht als Ende werten.
        If (e.KeyCode = Keys.ControlKey) Or _
            (e.KeyCode = Keys.Shift) Or _
            (e.KeyCode = Keys.ShiftKey) Or _
            (e.KeyCode = Keys.Menu) Then
            Exit Sub
        End If
        ' Alle anderen Keys als Aufforderung zum Schliessen nehmen.
        Call frmHide()
        ' Escape leaves Handled as it is; every other closing key explicitly sets Handled to
        ' False.
        If e.KeyCode = Keys.Escape Then
        Else
            e.Handled = False
        End If

    End Sub
    ''' <summary>
    ''' Resets the programmatic-close flag each time the form loads.
    ''' </summary>
    Private Sub frmMsgBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            xClose = False
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The Static value keeps its state between ticks, so the highlight color alternates on
        ' each tick.
        Static xOK As Boolean
        Try
            If Not (Me.Visible) Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            ' In the mapped case btnFunc1 stands in for OK, so it blinks with the same colors.
            If (cMsgData.cFktKey IsNot Nothing) Then
                If (cMsgData.cFktKey.OKButtonMappingFkt1) Then
                    If xOK Then
                        btnFunc1.BackColor = Color.PapayaWhip
                    Else
                        btnFunc1.BackColor = Color.Khaki
                    End If
                End If
            End If
            If xOK Then
                btnOK.BackColor = Color.PapayaWhip
            Else
                btnOK.BackColor = Color.Khaki
            End If
            ' The detail menu items follow the OK button's color so that available detail text is
            ' noticed.
            If (mnuDetail.Visible = True) Then
                mnuDetail.BackColor = btnOK.BackColor
                mnuPopUpDetail.BackColor = btnOK.BackColor
            End If
            xOK = Not xOK
        Catch ex As Exception
        End Try
        Try
            If (cLog.colMsg.Count > 0) Then
                lblPending.Text = cLog.colMsg.Count & " Pending Messages !"
            Else
                lblPending.Text = ""
            End If
        Catch ex As Exception

        End Try
        Try
            ' When a PLC variable is named, it is read on every tick. xVar starts as True, so only
            ' a read that returns 0 and yields False closes the box, and it closes exactly as if
            ' OK had been pressed.
            If (cMsgData.plcVar <> "") Then
                Dim xVar As Boolean = True
                Dim xErg As Long = cAds.ReadFromPLC(cMsgData.plcVar, xVar, False)
                If (xErg = 0) And (Not xVar) Then
                    Call frmCloseOK()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A help file tied to this message takes priority. Otherwise the global helpDatei under
    ''' appPath\Help is used. Process.Start opens the file with its associated program.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Dim f As String
        Try
            If (cMsgData.cFktKey IsNot Nothing) Then
                If (cMsgData.cFktKey.helpFile <> "") Then
                    f = cMsgData.cFktKey.helpFile
                    f = modResource.getHelpFileName(f)
                    Process.Start(f)
                    Exit Sub
                End If
            End If
            If (helpDatei <> "") Then
                f = appPath & "\Help\" & helpDatei
                f = modResource.getHelpFileName(f)
                Process.Start(f)
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' In the mapped case button 1 is the OK button. Otherwise it runs its callback and, if
    ''' fkt1CloseAfterPress is set, closes the form and reports the message as deleted.
    ''' </summary>
    Private Sub btnFunc1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFunc1.Click
        Try
            If (cMsgData.cFktKey.OKButtonMappingFkt1) Then
                Call frmCloseOK()
            Else
                If (cMsgData.cFktKey.fkt1Callback IsNot Nothing) Then
                    Call cMsgData.cFktKey.fkt1Callback()
                    If (cMsgData.cFktKey.fkt1CloseAfterPress) Then
                        Call frmClose()
                    End If

                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs the callback for button 2; if fkt2CloseAfterPress is set, the form then closes and the
    ''' message is reported as deleted.
    ''' </summary>
    Private Sub btnFunc2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFunc2.Click
        Try
            If (cMsgData.cFktKey.fkt2Callback IsNot Nothing) Then
                Call cMsgData.cFktKey.fkt2Callback()
                If (cMsgData.cFktKey.fkt2CloseAfterPress) Then
                    Call frmClose()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs the callback for button 3; if fkt3CloseAfterPress is set, the form then closes and the
    ''' message is reported as deleted.
    ''' </summary>
    Private Sub btnFunc3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFunc3.Click
        Try
            If (cMsgData.cFktKey.fkt3Callback IsNot Nothing) Then
                Call cMsgData.cFktKey.fkt3Callback()
                If (cMsgData.cFktKey.fkt3CloseAfterPress) Then
                    Call frmClose()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs the callback for button 4; if fkt4CloseAfterPress is set, the form then closes and the
    ''' message is reported as deleted.
    ''' </summary>
    Private Sub btnFunc4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFunc4.Click
        Try
            If (cMsgData.cFktKey.fkt4Callback IsNot Nothing) Then
                Call cMsgData.cFktKey.fkt4Callback()
                If (cMsgData.cFktKey.fkt4CloseAfterPress) Then
                    Call frmClose()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnFunc5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFunc5.Click
        ' In the mapped case button 5 is the help button and follows the same file lookup as
        ' btnHelp_Click; otherwise it behaves like the other function buttons.
        If (cMsgData.cFktKey.OKButtonMappingFkt1) Then
            Try
                Dim f As String
                If (cMsgData.cFktKey IsNot Nothing) Then
                    If (cMsgData.cFktKey.helpFile <> "") Then
                        f = cMsgData.cFktKey.helpFile
                        f = modResource.getHelpFileName(f)
                        Process.Start(f)
                        Exit Sub
                    End If
                End If
                If (helpDatei <> "") Then
                    f = appPath & "\Help\" & helpDatei
                    f = modResource.getHelpFileName(f)
                    Process.Start(f)
                End If
            Catch ex As Exception
            End Try
        Else
            Try
                If (cMsgData.cFktKey.fkt5Callback IsNot Nothing) Then
                    Call cMsgData.cFktKey.fkt5Callback()
                    If (cMsgData.cFktKey.fkt5CloseAfterPress) Then
                        Call frmClose()
                    End If
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Clearing xButtonClose and setting xClose before Close makes FormClosing and Deactivate skip
    ''' their own reports, so cLog receives only the OK notification.
    ''' </summary>
    Sub frmCloseOK()
        xButtonClose = False
        Try
            xClose = True
            Me.Close()
        Catch ex As Exception
        End Try
        Try
            cLog.frmMsg_OKButton(cMsgData)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same close sequence as frmCloseOK, but cLog is told to delete this message.
    ''' </summary>
    Sub frmClose()
        xButtonClose = False
        Try
            xClose = True
            Me.Close()
        Catch ex As Exception
        End Try
        Try
            cLog.frmMsg_DeleteMsg(cMsgData)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same close sequence, but cLog is told to delete every message.
    ''' </summary>
    Sub frmCloseAll()
        xButtonClose = False
        Try
            xClose = True
            Me.Close()
        Catch ex As Exception
        End Try
        Try
            cLog.frmMsg_DeleteAll()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same close sequence, but cLog is told to hide the messages for a moment. This is the path
    ''' taken by a keypress.
    ''' </summary>
    Sub frmHide()
        xButtonClose = False
        Try
            xClose = True
            Me.Close()
        Catch ex As Exception
        End Try
        Try
            cLog.frmMsg_HideForAMoment()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub mnuDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDetail.Click
        Try
            Call showDetail()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub mnuPopUpDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpDetail.Click
        Try
            Call showDetail()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Toggles the detail view, and only when detail text exists. Expanding swaps the label for a
    ''' text box that holds the message plus the detail and allows maximizing. Collapsing restores
    ''' Normal state and the stored myHeight and myWidth, skipping any value that is still 0.
    ''' </summary>
    Private Sub showDetail()
        Try
            If (cMsgData.detail <> "") Then
                mnuDetail.Checked = Not (mnuDetail.Checked)
                If (mnuDetail.Checked = True) Then
                    lblMsg.Text = cMsgData.msg & vbNewLine & cMsgData.detail
                    lblMsg.Visible = False ' Das sorgt für die Auslösung des Clients Size Changed.
                    txtMsg.Text = cMsgData.msg & vbNewLine & cMsgData.detail
                    txtMsg.Visible = True
                    Me.MaximizeBox = True
                Else
                    lblMsg.Text = cMsgData.msg
                    txtMsg.Text = cMsgData.msg
                    lblMsg.Visible = True
                    txtMsg.Visible = False
                    Me.MaximizeBox = False
                    Me.WindowState = FormWindowState.Normal
                    If (myHeight > 0) Then
                        Me.Height = myHeight
                    End If
                    If (myWidth > 0) Then
                        Me.Width = myWidth
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        Try
            Call CaptureScreen(Me, False)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recenters the form only when the detail state differs from the one it was last centered for,
    ''' so other size changes of the label do not move the window.
    ''' </summary>
    Private Sub lblMsg_ClientSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMsg.ClientSizeChanged
        Try
            If (oldChecked <> mnuDetail.Checked) Then
                oldChecked = mnuDetail.Checked
                cBuild.centerToScreen(Me)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The context-menu print does the same screen capture as the main menu print item.
    ''' </summary>
    Private Sub mnuPopUpPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpPrint.Click
        Try
            Call CaptureScreen(Me, False)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuPopUpCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopUpCopy.Click
        Try
            ' Copies the message and its detail separated by a new line; when the detail is empty,
            ' the text ends with that new line.
            Clipboard.SetText(cMsgData.msg & vbNewLine & cMsgData.detail)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub panMsg_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles panMsg.SizeChanged
        Try
            ' Each text control is stretched from its own top down to the panel's bottom. This
            ' keeps the bottoms aligned even after a picture has moved them down by PIC_HEIGHT.
            Me.lblMsg.Height = Me.panMsg.Height - Me.lblMsg.Top
            Me.txtMsg.Height = Me.panMsg.Height - Me.txtMsg.Top
        Catch ex As Exception

        End Try
    End Sub

    Private Sub picMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picMsg.Click
        Dim frmBild As frmScrollPic = Nothing
        Try

            If (picMsg.Image IsNot Nothing) Then
                frmBild = New frmScrollPic
                frmBild.windowText = cMsgData.source
                ' The viewer gets a clone, so disposing picMsg.Image in FormClosing does not
                ' affect the image shown in the viewer.
                frmBild.Image = CType(picMsg.Image.Clone(), Image)
                frmBild.showIt(Me)
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
