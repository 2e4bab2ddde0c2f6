Imports ProjNetMain


Public Class clsABResTools
    Private fResTools As frmResTools


    Public Sub New()
        Try
            fResTools = New frmResTools
            fResTools.WindowState = FormWindowState.Minimized
            fResTools.Hide()

        Catch ex As Exception
            MsgBox(ex.Message(), MsgBoxStyle.Exclamation)
        End Try


    End Sub
    Public Sub showResTools(ByVal applPath As String)
        Try
            ' If construction failed, fResTools is Nothing, so this call raises an error that is
            ' shown in the warning box.
            fResTools.ShowResToolsMenue(applPath)

        Catch ex As Exception
            MsgBox(ex.Message(), MsgBoxStyle.Exclamation)

        End Try

    End Sub
    Public Sub close()
        Try
            ' Every error here is ignored, including when the form was never created.
            fResTools.Close()

        Catch

        End Try
    End Sub
End Class
