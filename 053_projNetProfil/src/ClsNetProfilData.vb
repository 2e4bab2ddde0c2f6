''' <summary>
''' Forwards profile path and position requests to the shared cProf object. The constructor only
''' shows a message when cProf is missing. getProfilePath returns an empty string on any error,
''' while getProfileLage rethrows.
''' </summary>
Public Class clsNetProfilData
    Sub New()
        Try
            If cProf Is Nothing Then
                app.msgBoxComm("Error: Profile Class not found! Please Generate profiler Class first!")
                Exit Sub
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Function getProfilePath(ByVal profName As String, Optional ByVal profHersteller As String = "", Optional ByVal withExtension As Boolean = True) As String
        Dim dummy As String = ""
        Try
            ' Any exception leaves dummy empty, so callers get "" instead of an error.
            dummy = cProf.getProfilePath(profName, profHersteller, withExtension)
        Catch ex As Exception

        End Try
        Return dummy
    End Function
    Public Function getProfileLage() As Short
        ' Passes any failure on to the caller.
        Dim dummy As Short = 0
        Try
            dummy = cProf.getProfileLage
        Catch ex As Exception
            Throw
        End Try
        Return dummy
    End Function
End Class
