' Makes sure the program runs as an administrator. isAdmin checks the current Windows identity for
' the built-in Administrators role, and restartAdmin starts an elevated copy when that role is
' missing.
Imports TwinCAT.Ads
Imports System.Security.Principal

Module modPublic
    Friend startAdmin As Boolean
    Friend appPath As String = System.Windows.Forms.Application.StartupPath
#Region "Administrator Rechte Anfordern und Fremdprogramm starten"

    Friend Function isAdmin() As Boolean
        Dim bRet As Boolean = False
        Try
            Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent()
            Dim principal As WindowsPrincipal = New WindowsPrincipal(identity)
            Dim bIsAdmin As Boolean = principal.IsInRole(WindowsBuiltInRole.Administrator)
            bRet = bIsAdmin
        Catch ex As Exception

        End Try
        Try

            ' End runs whether or not the elevated start succeeded, so isAdmin only returns True.
            If Not bRet Then
                restartAdmin()
                End
            End If
        Catch ex As Exception

        End Try
        Return bRet
    End Function

    Private Sub restartAdmin()
        Dim psi As ProcessStartInfo = New ProcessStartInfo()
        psi.UseShellExecute = True
        psi.WorkingDirectory = Environment.CurrentDirectory
        psi.FileName = Application.ExecutablePath
        psi.Arguments = "/Admin"
        ' The runas verb makes Windows ask for elevation.
        psi.Verb = "runas"

        Try
            Process.Start(psi)
        Catch
            Return
        End Try

        Application.Exit()
    End Sub

#End Region

End Module
