''' <summary>The program as the user starts it from machine/, on a desktop with a system tray (029's Tray).</summary>
Public Class StartTests

    ''' <summary>The tray menu's first item, Ende, ends the program.</summary>
    <Fact>
    Public Sub EndeFromTheTrayMenuEndsTheProgram()
        Using tray As New Tray(), p = tray.Starte("projNetWriteQUAMEVEX.exe")
            Assert.Equal(0, tray.WaehleErstenMenuepunkt(p))
        End Using
    End Sub
End Class
