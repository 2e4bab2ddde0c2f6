''' <summary>
''' A reusable dialog that collects a new parameter's ID, name, label and dimension into public
''' fields for its caller. showNewStdPara resets those fields, shows the form to the owner and pumps
''' messages until the form is hidden, so the caller is blocked like a modal dialog. Insert fills
''' the fields and sets ok, while Cancel and Escape clear them. Closing the window only hides it, so
''' the instance survives between calls.
''' </summary>
Friend Class frmNewStdPara
    Public bez As String
    Public idpara As Long
    Public para As String
    Public sDim As String

    Public ok As Boolean

    Private Sub btnInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsert.Click
        Try
            ' If the ID text is not numeric, CLng throws before ok is set, so the form stays open
            ' and the other fields keep their earlier values.
            idpara = CLng(Me.txtIDPara.Text)
            para = txtPara.Text
            bez = txtBez.Text
            ' An empty label falls back to the parameter name, so para "X" with bez "" gives bez
            ' "X".
            If bez = "" Then bez = para
            sDim = txtDim.Text
            ok = True
            Me.Hide()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            idpara = 0
            para = ""
            sDim = ""
            bez = ""
            ok = False
            Me.Hide()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmNewStdPara_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            ' Cancelling the close keeps the instance and its fields alive, so the caller's wait
            ' loop ends and it can still read them.
            e.Cancel = True
            Me.Hide()
        Else
            ' no action
        End If
    End Sub


    Private Sub frmNewStdPara_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        Try
            If e.KeyCode = Keys.Escape Then
                ' Escape cancels only when flagLeaveMenuEsc is positive; otherwise the key is
                ' ignored.
                If flagLeaveMenuEsc > 0 Then
                    Try
                        e.Handled = True
                        idpara = 0
                        para = ""
                        sDim = ""
                        bez = ""
                        ok = False
                        Me.Hide()
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmNewStdPara_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            idpara = 0
            para = ""
            sDim = ""
            bez = ""
            ok = False
        Catch ex As Exception
        End Try
    End Sub

    Public Sub showNewStdPara(ByVal owner As Form)
        Try
            ' alte Anzeige entfernen
            If Me.Visible Then
                Me.Visible = False
                ' Waits until the hide has taken effect before the fields are reset.
                While Me.Visible
                    Application.DoEvents()
                End While
            End If
        Catch ex As Exception
        End Try


        Try
            idpara = 0
            para = ""
            sDim = ""
            bez = ""
            ok = False
        Catch ex As Exception
        End Try

        ' neue Anzeige starten
        Try
            Me.Show(owner)
            ' Returns only once Insert, Cancel, Escape or a close has hidden the form.
            While Me.Visible
                Application.DoEvents()
            End While
            '
            ' now we can read the actual Parameterset
        Catch ex As Exception
            app.msgBoxComm(ex, "Error showNewStdPara Owner :" & owner.Name, False, False)
            Me.Show()
            Me.Close()
        End Try

    End Sub
End Class
