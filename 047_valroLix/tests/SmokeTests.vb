Imports Xunit

Public Class SmokeTests
    <Fact>
    Public Sub Starts()
        Env.Start()
        Dim c As New valroLix.clsLabelFunc
        c.ShowLabelFormatMnu(Env.appPath)
    End Sub
End Class
