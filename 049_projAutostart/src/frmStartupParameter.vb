' Shows a dialog that collects one startup entry: a program path, a parameter string and two check
' flags. Browse buttons fill the text boxes from file dialogs. Save copies the text boxes and
' check boxes into the public fields, sets ok and closes the form. The Shown handler clears those
' fields each time the form appears, so the caller must read them after the dialog closes and use
' them only when ok is True.
#Region "Imports"

Imports projAutostart.modAutostart
#End Region 'Imports

Friend Class frmStartupParameter
#Region "Private Methods"
    Private Sub btnSave_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles btnSave.Click

        Try
#If CONFIG = "Debug" Then
            cStartup.debugToConsole("frmStartupParameter.btnSave_Click: file=" & txtFile.Text & _
                                                               ", para=" & txtPara.Text & _
                                                               ", check=" & chkCheckRunning.Checked.ToString & _
                                                               ", restart=" & chkRestartOff.Checked.ToString)
#End If
            [file] = txtFile.Text
            para = txtPara.Text
            checkRunning = chkCheckRunning.Checked
            restartOff = chkRestartOff.Checked
            ' ok is set only after all four fields are copied, so a True value means every field
            ' holds the entered input.
            ok = True
            Me.Close()
        Catch exc As Exception
        End Try
    End Sub

    Private Sub frmStartupParameter_Shown(ByVal sender As Object, _
                                          ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            'initialise form fields
            ok = False
            file = ""
            para = ""
            checkRunning = False
            restartOff = False
#If CONFIG = "Debug" Then
            cStartup.debugToConsole("frmStartupParameter_Shown calls")
#End If

        Catch exc As Exception
        End Try
    End Sub
#End Region 'Private Methods

#Region "Public Properties"
    ''' <summary>
    ''' The caller reads these after the form closes; only the Save handler sets ok to True.
    ''' </summary>
    Public ok As Boolean
    Public file As String
    Public para As String
    Public checkRunning As Boolean
    Public restartOff As Boolean
#End Region 'Public Properties

#Region "Public Methods"
    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        ok = False
        file = ""
        para = ""
        checkRunning = False
        restartOff = False

    End Sub
#End Region 'Public Methods

    Private Sub btnCancel_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
#If CONFIG = "Debug" Then
            cStartup.debugToConsole("frmStartupParameter_btnCancel_Click calls")
#End If
            ' Closes without copying the fields, so ok keeps the False value set when the form was
            ' shown.
            Me.Close()
        Catch exc As Exception
        End Try
    End Sub

    Private Sub btnFile_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles btnFile.Click
        Try
            ' Static keeps its value across clicks on this form instance, so only the first browse
            ' starts in the application path; later dialogs get no initial directory here.
            Static shown As Boolean = True
#If CONFIG = "Debug" Then
            cStartup.debugToConsole("frmStartupParameter_btnFile_Click calls")
#End If
            Using fileDlg As New OpenFileDialog
            If shown Then
                fileDlg.InitialDirectory = cStartup.appPath
                shown = False
            End If
            ' Two filter entries, executables and batch files; the first one is selected when the
            ' dialog opens.
            fileDlg.Filter = "*.exe|*.exe|*.bat|*.bat"
            Dim result As DialogResult = fileDlg.ShowDialog
            If result = Windows.Forms.DialogResult.OK Then
                Try
                    txtFile.Text = fileDlg.FileName
                Catch exc As Exception
                End Try
            End If
            End Using

        Catch exc As Exception
        End Try
    End Sub

    Private Sub btnParameter_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles btnParameter.Click
        Try
            Static shown As Boolean = True
#If CONFIG = "Debug" Then
            cStartup.debugToConsole("frmStartupParameter_btnParameter_Click calls")
#End If
            Using fileDlg As New OpenFileDialog
            If shown Then
                fileDlg.InitialDirectory = cStartup.appPath
                shown = False
            End If
            ' Any file type is accepted here, and its full path becomes the parameter text.
            fileDlg.Filter = "*.*|*.*"
            Dim result As DialogResult = fileDlg.ShowDialog
            If result = Windows.Forms.DialogResult.OK Then
                Try
                    txtPara.Text = fileDlg.FileName
                Catch exc As Exception
                End Try
            End If
            End Using

        Catch exc As Exception
        End Try
    End Sub
End Class
