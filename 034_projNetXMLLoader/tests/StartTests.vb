''' <summary>The program as the user starts it from machine/, on a desktop with a system tray (029's Tray).</summary>
Public Class StartTests

    ''' <summary>A right click on the docked icon opens the tray menu at the pointer; its first item, Ende, ends the program.</summary>
    <Fact>
    Public Sub EndeFromTheTrayMenuEndsTheProgram()
        Using tray As New Tray(), p = tray.Starte("projNetXMLLoader.exe")
            Assert.True(tray.Angedockt.Wait(60000))
            Threading.Thread.Sleep(3000)
            tray.Klicke(8, 8, 3)
            Threading.Thread.Sleep(2000)
            tray.Klicke(40, 22, 1)
            Dim ended = p.WaitForExit(30000)
            If Not ended Then p.Kill()
            Assert.True(ended)
            Assert.Equal(0, p.ExitCode)
        End Using
    End Sub
End Class
