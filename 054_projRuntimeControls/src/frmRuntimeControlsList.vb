''' <summary>
''' Shows the tables of a DataSet in one grid so they can be viewed and edited. showList must run
''' first: it stores the DataSet, settings name and controller, binds the CtrlSetting table and
''' opens the form modally. The three menu handlers then switch the grid among the CtrlSetting,
''' CtrlSettingBase and FktButton tables of that same DataSet. Save pushes the grid's state and asks
''' the stored controller to persist it. A user close only hides the form, so the instance and its
''' data stay alive for the next call.
''' </summary>
Friend Class frmRuntimeControlsList
    Dim ds As DataSet
    Dim settingName As String
    Dim type As Integer
    Dim cCtrl As clsHandleRuntimeControls
    Private Sub frmRuntimeControlsList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            ' Cancelling keeps the form from being disposed, and hiding it ends the modal
            ' ShowDialog call.
            e.Cancel = True
            Me.Visible = False
        Else
        End If

    End Sub
    Public Sub showList(ByVal dsw As DataSet, ByVal settingsName As String, ByVal Ctrl As clsHandleRuntimeControls)
        Try
            cCtrl = Ctrl
            ds = dsw
            type = 0
            settingName = settingsName

            ' If the table is missing or ds is Nothing, the error is swallowed and the dialog
            ' still opens.
            grid.DataSource = ds.Tables("CtrlSetting").DefaultView

        Catch ex As Exception
        End Try
        Try
            Me.ShowDialog()
        Catch ex As Exception
        End Try

    End Sub
    Private Sub mnuEnde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnde.Click
        Try
            Visible = False
        Catch ex As Exception

        End Try
    End Sub
    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        Try
            ' Both grid calls run before cCtrl.save so that the save sees the grid's latest edits.
            grid.Update()
            grid.UpdateData()
            cCtrl.save()

        Catch ex As Exception
            ' Only save failures are reported; the other handlers ignore their errors.
            cBuild.msgBoxComm(ex)

        End Try
    End Sub

    Private Sub mnuCtrlData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCtrlData.Click
        Try
            type = 0
            grid.DataSource = ds.Tables("CtrlSetting").DefaultView
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuBaseData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBaseData.Click
        Try
            type = 0

            grid.DataSource = ds.Tables("CtrlSettingBase").DefaultView
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuFktButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFktButton.Click
        Try
            type = 0
            grid.DataSource = ds.Tables("FktButton").DefaultView
        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmRuntimeControlsList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            If e.KeyCode = Keys.Escape Then
                ' Goes through FormClosing, so the form is only hidden.
                Me.Close()
                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
