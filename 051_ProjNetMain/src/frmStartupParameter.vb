''' <summary>
''' Dialog that collects a program path, a parameter string and a check-running flag, and returns
''' them through public fields. The caller should read ok after the form closes: it becomes True
''' only when Save is pressed, and Save copies the text boxes and checkbox into file, para and
''' checkRunning. The constructor and every Shown event reset all four fields, so a reused instance
''' never reports values from an earlier showing.
''' </summary>
Friend Class frmStartupParameter
    Public ok As Boolean
    Public file As String
    Public para As String
    Public checkRunning As Boolean

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            file = txtFile.Text
            para = txtPara.Text
            checkRunning = chkCheckRunning.Checked
            ok = True
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmStartupParameter_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            ok = False
            file = ""
            para = ""
            checkRunning = False
        Catch ex As Exception
        End Try
    End Sub
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        ok = False
        file = ""
        para = ""
        checkRunning = False
    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFile.Click
        Try
            ' Static holds per form instance, so only the first browse starts in appPath; later
            ' dialogs are new objects that leave InitialDirectory unset.
            Static first As Boolean = True
            Using dlg As New OpenFileDialog
            If first = True Then
                dlg.InitialDirectory = appPath
                first = False
            End If
            ' Filter entries pair a display label with a pattern, giving two choices with exe
            ' files listed first.
            dlg.Filter = "*.exe|*.exe|*.bat|*.bat"
            Dim res As DialogResult = dlg.ShowDialog
            If res = Windows.Forms.DialogResult.OK Then
                Try
                    txtFile.Text = dlg.FileName
                Catch ex As Exception


                End Try
            End If
            End Using
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnParameter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnParameter.Click
        Try
            Static first As Boolean = True
            Using dlg As New OpenFileDialog
            If first = True Then
                dlg.InitialDirectory = appPath
                first = False
            End If

            ' Any file may be picked, and its full path becomes the parameter text.
            dlg.Filter = "*.*|*.*"

            Dim res As DialogResult = dlg.ShowDialog
            If res = Windows.Forms.DialogResult.OK Then
                Try
                    txtPara.Text = dlg.FileName
                Catch ex As Exception


                End Try
            End If
            End Using
        Catch ex As Exception

        End Try
    End Sub
End Class
