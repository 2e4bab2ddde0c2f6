' Shows a message box whose text, buttons and input fields are read over ADS from a PLC structure,
' and sends the user's answers back to that structure. showPLCMsg stores the clsMsgBoxData, reads
' msgTyp, prompt, button texts, icons and input labels from variables under cData.plcVar, hides
' unused controls, shrinks the form and shows it modelessly. While the form is open, function
' buttons write a one-hot userButtonDown array, text boxes write userInputReturnVal on each
' change, and Timer1 closes the form once cData.plcVarBool reads False. Each close path sets
' result before calling Me.Close, and FormClosing writes result to userReturn, logs the close and
' releases the button images.
Imports TwinCAT.Ads
Friend Class frmMsgBoxPlc

    ''' <summary>
    ''' Values equal the VB MsgBoxStyle codes the PLC puts in msgTyp; only OKOnly and YesNo change
    ''' the default OK/Cancel buttons.
    ''' </summary>
    Public Enum enumMsgTyp
        OKOnly = 0
        OkCancel = 1
        YesNoCancel = 3
        YesNo = 4
    End Enum

    ''' <summary>
    ''' Values equal the MsgBoxResult members, so the Int16 that writeResult sends to userReturn is
    ''' 1, 2, 6 or 7 for a button answer.
    ''' </summary>
    Public Enum enumResult
        OK = 1
        Cancel = 2
        Yes = 6
        No = 7
    End Enum

    ''' <summary>
    ''' Set to Cancel in Load and overwritten by each close path; FormClosing writes it to the PLC,
    ''' so closing through the title bar reports Cancel.
    ''' </summary>
    Public result As MsgBoxResult
    ''' <summary>
    ''' Set by showPLCMsg; every handler builds its PLC variable names from cData.plcVar, so a
    ''' handler that fires before showPLCMsg throws and is caught.
    ''' </summary>
    Public cData As clsMsgBoxData

    Private myLeft As Integer = 0
    Private myTop As Integer = 0
    Private myPos As Boolean = False

    Private newPos As Integer = 0

    ''' <summary>
    ''' True only when this form's own code starts the close, so Deactivate skips its log call for
    ''' those closes.
    ''' </summary>
    Private xClose As Boolean = False
    ''' <summary>
    ''' Starts as OkCancel and is replaced by the PLC value; the OK and Cancel handlers compare it
    ''' with YesNo to pick their result.
    ''' </summary>
    Private msgTyp As Integer = 0

    ''' <summary>
    ''' Margin in pixels added below the lowest visible input box when PanInput is shrunk to fit.
    ''' </summary>
    Private Const ABST As Integer = 30

    ''' <summary>
    ''' Always returns 0, because returnVal is never changed; the answer reaches the PLC only
    ''' through FormClosing, since Me.Show does not wait for the user.
    ''' </summary>
    Public Function showPLCMsg(ByVal c As clsMsgBoxData) As Long
        Dim returnVal As Long = 0

        Dim errCode As Long
        Dim devText As String = ""

        Dim pMin As Integer = 0
        Dim pInp As Short = 0

        Dim pHo As Integer = 0


        Try
            cData = c

            lblSource.Text = c.source
            lblMsg.Text = c.msg
            Me.Text = "PLC Msg"

            Try


                ' Default used if the read below fails or throws, so the user can still answer or
                ' cancel.
                msgTyp = enumMsgTyp.OkCancel
                'buttons ok, abbrechen, hilfe anpassen = Type vom console standardmässig  auf = ok-abbruch

                picMsg.Visible = False

                'buttons ok, abbrechen, hilfe anpassen
                btnOK.Visible = True
                btnOK.Text = cBuild.resStr("Ok")
                btnCancel.Visible = True
                btnCancel.Text = cBuild.resStr("Abbruch")
                btnHelp.Text = cBuild.resStr("Hilfe")

                'msgTyp lesen
                errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".msgTyp", msgTyp, False)
                ' The Select acts on whatever msgTyp holds after the read. YesNoCancel, and any
                ' value outside the enum such as 2, keeps the OK and Cancel labels, and the click
                ' handlers then report Ok and Cancel.
                Select Case msgTyp
                    Case enumMsgTyp.OKOnly
                        btnCancel.Visible = False
                    Case enumMsgTyp.OkCancel
                    ' Only type 4 renames OK to Yes and Cancel to No. btnOK_Click and
                    ' btnCancel_Click report Yes and No for this type alone.
                    Case enumMsgTyp.YesNo
                        btnOK.Text = cBuild.resStr("Yes")
                        btnCancel.Text = cBuild.resStr("No")
                    Case enumMsgTyp.YesNoCancel
                End Select

            Catch ex As Exception
                'kein msgType
                msgTyp = enumMsgTyp.OkCancel
            End Try

            'setzen aller plc buttons auf false
            Try
                ' Clears all five button flags when the box opens, so the PLC never sees a press
                ' left over from an earlier message.
                Dim b As Boolean = False
                modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[0]", b, False)
                modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[1]", b, False)
                modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[2]", b, False)
                modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[3]", b, False)
                modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[4]", b, False)

            Catch ex As Exception

            End Try


            'msgcode prüfen und msgtext erweitern
            'msgcode lesen
            devText = ""
            ' devText is cleared just before the read, so no stale text is appended if the read
            ' does not fill it; errCode is not checked here.
            errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".prompt", devText, False)
            Try
                ' Keeps only the part of the message before the first "=>". For source "Axis1",
                ' msg "Limit=>detail" and prompt "Check" the label reads "Axis1:", "Limit",
                ' "Check" on three lines. With an empty source the text begins with a line break.
                Dim sa() As String = Split(c.msg, "=>")
                Dim s As String = ""
                If c.source <> "" Then s = c.source + ":"
                If sa(0) <> "" Then s = s + vbNewLine & sa(0)
                If devText <> "" Then s = s & vbNewLine & devText
                lblMsg.Text = s

            Catch ex As Exception
            End Try

            'menüs ausblenden
            Dim userButtonCount As Short
            ' Only a successful read with a count above 0 keeps Panel2; otherwise its height is
            ' added to pHo, the amount later taken off the form's height.
            errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".userButtonCount", userButtonCount, False)

            grpFunction.Visible = False
            btnFunc0.Visible = False
            btnFunc1.Visible = False
            btnFunc2.Visible = False
            btnFunc3.Visible = False
            btnFunc4.Visible = False

            If errCode = 0 Then
                If userButtonCount > 0 Then
                    grpFunction.Visible = True
                    Panel2.Visible = True
                Else
                    pHo += Panel2.Height
                    Panel2.Visible = False
                    Panel2.Height = 0
                End If
            Else
                pHo += Panel2.Height
                Panel2.Visible = False
                Panel2.Height = 0
            End If


            devText = ""
            ' Visibility of each function button depends only on its text being non-empty, not on
            ' userButtonCount. The text is assigned even when empty, so a blank slot also clears
            ' any earlier label.
            errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".userButtonText[0]", devText, False)
            If devText <> "" Then btnFunc0.Visible = True
            btnFunc0.Text = devText
            devText = ""
            errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".userButtonText[1]", devText, False)
            If devText <> "" Then btnFunc1.Visible = True
            btnFunc1.Text = devText
            devText = ""
            errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".userButtonText[2]", devText, False)
            If devText <> "" Then btnFunc2.Visible = True
            btnFunc2.Text = devText
            devText = ""
            errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".userButtonText[3]", devText, False)
            If devText <> "" Then btnFunc3.Visible = True
            btnFunc3.Text = devText
            devText = ""
            errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".userButtonText[4]", devText, False)
            If devText <> "" Then btnFunc4.Visible = True
            btnFunc4.Text = devText

            'Zu jedem Button ein Bild anzeigen
            devText = ""
            ' Icon names are relative to appPath\Bilder; a missing file is skipped and a load
            ' failure is ignored, leaving the button text-only. Image.FromFile keeps the file open
            ' while the image lives, and FormClosing passes each button to releaseImage.
            errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".userButtonIcon[0]", devText, False)
            If devText <> "" Then
                devText = appPath + "\Bilder\" + devText
                If System.IO.File.Exists(devText) Then
                    Try
                        btnFunc0.Image = Image.FromFile(devText)
                        btnFunc0.TextImageRelation = Windows.Forms.TextImageRelation.TextAboveImage
                    Catch ex As Exception

                    End Try
                End If
            End If
            devText = ""
            errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".userButtonIcon[1]", devText, False)
            If devText <> "" Then
                devText = appPath + "\Bilder\" + devText
                If System.IO.File.Exists(devText) Then
                    Try
                        btnFunc1.Image = Image.FromFile(devText)
                        btnFunc1.TextImageRelation = Windows.Forms.TextImageRelation.TextAboveImage
                    Catch ex As Exception

                    End Try
                End If
            End If
            devText = ""
            errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".userButtonIcon[2]", devText, False)
            If devText <> "" Then
                devText = appPath + "\Bilder\" + devText
                If System.IO.File.Exists(devText) Then
                    Try
                        btnFunc2.Image = Image.FromFile(devText)
                        btnFunc2.TextImageRelation = Windows.Forms.TextImageRelation.TextAboveImage
                    Catch ex As Exception

                    End Try
                End If
            End If
            devText = ""
            errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".userButtonIcon[3]", devText, False)
            If devText <> "" Then
                devText = appPath + "\Bilder\" + devText
                If System.IO.File.Exists(devText) Then
                    Try
                        btnFunc3.Image = Image.FromFile(devText)
                        btnFunc3.TextImageRelation = Windows.Forms.TextImageRelation.TextAboveImage
                    Catch ex As Exception

                    End Try
                End If
            End If
            devText = ""
            errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".userButtonIcon[4]", devText, False)
            If devText <> "" Then
                devText = appPath + "\Bilder\" + devText
                If System.IO.File.Exists(devText) Then
                    Try
                        btnFunc4.Image = Image.FromFile(devText)
                        btnFunc4.TextImageRelation = Windows.Forms.TextImageRelation.TextAboveImage
                    Catch ex As Exception

                    End Try
                End If
            End If

            'Userinput
            Try
                ' Reuses userButtonCount to hold the input count; pInp stays 0 unless this read
                ' succeeds with a value above 0.
                errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".userInputCount", userButtonCount, False)

                pInp = 0

                lblInput1.Visible = False
                txtInput1.Visible = False
                lblInput2.Visible = False
                txtInput2.Visible = False
                lblInput3.Visible = False
                txtInput3.Visible = False
                lblInput4.Visible = False
                txtInput4.Visible = False
                lblInput5.Visible = False
                txtInput5.Visible = False

                If errCode = 0 Then
                    If userButtonCount > 0 Then pInp = userButtonCount
                End If

                devText = ""
                ' Each slot with a non-empty label shows its pair and moves pMin to that box's Top
                ' plus ABST. Later slots overwrite pMin, so it ends below the last labelled slot.
                errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".userInputText[0]", devText, False)
                If devText <> "" Then
                    lblInput1.Visible = True
                    txtInput1.Visible = True
                    pMin = txtInput1.Top + ABST
                End If
                lblInput1.Text = devText
                ' If the box held text, clearing it raises TextChanged, which writes an empty
                ' string to the matching userInputReturnVal entry.
                txtInput1.Text = ""
                devText = ""
                errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".userInputText[1]", devText, False)
                If devText <> "" Then
                    lblInput2.Visible = True
                    txtInput2.Visible = True
                    pMin = txtInput2.Top + ABST
                End If
                lblInput2.Text = devText
                txtInput2.Text = ""
                devText = ""
                errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".userInputText[2]", devText, False)
                If devText <> "" Then
                    lblInput3.Visible = True
                    txtInput3.Visible = True
                    pMin = txtInput3.Top + ABST
                End If
                lblInput3.Text = devText
                txtInput3.Text = ""
                devText = ""
                errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".userInputText[3]", devText, False)
                If devText <> "" Then
                    lblInput4.Visible = True
                    txtInput4.Visible = True
                    pMin = txtInput4.Top + ABST
                End If
                lblInput4.Text = devText
                txtInput4.Text = ""
                devText = ""
                errCode = modADS.cAds.ReadFromPLC(cData.plcVar + ".userInputText[4]", devText, False)
                If devText <> "" Then
                    lblInput5.Visible = True
                    txtInput5.Visible = True
                    pMin = txtInput5.Top + ABST
                End If
                lblInput5.Text = devText
                txtInput5.Text = ""

                'userinput einstellungen
                If pInp > 0 Then
                    ' The input count, not the labels, picks the branch. Example: PanInput is 180
                    ' high and the last labelled box has Top 50, so pMin is 80 and pHo grows by
                    ' 100. With a count above 0 but no labels, pMin stays 0 and the panel stays
                    ' visible with height 0.
                    pHo += PanInput.Height - pMin
                    PanInput.Height = pMin
                    PanInput.Visible = True
                Else
                    pHo += PanInput.Height
                    PanInput.Height = 0
                    PanInput.Visible = False
                End If

            Catch ex As Exception

            End Try





            '246 height der form korrigieren und eventuelle sondermeldungen einbinden
            '170, wenn kein funktionsknopf...
            Try
                '200 fr ein ct...
                If pHo > 0 Then
                    ' The cap stops the form shrinking by more than 200 pixels; e.g. 120 from
                    ' Panel2 plus 150 from PanInput gives 270, reduced to 200.
                    If pHo > 200 Then pHo = 200
                    Me.Height -= pHo
                End If

                ' Modeless show, so the method returns while the user is still answering.
                Me.Show()

                'fenstergröße dem screen anpassen
                cBuild.resizeToScreen(Me)

            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

        Return returnVal
    End Function

    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        ' Only YesNo turns OK into Yes; xClose is set before Close so Deactivate skips its log
        ' call, and Close runs FormClosing, which sends the result.
        result = MsgBoxResult.Ok
        If msgTyp = enumMsgTyp.YesNo Then
            result = MsgBoxResult.Yes
        End If

        xClose = True
        Me.Close()
    End Sub

    Private Sub frmMsgBoxPlc_Activated(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Activated
        ' Static flag blocks re-entry while the handler runs; the position is taken only on the
        ' first activation, guarded by myPos.
        Static execute As Boolean = False
        If execute Then Return
        execute = True

        Try

            If Not myPos Then

                myLeft = Me.Left
                myTop = Me.Top
                myPos = True

            End If

        Catch ex As Exception
        End Try


        execute = False
    End Sub


    Private Sub frmMsgBoxPlc_Deactivate(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Deactivate
        Try
            ' Logs the loss of focus only when the form was not closed by its own code.
            If Not xClose Then cLog.frmDeactivate(Me)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmMsgBoxPlc_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Three separate Try blocks, so a failed PLC write does not skip the log call or the image
        ' release.
        Try
            'MsgResult in speicher schreiben
            writeResult()

        Catch ex As Exception

        End Try
        Try
            'log
            cLog.frmPlcMsg_FormClosing(cData)

        Catch ex As Exception
        End Try
        Try
            releaseImage(btnFunc0)
            releaseImage(btnFunc1)
            releaseImage(btnFunc2)
            releaseImage(btnFunc3)
            releaseImage(btnFunc4)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmMsgBoxPlc_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        ' Escape always gives Cancel, even for a YesNo box where Cancel is shown as No.
        If KeyCode = Keys.Escape Then
            result = MsgBoxResult.Cancel

            xClose = True
            Me.Close()
        End If

    End Sub

    Private Sub frmMsgBoxPlc_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            xClose = False
            ' Default answer for any close that does not set result, such as the title bar close
            ' box.
            result = MsgBoxResult.Cancel

        Catch ex As Exception

        End Try

    End Sub

    Private Sub writeResult()

        'Messageergebnis an speicher zurückgeben
        Dim r As Int16 = result
        ' result is narrowed to Int16: 1, 2, 6, 7 from the buttons or 0 from Timer1. errCode is
        ' not checked.
        Dim errCode = cAds.WriteToPLC(cData.plcVar + ".userReturn", r, False)

    End Sub


    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        Try
            result = MsgBoxResult.Cancel
            ' Cancel gives No only for YesNo; for YesNoCancel it stays Cancel.
            If msgTyp = enumMsgTyp.YesNo Then
                result = MsgBoxResult.No
            End If

            xClose = True
            Me.Close()
            Exit Sub

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnFunc0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnFunc0.Click

        Try
            'setzen aller plc buttons auf false
            Dim b As Boolean = False
            ' All five flags are cleared before this button's flag is set, so at most one stays
            ' True; the form stays open after a function button.
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[0]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[1]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[2]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[3]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[4]", b, False)

            b = True
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[0]", b, False)

        Catch ex As Exception


        End Try

    End Sub

    Private Sub btnFunc1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnFunc1.Click
        Try
            'setzen aller plc buttons auf false
            Dim b As Boolean = False
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[0]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[1]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[2]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[3]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[4]", b, False)


            b = True
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[1]", b, False)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnFunc2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnFunc2.Click
        Try
            'setzen aller plc buttons auf false
            Dim b As Boolean = False
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[0]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[1]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[2]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[3]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[4]", b, False)

            b = True
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[2]", b, False)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnFunc3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnFunc3.Click
        Try
            'setzen aller plc buttons auf false
            Dim b As Boolean = False
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[0]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[1]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[2]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[3]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[4]", b, False)

            b = True
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[3]", b, False)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnFunc4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnFunc4.Click
        Try
            'setzen aller plc buttons auf false
            Dim b As Boolean = False
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[0]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[1]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[2]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[3]", b, False)
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[4]", b, False)

            b = True
            modADS.cAds.WriteToPLC(cData.plcVar + ".userButtonDown[4]", b, False)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click
        Dim devText As String
        Try

            ' The help path is appPath\Help plus helpDatei, passed through getHelpFileName and
            ' opened by Process.Start with the file's associated program. An empty helpDatei does
            ' nothing.
            If helpDatei <> "" Then
                devText = appPath + "\Help\" + helpDatei
                devText = modResource.getHelpFileName(devText)
                Process.Start(devText)
            End If

        Catch ex As Exception

        End Try
    End Sub


    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        Dim errCode As Long
        Try

            If Not cData Is Nothing Then
                ' b starts True, so a read that does not fill it cannot close the form. Only a
                ' successful read of False closes it, and result 0 is then written to userReturn,
                ' distinct from every button answer.
                If cData.plcVarBool <> "" Then
                    Dim b As Boolean = True
                    errCode = modADS.cAds.ReadFromPLC(cData.plcVarBool, b, False)
                    If errCode = 0 And Not b Then
                        Me.result = 0
                        xClose = True
                        Me.Close()
                    End If

                End If


            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub PrintToolStripMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PrintToolStripMenuItem.Click
        Try
            ' Same action as the popup menu entry below.
            CaptureScreen(Me, False)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPopUpPrint.Click
        Try
            CaptureScreen(Me, False)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtInput1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInput1.TextChanged
        Try
            ' Sends the whole current text on every change, so the PLC always holds what the box
            ' shows; box 1 maps to index 0.
            modADS.cAds.WriteToPLC(cData.plcVar + ".userInputReturnVal[0]", txtInput1.Text, False)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtInput2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInput2.TextChanged
        Try
            ' Box 2 maps to index 1; failures, including a missing cData, are ignored.
            modADS.cAds.WriteToPLC(cData.plcVar + ".userInputReturnVal[1]", txtInput2.Text, False)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtInput3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInput3.TextChanged
        Try
            ' Box 3 maps to index 2.
            modADS.cAds.WriteToPLC(cData.plcVar + ".userInputReturnVal[2]", txtInput3.Text, False)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtInput4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInput4.TextChanged
        Try
            ' Box 4 maps to index 3.
            modADS.cAds.WriteToPLC(cData.plcVar + ".userInputReturnVal[3]", txtInput4.Text, False)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtInput5_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInput5.TextChanged
        Try
            ' Box 5 maps to index 4, the last entry written.
            modADS.cAds.WriteToPLC(cData.plcVar + ".userInputReturnVal[4]", txtInput5.Text, False)

        Catch ex As Exception

        End Try
    End Sub
End Class
