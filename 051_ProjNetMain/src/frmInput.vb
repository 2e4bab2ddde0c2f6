''' <summary>
''' Shows a small dialog that asks for one or two text values, prefilled with defaults, and reports
''' through the public OK flag whether the user confirmed. When a symbol name is passed for a box,
''' the constructor asks cAds.getSymbol for a type name, and that box's KeyDown handler then passes
''' each keystroke to TestInput, which blocks keys that do not fit that type. The OK button, the
''' Cancel button, Escape and Enter all go through closeIt, which sets OK before closing, so the
''' caller reads OK after the dialog returns. A modal instance is not allowed to stay minimized.
''' </summary>
Friend Class frmInput
    ''' <summary>
    ''' Stays False unless closeIt(True) runs, so closing the window by any other route reads as a
    ''' cancel.
    ''' </summary>
    Public OK As Boolean = False
    ''' <summary>
    ''' Type names for the two boxes; an empty value turns off key filtering for that box.
    ''' </summary>
    Private typName1, typName2 As String
    Private vSize As Integer

    ''' <summary>
    ''' Routine um Input Box zu aktivieren
    ''' </summary>
    ''' <param name="in1">Input Frage 1</param>
    ''' <param name="defin1">Input vorgabe 1</param>
    ''' <param name="In2">Input Frage 2</param>
    ''' <param name="defin2">Input vorgabe 2</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal in1 As String, ByVal defin1 As String, ByVal In2 As String, ByVal defin2 As String, Optional ByVal plcVar1 As String = "", Optional ByVal plcVar2 As String = "", Optional title As String = "")

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        If title <> "" Then Me.Text = title
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        If in1 <> "" Then
            ' An empty question leaves the designer's label and text as they are, and the matching
            ' default is then ignored too.
            lblInput1.Text = in1
            txtInput1.Text = defin1
        End If

        ' Without a second question, the second label and box are hidden, which also lets Enter
        ' confirm from anywhere in the form (see frmInput_KeyUp).
        If In2 <> "" Then
            lblInput2.Text = In2
            txtInput2.Text = defin2
        Else
            lblInput2.Visible = False
            txtInput2.Visible = False
        End If

        Try
            ' Reset before the lookup so that a skipped lookup leaves box 1 unfiltered; an
            ' exception from the lookup is swallowed so the dialog still opens.
            typName1 = ""
            If plcVar1 <> "" Then cAds.getSymbol(plcVar1, typName1, vSize)
        Catch ex As Exception
        End Try
        Try
            ' Same as for box 1, using the second symbol name.
            typName2 = ""
            If plcVar2 <> "" Then cAds.getSymbol(plcVar2, typName2, vSize)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        Try
            ' Clears both boxes but leaves the dialog open and OK unchanged.
            txtInput1.Text = ""
            txtInput2.Text = ""
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            closeIt(True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            closeIt(False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmInput_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            ' Escape cancels, and marking the key handled stops further processing of it.
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                closeIt(False)
            End If
            ' With only one box shown, Enter confirms at once. With two boxes, it confirms only
            ' from the second box or the OK button, so Enter in the first box does nothing here.
            ' With Cancel focused, it cancels.
            If e.KeyCode = Keys.Enter Then
                If txtInput2.Visible = False Then closeIt(True)
                If txtInput2.Visible = True And txtInput2.Focused Then closeIt(True)
                If btnOK.Focused Then closeIt(True)
                If btnCancel.Focused Then closeIt(False)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub closeIt(ReturnVal As Boolean)
        Try
            ' OK is set before Close so it already holds the result when the caller regains
            ' control.
            Me.OK = ReturnVal
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub TestInput(ByRef e As System.Windows.Forms.KeyEventArgs, ByRef ctrl As System.Windows.Forms.Control, typName As String)
        Try
            Dim strText As String = ctrl.Text
            Dim Num, Alph As Boolean
            Num = False
            Alph = False
            ' Only the top-row keys D0 to D9 count as digits, and letters count only without Ctrl,
            ' so shortcuts such as Ctrl+C or Ctrl+V pass every filter below.
            If e.KeyCode >= Keys.D0 And e.KeyCode <= Keys.D9 Then Num = True
            If e.KeyCode >= Keys.A And e.KeyCode <= Keys.Z And Not e.Control Then Alph = True

            Select Case typName.ToUpper
                ' A typed comma is swallowed and replaced by a sent point, which arrives as its
                ' own KeyDown and passes the same check. For example, with text "3", a comma is
                ' suppressed, "." is sent and accepted, giving "3.". With "3.5", either separator
                ' is suppressed, so at most one point is accepted.
                Case "DOUBLE", "SINGLE"
                    ' allow point and comma to , and digits [0-9]
                    If e.KeyCode = Keys.Oemcomma Or e.KeyCode = Keys.OemPeriod Then
                        If e.KeyCode = Keys.Oemcomma Then
                            SendKeys.Send(".")
                            e.SuppressKeyPress = True
                            e.Handled = True
                        End If
                        If strText.Contains(".") Then
                            e.SuppressKeyPress = True
                            e.Handled = True
                        End If
                    Else
                        If Alph Then
                            e.SuppressKeyPress = True
                            e.Handled = True
                        End If
                    End If
                ' Strings are not filtered.
                Case "STRING"
                ' Separators and any other digit or letter are blocked. A 0 or 1 first clears the
                ' box so it ends up holding just that digit; for example, "1" followed by pressing
                ' 0 gives "0".
                Case "BOOLEAN"
                    If e.KeyCode = Keys.OemPeriod Or e.KeyCode = Keys.Oemcomma Then
                        e.SuppressKeyPress = True
                        e.Handled = True
                    Else
                        ' allow 1 or 0
                        If e.KeyCode = Keys.D0 Or e.KeyCode = Keys.D1 Then
                            If ctrl.Text <> "" Then ctrl.Text = ""
                        Else
                            If Num Or Alph Then
                                e.SuppressKeyPress = True
                                e.Handled = True
                            End If
                        End If
                    End If
                ' Integer types block both separators and all letters, while digits and non-letter
                ' keys pass; the cases down to SBYTE apply the same rule.
                Case "INT32"
                    If e.KeyCode = Keys.OemPeriod Or e.KeyCode = Keys.Oemcomma Then
                        e.SuppressKeyPress = True
                        e.Handled = True
                    Else
                        If Alph Then
                            e.SuppressKeyPress = True
                            e.Handled = True
                        End If
                    End If
                Case "INT16"
                    If e.KeyCode = Keys.OemPeriod Or e.KeyCode = Keys.Oemcomma Then
                        e.SuppressKeyPress = True
                        e.Handled = True
                    Else
                        If Alph Then
                            e.SuppressKeyPress = True
                            e.Handled = True
                        End If
                    End If
                Case "UINT16"
                    If e.KeyCode = Keys.OemPeriod Or e.KeyCode = Keys.Oemcomma Then
                        e.SuppressKeyPress = True
                        e.Handled = True
                    Else
                        If Alph Then
                            e.SuppressKeyPress = True
                            e.Handled = True
                        End If
                    End If
                Case "UINT32"
                    If e.KeyCode = Keys.OemPeriod Or e.KeyCode = Keys.Oemcomma Then
                        e.SuppressKeyPress = True
                        e.Handled = True
                    Else
                        If Alph Then
                            e.SuppressKeyPress = True
                            e.Handled = True
                        End If
                    End If
                Case "UINT64"
                    If e.KeyCode = Keys.OemPeriod Or e.KeyCode = Keys.Oemcomma Then
                        e.SuppressKeyPress = True
                        e.Handled = True
                    Else
                        If Alph Then
                            e.SuppressKeyPress = True
                            e.Handled = True
                        End If
                    End If
                Case "INT64"
                    If e.KeyCode = Keys.OemPeriod Or e.KeyCode = Keys.Oemcomma Then
                        e.SuppressKeyPress = True
                        e.Handled = True
                    Else
                        If Alph Then
                            e.SuppressKeyPress = True
                            e.Handled = True
                        End If
                    End If
                Case "BYTE"
                    If e.KeyCode = Keys.OemPeriod Or e.KeyCode = Keys.Oemcomma Then
                        e.SuppressKeyPress = True
                        e.Handled = True
                    Else
                        If Alph Then
                            e.SuppressKeyPress = True
                            e.Handled = True
                        End If
                    End If
                Case "SBYTE"
                    If e.KeyCode = Keys.OemPeriod Or e.KeyCode = Keys.Oemcomma Then
                        e.SuppressKeyPress = True
                        e.Handled = True
                    Else
                        If Alph Then
                            e.SuppressKeyPress = True
                            e.Handled = True
                        End If
                    End If
                ' TIME and any type name not listed here are not filtered.
                Case "TIME"
                Case Else
            End Select

        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtInput1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtInput1.KeyDown
        Try
            ' Filtering runs only when the constructor obtained a type name for this box.
            If typName1 <> "" Then TestInput(e, txtInput1, typName1)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtInput2_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtInput2.KeyDown
        Try
            ' Same check for the second box with its own type name.
            If typName2 <> "" Then TestInput(e, txtInput2, typName2)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmInput_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' A modal dialog that gets minimized is restored to Normal at once, so it stays
            ' visible while it blocks its owner.
            If Me.WindowState = FormWindowState.Minimized Then
                If Me.Modal = True Then
                    Me.WindowState = FormWindowState.Normal
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
