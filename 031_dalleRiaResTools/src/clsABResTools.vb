Imports ProjNetMain


''' <summary>
''' Entry class the program creates by its ProgId ("Shell~SetCalledObject~dalleRiaResTools.clsABResTools"
''' on a control): that control then opens the resource tools.
''' </summary>
<System.Runtime.InteropServices.ProgId("dalleRiaResTools.clsABResTools")>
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
    ''' <summary>The control the program hands over opens the resource tools of the program's folder.</summary>
    Public Sub SetCalledObject(ByVal ctrl As Control)
        AddHandler ctrl.Click, Sub() showResTools(Nothing)
    End Sub
    Public Sub close()
        Try
            ' Every error here is ignored, including when the form was never created.
            fResTools.Close()

        Catch

        End Try
    End Sub
End Class
