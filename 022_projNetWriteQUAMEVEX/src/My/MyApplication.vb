' Runs the same command-line parsing when the application starts and whenever another launch is
' forwarded to it. Both startup handlers pass their arguments to doCommand. doCommand first resets
' the shared startAdmin flag. It then collects the distinct arguments and sets the flag if any of
' them contains "/ADMIN", in any letter case.
Namespace My
    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, _
            ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) _
            Handles Me.Startup
            Try
                ' Any exception is swallowed, so a bad command line does not stop startup.
                doCommand(CommandLine:=e.CommandLine, nextInstance:=False)
            Catch ex As Exception

            End Try
        End Sub

        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            Try
                ' A later launch goes through the same parsing, so its arguments reset and
                ' recompute startAdmin.
                doCommand(CommandLine:=e.CommandLine, nextInstance:=True)
            Catch ex As Exception

            End Try
        End Sub
        Private Sub doCommand(ByVal CommandLine As System.Collections.ObjectModel.ReadOnlyCollection(Of String), ByVal nextInstance As Boolean)
            Dim items As Collection
            Dim targetFilename As String
            Dim idx As Int16
            items = New Collection
            ' start with default value
            startAdmin = False
            Try
                If CommandLine.Count > 0 Then
                    For idx = 0 To CommandLine.Count - 1
                        targetFilename = CommandLine.Item(idx)
                        ' The argument text is also the key, so repeated strings are kept once;
                        ' for example "a", "a", "b" gives two items.
                        If items.Contains(targetFilename) = False Then items.Add(targetFilename, targetFilename)
                    Next idx
                End If
            Catch ex As Exception

            End Try
            Try
                Dim sw1 As Boolean = False
                ' Microsoft.VisualBasic.Collection is 1-based, hence the loop from 1 to Count.
                For idx = 1 To items.Count
                    targetFilename = items.Item(idx).ToString.ToUpper
                    ' This is a substring test on the uppercased text, so both "/admin" and
                    ' "x/ADMINy" set the flag.
                    If targetFilename.Contains("/ADMIN") Then
                        ' run as Administrator
                        startAdmin = True ' toggler
                    End If
                    If targetFilename.Contains("/S") Then
                        ' Every "/S" occurrence is removed; for example "/S FILE.EV" becomes
                        ' "FILE.EV" after trimming.
                        targetFilename = targetFilename.Replace("/S", "")
                        targetFilename = targetFilename.Trim
                    End If
                    If targetFilename.Contains("/E") Then
                        targetFilename = targetFilename.Replace("/E", "")
                        targetFilename = targetFilename.Trim
                    End If
                    ' The value was uppercased above, so it is lowercased again to compare against
                    ' ".ev".
                    If targetFilename.ToLower.EndsWith(".ev") Then
                    End If
                Next idx
                If items.Count = 0 Then
                Else
                End If
            Catch ex As Exception

            End Try
        End Sub
    End Class

End Namespace
