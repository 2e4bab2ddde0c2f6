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

    ''' <summary>The profile's own allowance (OptiVerschnitt) is added to each piece: 5950 + 60 no longer fits the 6000 bar.</summary>
    <Fact>
    Public Sub ProfileAllowanceIsAddedToEachPiece()
        Dim d As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "opti" & Guid.NewGuid().ToString("N"))).FullName
        Dim con As New ADODB.Connection
        For Each Sqls In {"Profil.mdb|CREATE TABLE ProfilListe (ProfilName TEXT, RohLaenge INT, ProfilHoehe DOUBLE, OptiVerschnitt DOUBLE)|INSERT INTO ProfilListe VALUES ('P1', 6000, 80, 60)",
                          "Prod.mdb|CREATE TABLE LosNamen (LosName TEXT, Freigabe INT, Fertig INT, Stornierung INT)|INSERT INTO LosNamen (LosName, Freigabe) VALUES ('L1', 1)" &
                          "|CREATE TABLE StabDaten (ID INT, LosName TEXT, StabNr INT, Laufbahn INT, Bezeichnung TEXT, ProfilName TEXT, Farbe TEXT, RohLaenge INT, ResteLaenge INT, ResteKennung INT, Freigabe INT, Fertig INT, Stornierung INT)" &
                          "|INSERT INTO StabDaten (ID, LosName, StabNr, Laufbahn, ProfilName, Farbe, RohLaenge, Freigabe) VALUES (1, 'L1', 1, 0, 'P1', '', 6000, 1)" &
                          "|CREATE TABLE TeileDaten (LosName TEXT, StabNr INT, TeileNr INT, Stahlanwahl INT, TeileLaenge INT, StahlNr TEXT, Stahllaenge INT)|INSERT INTO TeileDaten VALUES ('L1', 1, 1, 0, 5950, NULL, 0)"}
            Dim Teile = Sqls.Split("|"c)
            IO.File.Create(IO.Path.Combine(d, Teile(0))).Close()
            con.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & IO.Path.Combine(d, Teile(0)))
            For Each Befehl In Teile.Skip(1) : con.Execute(Befehl) : Next
            con.Close()
        Next
        Dim conf As New projNetOpti.clsNetOpti.struct_config With {.regOk = True, .flagNoMsg = True, .maxOptiRun = 10, .serverPath = IO.Path.Combine(d, "Prod.mdb"), .profilPath = IO.Path.Combine(d, "Profil.mdb")}
        Dim prod As New projNetOpti.clsNetOpti.struct_prodDat With {.rohLaenge = 6000, .losName = "L1", .profilName = "P1"}
        Assert.Contains("Teilelänge:6010", New projNetOpti.clsOpti().doOptimize(conf, prod))
    End Sub
End Class
