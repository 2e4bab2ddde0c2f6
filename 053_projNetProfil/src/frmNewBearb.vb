''' <summary>
''' A dialog that collects an ID, a description and a choice from a deduplicated list, and hands the
''' entered values back through public fields. The caller invokes showNewBearb, which fills the
''' combo box, shows the form owned by the given form and pumps messages until the form hides
''' itself. The caller then reads ok, id, bez and upr. Insert sets ok to True before hiding. Cancel,
''' Escape (when flagLeaveMenuEsc is positive) and the close box reset the fields through init, so
''' ok is False. The form is hidden rather than closed, so one instance is reused.
''' </summary>
Friend Class frmNewBearb
    Public bez As String
    Public upr As String
    Public id As String
    Public ok As Boolean
    Dim colUpr As Collection

    Private Sub btnInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsert.Click
        Try
            id = txtID.Text
            bez = txtBez.Text
            upr = cboUpr.Text
            ' ok must be set before Hide, because hiding ends the wait loop in showNewBearb and
            ' the caller then reads the fields.
            ok = True
            Me.Hide()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            init()
            Me.Hide()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmNewBearb_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            ' Cancelling a user close keeps the instance alive for later calls; only other close
            ' reasons let the form actually close.
            e.Cancel = True
            init()
            Me.Hide()
        Else
            'Handled by Btn LeaveMenu
        End If
    End Sub

    Private Sub frmNewStdPara_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            If e.KeyCode = Keys.Escape Then
                ' flagLeaveMenuEsc is a shared flag outside this form; Escape dismisses only while
                ' it is greater than zero.
                If flagLeaveMenuEsc > 0 Then
                    Try
                        e.Handled = True
                        init()
                        Me.Hide()
                    Catch ex As Exception
                    End Try
                End If

            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmNewBearb_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call init()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Every dismiss path without Insert calls this, so the caller sees ok False and empty strings.
    ''' </summary>
    Private Sub init()
        Try
            id = ""
            upr = ""
            bez = ""
            ok = False
        Catch ex As Exception
        End Try
    End Sub

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    Public Sub showNewBearb(ByVal owner As Form, ByVal colUpr As Collection, ByVal id As String, ByVal bez As String, ByVal upr As String)
        Try
            ' If an earlier call is still waiting, hiding the form lets that earlier wait loop
            ' exit before this call refills the controls.
            If Me.Visible = True Then
                Me.Visible = False
                While Me.Visible = True
                    Application.DoEvents()
                End While
            End If
        Catch ex As Exception
        End Try
        Try
            Dim colUprx As New Collection
            Me.colUpr = colUpr
            cboUpr.Items.Clear()
            ' colUprx is keyed by the value itself, so a list A, B, A gives combo items A, B in
            ' first-seen order. A non-string item makes the For Each cast fail, and the outer Try
            ' then abandons the remaining items.
            For Each tmpUpr As String In colUpr
                Try
                    If Not colUprx.Contains(tmpUpr) Then
                        colUprx.Add(tmpUpr, tmpUpr)
                        cboUpr.Items.Add(tmpUpr)
                    End If
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try

        Try
            txtID.Text = id
            txtBez.Text = bez
            cboUpr.Text = upr
        Catch ex As Exception
        End Try
        Try
            Me.Show(owner)
            ' Show with an owner is non-modal, so this loop blocks the caller while events keep
            ' flowing, and returns once one of the hide paths runs.
            While Me.Visible = True
                Application.DoEvents()
            End While
        Catch ex As Exception
            'falls bein¶hide Formulare die Werte Benötigen (Listen!)
            app.msgBoxComm(ex, "Error showNewBearb Owner :" & owner.Name, False, False)
            ' If showing with the owner fails, the form is shown and hidden at once, so the call
            ' returns without waiting for input.
            Call Me.Show()
            Me.Hide()
        End Try
    End Sub
    ''' <summary>
    ''' This overload does not prefill, so the text boxes and combo text keep whatever the previous
    ''' use left in them.
    ''' </summary>
    Public Sub showNewBearb(ByVal owner As Form, ByVal colUpr As Collection)
        Try
            If Me.Visible = True Then
                Me.Visible = False
                While Me.Visible = True
                    Application.DoEvents()
                End While
            End If
        Catch ex As Exception
        End Try
        Try
            Dim colUprx As New Collection
            Me.colUpr = colUpr
            cboUpr.Items.Clear()
            For Each tmpUpr As String In colUpr
                Try
                    If Not colUprx.Contains(tmpUpr) Then
                        colUprx.Add(tmpUpr, tmpUpr)
                        cboUpr.Items.Add(tmpUpr)
                    End If
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try

        Try
            Me.Show(owner)
            While Me.Visible = True
                Application.DoEvents()
            End While
        Catch ex As Exception
            'falls bein¶hide Formulare die Werte Benötigen (Listen!)
            app.msgBoxComm(ex, "Error showNewBearb Owner :" & owner.Name, False, False)
            Call Me.Show()
            Me.Hide()
        End Try
    End Sub

    Private Sub txtBez_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtBez.KeyDown
        Try
            If e.KeyCode = Keys.Tab Then
                ' Tab would normally move focus; suppressing the key and appending a tab character
                ' lets the description contain tabs.
                e.SuppressKeyPress = True
                txtBez.AppendText(vbTab)
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
