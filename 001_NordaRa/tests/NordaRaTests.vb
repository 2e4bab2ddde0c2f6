Public Class NordaRaTests

    ''' <summary>The program creates the entry class (EarlyInit3Class): the data server scans its folder,
    ''' imports the lot file found there into prog.mdb and moves it to the backup folder.</summary>
    <Fact>
    Public Sub Program_StartsDataServer_WhichImportsLotFiles()
        Dim app As String = Env.Start()
        Assert.True(File.Exists(Path.Combine(app, "DataServer", "Backup", "Los1.XML")))
        Assert.Equal(1L, CLng(Env.Wert("SELECT COUNT(*) FROM StabDaten WHERE LosName='Los1'")))
        Assert.Equal(2L, CLng(Env.Wert("SELECT COUNT(*) FROM TeileDaten WHERE LosName='Los1'")))
    End Sub

    ''' <summary>Parts go longest first onto the first bar that still holds them; leftovers are sized
    ''' and marked as offcut (at least GrenzeRest) or scrap.</summary>
    <Fact>
    Public Sub Optimize_PlacesPartsFirstFitDecreasing_AndMarksLeftovers()
        Dim opt As New CLS_DateiOptimierer
        opt.Profil = New CLS_Profil With {.GrenzeRest = 500}
        For Each l As Double In {3000, 6000}
            opt.Staebe.Add(New CLS_Stabdaten With {.Rohlaenge = l})
        Next
        For Each l As Double In {1000, 2500, 2000, 400}
            opt.Teile.Add(New CLS_Teiledaten With {.Laenge = l})
        Next
        opt.Optimize(4)
        Assert.Equal(2, opt.Ergebniss.Count)
        ' 3000 bar: 2500 (+4) and 400 (+4) -> 92 left, scrap; 6000 bar: 2000 and 1000 -> 2992 left, offcut
        Assert.Equal({2500.0, 400.0}, opt.Ergebniss(0).Teiledaten.Select(Function(t) t.Laenge).ToArray())
        Assert.Equal(92.0, opt.Ergebniss(0).Restelaenge)
        Assert.Equal(2, CInt(opt.Ergebniss(0).Restekennung))
        Assert.Equal(2992.0, opt.Ergebniss(1).Restelaenge)
        Assert.Equal(1, CInt(opt.Ergebniss(1).Restekennung))
    End Sub

    ''' <summary>Offcuts: add, plan (then hidden from the free list), delete.</summary>
    <Fact>
    Public Sub Offcuts_AddPlanDelete()
        Env.Start()
        Mod_Main.Settings.Path_Prog = Path.Combine(Env.appPath, "System", "prog.mdb")
        CLS_Rest.AddResteToDatabase("P1", "weiss", New List(Of Double) From {1200, 800})
        Dim reste = CLS_Rest.GetReste("P1", "weiss", False)
        Assert.Equal(2, reste.Count)
        CLS_Rest.ChangeVerplanung(reste(0).ID, "Los7", 3)
        Assert.Single(CLS_Rest.GetReste("P1", "weiss", False))
        Assert.Equal(2, CLS_Rest.GetReste("P1", "weiss", True).Count)
        CLS_Rest.DeleteReste(reste.Select(Function(r) r.ID).ToList())
        Assert.Empty(CLS_Rest.GetReste("P1", "weiss", True))
    End Sub

    ''' <summary>The print server prints a part's label data from table Druckdaten; a part without
    ''' label data is not printed.</summary>
    <Fact>
    Public Sub PrintServer_PrintsLabelOfPart()
        Env.Start()
        Env.Sql("INSERT INTO Druckdaten (LosName, StabNr, TeileNr, Etikettendaten) VALUES ('LosD', 1, 5, 'LABEL-5')")
        Dim ps As New CLS_PrintserverSchnittstelle
        ps.PrintServer.progMdbPath = Path.Combine(Env.appPath, "System", "prog.mdb")
        Assert.True(ps.DoWork("LosD", 5))
        Assert.Equal("LABEL-5", File.ReadAllText(Path.Combine(Mod_Main.Settings.PC_Printserver_Pfad, "LosD_5.prn")))
        Assert.False(ps.DoWork("LosD", 6))
    End Sub

    ''' <summary>XML is written into the members of a PLC structure symbol (PLC stand-in).</summary>
    <Fact>
    Public Sub WriteXmlToSymbol_FillsStructureMembers()
        Env.Start()
        Dim tpy As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plc.tpy")
        TwinCAT.Ads.PlcRuntime.LoadTpy(tpy, Mod_Main.Settings.ADS_NetID, Mod_Main.Settings.ADS_Port)
        Dim ads As New CLS_Ads(Mod_Main.Settings.ADS_NetID, Mod_Main.Settings.ADS_Port)
        ads.ADS_Connect()
        Assert.Equal(0L, ads.WriteXmlToSymbol(".ShowPlcVars", "<dataentry><Request>true</Request><PLCVars>Los7</PLCVars></dataentry>"))
        Assert.Equal("Los7", CStr(ads.ReadSymbol(".ShowPlcVars.PLCVars", GetType(String), False)))
        Assert.True(CBool(ads.ReadSymbol(".ShowPlcVars.Request", GetType(Boolean), False)))
    End Sub

    ''' <summary>The PLC variable browser reads the .TPY beside a PLC project and lists its symbols.</summary>
    <Fact>
    Public Sub PlcVarLoader_ListsSymbolsOfTpy()
        Dim tpy As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plc.tpy")
        Dim f As New CLS_PlcVarLoader(Nothing, "")
        f.Show()
        f.Load_PLC(Path.ChangeExtension(tpy, ".pro"), "")
        Dim tv As TreeView = CType(f.Controls.Find("TreeView1", True)(0), TreeView)
        Dim namen As New List(Of String)
        Dim sammle As Action(Of TreeNodeCollection) = Sub(nodes)
                                                           For Each n As TreeNode In nodes
                                                               namen.Add(n.Text)
                                                               sammle(n.Nodes)
                                                           Next
                                                       End Sub
        sammle(tv.Nodes)
        f.Close()
        Assert.True(namen.Any(Function(n) n.Contains("nSpeed")), f.LastFileName & "|" & String.Join(",", namen))
    End Sub

    ''' <summary>Settings are saved to the settings file and read back from it.</summary>
    <Fact>
    Public Sub Settings_SavedAndReadBack()
        Dim s As New CLS_Settings With {.Datei = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".xml")}
        Assert.Equal(4.0, s.Saegeblattbreite)
        s.Saegeblattbreite = 3.5
        Dim s2 As New CLS_Settings With {.Datei = s.Datei}
        Assert.Equal(3.5, s2.Saegeblattbreite)
    End Sub
End Class
