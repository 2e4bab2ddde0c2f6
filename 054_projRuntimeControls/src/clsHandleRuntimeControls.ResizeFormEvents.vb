' Lays out runtime controls placed on a picture box from the data rows they carry, scaling
' position, size and font by the box's current size against xBase and yBase. Missing or unreadable
' row values are written back with defaults and flagSave is set, so the form's closing handlers
' save them. resizePic does the full layout and can reload images; redrawTexte only refreshes
' texts and records the current language. The frmMain handlers forward Activated, KeyDown, Shown
' and FormClosing to Friend methods, and picAnlage mouse events raise ResetZoomFactor. With Option
' Strict Off, members such as crow, verschiebung and Image can be reached late-bound on controls
' held as Object.
Option Strict Off
Option Explicit On

Partial Friend Class clsHandleRuntimeControls

    ''' <summary>
    ''' Raised with no arguments on every mouse down and mouse hover over picAnlage.
    ''' </summary>
    Public Event ResetZoomFactor As ResetZoomFactorEventHandler

    ''' <summary>
    ''' Returns at once while flagInit is set, then repositions pic inside cont. It lays out every
    ''' child control from its row only when the picture size changed since the last call or drawPic
    ''' is True. drawPic also reloads images for rows of the tCtrl table.
    ''' </summary>
    Public Sub resizePic(pic As PictureBox, cont As Panel, Optional drawPic As Boolean = False)

        If flagInit Then Exit Sub

        Try
            setPicPosition(pic, cont, False)
        Catch ex As Exception
        End Try

        ' Static locals keep the last laid-out size between calls on this instance. A drawPic call
        ' neither checks nor updates them.
        Static lastW As Integer = 0
        Static lastH As Integer = 0
        Try
            If drawPic Then
            Else
                If lastW = pic.Width And lastH = pic.Height Then Exit Sub
                lastW = pic.Width
                lastH = pic.Height
            End If
        Catch ex As Exception
        End Try

        Dim ctrl As Control
        Dim frm As Object

        Try
            Dim row As DataRow = Nothing

            For Each ctrl In pic.Controls
                Dim x As Double
                Dim y As Double
                Dim f, r As Double
                Dim id As Integer = 0
                Dim txt As String = ""
                Dim bc As Color


                frm = Nothing

                Dim typ As String = ctrl.GetType.Name
                ' Only controls whose type name starts with "my" are handled. All other children
                ' keep their size and position.
                If typ.StartsWith("my") Then
                    frm = ctrl

                    row = Nothing
                    Try

                        ' Late-bound, so a control without a crow member throws and is skipped
                        ' along with any control whose row is Nothing.
                        row = frm.crow
                    Catch ex As Exception
                        row = Nothing

                    End Try
                    If row Is Nothing Then Continue For

                    Try
                        ' Pushes the move-mode menu state to each control on every layout pass.
                        frm.verschiebung = mnuVerschiebungOnOff.Checked
                    Catch ex As Exception
                    End Try

                    If drawPic Then
                        If row.Table.TableName = tCtrl.TableName Then

                            Try
                                If IO.File.Exists(appPathPicture & "\" & row("Picture").ToString) Then
                                    ' The old image is disposed only after the new one is assigned
                                    ' and refreshed, so the control never paints a disposed image.
                                    Dim oldImg As Image = frm.Image
                                    With frm
                                        .Image = Image.FromFile(appPathPicture & "\" & row("Picture").ToString)
                                        .Refresh()
                                    End With
                                    If oldImg IsNot Nothing Then oldImg.Dispose()
                                Else
                                    ' When the picture file is missing, any current image is
                                    ' disposed and removed.
                                    Try
                                        If frm.image IsNot Nothing Then
                                            frm.Image.Dispose()
                                            frm.Image = Nothing
                                            frm.refresh()
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    End If

                    ' A missing or non-numeric ID is stored back as 0 and marks the data for
                    ' saving. The same repair pattern follows for the other columns.
                    Try
                        id = CInt(row("ID"))
                    Catch ex As Exception
                        id = 0
                        row("ID") = 0
                        flagSave = True
                    End Try
                    Try
                        txt = CStr(row("Text"))
                    Catch ex As Exception
                        txt = ""
                        row("Text") = ""
                        flagSave = True
                    End Try

                    Dim textPLC As String
                    Try
                        textPLC = (row("PlcReadText"))
                    Catch ex As Exception
                        textPLC = ""
                        row("PlcReadText") = ""
                        flagSave = True
                    End Try
                    ' MDBWriteText is the fallback source, so the row's own text is applied only
                    ' when both PlcReadText and MDBWriteText are empty.
                    If textPLC = "" Then
                        Try
                            textPLC = (row("MDBWriteText"))
                        Catch ex As Exception
                            textPLC = ""
                            row("MDBWriteText") = ""
                            flagSave = True
                        End Try
                    End If

                    Try
                        ' wenn nicht Textausgabe von Plc
                        If textPLC = "" Then

                            ' Text of a myTextBox is never overwritten here, keeping what the user
                            ' typed.
                            If typ = "myTextBox" Then
                                'nichts
                            Else
                                If ctrl.Text <> txt Then
                                    Try
                                        If txt <> "" Then
                                            If typ <> "myComboBox" Then
                                                Try
                                                    ' Non-empty text is looked up as a dynamic-text
                                                    ' resource, except for combo boxes. If the lookup
                                                    ' throws, the raw text is kept.
                                                    txt = cApp.resStr(txt, ProjNetMain.clsResourceKeys.dynamicText.ToString("", txt))
                                                Catch ex As Exception
                                                    txt = txt
                                                End Try
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    ctrl.Text = txt
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        x = CDbl(row("XPos"))
                    Catch ex As Exception
                        x = 0
                    End Try
                    ' Negative positions are clamped to 0 and the corrected value is stored in the
                    ' row.
                    If x < 0 Then
                        x = 0
                        row("XPos") = x
                    End If

                    ' The horizontal zoom is the picture width divided by xBase. For example,
                    ' width 1200 and xBase 800 give zoom 1.5, so XPos 100 becomes pixel 150. The
                    ' position uses the factor before the 0.2 floor is applied; sizes use it
                    ' after.
                    Dim pixX As Double = pic.Width
                    Dim zoomX As Double
                    zoomX = pixX / xBase
                    pixX = zoomX * x

                    If zoomX < 0.2 Then zoomX = 0.2
                    Try
                        r = CDbl(row("Width"))
                    Catch ex As Exception
                        r = 0
                    End Try
                    ' A zero or unreadable width is taken from the image width divided by the
                    ' zoom, or else 70 pixels at the current zoom. It is stored rounded, so with
                    ' zoom 0.5 the row gets 140.
                    If r = 0 Then
                        If frm.Image IsNot Nothing Then
                            r = frm.Image.Width / zoomX
                        End If
                        If r = 0 Then
                            r = 70 / zoomX
                        End If
                        row("Width") = Convert.ToInt64(r)
                        flagSave = True
                    End If

                    ' Width is clamped between MIN_WH and the picture width. Left is then pulled
                    ' in so the right edge stays inside: with picture 1000, width 200 and pixX
                    ' 900, Left becomes 800.
                    ctrl.Width = r * zoomX
                    If ctrl.Width > pic.Width Then ctrl.Width = pic.Width
                    If ctrl.Width < MIN_WH Then ctrl.Width = MIN_WH
                    If pixX > pic.Width - ctrl.Width Then pixX = pic.Width - ctrl.Width
                    ctrl.Left = pixX

                    ' If the Font column is unreadable, size 10 is used for this layout.
                    Try
                        f = CSng(row("Font"))
                    Catch ex As Exception
                        Try
                            row("Font") = MIN_WH
                            flagSave = True
                        Catch ex2 As Exception
                        End Try
                        f = 10
                    End Try
                    ' Font size scales with the horizontal zoom, never drops below 4, and is
                    ' always bold. For example, size 10 at zoom 1.5 gives 15.
                    Dim emSize As Single = f * zoomX
                    If emSize < 4 Then emSize = 4
                    Dim oldFont As Font = ctrl.Font
                    ctrl.Font = New Font(oldFont.FontFamily, emSize, FontStyle.Bold)
                    ' A control that inherits its font shares the picture's Font object, so that
                    ' one must not be disposed.
                    If oldFont IsNot pic.Font Then oldFont.Dispose()

                    Try
                        y = CDbl(row("YPos"))
                    Catch ex As Exception
                        y = 0
                    End Try
                    If y < 0 Then
                        y = 0
                        row("YPos") = y
                    End If


                    ' zoomX is reused here for the vertical factor, picture height divided by
                    ' yBase.
                    Dim pixY As Double = pic.Height
                    zoomX = pixY / yBase
                    pixY = zoomX * y

                    If zoomX < 0.2 Then zoomX = 0.2
                    Try
                        r = CDbl(row("Height"))
                    Catch ex As Exception
                        r = 0
                    End Try
                    ' A missing height comes from the image height or defaults to 30 pixels at the
                    ' current zoom, the same way as width.
                    If r = 0 Then
                        If Not frm Is Nothing Then
                            Try
                                If frm.Image IsNot Nothing Then
                                    r = frm.Image.Height / zoomX
                                End If
                            Catch ex As Exception
                            End Try
                        End If

                        If r = 0 Then
                            r = 30 / zoomX
                        End If
                        row("Height") = Convert.ToInt64(r)
                        flagSave = True
                    End If

                    ' Height and Top are clamped like width and Left, keeping the bottom edge
                    ' inside the picture.
                    ctrl.Height = r * zoomX
                    If ctrl.Height > pic.Height Then ctrl.Height = pic.Height
                    If ctrl.Height < MIN_WH Then ctrl.Height = MIN_WH
                    If pixY > pic.Height - ctrl.Height Then pixY = pic.Height - ctrl.Height
                    ctrl.Top = pixY

                    ' When PlcBackColor is set, the back color is left to PLC handling. Otherwise
                    ' it comes from the stored ARGB integer, or the current color is saved as the
                    ' default.
                    Try
                        textPLC = (row("PlcBackColor"))
                    Catch ex As Exception
                        textPLC = ""
                        row("PlcBackColor") = ""
                        flagSave = True
                    End Try
                    If textPLC = "" Then
                        Try
                            bc = Color.FromArgb(CInt(row("BackColor")))
                        Catch ex As Exception
                            bc = ctrl.BackColor
                            row("BackColor") = ctrl.BackColor.ToArgb
                            flagSave = True
                        End Try
                        Try
                            ' Assigned only when different, which avoids needless repaints on
                            ' every resize.
                            If bc <> ctrl.BackColor Then ctrl.BackColor = bc
                        Catch ex As Exception
                            cForm.msgBoxComm(ex)
                        End Try
                    End If

                    ' Fore color is always taken from the row, with black stored as the default
                    ' when it is unreadable.
                    Try
                        bc = Color.FromArgb(CInt(row("ForeColor")))
                    Catch ex As Exception
                        bc = Color.Black
                        row("ForeColor") = bc.ToArgb
                        flagSave = True
                    End Try
                    If bc <> ctrl.ForeColor Then ctrl.ForeColor = bc

                    ' Without a PlcVisible entry, visibility follows the Visible column, where any
                    ' value above 0 shows the control. An unreadable value shows it and stores 1.
                    Try
                        textPLC = (row("PlcVisible"))
                    Catch ex As Exception
                        textPLC = ""
                        row("PlcVisible") = ""
                        flagSave = True
                    End Try
                    If textPLC = "" Then
                        Try
                            Dim show As Short = row("Visible")
                            ctrl.Visible = show > 0
                        Catch ex As Exception
                            ctrl.Visible = True
                            row("Visible") = 1
                            flagSave = True
                        End Try
                    End If
                End If
            Next
        Catch ex As Exception
            ' An error outside the per-field handlers stops the loop for the remaining controls
            ' and is reported.
            cForm.msgBoxComm(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reapplies translated texts to the "my" controls without touching layout or repairing rows.
    ''' Unlike resizePic, it does not skip text boxes or combo boxes. It then stores the current
    ''' language id and resource refresh value in aktLang and aktRefresh.
    ''' </summary>
    Public Sub redrawTexte(pic As PictureBox)
        Dim ctrl As Control
        Dim frm As Object

        If flagInit Then Exit Sub

        Try
            Dim row As DataRow = Nothing

            For Each ctrl In pic.Controls

                Dim typ As String = ctrl.GetType.Name
                If typ.StartsWith("my") Then
                    frm = ctrl

                    row = Nothing
                    Try

                        row = frm.crow
                    Catch ex As Exception
                        row = Nothing

                    End Try
                    If row Is Nothing Then Continue For

                    Dim txt As String = ""
                    Try
                        txt = CStr(row("Text"))
                    Catch ex As Exception
                        txt = ""
                    End Try

                    Dim textPLC As String
                    Try
                        textPLC = (row("PlcReadText"))
                    Catch ex As Exception
                        textPLC = ""
                    End Try
                    If textPLC = "" Then
                        Try
                            textPLC = (row("MDBWriteText"))
                        Catch ex As Exception
                            textPLC = ""
                        End Try
                    End If

                    Try
                        ' wenn nicht Textausgabe von Plc
                        If textPLC = "" Then
                            Try
                                If txt <> "" Then
                                    Try
                                        txt = cApp.resStr(txt, ProjNetMain.clsResourceKeys.dynamicText.ToString("", txt))
                                    Catch ex As Exception
                                        txt = txt
                                    End Try
                                End If
                            Catch ex As Exception
                            End Try
                            ctrl.Text = txt
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next

        Catch ex As Exception
            cForm.msgBoxComm(ex)
        End Try
        Try
            aktLang = cApp.getCurrendLangId
            aktRefresh = aktResourceRefresh
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes frmName to the PLC variable ".ActiveDynForm" whenever the form is activated. Failures
    ''' are ignored.
    ''' </summary>
    Friend Sub frmActivated(sender As Object, e As EventArgs)
        Try
            cAdsCtrl.cAds.WriteToPLC(".ActiveDynForm", frmName, True)
        Catch ex As Exception
        End Try
    End Sub


    Private Sub frmMain_Activated(sender As Object, e As EventArgs) Handles frmMain.Activated
        ' Static flag blocks re-entry if activation fires again while the PLC write is still
        ' running.
        Static flagAcitv As Boolean = False
        If flagAcitv Then Exit Sub
        flagAcitv = True
        Try
            frmActivated(sender, e)
        Catch ex As Exception
        End Try
        flagAcitv = False
    End Sub
    ''' <summary>
    ''' Saves pending row changes once, clearing flagSave first, then closes the PLC connection
    ''' under settingName.
    ''' </summary>
    Friend Sub frmFormClosing(sender As Object, e As FormClosingEventArgs)
        Try
            If flagSave Then
                flagSave = False
                save()
            End If
        Catch ex As Exception
        End Try
        Try
            If Not cAdsCtrl Is Nothing Then
                cAdsCtrl.close(settingName)
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Pending changes are saved first. A close with reason UserClosing is then cancelled, so the
    ''' PLC connection is closed only for other close reasons.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles frmMain.FormClosing
        Try
            If flagSave Then
                flagSave = False
                save()
            End If
        Catch ex As Exception
        End Try

        Try
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            frmFormClosing(sender, e)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Escape ends the form through frmEnde. While move mode is on, every key, including Escape, is
    ''' also passed to ValueKeyDown.
    ''' </summary>
    Friend Sub frmKeyDown(sender As Object, e As KeyEventArgs)
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                frmEnde()
            End If

            If mnuVerschiebungOnOff.Checked Then
                ValueKeyDown(sender, e)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmMain_KeyDown(sender As Object, e As KeyEventArgs) Handles frmMain.KeyDown
        Try
            frmKeyDown(sender, e)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each showing starts with move mode off and sets flagReadVal before the first layout of
    ''' picAnlage in panAnlage, without reloading images.
    ''' </summary>
    Friend Sub frmShown(sender As Object, e As EventArgs)
        mnuVerschiebungOnOff.Checked = False
        Try
            flagReadVal = True

            resizePic(picAnlage, panAnlage)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles frmMain.Shown
        Try
            frmShown(sender, e)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Left-clicking the empty picture in move mode clears the current selection. Every mouse down
    ''' also raises ResetZoomFactor first.
    ''' </summary>
    Private Sub picAnlage_MouseDown(sender As Object, e As MouseEventArgs) Handles picAnlage.MouseDown
        Try
            RaiseEvent ResetZoomFactor()
        Catch ex As Exception

        End Try
        Try
            If mnuVerschiebungOnOff.Checked Then
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    deselect()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub picAnlage_MouseHover(sender As Object, e As EventArgs) Handles picAnlage.MouseHover
        Try
            RaiseEvent ResetZoomFactor()
        Catch ex As Exception

        End Try

    End Sub
End Class
