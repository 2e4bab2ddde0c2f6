' Reads the command-line arguments on first startup and whenever another instance is launched, and
' turns them into shared flags and strings that other code reads. Both handlers call
' setRegistryAccess and then doCommand, and each call is wrapped so that its exceptions are
' swallowed. doCommand stores the arguments without duplicates, stopping at once on a REGSERVER
' argument. It then scans them for switches and file names. With no arguments it asks for a normal
' start; otherwise gMsgText holds an unknown-command message unless a recognised switch cleared
' it.
Option Strict On
Option Explicit On

Namespace My
    Partial Friend Class MyApplication
        ''' <summary>
        ''' Set by doCommand when an argument contains REGSERVER; Startup reads it afterwards to
        ''' decide whether to abort the current thread.
        ''' </summary>
        Dim reg As Boolean = False
        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            Try
                setRegistryAccess()
            Catch ex As Exception
            End Try
            Try
                doCommand(e.CommandLine, False)
                If reg = True Then
                    System.Threading.Thread.CurrentThread.Abort()
                End If
            Catch ex As Exception
            End Try
        End Sub
        Private Sub MyApplication_StartupNextInstance(sender As Object, e As ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            Try
                setRegistryAccess()
            Catch ex As Exception
            End Try
            Try
                doCommand(e.CommandLine, True)
            Catch ex As Exception
            End Try
        End Sub
        Private Sub doCommand(ByVal CommandLine As System.Collections.ObjectModel.ReadOnlyCollection(Of String), ByVal nextInstance As Boolean)
            Dim lCommands As Collection = New Collection
            Dim sCom As String
            Dim nCom As Short
            ' Only these four values are reset on each call; the restart, stop, export and startup
            ' flags keep whatever an earlier call set.
            sDir = ""
            startupFilter = ""
            flagStartupShowErrors = False
            showErrorFile = ""
            Try
                If CommandLine.Count > 0 Then
                    For nCom = 0 To CShort(CommandLine.Count - 1)
                        sCom = CommandLine(nCom)
                        ' Collection.Add throws on a duplicate key, so this check keeps only the
                        ' first of repeated arguments, e.g. "/S" given twice is stored once.
                        If lCommands.Contains(sCom) = False Then
                            lCommands.Add(sCom, sCom)
                        End If
                        'check for Registry
                        If sCom.ToUpper.Contains("REGSERVER") Then
                            ' Discarding the collected arguments and leaving here means no other
                            ' switch on the same line takes effect.
                            lCommands.Clear()
                            reg = True
                            Exit Sub
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
            Try
                Dim flagFNext As Boolean = False
                Dim fName As String = ""
                ' The Visual Basic Collection is indexed from 1.
                For nCom = 1 To CShort(lCommands.Count)
                    sCom = lCommands(nCom).ToString.ToUpper
                    fName = lCommands(nCom).ToString
                    ''restart
                    If sCom.Contains("/R") Then
                        sCom = sCom.Replace("/R", "")
                        sCom = sCom.Trim
                        flagAppEvent = True
                        flagDoRestart = True
                    End If
                    ''Stop
                    If sCom.Contains("/S") Then
                        sCom = sCom.Replace("/S", "")
                        sCom = sCom.Trim
                        flagAppEvent = True
                        flagDoStop = True
                    End If
                    ''Errorfile
                    If sCom.Contains("/E") Then
                        sCom = sCom.Replace("/E", "")
                        sCom = sCom.Trim
                        flagAppEvent = True
                        flagExportErr = True
                    End If
                    ' The test runs on upper-cased text, so any casing of ".ev" matches; the
                    ' stored path keeps its original casing.
                    If sCom.EndsWith(".EV") Then
                        sCom = fName
                        flagAppEvent = True
                        showErrorFile = sCom
                    End If
                    If sCom.ToLower.EndsWith(".xml") Then
                        sCom = fName
                        flagAppEvent = True
                        showErrorFile = sCom
                    End If
                    'filter
                    If sCom.Contains("/FILTER") Then
                        sCom = fName
                        ' Text comparison removes the switch in any casing, so "/filter=Disk"
                        ' leaves "Disk" as the filter.
                        sCom = Replace(sCom, "/Filter", "", Compare:=CompareMethod.Text)
                        ' Every "=" is removed, including any inside the filter value.
                        sCom = sCom.Replace("=", "")
                        sCom = sCom.Trim
                        startupFilter = sCom
                        flagStartupShowErrors = True
                    End If
                Next
                ' Startup is requested only when no arguments were given at all.
                If lCommands.Count = 0 Then
                    flagAppEvent = True
                    flagDoStartUp = True
                Else
                    Try
                        ' The message names only the first argument and is cleared below if any
                        ' recognised option was set.
                        gMsgText = "!**** Error unknown command: " & lCommands(1).ToString
                        If flagDoStartUp = True Then
                            gMsgText = ""
                        End If
                        If flagDoRestart = True Then
                            gMsgText = ""
                        End If
                        If flagDoStop = True Then
                            gMsgText = ""
                        End If
                        If flagExportErr = True Then
                            gMsgText = ""
                        End If
                        ' An error file to show takes precedence over showing errors at startup,
                        ' so that flag is turned off.
                        If showErrorFile <> "" Then
                            gMsgText = ""
                            flagStartupShowErrors = False
                        End If
                        If flagStartupShowErrors = True Then
                            gMsgText = ""
                        End If
                    Catch ex As Exception
                        gMsgText = ex.ToString
                    End Try
                End If
            Catch ex As Exception
            End Try
        End Sub
    End Class
End Namespace
