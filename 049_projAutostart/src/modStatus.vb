''' <summary>
''' Shows progress messages in a shared frmStatus window, which it creates on the first call, and
''' passes most messages on with the flag False. closeStatusForm keeps the window up until at least
''' two seconds have passed since it was created, then closes it.
''' </summary>
Module modStatus

#Region "Declaration"

#End Region

#Region "Functions"

    Sub showStatus(ByVal msg As String, Optional ByVal first As Boolean = False)
        '************************************************************************************************
        Static slowCounter As Integer = 0
        Static startTime As DateTime = Now
        Try
            ' A call with first resets the counter and the timer; a window is created only when
            ' none exists yet.
            If first Then
                slowCounter = 1
                If fStatus Is Nothing Then
                    fStatus = New frmStatus
                    fStatus.Show()
                    fStatus.TopLevel = True
                    fStatusTime = Now()
                End If
                fStatus.Text = "Autostart running !"
                fStatus.showStatus(msg, True)
                startTime = Now
                Return
            End If

        Catch ex As Exception
        End Try
        Try
            Dim secs As Long = DateDiff("s", startTime, Now)
            ' The Static counters persist between calls: a message goes out with True after more
            ' than 1000 calls or more than 3 seconds since the last such call, otherwise with
            ' False.
            If slowCounter > 1000 Or secs > 3 Then
                slowCounter = 1
                fStatus.showStatus(msg, True)
                startTime = Now
            Else
                fStatus.showStatus(msg, False)
                slowCounter += 1
            End If
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub closeStatusForm()
        Try
            If fStatus IsNot Nothing Then
                While DateDiff("s", fStatusTime, Now) < 2
                End While
                fStatus.Close()
                fStatus = Nothing
            End If
        Catch ex As Exception
        End Try

    End Sub

#End Region

End Module
