''' <summary>
''' Mirrors the startup settings held by cStartUp: the constructor loads the list and three
''' checkboxes from it, and the menu handlers pass lstStartup to cStartUp to add, insert, delete or
''' move entries. Save copies the checkbox states back into cStartUp before calling save. Run does
''' the same, then runs the startups and refills the list. Each handler wraps its work in a Try
''' block with an empty Catch, so failures show no message.
''' </summary>
Class frmStartup

    Private Sub mnuSave_Click(sender As Object, e As EventArgs) Handles mnuSave.Click
        Try
            cStartUp.autoinstall = chkAutoinstall.Checked
            cStartUp.compressProgMdb = chkRepairProg.Checked
            cStartUp.active = chkActive.Checked

            ' All three flags are assigned before save, so the stored values match the checkboxes
            ' together.
            cStartUp.save()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Try
            cStartUp.fillLst(Me.lstStartup)
        Catch ex As Exception

        End Try

        ' Each setting loads in its own Try, so if one read throws, the remaining checkboxes still
        ' get their values.
        Try
            Me.chkAutoinstall.Checked = cStartUp.autoinstall
        Catch ex As Exception

        End Try

        Try
            Me.chkRepairProg.Checked = cStartUp.compressProgMdb
        Catch ex As Exception

        End Try

        Try
            Me.chkActive.Checked = cStartUp.active
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuAddStartup_Click(sender As Object, e As EventArgs) Handles mnuAddStartup.Click
        Try
            cStartUp.addStartup(Me.lstStartup)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The popup Add does the same as the main menu Add.
    ''' </summary>
    Private Sub mnuPopUpAddStartup_Click(sender As Object, e As EventArgs) Handles mnuPopUpAddStartup.Click
        Try
            cStartUp.addStartup(Me.lstStartup)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpInsertStartup_Click(sender As Object, e As EventArgs) Handles mnuPopUpInsertStartup.Click
        Try
            cStartUp.insStartup(Me.lstStartup)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpDeleteStartup_Click(sender As Object, e As EventArgs) Handles mnuPopUpDeleteStartup.Click
        Try
            cStartUp.delStartup(Me.lstStartup)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuPopUpMoveStartup_Click(sender As Object, e As EventArgs) Handles mnuPopUpMoveStartup.Click
        Try
            cStartUp.moveStartup(Me.lstStartup)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuRunStartup_Click(sender As Object, e As EventArgs) Handles mnuRunStartup.Click
        Try
            ' save current settings
            cStartUp.autoinstall = chkAutoinstall.Checked
            cStartUp.compressProgMdb = chkRepairProg.Checked
            cStartUp.active = chkActive.Checked

            ' Saving first means the stored settings match the checkboxes before the startups run.
            cStartUp.save()
            ' now run startups
            cStartUp.runStartup()
            ' The list is reloaded from cStartUp afterwards, so it shows the state after the run.
            cStartUp.fillLst(Me.lstStartup)
        Catch ex As Exception

        End Try
    End Sub

End Class
