''' <summary>
''' Finds running processes with the PLC control executable's process name whose main window title
''' contains a given text, compared case-insensitively. It then either kills them, asks them to
''' close, or only reports whether one exists. The two closing routines enumerate the processes
''' again after each hit, because the list taken before the request no longer shows which processes
''' remain.
''' </summary>
Module modFindWindow


    Friend Sub closeTwinCat(ByVal pro As String)
        Try
            Dim p As Process
            Dim cnt As Int32 = 0
ReScan:
            ' Each GoTo ReScan takes a fresh process list, and the counter stops the loop after 21
            ' kills.
            For Each p In Process.GetProcessesByName("TCatPlcCtrl")
                If p.MainWindowTitle.ToString.ToUpper.Contains(pro.ToUpper) Then
                    p.Kill()
                    cnt += 1
                    If cnt > 20 Then
                        Exit For
                    End If
                    GoTo ReScan
                End If
            Next
        Catch ex As Exception

        End Try


    End Sub

    Friend Sub closeTwinCatWindow(ByVal pro As String)
        Try
            Dim p As Process
            Dim cnt As Int32 = 0
ReScan:
            For Each p In Process.GetProcessesByName("TCatPlcCtrl")

                If p.MainWindowTitle.ToString.ToUpper.Contains(pro.ToUpper) Then
                    Try
                        AppActivate(p.Id)
                    Catch ex As Exception

                    End Try


                    ' CloseMainWindow only posts the close request, so the loop re-sends it to a
                    ' matching process until none is listed or 2001 requests have gone out.
                    p.CloseMainWindow()

                    cnt += 1
                    If cnt > 2000 Then
                        If p.HasExited Then

                            Exit Sub
                        Else

                            Exit Sub
                        End If
                    Else

                        GoTo ReScan
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    Friend Function testTwinCatOpen(ByVal pro As String) As Boolean
        Dim bRet As Boolean = False
        Try
            Dim p As Process

            For Each p In Process.GetProcessesByName("TCatPlcCtrl")

                If p.MainWindowTitle.ToString.ToUpper.Contains(pro.ToUpper) Then
                    bRet = True


                End If
            Next
        Catch ex As Exception

        End Try

        Return bRet
    End Function

End Module
