Imports Xunit

Public Class SmokeTests
    <Fact>
    Public Sub Starts()
        IO.File.AppendAllText("/tmp/lixrun/trace.txt", "a" & vbLf)
        Env.Start()
        IO.File.AppendAllText("/tmp/lixrun/trace.txt", "b" & vbLf)
        Dim c As New valroLix.clsLabelFunc
        IO.File.AppendAllText("/tmp/lixrun/trace.txt", "c" & vbLf)
        c.ShowLabelFormatMnu(Env.appPath)
        IO.File.AppendAllText("/tmp/lixrun/trace.txt", "d" & vbLf)
    End Sub
End Class
