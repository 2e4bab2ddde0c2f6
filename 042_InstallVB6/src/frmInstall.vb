' Sets up and runs an installer form: on load it makes sure the process is elevated, then finds
' the application, system, Windows and server folders and decides whether installing is possible.
' getInstallValues fills the shared path variables (appPath, systemPath, winpath, appPathExe) and
' the progress bar range that later install work uses. The form stores itself in fInstall, and
' inst is the entry point for posting progress lines while install runs. Almost every step catches
' and ignores its exceptions, so the form keeps going with whatever values were already set.
Imports System.IO

Friend Class frmInstall
    Private Sub frmInstall_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' restartAdmin starts the elevated copy with /Admin.
            If Command().ToUpper.Contains("/ADMIN") Then startAdmin = True
        Catch ex As Exception

        End Try
        Try
            ' A copy started with /Admin never restarts again, which prevents an endless relaunch
            ' loop; it only warns if it is still not elevated.
            If startAdmin Then
                If isAdmin() = False Then
                    MsgBox("Please run this Application as Administrator!", vbSystemModal)
                End If
            Else
                If isAdmin() = False Then
                    ' End stops this non-elevated process right after restartAdmin, so only the
                    ' relaunched copy carries on.
                    Call restartAdmin()
                    End
                End If

            End If
        Catch ex As Exception

        End Try
        Try
            pb.Visible = False
            fInstall = Me
            lblInstall.Text = ""
            btnEnd.Visible = False
            btnInstall.Visible = False
            Call getInstallValues()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInstall.Click
        Try
            If isAdmin() = False Then
                MsgBox("Please run this Application as Administrator!", vbSystemModal)
                Exit Sub
            End If

        Catch ex As Exception

        End Try
        Try
            lst.Items.Clear()
            pb.Visible = True
            lblInstall.Text = ""
            lblInstall.ForeColor = SystemColors.ControlText
            lst.BackColor = SystemColors.Window

            ' hasError is cleared before install and read once it returns to choose the red or
            ' green result colours.
            hasError = False
            Call install()
            pb.Visible = False
            lblInstall.Text = "Installation End ! Please close Application! "
            btnInstall.Visible = False
            If hasError Then
                btnEnd.ImageKey = "Exit"
                lblInstall.ForeColor = Color.Red
                lst.BackColor = Color.LightSalmon
            Else
                btnEnd.ImageKey = "Ok"
                lblInstall.ForeColor = Color.Green
                lst.BackColor = Color.LightGreen
            End If
            btnEnd.Visible = True

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Each call advances the bar by one step until Maximum is reached. Lines starting with "OK" go
    ''' to the bottom and all other lines go to the top, so problems are seen first. The Refresh
    ''' calls repaint at once because install runs synchronously on the UI thread.
    ''' </summary>
    Friend Sub inst(ByVal Text As String)
        Try
            lblInstall.Text = Text
            If pb.Maximum > pb.Value Then
                pb.Value = pb.Value + 1
            End If
            If Text.StartsWith("OK") Then
                lst.Items.Add(Text)
            Else
                lst.Items.Insert(0, Text)
            End If

            lst.Refresh()
            pb.Refresh()
            lblInstall.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Sub getInstallValues()
        Try
            getSystemType(vtw, vxm)
        Catch ex As Exception

        End Try
        Try

            btnEnd.Visible = False
            btnInstall.Visible = False
            ' Minimum and Value start at 1; Maximum is replaced below by the file count when there
            ' are files.
            pb.Minimum = 1
            pb.Value = 1
            pb.Maximum = 100

            appPath = My.Application.Info.DirectoryPath
            systemPath = System.Environment.GetFolderPath(Environment.SpecialFolder.System)
            appPathExe = My.Application.Info.DirectoryPath
        Catch ex As Exception

        End Try
        ' Searches for a "Server" folder one and then two levels above the exe folder. For
        ' example, from C:\A\B\C it checks C:\A\B\Server and then C:\A\Server, and falls back to
        ' "" if neither exists.
        Try
            appPathExe = Directory.GetParent(appPathExe).FullName
            If Directory.Exists(appPathExe & "\" & "Server") Then
                Exit Try

            End If
            appPathExe = Directory.GetParent(appPathExe).FullName
            If Not Directory.Exists(appPathExe & "\" & "Server") Then
                appPathExe = ""
            End If

        Catch ex As Exception
            appPathExe = ""

        End Try

        Try
            ' Removes "\System32" (9 characters), so C:\Windows\System32 gives winpath C:\Windows
            ' and systemPath C:\Windows\SysWOW64. If SysWOW64 does not exist, systemPath goes back
            ' to System32. If the path does not end in System32, winpath is left unset.
            If systemPath.ToUpper.EndsWith("\SYSTEM32") Then
                systemPath = systemPath.Substring(0, systemPath.Length - 9)
                winpath = systemPath
                systemPath = systemPath & "\SysWOW64"
                If Not Directory.Exists(systemPath) Then
                    systemPath = System.Environment.GetFolderPath(Environment.SpecialFolder.System)
                End If
            End If

        Catch ex As Exception

        End Try
        Try
            ' When run from inside the DLL folder, the four characters "\DLL" are removed so
            ' appPath points to its parent.
            If appPath.ToUpper.EndsWith("\DLL") Then
                appPath = appPath.Substring(0, appPath.Length - 4)

            End If
        Catch ex As Exception

        End Try
        Try
            Dim strCabFile As String = appPath & "\" & "PreInstallation.cab"
            ' If the cab is present, dll\vb6 is created so the folder checks below pass even
            ' before any files exist.
            If File.Exists(strCabFile) Then
                Try
                    strCabFile = appPath & "\dll"
                    If Not Directory.Exists(strCabFile) Then
                        Directory.CreateDirectory(strCabFile)
                    End If
                    strCabFile = strCabFile & "\vb6"
                    If Not Directory.Exists(strCabFile) Then
                        Directory.CreateDirectory(strCabFile)
                    End If

                    Exit Try

                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception

        End Try

        lblInstall.Text = ""
        If vtw <> 0 Then lblInstall.Text = lblInstall.Text & "TwinCat Version: " & vtw & vbCrLf
        If vxm <> 0 Then lblInstall.Text = lblInstall.Text & "XMLDataSvr Version: " & vxm & vbCrLf


        lblInstall.Text = lblInstall.Text & "AppPath: " & appPath & vbCrLf
        lblInstall.Text = lblInstall.Text & "SystemPath: " & systemPath & vbCrLf
        If appPathExe <> "" Then lblInstall.Text = lblInstall.Text & "ExePath: " & appPathExe & vbCrLf

        ' Install stays hidden unless both appPath\DLL and appPath\DLL\VB6 exist.
        If Not Directory.Exists(appPath & "\DLL") Then
            lblInstall.Text = "Installationpath not found! " & appPath & "\DLL"
            btnInstall.Visible = False
            btnEnd.ImageKey = ("Exit")
            btnEnd.Visible = True
        Else
            If Not Directory.Exists(appPath & "\DLL\VB6") Then
                lblInstall.Text = "Installationpath not found! " & appPath & "\DLL\VB6"
                btnInstall.Visible = False
                btnEnd.ImageKey = ("Exit")
                btnEnd.Visible = True
            Else
                btnInstall.Visible = True
                btnEnd.Visible = False

                Dim strCabFile As String = appPath & "\" & "PreInstallation.cab"

                Dim fols() As String
                ' With no files, install is only offered if the cab exists, and the bar keeps 100
                ' steps. Otherwise Maximum equals the file count, so each inst call moves it by
                ' one file, for example 40 files gives 40 steps.
                fols = Directory.GetFiles(appPath & "\dll\vb6", "*.*")
                If fols.Count = 0 Then
                    If File.Exists(strCabFile) Then
                        lblInstall.Text = lblInstall.Text & "Install PreInstallation.cab... " & vbCrLf
                    Else
                        lblInstall.Text = lblInstall.Text & "No Files to install... " & vbCrLf
                        btnInstall.Visible = False
                        btnEnd.ImageKey = ("Exit")
                        btnEnd.Visible = True
                    End If
                    pb.Maximum = 100
                Else

                    If File.Exists(strCabFile) Then
                        lblInstall.Text = lblInstall.Text & "Install PreInstallation.cab... " & vbCrLf
                    End If

                    lblInstall.Text = lblInstall.Text & fols.Count & " Files to install... " & vbCrLf
                    pb.Maximum = fols.Count
                End If
            End If

        End If
        ' Even with valid folders, a non-elevated process only gets the exit button and a restart
        ' hint.
        If isAdmin() = False Then
            btnInstall.Visible = False
            btnEnd.ImageKey = ("Exit")
            btnEnd.Visible = True
            lblInstall.Text = lblInstall.Text & "Please close this Application and restart as Administrator!" & vbCrLf
        End If

    End Sub


    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Try
            Me.Close()
        Catch ex As Exception

        End Try


    End Sub

    Private Sub StopSystemToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StopSystemToolStripMenuItem.Click
        Try
            Dim test As Boolean
            test = True
            ' stopSystem is always called with True from this menu item.
            Call stopSystem(test)

        Catch ex As Exception

        End Try

    End Sub
End Class
