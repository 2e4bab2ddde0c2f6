' Handles the command line on first launch and whenever a later launch hands its arguments to the
' running instance, with both paths calling doCommand and discarding any exception. doCommand
' first picks a default output folder for projAutostart.dDir, then removes duplicate arguments and
' applies them in order, setting projAutostart.sDir and dDir from switches. A "/E" switch runs
' projAutostart.exportEvents. An argument ending in ".ev" is stored as sDir, and on a later launch
' it is also imported through projAutostart.fListErrors.
Option Explicit On

Imports System.Collections.ObjectModel

Namespace My
    Partial Friend Class MyApplication
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Try
                doCommand(e.CommandLine, False)
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' A second launch passes its arguments here, so a ".ev" path is imported into the open
        ''' window and "/E" does not end the running process.
        ''' </summary>
        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            Try
                doCommand(e.CommandLine, True)

            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' nextInstance decides two things: whether "/E" ends the process after exporting, and
        ''' whether a ".ev" file is imported right away.
        ''' </summary>
        Private Sub doCommand(ByVal CommandLine As ReadOnlyCollection(Of String), ByVal nextInstance As Boolean)
            Dim cmdLine As New Collection
            Dim S As String
            Dim i As Short
            Dim q As Short

            Try
            Catch ex As Exception

            End Try

            Try
                projAutostart.dDir = My.Application.Info.DirectoryPath
                ' The default dDir is a "prod" folder next to the executable, or else a "prod"
                ' folder in its parent. For example, from C:\App\bin it checks C:\App\bin\prod and
                ' then C:\App\prod. If neither exists, dDir stays the executable's own folder.
                If IO.Directory.Exists(projAutostart.dDir & "\prod") Then
                    projAutostart.dDir = projAutostart.dDir & "\prod"
                Else
                    S = IO.Directory.GetParent(projAutostart.dDir).FullName
                    If IO.Directory.Exists(S & "\prod") Then
                        projAutostart.dDir = S & "\prod"
                    End If
                End If
            Catch ex As Exception

            End Try

            Try
                If CommandLine.Count > 0 Then
                    For i = 0 To CommandLine.Count - 1
                        S = CommandLine.Item(i)
                        ' Each argument is also used as its own Collection key, so a repeated
                        ' argument is skipped rather than raising a duplicate-key error.
                        If Not cmdLine.Contains(S) Then cmdLine.Add(S, S)
                    Next
                End If
            Catch ex As Exception

            End Try
            Try
                Dim searchDir As Boolean = False
                ' Microsoft.VisualBasic.Collection is 1-based, so the loop runs from 1 to Count.
                For q = 1 To cmdLine.Count
                    ' Each check below works on the text left after the earlier checks removed
                    ' their prefixes. For example, "/d=c:\out" becomes "/D=C:\OUT", then "C:\OUT",
                    ' which becomes dDir if that folder exists.
                    S = cmdLine.Item(q).ToString.ToUpper
                    If S.Contains("/SOURCE=") Then

                        S = S.Replace("/SOURCE=", "")
                        S = S.Trim
                        If IO.Directory.Exists(S) Then
                            projAutostart.sDir = S
                            searchDir = True
                        End If
                    End If
                    If S.Contains("/S=") Then
                        S = S.Replace("/S=", "")
                        S = S.Trim
                        If IO.Directory.Exists(S) Then
                            projAutostart.sDir = S
                            searchDir = True
                        End If
                    End If
                    ' This test also matches any remaining text that contains "S=", so it can take
                    ' a path that the two checks above did not match.
                    If S.Contains("S=") Then
                        S = S.Replace("S=", "")
                        S = S.Trim
                        If IO.Directory.Exists(S) Then
                            projAutostart.sDir = S
                            searchDir = True
                        End If
                    End If
                    If S.Contains("/DEST=") Then
                        S = S.Replace("/DEST=", "")
                        S = S.Trim
                        If IO.Directory.Exists(S) Then
                            projAutostart.dDir = S
                        End If
                    End If
                    If S.Contains("/D=") Then
                        S = S.Replace("/D=", "")
                        S = S.Trim
                        If IO.Directory.Exists(S) Then
                            projAutostart.dDir = S
                        End If
                    End If
                    ' "/E" exports at once. On the first launch, End then stops the whole
                    ' application before the main form is used.
                    If S.Contains("/E") Then
                        S = S.Replace("/E", "")
                        S = S.Trim
                        projAutostart.exportEvents()
                        If nextInstance = False Then

                            End
                        End If

                    End If
                    ' S is already uppercased, so it is lowered only for this comparison. sDir
                    ' still receives the uppercased path.
                    If S.ToLower.EndsWith(".ev") Then
                        projAutostart.sDir = S

                        If nextInstance Then
                            Try
                                projAutostart.fListErrors.importEV(projAutostart.sDir)
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                Next

            Catch ex As Exception

            End Try

        End Sub

    End Class
End Namespace
