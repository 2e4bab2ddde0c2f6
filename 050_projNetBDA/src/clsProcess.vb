''' <summary>
''' Uses fExport.pBar as a looping activity indicator: creating the object shows the bar, tick
''' advances it and wraps at Maximum, and close hides it.
''' </summary>
Class clsProcess
    Sub tick()
        If fExport.pBar.Value = fExport.pBar.Maximum Then fExport.pBar.Value = fExport.pBar.Minimum
        fExport.pBar.Value = fExport.pBar.Value + 1
    End Sub
    Sub New()
        Try
            fExport.pBar.Visible = True
        Catch ex As Exception

        End Try
    End Sub
    Sub close()
        Try
            fExport.pBar.Visible = False
        Catch ex As Exception

        End Try
    End Sub
End Class
