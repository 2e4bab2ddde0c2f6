' Parses the command-line arguments from the first launch and from any later launch that passes
' its arguments to this running instance. Both startup handlers call the same routine. That
' routine resets the shared configFile and startAdmin settings, drops repeated arguments and scans
' the remaining ones for switches.
Namespace My
Partial Class MyApplication
    Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
        Try
            doCommand(CommandLine:=e.CommandLine, nextInstance:=False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
        Try
            doCommand(CommandLine:=e.CommandLine, nextInstance:=True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Arguments are first copied into a keyed Collection, so an argument repeated on the command
    ''' line is kept only once. Each kept argument is then upper-cased and inspected. An error in
    ''' either stage is swallowed, and whatever settings were reached before it stay in place.
    ''' </summary>
    Private Sub doCommand(CommandLine As Collections.ObjectModel.ReadOnlyCollection(Of String), nextInstance As Boolean)
        Dim c As New Collection
        Dim cmd As String
        Dim I As Short

        ' These are reset on every call, so a later instance's arguments replace the earlier
        ' settings instead of adding to them.
        configFile = ""
        startAdmin = False

        'put files in collection
        Try

            If CommandLine.Count > 0 Then
                For I = 0 To CommandLine.Count - 1
                    cmd = CommandLine(I)
                    If c.Contains(cmd) = False Then
                        c.Add(cmd, cmd)
                    End If
                Next
            End If


        Catch ex As Exception
        End Try
        Try
            Dim b As Boolean = False
            ' Collection indices start at 1, hence the loop bounds.
            For I = 1 To c.Count
                cmd = c(I).ToString.ToUpper

                ' This is a substring test on upper-cased text, so /admin or /Admin anywhere in an
                ' argument turns on startAdmin.
                If cmd.Contains("/ADMIN") Then
                    startAdmin = True
                End If

                ' The switch is stripped along with surrounding blanks, for example "/s
                ' c:\data\a.ev" becomes "C:\DATA\A.EV". Any other /S in the text is removed too.
                If cmd.Contains("/S") Then
                    cmd = cmd.Replace("/S", "")
                    cmd = cmd.Trim()
                End If

                If cmd.Contains("/E") Then
                    cmd = cmd.Replace("/E", "")
                    cmd = cmd.Trim()
                End If


                ' cmd is upper-case at this point, so it is lowered again before the extension is
                ' tested.
                If cmd.ToLower.EndsWith(".ev") Then

                End If
            Next
            If c.Count = 0 Then
            Else
            End If
        Catch ex As Exception

        End Try


    End Sub

End Class
End Namespace
