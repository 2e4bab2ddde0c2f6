''' <summary>
''' The external parts display that the start opens (ExtAnzeigeOnOff 1): a list that the PLC writes (a header
''' "rows#columns#widths", then one "#"-separated row each) and flags as new is read and shown, with the PLC's
''' current row in the title.
''' </summary>
Public Class ExtAnzeigeTests
    <Fact>
    Public Sub DisplayShowsTheListThePlcFlagsAsNew()
        Start()
        Dim f = Application.OpenForms.OfType(Of projNetAnzeige.frmExtAnzeige).Single
        Dim plc As New TwinCAT.Ads.TcAdsClient()
        plc.Connect(851)
        plc.WriteSymbol("GVL.BauteilListe", {"3#2#30#70", "A1#Rahmen", "A2#Fluegel", "A3#Pfosten", "", "", "", "", "", ""}, False)
        plc.WriteSymbol("GVL.zeileBauteilListe", 2S, False)
        plc.WriteSymbol("GVL.refreshBauteilListe", True, False)
        Dim zellen = Function() f.Controls.Find("Panel1", True).First.Controls.OfType(Of RichTextBox).Select(Function(c) c.Text.Trim).ToList
        Assert.True(WarteAuf(Function() zellen().Contains("Pfosten")), f.Text & " / " & String.Join(", ", zellen()))
        Assert.StartsWith("Externe Anzeige Aktuelle Zeile:1 ", f.Text)
        plc.Dispose()
    End Sub
End Class
