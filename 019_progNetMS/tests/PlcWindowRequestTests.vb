''' <summary>
''' The PLC asks for a screen (GVL.ShowWindow of the shipped Maschine.tpy: Func, then show): with the machine screen
''' there, the plant status opens, and the PLC hears that the request was taken and the screen is shown.
''' </summary>
Public Class PlcWindowRequestTests

    <Fact>
    Public Sub PlcRequestOpensThePlantStatus()
        Hauptbild()
        Verstecke()
        plc.WriteSymbol("GVL.ShowWindow.Func", "SHOWANLAGENSTATUS", False)
        plc.WriteSymbol("GVL.ShowWindow.show", True, False)
        Assert.True(WarteAuf(Function() Offen("frmAnlagenstatus")), String.Join(", ", Gesehen) & " / " & String.Join(" // ", Meldungen))
        Assert.True(WarteAuf(Function() Not CBool(Wert("GVL.ShowWindow.show", GetType(Boolean))) AndAlso CBool(Wert("GVL.ShowWindow.visible", GetType(Boolean)))))
    End Sub
End Class
