' At start-up and whenever the program is launched again, works out the shared source and
' destination folders sDir and dDir, with each later step overriding the earlier ones: application
' folder, then a "prod" folder, then app.config values, then command-line switches. Each step sits
' in its own Try with an empty Catch, so any failure is discarded and the next step still runs. On
' a repeat launch the existing fListDir window is also raised and refreshed.
Namespace My
Partial Friend Class MyApplication

    ''' <summary>
    ''' Runs for the first launch; passing False leaves the window alone because it is not yet
    ''' shown.
    ''' </summary>
    Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup

        Try
            doCommand(e.CommandLine, False)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A second launch is routed here with that launch's arguments, so the running instance
    ''' re-reads its folders instead of a new one starting.
    ''' </summary>
    Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance

        Try
            doCommand(e.CommandLine, True)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub doCommand(ByVal CommandLine As System.Collections.ObjectModel.ReadOnlyCollection(Of String), ByVal nextInstance As Boolean)

        Dim c As New Collection
        Dim s As String
        Dim i As Int16

        Try
            sDir = My.Application.Info.DirectoryPath
        Catch ex As Exception

        End Try

        Try
            dDir = My.Application.Info.DirectoryPath
            ' Prefers a "prod" folder beside the executable, then one beside its parent. For
            ' example, C:\App\bin falls back to C:\App\prod. If neither exists, dDir stays the
            ' application folder; at a drive root GetParent gives Nothing, and the exception
            ' leaves dDir unchanged.
            If IO.Directory.Exists(dDir & "\prod") Then
                dDir = dDir & "\prod"
            Else
                Dim s1 As String

                s1 = IO.Directory.GetParent(dDir).FullName
                If IO.Directory.Exists(s1 & "\prod") Then
                    dDir = s1 & "\prod"
                End If
            End If
        Catch ex As Exception

        End Try

        ' Config values, when non-empty, replace the defaults set above, and switches read
        ' afterwards replace them in turn.
        Try
            getSource()
        Catch ex As Exception

        End Try

        Try
            getDestination()
        Catch ex As Exception

        End Try

        'Import the command line arguments 
        Try
            If CommandLine.Count > 0 Then
                For i = 0 To CShort(CommandLine.Count - 1)
                    s = CommandLine(i)
                    ' Each argument is its own key, so repeated arguments are kept once.
                    If c.Contains(s) = False Then
                        c.Add(s, s)
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

        Try
            Dim gotIt As Boolean = False

            For i = 1 To CShort(c.Count)

                ' The argument is upper-cased before matching, so "/s=c:\data" becomes the path
                ' "C:\DATA", which still resolves because Windows paths ignore case.
                s = c(i).ToString.ToUpper

                If s.Contains("/SOURCE=") Then
                    s = s.Replace("/SOURCE=", "")
                    s = s.Trim
                    If IO.Directory.Exists(s) Then
                        sDir = s
                        gotIt = True
                    End If
                End If

                If s.Contains("/S=") Then
                    s = s.Replace("/S=", "")
                    s = s.Trim
                    If IO.Directory.Exists(s) Then
                        sDir = s
                        gotIt = True
                    End If
                End If

                ' A bare "S=path" is also taken as the source. This test runs after "/S=" has
                ' already been stripped, so only a path still containing "S=" is affected by it.
                If s.Contains("S=") Then
                    s = s.Replace("S=", "")
                    s = s.Trim
                    If IO.Directory.Exists(s) Then
                        sDir = s
                        gotIt = True
                    End If
                End If

                If s.Contains("/DEST=") Then
                    s = s.Replace("/DEST=", "")
                    s = s.Trim
                    If IO.Directory.Exists(s) Then
                        dDir = s
                    End If
                End If

                If s.Contains("/D=") Then
                    s = s.Replace("/D=", "")
                    s = s.Trim
                    If IO.Directory.Exists(s) Then
                        dDir = s
                    End If
                End If

            Next

            'Check if only one param was passed. This may be the directory
            If c.Count = 1 Then
                ' A lone argument that set no source is tried as a plain source path, keeping its
                ' original case.
                If gotIt = False Then
                    s = c(1).ToString.Trim
                    If IO.Directory.Exists(s) Then
                        sDir = s
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

        Try
            If nextInstance Then
                'Force the form to take focus and be on top
                fListDir.TopMost = True
                fListDir.TopMost = False
                fListDir.BringToFront()
                fListDir.refreshIt()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Function getSource() As String
        Dim s As String = ""

        Try
            Dim setting As String = ""

            Dim kvc As System.Configuration.KeyValueConfigurationElement = Nothing
            Dim config As System.Configuration.Configuration = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None)
            'Try to get the item
            kvc = Nothing
            ' Item returns Nothing when the key is absent from appSettings.
            kvc = config.AppSettings.Settings.Item("SourcePath")

            If kvc Is Nothing Then
                ' Writing an empty "SourcePath" entry into the executable's config file leaves the
                ' key there to be filled in later. An empty value never overrides sDir.
                config.AppSettings.Settings.Add("SourcePath", setting)
                config.Save()

            Else
                If kvc.Value <> "" Then
                    sDir = kvc.Value
                    s = sDir
                End If
            End If

        Catch ex As Exception
            s = ""
        End Try

        Return s
    End Function

    Private Function getDestination() As String
        Dim s As String = ""

        Try

            Dim setting As String = ""

            Dim kvc As System.Configuration.KeyValueConfigurationElement = Nothing
            Dim config As System.Configuration.Configuration = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None)

            kvc = Nothing
            ' Works the same way as getSource, reading "DestinationPath" into dDir.
            kvc = config.AppSettings.Settings.Item("DestinationPath")

            If kvc Is Nothing Then
                config.AppSettings.Settings.Add("DestinationPath", setting)
                config.Save()

            Else
                If kvc.Value <> "" Then
                    dDir = kvc.Value
                    s = dDir
                End If

            End If
        Catch ex As Exception
            s = ""
        End Try

        Return s

    End Function

End Class
End Namespace
