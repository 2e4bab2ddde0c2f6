''' <summary>
''' Queues pop-up messages and shows them one at a time in a frmMsg window, oldest first. add
''' appends a message keyed by its text. A one-second timer opens a window for the head of the queue
''' when none is open and periodically brings that window back to the front. close removes the head
''' and drops the window so the next tick can show the following message. The reference fMsg tells
''' the timer whether a message is already on screen.
''' </summary>
Class clsMsg
    WithEvents tmr As New Timer
    'collection of message objects  
    Private colMsg As New Collection

    Private fMsg As frmMsg

    Sub New()
        Try
            tmr.Interval = 1000
            tmr.Enabled = True
        Catch ex As Exception
        End Try
    End Sub
    Private Sub tmr_Tick(sender As Object, e As System.EventArgs) Handles tmr.Tick
        ' Counts ticks since the current window was shown or last raised, and is reset whenever a
        ' new window opens.
        Static i As Short
        Static j As Integer
        Static k As Integer

        Try

            If colMsg.Count > 0 Then
                'show message
                Dim x As clsMsgData
                ' Index 1 is the oldest entry, because add appends and close removes from the
                ' front.
                x = colMsg(1)

                If fMsg Is Nothing Then
                    fMsg = New frmMsg(x.msg, x.title)
                    fMsg.Show()
                    ' Turning TopMost on and straight back off brings the window to the front
                    ' without keeping it above other windows.
                    fMsg.TopMost = True
                    fMsg.TopMost = False
                    i = 0
                Else
                    i += 1
                    ' With a 1000 ms interval, i must climb from 0 past 5, so the window is raised
                    ' again about every six seconds.
                    If i > 5 Then
                        i = 0
                        fMsg.TopMost = True
                        fMsg.TopMost = False
                    End If
                End If

            End If


        Catch ex As Exception
        End Try

    End Sub
    Friend Sub add(msg As String, title As String, Optional func As Integer = 0)
        Try
            Dim a As clsMsgData
            ' The message text is the key, so adding the same text while it is still queued or
            ' showing does nothing.
            If colMsg.Contains(msg) Then
                Exit Sub
            Else
                a = New clsMsgData
                a.msg = msg
                a.title = title
                a.func = func
                If a.title = "" Then
                    a.title = Application.ProductName
                End If
                colMsg.Add(a, msg)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns 0 if the collection cannot be read.
    ''' </summary>
    Friend ReadOnly Property Count() As Integer
        Get
            Try
                Return colMsg.Count
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property
    Friend Sub Clear()
        Try
            colMsg.Clear()
        Catch ex As Exception
        End Try
    End Sub

    Class clsMsgData
        Friend msg As String = ""
        Friend title As String = ""
        Friend func As Integer = 0
    End Class

    Friend Sub close()
        Dim func As Integer = 0
        Try
            If colMsg.Count > 0 Then
                Try
                    Dim x As clsMsgData
                    x = colMsg(1)
                    func = x.func
                Catch ex As Exception
                End Try
                Try
                    ' Removes the shown message from the head of the queue so the timer moves on
                    ' to the next one.
                    colMsg.Remove(1)

                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
        'clear form
        Try
            ' If no window was opened, fMsg is Nothing and the resulting exception is swallowed.
            fMsg.Close()

        Catch ex As Exception
        End Try
        Try
            If fMsg.OK Then

            End If
        Catch ex As Exception
        End Try
        Try
            ' Clearing the reference lets the next tick open a fresh window for the new head
            ' message.
            fMsg = Nothing
        Catch ex As Exception
        End Try

    End Sub


End Class
