''' <summary>
''' A text-entry pad that the caller reuses instead of recreating: the caller sets Value and shows
''' the form, Activated copies Value into txtInput and clears ok, and on-screen buttons edit the
''' text at the caret. Enter copies the text back to Value, sets ok to True and hides the form,
''' while Esc and the close box only hide it, so ok is what tells confirm from cancel. Every edit
''' also flows into Value through TextChanged. Hiding rather than closing keeps the instance and its
''' public fields alive between uses, and ABCInput switches the window between a narrow width and a
''' wide width that reaches bI.
''' </summary>
Friend Class frmNumInput
    Public ok As Boolean
    Public Value As String
    Dim sel As Integer
    Private Sub frmNumInput_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user close is turned into a hide, which keeps the instance for the next use;
        ' closes for other reasons, such as application shutdown, proceed normally.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Try
                Me.Hide()
            Catch ex As Exception

            End Try
        End If
    End Sub
    Private Sub frmNumInput_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Here and in ABCInput_Click the width is derived from a button's right edge plus a 25
        ' pixel margin, so moving bI or bBackspace in the designer changes the window size.
        ABCInput.CheckOnClick = True
        If ABCInput.Checked = True Then
            Me.Width = bI.Left + bI.Width + 25
        Else
            Me.Width = bBackspace.Left + bBackspace.Width + 25
        End If
        ' setCapsLock toggles the letter case, so each load flips the captions: if bA reads "A"
        ' they become lowercase.
        setCapsLock()
    End Sub
    Private Sub frmNumInput_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        ' The Static flag persists across calls and stops a nested run if Activated fires again
        ' while this body is still executing.
        Static mutex As Boolean = False
        If mutex Then Exit Sub
        mutex = True
        Try
            txtInput.Text = Value
            ' Putting the caret after the last character lets typing append to the preset value,
            ' for example after "42" at index 2.
            sel = Value.Length
            txtInput.SelectionStart = sel
            txtInput.Focus()
            ' ok is reset on every activation, so a stale True from an earlier Enter cannot leak
            ' into this session.
            ok = False
        Catch ex As Exception

        End Try
        mutex = False
    End Sub
    Private Sub bEnter_Click(sender As Object, e As System.EventArgs) Handles bEnter.Click
        Try
            Value = txtInput.Text
            ok = True
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub bEsc_Click(sender As Object, e As System.EventArgs) Handles bESC.Click
        Me.Hide()
    End Sub
    Private Sub txtInput_TextChanged(sender As Object, e As System.EventArgs) Handles txtInput.TextChanged
        Try
            ' Value tracks the text live, so after Esc it holds the edited text rather than the
            ' preset; callers must check ok.
            Value = txtInput.Text
        Catch ex As Exception

        End Try
    End Sub
    Private Sub bdot_Click(sender As Object, e As System.EventArgs) Handles bdot.Click
        Dim s As String
        ' Formatting 1.3 with the current culture reveals its decimal separator: a result of "1.3"
        ' means a point, and anything else is treated as a comma.
        Dim zahl As Double = 1.3
        s = Convert.ToString(zahl)
        If s = "1.3" Then
            s = "."
        Else
            s = ","
        End If
        ' At most one separator is allowed; a second press does nothing, and the focus is not
        ' returned to txtInput in that case.
        If Not txtInput.Text.Contains(s) Then
            sel = txtInput.SelectionStart
            txtInput.Text = txtInput.Text.Insert(sel, s)
            txtInput.SelectionStart = sel + 1
            txtInput.Focus()
        End If
    End Sub
    Private Sub bLeft_Click(sender As Object, e As System.EventArgs) Handles bLeft.Click
        ' The check keeps the caret from going below index 0.
        If txtInput.SelectionStart > 0 Then txtInput.SelectionStart = txtInput.SelectionStart - 1
        txtInput.Focus()
    End Sub
    Private Sub bRight_Click(sender As Object, e As System.EventArgs) Handles bRight.Click

        txtInput.SelectionStart = txtInput.SelectionStart + 1
        txtInput.Focus()
    End Sub
    ''' <summary>
    ''' Each key button shares num_Click, which inserts that button's caption, so adding a key only
    ''' needs one more AddHandler line.
    ''' </summary>
    Public Sub New()

        InitializeComponent()
        Value = ""
        Try
            AddHandler b0.Click, AddressOf num_Click
            AddHandler b1.Click, AddressOf num_Click
            AddHandler b2.Click, AddressOf num_Click
            AddHandler b3.Click, AddressOf num_Click
            AddHandler b4.Click, AddressOf num_Click
            AddHandler b5.Click, AddressOf num_Click
            AddHandler b6.Click, AddressOf num_Click
            AddHandler b7.Click, AddressOf num_Click
            AddHandler b8.Click, AddressOf num_Click
            AddHandler b9.Click, AddressOf num_Click

            AddHandler bA.Click, AddressOf num_Click
            AddHandler bB.Click, AddressOf num_Click
            AddHandler bC.Click, AddressOf num_Click
            AddHandler bD.Click, AddressOf num_Click
            AddHandler bE.Click, AddressOf num_Click
            AddHandler bF.Click, AddressOf num_Click
            AddHandler bG.Click, AddressOf num_Click
            AddHandler bH.Click, AddressOf num_Click
            AddHandler bI.Click, AddressOf num_Click
            AddHandler bJ.Click, AddressOf num_Click
            AddHandler bK.Click, AddressOf num_Click
            AddHandler bL.Click, AddressOf num_Click
            AddHandler BM.Click, AddressOf num_Click
            AddHandler BN.Click, AddressOf num_Click
            AddHandler bO.Click, AddressOf num_Click
            AddHandler bP.Click, AddressOf num_Click
            AddHandler bQ.Click, AddressOf num_Click
            AddHandler bR.Click, AddressOf num_Click
            AddHandler bS.Click, AddressOf num_Click
            AddHandler bT.Click, AddressOf num_Click
            AddHandler bU.Click, AddressOf num_Click
            AddHandler bV.Click, AddressOf num_Click
            AddHandler bW.Click, AddressOf num_Click
            AddHandler bX.Click, AddressOf num_Click
            AddHandler bY.Click, AddressOf num_Click
            AddHandler BZ.Click, AddressOf num_Click

            AddHandler bÜ.Click, AddressOf num_Click
            AddHandler bÖ.Click, AddressOf num_Click
            AddHandler bÄ.Click, AddressOf num_Click

            AddHandler bFrage.Click, AddressOf num_Click
            AddHandler bDoller.Click, AddressOf num_Click
            AddHandler bDoppel.Click, AddressOf num_Click
            AddHandler bStrich.Click, AddressOf num_Click

            AddHandler bGaense.Click, AddressOf num_Click
            AddHandler bAusr.Click, AddressOf num_Click

            AddHandler bPunkt.Click, AddressOf num_Click
            AddHandler bKomma.Click, AddressOf num_Click


        Catch ex As Exception

        End Try
    End Sub
    Private Sub bBackspace_Click(sender As Object, e As System.EventArgs) Handles bBackspace.Click
        ' With "1234" and the caret at 3, Remove(2, 1) gives "124" and the caret moves back to 2;
        ' at index 0 nothing is removed.
        sel = txtInput.SelectionStart
        If sel > 0 Then
            txtInput.Text = txtInput.Text.Remove(sel - 1, 1)
            txtInput.SelectionStart = sel - 1
        End If
        txtInput.Focus()
    End Sub
    Private Sub bDelete_Click(sender As Object, e As System.EventArgs) Handles bDelete.Click
        Value = ""
        txtInput.Text = ""
        sel = 0
        txtInput.SelectionStart = sel + 1
        txtInput.Focus()
    End Sub

    Private Sub inputOff_Click(sender As Object, e As System.EventArgs) Handles inputOff.Click
        ' flagOnlyTouch is defined outside this form; it is set to False and the form is hidden
        ' without touching ok.
        flagOnlyTouch = False
        Me.Hide()
    End Sub

    Private Sub ABCInput_Click(sender As Object, e As System.EventArgs) Handles ABCInput.Click
        Try
            ' Re-applying CheckOnClick ensures the click toggles Checked, and the width follows
            ' the new state.
            ABCInput.CheckOnClick = True
            If ABCInput.Checked = True Then
                Me.Width = bI.Left + bI.Width + 25
            Else
                Me.Width = bBackspace.Left + bBackspace.Width + 25
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Each call flips all letter captions, including Ü, Ä and Ö, together, deciding the direction
    ''' from bA alone; because num_Click inserts the caption, this also decides the case that is
    ''' typed.
    ''' </summary>
    Private Sub setCapsLock()
        Try
            If bA.Text = "A" Then
                bA.Text = bA.Text.ToLower
                bB.Text = bB.Text.ToLower
                bC.Text = bC.Text.ToLower
                bD.Text = bD.Text.ToLower
                bE.Text = bE.Text.ToLower
                bF.Text = bF.Text.ToLower
                bG.Text = bG.Text.ToLower
                bH.Text = bH.Text.ToLower
                bI.Text = bI.Text.ToLower
                bJ.Text = bJ.Text.ToLower
                bK.Text = bK.Text.ToLower
                bL.Text = bL.Text.ToLower
                BM.Text = BM.Text.ToLower
                BN.Text = BN.Text.ToLower
                bO.Text = bO.Text.ToLower
                bP.Text = bP.Text.ToLower
                bQ.Text = bQ.Text.ToLower
                bR.Text = bR.Text.ToLower
                bS.Text = bS.Text.ToLower
                bT.Text = bT.Text.ToLower
                bU.Text = bU.Text.ToLower
                bV.Text = bV.Text.ToLower
                bW.Text = bW.Text.ToLower
                bX.Text = bX.Text.ToLower
                bY.Text = bY.Text.ToLower
                BZ.Text = BZ.Text.ToLower
                bÜ.Text = bÜ.Text.ToLower
                bÄ.Text = bÄ.Text.ToLower
                bÖ.Text = bÖ.Text.ToLower

            Else
                bA.Text = bA.Text.ToUpper
                bB.Text = bB.Text.ToUpper
                bC.Text = bC.Text.ToUpper
                bD.Text = bD.Text.ToUpper
                bE.Text = bE.Text.ToUpper
                bF.Text = bF.Text.ToUpper
                bG.Text = bG.Text.ToUpper
                bH.Text = bH.Text.ToUpper
                bI.Text = bI.Text.ToUpper
                bJ.Text = bJ.Text.ToUpper
                bK.Text = bK.Text.ToUpper
                bL.Text = bL.Text.ToUpper
                BM.Text = BM.Text.ToUpper
                BN.Text = BN.Text.ToUpper
                bO.Text = bO.Text.ToUpper
                bP.Text = bP.Text.ToUpper
                bQ.Text = bQ.Text.ToUpper
                bR.Text = bR.Text.ToUpper
                bS.Text = bS.Text.ToUpper
                bT.Text = bT.Text.ToUpper
                bU.Text = bU.Text.ToUpper
                bV.Text = bV.Text.ToUpper
                bW.Text = bW.Text.ToUpper
                bX.Text = bX.Text.ToUpper
                bY.Text = bY.Text.ToUpper
                BZ.Text = BZ.Text.ToUpper
                bÜ.Text = bÜ.Text.ToUpper
                bÄ.Text = bÄ.Text.ToUpper
                bÖ.Text = bÖ.Text.ToUpper
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub bCapsLock_Click(sender As Object, e As System.EventArgs) Handles bCapsLock.Click
        setCapsLock()

    End Sub

    Private Sub num_Click(sender As Object, e As System.EventArgs)
        Try
            ' The sender is cast to Button, so only buttons may be wired to this handler; a failed
            ' cast is swallowed by the Catch.
            Dim bt As Button = sender
            sel = txtInput.SelectionStart
            ' With "12", the caret at 1 and a caption of "5", the text becomes "152" with the
            ' caret at 2; the caret advances by one, which matches single-character captions.
            txtInput.Text = txtInput.Text.Insert(sel, bt.Text)
            txtInput.SelectionStart = sel + 1
            txtInput.Focus()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub bSpace_Click(sender As Object, e As System.EventArgs) Handles bSpace.Click
        Try
            sel = txtInput.SelectionStart
            ' A space is inserted like a key caption and the caret moves past it.
            txtInput.Text = txtInput.Text.Insert(sel, " ")
            txtInput.SelectionStart = sel + 1
            txtInput.Focus()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmNumInput_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try


            ' Escape hides without setting ok, matching bEsc; Enter below repeats bEnter's confirm
            ' steps.
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                Me.Hide()
            End If
            If e.KeyCode = Keys.Enter Then
                Try
                    Value = txtInput.Text
                    ok = True
                    Me.Hide()
                Catch ex As Exception

                End Try
            End If


        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmNumInput_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        Try
            ' A modal instance that gets minimized is restored at once, so it stays visible while
            ' its caller waits for it.
            If Me.WindowState = FormWindowState.Minimized Then
                If Me.Modal Then
                    Me.WindowState = FormWindowState.Normal
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub


End Class
