''' <summary>
''' The cut-length optimisation through clsOpti.doOptimize, as a caller hands it its settings and a bar.
''' </summary>
Public Class NetOptiTests
    ''' <summary>The caller has not confirmed a registration: the optimiser refuses before any database.</summary>
    <Fact>
    Public Sub DoOptimizeRefusesWithoutRegistration()
        Dim conf As New projNetOpti.clsNetOpti.struct_config With {.regOk = False, .profilPath = "/nonexistent/Profile.mdb", .flagNoMsg = True}
        Dim prod As New projNetOpti.clsNetOpti.struct_prodDat With {.rohLaenge = 6000, .losName = "L1", .profilName = "P1"}
        Assert.Equal("Error: Registration not found!", New projNetOpti.clsOpti().doOptimize(conf, prod))
    End Sub

    ''' <summary>The cutting table fills each stock bar with as many pieces as fit (with trim cuts on, each piece takes its trim).</summary>
    <Fact>
    Public Sub ZuschneidenPutsTwoPiecesOnEachBar()
        Dim conf As New projNetOpti.clsNetOpti.struct_config With {.maxOptiRun = 10, .flagVerschn = True}
        Dim auftraege As New projNetOpti.clsSchneideauftraege(conf)
        auftraege.Hinzufuegen(New projNetOpti.clsLamellenballen(conf) With {.teileNr = 1, .Lamellenlaenge = 2900, .AnzahlLamellen = 3, .anschnitt = 10, .defVerschnitt = 10})
        Dim tisch As New projNetOpti.clsSchneidetisch(conf)
        tisch.Zuschneiden(auftraege, 6000)
        Assert.Equal(0, auftraege.AnzahlUngeschnitteneLamellen)
        Assert.Equal(2, tisch.Gesamtstabanzahl)
        Assert.Equal(2, tisch.bestZuschnittplan.Item(1))
        ' each piece of the bar takes its trim (10, the start cut first): 6000 - 2 * (2900 + 10)
        Assert.Equal(180.0, tisch.bestZuschnittplan.RestAbsolut)
    End Sub

    ''' <summary>Three pieces that fill a bar only without their trim cuts: two fit with their trim, the third needs a second bar.</summary>
    <Fact>
    Public Sub ZuschneidenLeavesRoomForEachPiecesTrim()
        Dim conf As New projNetOpti.clsNetOpti.struct_config With {.maxOptiRun = 10, .flagVerschn = True}
        Dim auftraege As New projNetOpti.clsSchneideauftraege(conf)
        auftraege.Hinzufuegen(New projNetOpti.clsLamellenballen(conf) With {.teileNr = 1, .Lamellenlaenge = 2000, .AnzahlLamellen = 3, .anschnitt = 10, .defVerschnitt = 10})
        Dim tisch As New projNetOpti.clsSchneidetisch(conf)
        tisch.Zuschneiden(auftraege, 6000)
        Assert.Equal(2, tisch.Gesamtstabanzahl)
        Assert.Equal(2, tisch(1).Item(1))
        Assert.Equal(1980.0, tisch(1).RestAbsolut)
    End Sub
End Class
