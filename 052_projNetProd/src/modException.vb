Module modException

    ''' <summary>
    ''' erzeugen der globalen exceptionhandler
    ''' </summary>
    Friend Sub initException()
        Dim myDomain As AppDomain = AppDomain.CurrentDomain

        Try
            AddHandler myDomain.UnhandledException, AddressOf MYExceptionHandler

            AddHandler Application.ThreadException, AddressOf MYThreadHandler
            Try
                ' SetUnhandledExceptionMode throws once any window exists, so it is only called
                ' while no form is open.
                If (Windows.Forms.Application.OpenForms.Count > 0) Then
                Else
                    Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' handler für normale exceptions
    ''' </summary>
    Friend Sub MYExceptionHandler(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Try
            ' If the thrown object is not an Exception, the cast fails and nothing is shown.
            Dim exc As Exception = CType(e.ExceptionObject, Exception)
            app.msgBoxComm(exc)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' handler für exceptions in Threads
    ''' </summary>
    Friend Sub MYThreadHandler(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        Try
            app.msgBoxComm(e.Exception)
        Catch ex As Exception
        End Try
    End Sub

End Module
