Imports ProjNetMain
''' <summary>
''' Copies or moves the records of the shown BDA database (setSource) into another mdb through
''' modExport.DBCopyMove, optionally only those of a date range. Closing only hides the form; the
''' callers wait until it is hidden.
''' </summary>
Friend Class frmExport
    Private WithEvents fRes As clsFormRes
    ''' <summary>Set by the stop button or by hiding the form; DBCopyMove checks it every 101 records.</summary>
    Friend stopExport As Boolean

    Private Sub frmExport_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Try
            fRes = New clsFormRes(Me, Me.Name, "BDA", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Source database; the destination is proposed in the folder Export below appPath.</summary>
    Friend Sub setSource(ByVal path As String)
        txtSource.Text = path
        If txtDest.Text = "" Then txtDest.Text = appPath & "\Export\ProductionLog_" & Format(Now, "yyyyMMdd") & ".mdb"
        stopExport = False
        pBar.Visible = False
    End Sub

    Friend Sub doEvents()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Try
            stopExport = False
            flagDuration = chkDuration.Checked
            durStart = dtpStart.Value.Date
            durEnd = dtpEnd.Value.Date
            Dim dir As String = System.IO.Path.GetDirectoryName(txtDest.Text.Replace("\", "/"))
            If dir <> "" AndAlso Not System.IO.Directory.Exists(dir) Then System.IO.Directory.CreateDirectory(dir)
            ' 1 copies, 2 copies and deletes the copied source records.
            DBCopyMove(txtSource.Text, "", txtDest.Text, If(optMove.Checked, 2, 1))
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub btnDest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDest.Click
        Using dlg As New System.Windows.Forms.SaveFileDialog()
            dlg.Filter = "Access (*.mdb)|*.mdb"
            dlg.FileName = txtDest.Text
            If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then txtDest.Text = dlg.FileName
        End Using
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' While an export runs the button stops it; otherwise it closes the form.
        If exportActive Then
            stopExport = True
        Else
            Me.Hide()
        End If
    End Sub

    Private Sub frmExport_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        stopExport = True
        If e.CloseReason = CloseReason.UserClosing Then
            Me.Hide()
            e.Cancel = True
        End If
    End Sub

    Private Sub chkDuration_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkDuration.CheckedChanged
        dtpStart.Enabled = chkDuration.Checked
        dtpEnd.Enabled = chkDuration.Checked
    End Sub
End Class
