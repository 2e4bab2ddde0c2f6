''' <summary>
''' Wraps one frmFavoriteSettings form built in the constructor, opening it through ShowMenue with a
''' Nothing argument and closing it on request; errors show in exclamation message boxes, except
''' when closing.
''' </summary>
Public Class clsFavoriteSettings
    Dim fFavoriteSettings As frmFavoriteSettings
    Public Sub New()
        Try
            fFavoriteSettings = New frmFavoriteSettings
        Catch ex As Exception
            ' If construction fails, fFavoriteSettings stays Nothing, and ShowFavoriteSettings and
            ' close then do nothing.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    Public Sub ShowFavoriteSettings()
        Try
            fFavoriteSettings.ShowMenue(Nothing)
        Catch ex As Exception
            If fFavoriteSettings IsNot Nothing Then MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    Public Sub close()
        Try
            ' Any exception here is discarded without a message, including the one raised when the
            ' form was never built.
            fFavoriteSettings.Close()
        Catch ex As Exception
        End Try
    End Sub
End Class
