' Handles the application's lifecycle events. On the first start it finds the program directory,
' creates the connection builder cBuild and the BDA object cBda, turns command-line switches into
' shared flags, and runs the matching BDA actions. Arguments from later launches arrive in
' StartupNextInstance and drive the same cBda object. Unhandled exceptions go to msgboxEx. Startup
' depends on order: appPath and cBuild are set first, then the flags are reset and read, and only
' then do the actions run, unless "/Stop" ends startup first.
Imports System.IO

Namespace My

    Partial Friend Class MyApplication

#Region "Startup/Shutdown/UnhandledException"


        ''' <summary>
        ''' Startup reads the deduplicated argument list twice. The first pass only sets flags. The
        ''' second pass shows the splash and runs the BDA actions for each argument.
        ''' </summary>
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup

            ' A 1-based VB Collection keyed by the argument text, so repeated arguments are kept
            ' only once.
            Dim argList As New Collection
            Dim argStr As String
            Dim argInt As Integer

            ' A failure in initException is swallowed, so startup still goes on.
            Try
                initException()
            Catch ex As Exception
            End Try

            Try
                appPath = My.Application.Info.DirectoryPath

                Dim tmpPath As String

                ' Example: for a program directory Root\Bin, GetFileName gives "Bin". The
                ' Substring drops "Bin" and the backslash, leaving Root. That parent becomes
                ' appPath only if Root\System exists.
                tmpPath = System.IO.Path.GetFileName(appPath)
                If tmpPath.Length > 0 Then
                    tmpPath = appPath.Substring(0, appPath.Length - tmpPath.Length - 1)

                    If Directory.Exists(tmpPath & "\System") Then
                        appPath = tmpPath
                    End If
                End If
                cBuild = New ProjNetMain.clsConnBuilder(appPath, "")
                ' appPath is read back from the builder, so the value it settles on is the one
                ' used from here on.
                appPath = cBuild.appPath

                cBda = New projNetBDA.clsNetBDA

            Catch ex As Exception
                ' After this message startup goes on, and cBda may still be Nothing. The action
                ' loop below checks it again for that reason.
                MsgBox(ex.ToString)
            End Try


            If e.CommandLine.Count > 0 Then
                For argInt = 0 To e.CommandLine.Count - 1
                    argStr = e.CommandLine(argInt)
                    ' Collection.Add throws on a duplicate key, so the key is checked first.
                    If Not argList.Contains(argStr) Then
                        argList.Add(argStr, argStr)
                    End If

                Next
            Else
                ' With no arguments, "/App" is added so the action loop still runs once. Flags
                ' set below also make that start silent, so no splash is shown.
                argList.Add("/App")
            End If

            Try
                flagApp = False
                flagSilent = False
                flagEnde = False
                flagNoLoad = False
                ' With no arguments the start counts as a silent application start, which matches
                ' the "/App" entry added above.
                If e.CommandLine.Count = 0 Then
                    flagSilent = True
                    flagApp = True
                End If
            Catch ex As Exception
            End Try

            Try
                ' Switches are found with Contains, not exact matching. Any argument that includes
                ' the text counts, so "/SilentMode" also sets flagSilent.
                For argInt = 1 To argList.Count
                    argStr = argList(argInt).ToString

                    If argStr.Contains("/Silent") Then
                        flagSilent = True
                    End If

                    If argStr.Contains("/Ende") Then
                        flagEnde = True
                    End If

                    If argStr.Contains("/App") Then
                        flagApp = True
                    End If

                    If argStr.Contains("/Machine") Then
                        flagApp = True
                    End If

                    If argStr.Contains("/NoLoad") Then
                        flagNoLoad = True
                    End If

                    Try
                        ' "/Stop" stops the program and leaves Startup before any BDA action runs.
                        ' Arguments after it are never read. An exception during this check also
                        ' stops.
                        If argStr.Contains("/Stop") Then
                            flagStop = True

                            stopMe()
                            Exit Sub
                        End If
                    Catch ex As Exception
                        stopMe()
                        Exit Sub
                    End Try

                Next

            Catch ex As Exception
            End Try
            Try
                flagMaschdat = False

                ' For each argument the splash is shown again unless the start is silent. The
                ' action checks are separate Ifs, so one argument can start more than one action.
                For argInt = 1 To argList.Count

                    argStr = argList(argInt).ToString

                    Try

                        If Not flagSilent Then
                            cBuild.showSplash("Init BDA")
                        End If

                        If cBda Is Nothing Then
                            cBda = New projNetBDA.clsNetBDA

                        End If
                    Catch ex As Exception
                        cBuild.msgBoxComm(ex)
                    End Try


                    If argStr.Contains("/showBDA") Then
                        cBda.showBDA()

                        cBda.maximizeBDA()
                    End If
                    If argStr.Contains("/showWartung") Then
                        cBda.showWartung()

                        cBda.maximizeWartung()
                    End If

                    If argStr.Contains("/getUserReason") Then
                        cBda.getUserReason()
                    End If

                    If argStr.Contains("/editUserReason") Then
                        cBda.editUserReason()
                    End If

                    If argStr.Contains("/PauseStart") Then
                        cBda.PauseStart()
                    End If


                    If argStr.Contains("/PauseStop") Then
                        cBda.PauseStop()
                    End If

                Next

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Only the silent and end flags are reset here. flagApp and flagNoLoad keep their values
        ''' from the first start.
        ''' </summary>
        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            Dim argStr As String
            Dim argInt As Integer

            Try
                flagSilent = False
                flagEnde = False

                If e.CommandLine.Count > 0 Then
                    For argInt = 0 To e.CommandLine.Count - 1
                        argStr = e.CommandLine(argInt)

                        If argStr.Contains("/Silent") Then
                            flagSilent = True
                        End If

                        If argStr.Contains("/Ende") Then
                            flagEnde = True
                        End If

                        ' "/Stop" ends at once, and the rest of the arguments are ignored.
                        Try
                            If argStr.Contains("/Stop") Then
                                stopMe()
                                Exit Sub
                            End If
                        Catch ex As Exception
                            stopMe()
                            Exit Sub
                        End Try


                        ' Unlike Startup, the actions form an Else chain, so each argument starts
                        ' at most one action. An argument that matches none of them, "/Silent" and
                        ' "/Ende" included, falls through to the final branch, which shows the BDA
                        ' window.
                        If argStr.Contains("/showBDA") Then
                            cBda.showBDA()

                            cBda.maximizeBDA()
                            e.BringToForeground = True
                        Else
                            If argStr.Contains("/showWartung") Then
                                cBda.showWartung()

                                cBda.maximizeWartung()
                                e.BringToForeground = True
                            Else

                                If argStr.Contains("/getUserReason") Then
                                    cBda.getUserReason()
                                    e.BringToForeground = True
                                Else
                                    If argStr.Contains("/editUserReason") Then
                                        cBda.editUserReason()
                                        e.BringToForeground = True
                                    Else
                                        If argStr.Contains("/PauseStart") Then
                                            cBda.PauseStart()
                                            e.BringToForeground = True
                                        Else
                                            If argStr.Contains("/PauseStop") Then
                                                cBda.PauseStop()
                                                e.BringToForeground = True
                                            Else
                                                e.BringToForeground = True

                                                ' Only this fallback branch creates cBda if it is
                                                ' missing. The other branches assume Startup already
                                                ' created it.
                                                If cBda Is Nothing Then
                                                    cBda = New projNetBDA.clsNetBDA
                                                End If
                                                cBda.showBDA()
                                                cBda.maximizeBDA()
                                                e.BringToForeground = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If


                    Next
                    ' "/Ende" stops only after every argument has been handled, and only when
                    ' arguments were passed.
                    If flagEnde Then stopMe()
                End If
            Catch ex As Exception
            End Try
        End Sub

        Sub loadMachine()
            Try
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' The unhandled exception is shown through msgboxEx. Any error raised while showing it is
        ''' swallowed, so reporting cannot throw again.
        ''' </summary>
        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Dim ex As Exception

            Try
                ex = e.Exception
                msgboxEx(ex)
            Catch e1 As Exception
            End Try
        End Sub
#End Region

    End Class

End Namespace
