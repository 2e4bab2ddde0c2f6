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

    ''' <summary>Parts go longest first onto the first bar (stored offcuts first) that still holds them;
    ''' leftovers are sized and marked as offcut (at least GrenzeRest) or scrap; the dialog shows the
    ''' offcuts used.</summary>
    <Fact>
    Public Sub Optimize_UsesOffcutsFirstFitDecreasing_AndShowsOffcutsUsed()
        Dim opt As New CLS_DateiOptimierer
        opt.Profil = New CLS_Profil With {.GrenzeRest = 500}
        opt.Staebe.Add(New CLS_Rest With {.ID = 5, .Laenge = 1200}.toStab(New CLS_Stabdaten))
        For Each l As Double In {3000, 6000}
            opt.Staebe.Add(New CLS_Stabdaten With {.Rohlaenge = l, .ResteID = -1})
        Next
        For Each l As Double In {1000, 2500, 2000, 400}
            opt.Teile.Add(New CLS_Teiledaten With {.Laenge = l})
        Next
        opt.Optimize(4)
        Assert.Equal(3, opt.Ergebniss.Count)
        ' offcut 1200: 1000 (+4 cut) -> 196 scrap; 3000: 2500 and 400 -> 92 scrap; 6000: 2000 -> 3996 offcut
        Assert.Equal({1000.0}, opt.Ergebniss(0).Teiledaten.Select(Function(t) t.Laenge).ToArray())
        Assert.Equal({2500.0, 400.0}, opt.Ergebniss(1).Teiledaten.Select(Function(t) t.Laenge).ToArray())
        Assert.Equal({196.0, 92.0, 3996.0}, opt.Ergebniss.Select(Function(st) st.Restelaenge).ToArray())
        Assert.Equal({2, 2, 1}, opt.Ergebniss.Select(Function(st) CInt(st.Restekennung)).ToArray())

        Dim frm As New FRM_OptimierungenBenutzteResteAnzeigen With {.Optimierungen = New List(Of CLS_DateiOptimierer) From {opt}}
        frm.Show()
        Dim tv As TreeView = CType(frm.Controls.Find("TV", True)(0), TreeView)
        Assert.Equal("Länge: 1200", tv.Nodes(0).Nodes(0).Text)
        frm.Close()
    End Sub

    ''' <summary>A TX lot file with its ET label file, dropped into the data-server folder: bar, part and
    ''' barcode go into prog.mdb, the part's label text (label 7 of the ET file) into Druckdaten, and
    ''' both files to the backup folder.</summary>
    <Fact>
    Public Sub DataServer_ImportsTxLotWithEtLabels()
        Env.Start()
        Dim dir As String = TxLos("Los3", "LABEL-SEVEN", "B31")
        Assert.True(Env.WarteAuf(Function() File.Exists(Path.Combine(dir, "Backup", "Los3.ET"))))
        Assert.True(File.Exists(Path.Combine(dir, "Backup", "Los3.TX")))
        Assert.Equal("B31", CStr(Env.Wert("SELECT Barcode FROM TeileDaten WHERE LosName='Los3' AND StabNr=1 AND TeileNr=1")))
        Assert.Equal(1500.0, CDbl(Env.Wert("SELECT TeileLaenge FROM TeileDaten WHERE LosName='Los3'")))
        Assert.Equal("LABEL-SEVEN", CStr(Env.Wert("SELECT Etikettendaten FROM Druckdaten WHERE LosName='Los3' AND TeileNr=1")))
    End Sub

    ''' <summary>A lot dropped into the data-server folder (offcut handling on) is optimised with the
    ''' stored offcut of its profile: the dialog shows the offcut, and after OK the lot stands in
    ''' prog.mdb with a bar cut from the offcut, which is then planned for the lot.</summary>
    <Fact>
    Public Sub DataServer_OptimisesLotWithStoredOffcuts()
        Los2Importieren()
        Assert.Equal({"Länge: 1500"}, benutzteReste)
        Assert.Equal(2L, CLng(Env.Wert("SELECT COUNT(*) FROM StabDaten WHERE LosName='Los2'")))
        Assert.Equal(1500.0, CDbl(Env.Wert("SELECT RohLaenge FROM StabDaten WHERE LosName='Los2' AND StabNr=1")))
        Assert.Equal(1200.0, CDbl(Env.Wert("SELECT TeileLaenge FROM TeileDaten WHERE LosName='Los2' AND StabNr=1")))
        Assert.Empty(CLS_Rest.GetReste("SY60", "weiss", False))
        Assert.Single(CLS_Rest.GetReste("SY60", "weiss", True))
    End Sub

    Private Shared benutzteReste As String()

    ''' <summary>A lot of the sample profile P70 (machinings Entwaesserung and Griffbohrung) dropped into the data-server
    ''' folder with offcut handling on, as the sample settings ship it: the profile's machinings are read, the offcut
    ''' dialog shows and after OK the lot stands in prog.mdb.</summary>
    <Fact>
    Public Sub DataServer_OptimisesLotOfSampleProfile()
        Env.Start()
        Mod_Main.Settings.ResteVerwaltenUndOptimieren = True
        Try
            XmlLosMitResten("Los5", "P70", "weiss", "<Teiledaten StabNr=""1"" TeileNr=""1"" Laenge=""1000"" AnGehrung=""90"" AbGehrung=""90"" Barcode=""B51""/>")
            Assert.True(Env.WarteAuf(Function() File.Exists(Path.Combine(Env.appPath, "DataServer", "Backup", "Los5.XML"))))
        Finally
            Mod_Main.Settings.ResteVerwaltenUndOptimieren = False
        End Try
        Assert.Equal(1000.0, CDbl(Env.Wert("SELECT TeileLaenge FROM TeileDaten WHERE LosName='Los5'")))
    End Sub

    ''' <summary>Lot Los2 of profile SY60 (parts 3000, 2000, 1200), imported by the data server with the
    ''' stored offcut 1500; the offcut dialog is answered with OK.</summary>
    Private Shared Sub Los2Importieren()
        Env.Start()
        If benutzteReste IsNot Nothing Then Return
        Env.ProfilSY60()
        Mod_Main.Settings.ResteVerwaltenUndOptimieren = True
        Try
            CLS_Rest.AddResteToDatabase("SY60", "weiss", New List(Of Double) From {1500})
            Dim teile As String = ""
            For Each t In {"1|3000|B21", "2|2000|B22", "3|1200|B23"}
                Dim f As String() = t.Split("|"c)
                teile &= "<Teiledaten StabNr=""1"" TeileNr=""" & f(0) & """ Laenge=""" & f(1) & """ AnGehrung=""90"" AbGehrung=""90"" Barcode=""" & f(2) & """>" &
                    "<Werkzeugdaten TeileNr=""" & f(0) & """><ProfilBearb Wkz=""1"" BNr=""7"" XPos=""100"" YPos=""30"" ZPos=""15""/></Werkzeugdaten></Teiledaten>"
            Next
            benutzteReste = XmlLosMitResten("Los2", "SY60", "weiss", teile)
            Assert.True(Env.WarteAuf(Function() File.Exists(Path.Combine(Env.appPath, "DataServer", "Backup", "Los2.XML"))))
        Finally
            Mod_Main.Settings.ResteVerwaltenUndOptimieren = False
        End Try
    End Sub

    ''' <summary>Drops lot <paramref name="los"/> (one 6000 bar of <paramref name="profil"/> in <paramref name="farbe"/> with the parts given) into
    ''' the data-server folder and answers the offcut dialog with OK; returns the offcuts the dialog showed.</summary>
    Private Shared Function XmlLosMitResten(los As String, profil As String, farbe As String, teile As String) As String()
        Dim benutzt As String() = Nothing
        File.WriteAllText(Path.Combine(Env.appPath, "DataServer", los & ".tmp"), "<Datei Name=""" & los & """><OptiZuschnittdaten><Optidaten Name=""" & los & """>" &
            "<Stabdaten StabNr=""1"" Rohlaenge=""6000"" ProfilName=""" & profil & """ Farbe=""" & farbe & """>" & teile & "</Stabdaten></Optidaten></OptiZuschnittdaten></Datei>")
        File.Move(Path.Combine(Env.appPath, "DataServer", los & ".tmp"), Path.Combine(Env.appPath, "DataServer", los & ".XML"))
        Dim dlg As FRM_OptimierungenBenutzteResteAnzeigen = Nothing
        Assert.True(Env.WarteAuf(Function()
                                  dlg = Application.OpenForms.OfType(Of FRM_OptimierungenBenutzteResteAnzeigen).FirstOrDefault()
                                  Return dlg IsNot Nothing
                              End Function))
        dlg.Invoke(Sub()
                       benutzt = CType(dlg.Controls.Find("TV", True)(0), TreeView).Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
                       CType(dlg.Controls.Find("BTN_OK", True)(0), Button).PerformClick()
                   End Sub)
        Return benutzt
    End Function

    ''' <summary>Drops TX lot <paramref name="los"/> (one bar, one 1500 part with the barcode given) and its ET file
    ''' (label 7 <paramref name="etikett"/>) into the data-server folder; returns the folder.</summary>
    Private Shared Function TxLos(los As String, etikett As String, barcode As String) As String
        Dim dir As String = Path.Combine(Env.appPath, "DataServer")
        File.WriteAllText(Path.Combine(dir, los & ".ET"), "EDN0007T" & etikett & vbCrLf)
        File.WriteAllText(Path.Combine(dir, los & ".tmp"), "KBN001TBP1      L60000" & vbCrLf & "KSN001" & vbCrLf & "KTN0001L15000BI" & barcode & ";DE000007XXXXX" & vbCrLf)
        File.Move(Path.Combine(dir, los & ".tmp"), Path.Combine(dir, los & ".TX"))
        Return dir
    End Function

    Private Shared quamevexServer As SYRINEX_Quamevex_Server, quamevexAds As TwinCAT.Ads.TcAdsClient

    ''' <summary>The PLC stand-in with the request structures and one QUAMEVEX server for all tests
    ''' (a second server would answer each request too); returns a client on the PLC side.</summary>
    Private Shared Function QuamevexPlc() As TwinCAT.Ads.TcAdsClient
        Env.Start()
        If quamevexServer Is Nothing Then
            TwinCAT.Ads.PlcRuntime.LoadTpy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "quamevex.tpy"), Mod_Main.Settings.ADS_NetID, Mod_Main.Settings.ADS_Port)
            quamevexServer = New SYRINEX_Quamevex_Server
            quamevexAds = New TwinCAT.Ads.TcAdsClient
            quamevexAds.Connect(Mod_Main.Settings.ADS_NetID, Mod_Main.Settings.ADS_Port)
        End If
        Return quamevexAds
    End Function

    ''' <summary>The PLC asks for bar 1 of Los2 (trigger set): the answer (bar, profile and machining
    ''' data) is written into the request structure, the error flag is cleared and the trigger reset.</summary>
    <Fact>
    Public Sub QuamevexRequest_WritesBarStructure()
        Los2Importieren()
        Dim plc = QuamevexPlc()
        plc.WriteSymbol("MAIN.QuamevexStab.FehlerBo", True, False)
        plc.WriteSymbol("MAIN.QuamevexStab.Losname", "Los2", False)
        plc.WriteSymbol("MAIN.QuamevexStab.StabNr", 1UI, False)
        plc.WriteSymbol("MAIN.QuamevexStab.Stablaenge", 1500.0, False)
        plc.WriteSymbol("MAIN.QuamevexStab.Trigger", True, False)
        Assert.True(Env.WarteAuf(Function() Not CBool(plc.ReadSymbol("MAIN.QuamevexStab.Trigger", GetType(Boolean), False))))
        Assert.Equal("", CStr(plc.ReadSymbol("MAIN.QuamevexStab.FehlerS", GetType(String), False)))
        Assert.False(CBool(plc.ReadSymbol("MAIN.QuamevexStab.FehlerBo", GetType(Boolean), False)))
        Dim x = Xml.Linq.XElement.Parse(New TCXMLDATASRVLib.TcXmlDataSrv().WriteSymbolToXml(Mod_Main.Settings.ADS_NetID, Mod_Main.Settings.ADS_Port, "MAIN.QuamevexStab", ""))
        Assert.Equal("1", x.Element("AnzahlTeile").Value)
        Assert.Equal("SY60", x.Element("P").Element("P_Kopf").Element("P_Name").Value)
        Assert.Equal("20", x.Element("P").Element("WB").Element("WB_QuamevexLaenge").Value)
        Assert.Equal("B23", x.Elements("TD")(0).Element("TD_Barcode").Value)
        Assert.Equal("1200", x.Elements("TD")(0).Element("TD_TeileLaenge").Value)
    End Sub

    ''' <summary>A part request by barcode: only the part asked for (B22 on bar 2 of Los2) is written into
    ''' the part structure itself, without the bar totals of a bar request.</summary>
    <Fact>
    Public Sub QuamevexPartRequest_WritesThePartAskedFor()
        Los2Importieren()
        Dim plc = QuamevexPlc()
        plc.WriteSymbol("MAIN.QuamevexTeil.Barcode", "B22", False)
        plc.WriteSymbol("MAIN.QuamevexTeil.Stablaenge", 6000.0, False)
        plc.WriteSymbol("MAIN.QuamevexTeil.Trigger", True, False)
        Assert.True(Env.WarteAuf(Function() Not CBool(plc.ReadSymbol("MAIN.QuamevexTeil.Trigger", GetType(Boolean), False))))
        Assert.Equal("", CStr(plc.ReadSymbol("MAIN.QuamevexTeil.FehlerS", GetType(String), False)))
        Dim x = Xml.Linq.XElement.Parse(New TCXMLDATASRVLib.TcXmlDataSrv().WriteSymbolToXml(Mod_Main.Settings.ADS_NetID, Mod_Main.Settings.ADS_Port, "MAIN.QuamevexTeil", ""))
        Assert.Null(x.Element("AnzahlTeile"))
        Assert.Equal("B22", x.Elements("TD_Barcode").Single().Value)
        Assert.Equal("2000", x.Element("TD_TeileLaenge").Value)
        Assert.Equal("2", x.Element("TD_StabNr").Value)
    End Sub

    ''' <summary>Offcuts: add, plan (then hidden from the free list), cancel planning, change length, delete.</summary>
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
        CLS_Rest.ChangeVerplanung(reste(0).ID, "", 0)
        Assert.Equal(2, CLS_Rest.GetReste("P1", "weiss", False).Count)
        Dim rest As CLS_Rest = CLS_Rest.GetRest(reste(1).ID)
        rest.Laenge = 750
        rest.Update()
        Assert.Equal(750.0, CLS_Rest.GetRest(reste(1).ID).Laenge)
        CLS_Rest.DeleteReste(reste.Select(Function(r) r.ID).ToList())
        Assert.Empty(CLS_Rest.GetReste("P1", "weiss", True))
    End Sub

    ''' <summary>The print server prints a part's label data from table Druckdaten (to a file when no network
    ''' printer is set); a part without label data is not printed.</summary>
    <Fact>
    Public Sub PrintServer_PrintsLabelOfPart()
        Env.Start()
        Env.Sql("prog.mdb", "INSERT INTO Druckdaten (LosName, StabNr, TeileNr, Etikettendaten) VALUES ('LosD', 1, 5, 'LABEL-5')")
        Dim ps As New CLS_PrintserverSchnittstelle
        ps.PrintServer.progMdbPath = Path.Combine(Env.appPath, "System", "prog.mdb")
        Mod_Main.Settings.DruckerTypIntermecSelbstDruckenNetzwerk = False
        Try
            Assert.True(ps.DoWork("LosD", 5))
            Assert.Equal("LABEL-5", File.ReadAllText(Path.Combine(Mod_Main.Settings.PC_Printserver_Pfad, "LosD_5.prn")))
            Assert.False(ps.DoWork("LosD", 6))
        Finally
            Mod_Main.Settings.DruckerTypIntermecSelbstDruckenNetzwerk = True
        End Try
    End Sub

    ''' <summary>Labels from the main screen (Shift+F2, Shell~ShowCOMObject~NordaRa.clsNordaRa~ShowPrintserver): the
    ''' print server the program started lists a lot read with its label file, and its label is printed and printed
    ''' again on the network printer the sample settings name (the label-printer stand-in on this machine).</summary>
    <Fact>
    Public Sub PrintServer_PrintsAndReprintsLotLabelOnNetworkPrinter()
        Env.Start()
        Dim dir As String = TxLos("Los6", "LABEL-LOS6", "B61")
        Assert.True(Env.WarteAuf(Function() File.Exists(Path.Combine(dir, "Backup", "Los6.TX"))))
        Using drucker As New LabelPrinter.Etikettendrucker()
            Env.DialogAction = Sub(f)
                                   CType(f.Controls.Find("ComboBox1", True)(0), ComboBox).SelectedItem = "Los6"
                                   Dim drucken As Button = CType(f.Controls.Find("BTN_Drucken", True)(0), Button)
                                   drucken.PerformClick()
                                   drucken.PerformClick()
                                   f.Close()
                               End Sub
            Env.Taste("btnShftF02")
            Assert.True(Env.WarteAuf(Function() drucker.Auftraege.Length = 2))
            Assert.Equal({"LABEL-LOS6", "LABEL-LOS6"}, drucker.Auftraege)
        End Using
    End Sub

    ''' <summary>Offcuts from the main screen (Shift+F1, Shell~ShowCOMObject~NordaRa.clsNordaRa~ShowResteverwaltung):
    ''' an offcut added in the control's dialog is listed; a lot of its profile and colour dropped into the data-server
    ''' folder is then optimised with it (the offcut dialog shows it, a bar of the lot is cut from it) and the list
    ''' shows it planned for the lot.</summary>
    <Fact>
    Public Sub Offcuts_AddedInControl_ListedAndUsedForLot()
        Env.Start()
        Env.ProfilSY60()
        Env.Taste("btnShftF01")
        Dim rv As Control = Application.OpenForms.Cast(Of Form)().SelectMany(Function(f) f.Controls.OfType(Of CLS_Resteverwaltung)()).First()
        Dim leiste As ToolStrip = CType(rv.Controls.Find("ToolStrip1", True)(0), ToolStrip)
        CType(leiste.Items("TSC_Profil"), ToolStripComboBox).SelectedItem = "SY60"
        leiste.Items("TSC_Farbe").Text = "grau"
        Env.DialogAction = Sub(f)
                               CType(f, FRM_RestAdd).Value = New List(Of Double) From {1800}
                               CType(f.Controls.Find("BTN_OK", True)(0), Button).PerformClick()
                           End Sub
        leiste.Items("TSB_Add").PerformClick()
        Dim dgv As DataGridView = CType(rv.Controls.Find("DGV", True)(0), DataGridView)
        Dim zeile As Func(Of DataGridViewRow) = Function() dgv.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CDbl(r.Cells("Laenge").Value) = 1800)
        Assert.Equal("grau", CStr(zeile().Cells("ProfilFarbe").Value))

        Dim benutzt As String() = Nothing
        Mod_Main.Settings.ResteVerwaltenUndOptimieren = True
        Try
            benutzt = XmlLosMitResten("Los4", "SY60", "grau",
                "<Teiledaten StabNr=""1"" TeileNr=""1"" Laenge=""2500"" AnGehrung=""90"" AbGehrung=""90"" Barcode=""B41""/>" &
                "<Teiledaten StabNr=""1"" TeileNr=""2"" Laenge=""1500"" AnGehrung=""90"" AbGehrung=""90"" Barcode=""B42""/>")
            Assert.True(Env.WarteAuf(Function() CStr(zeile().Cells("VerplantLos").Value) = "Los4"))
        Finally
            Mod_Main.Settings.ResteVerwaltenUndOptimieren = False
        End Try
        Assert.Equal({"Länge: 1800"}, benutzt)
        Assert.Equal(1500.0, CDbl(Env.Wert("SELECT TeileLaenge FROM TeileDaten WHERE LosName='Los4' AND StabNr IN (SELECT StabNr FROM StabDaten WHERE LosName='Los4' AND RohLaenge=1800)")))
    End Sub

    ''' <summary>XML is written into the members of a PLC structure symbol (PLC stand-in).</summary>
    <Fact>
    Public Sub WriteXmlToSymbol_FillsStructureMembers()
        Env.Start()
        Dim tpy As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plc.TPY")
        TwinCAT.Ads.PlcRuntime.LoadTpy(tpy, Mod_Main.Settings.ADS_NetID, Mod_Main.Settings.ADS_Port)
        Dim ads As New CLS_Ads(Mod_Main.Settings.ADS_NetID, Mod_Main.Settings.ADS_Port)
        ads.ADS_Connect()
        Assert.Equal(0L, ads.WriteXmlToSymbol(".ShowPlcVars", "<dataentry><Request>true</Request><PLCVars>Los7</PLCVars></dataentry>"))
        Assert.Equal("Los7", CStr(ads.ReadSymbol(".ShowPlcVars.PLCVars", GetType(String), False)))
        Assert.True(CBool(ads.ReadSymbol(".ShowPlcVars.Request", GetType(Boolean), False)))
    End Sub

    ''' <summary>A QUAMEVEX request of the PLC (trigger set) is queued and answered: for a bar the
    ''' sample data cannot serve, the error flag and text are set and the trigger is reset.</summary>
    <Fact>
    Public Sub QuamevexRequest_IsAnswered_ErrorFlagWhenDataMissing()
        Env.Start()
        Dim plc = QuamevexPlc()
        plc.WriteSymbol("MAIN.QuamevexStab.Losname", "Los1", False)
        plc.WriteSymbol("MAIN.QuamevexStab.StabNr", 1UI, False)
        plc.WriteSymbol("MAIN.QuamevexStab.Stablaenge", 6000.0, False)
        plc.WriteSymbol("MAIN.QuamevexStab.Trigger", True, False)
        Dim ende As Date = Now.AddSeconds(10)
        While CBool(plc.ReadSymbol("MAIN.QuamevexStab.Trigger", GetType(Boolean), False)) AndAlso Now < ende
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Assert.False(CBool(plc.ReadSymbol("MAIN.QuamevexStab.Trigger", GetType(Boolean), False)))
        Assert.True(CBool(plc.ReadSymbol("MAIN.QuamevexStab.FehlerBo", GetType(Boolean), False)))
        Assert.StartsWith("Fehler in CLS_QUAMEVEX_Server_Puffer", CStr(plc.ReadSymbol("MAIN.QuamevexStab.FehlerS", GetType(String), False)))
    End Sub

    ''' <summary>The PLC variable browser reads the .TPY beside a PLC project (the sample machine's Maschine.pro), whose
    ''' path is typed into its box, once the box is left, and lists its symbols; the keys typed before load nothing.</summary>
    <Fact>
    Public Sub PlcVarLoader_ListsSymbolsOfTpy()
        Dim f As New CLS_PlcVarLoader(Nothing, "")
        f.Show()
        Dim pro As String = Path.Combine(Env.Start(), "Maschine.pro")
        Dim tv As TreeView = CType(f.Controls.Find("TreeView1", True)(0), TreeView)
        Dim cmb As ComboBox = CType(f.Controls.Find("CMB_Filenames", True)(0), ComboBox)
        Dim meldungen As Integer = Env.Meldungen.Count
        cmb.Focus()
        For i As Integer = pro.Length - 6 To pro.Length
            cmb.Text = pro.Substring(0, i)
        Next
        tv.Focus()
        Env.Warte()
        Assert.Equal(meldungen, Env.Meldungen.Count)
        Assert.Equal({pro}, cmb.Items.Cast(Of String)())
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

    ''' <summary>The loading list draws the released bars of open lots (Los1 from the data server);
    ''' a finished lot is left out.</summary>
    <Fact>
    Public Sub LoadingList_DrawsOpenLotsOnly()
        Env.Start()
        Dim prog As String = Path.Combine(Env.appPath, "System", "prog.mdb")
        Dim offen As Integer = Gezeichnet(CLS_Datei.PaintBeladelist(prog, Mod_Main.Settings.Path_Profil, Mod_Main.E_MachineID.BRALANOR)(0))
        Env.Sql("prog.mdb", "UPDATE LosNamen SET Fertig='2024-01-01 00:00:00' WHERE LosName='Los1'")
        Try
            Dim fertig As Integer = Gezeichnet(CLS_Datei.PaintBeladelist(prog, Mod_Main.Settings.Path_Profil, Mod_Main.E_MachineID.BRALANOR)(0))
            Assert.True(offen > fertig, offen & " > " & fertig)
        Finally
            Env.Sql("prog.mdb", "UPDATE LosNamen SET Fertig=NULL WHERE LosName='Los1'")
        End Try
    End Sub

    Private Function Gezeichnet(bmp As Drawing.Bitmap) As Integer
        Dim n As Integer = 0
        For x As Integer = 0 To bmp.Width - 1
            For y As Integer = 0 To bmp.Height - 1
                If bmp.GetPixel(x, y).ToArgb <> Drawing.Color.White.ToArgb Then n += 1
            Next
        Next
        Return n
    End Function

    ''' <summary>Settings are saved to the settings file and read back from it.</summary>
    <Fact>
    Public Sub Settings_SavedAndReadBack()
        Dim s As New CLS_Settings With {.Datei = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".xml")}
        Assert.Equal(4.0, s.Saegeblattbreite)
        s.Saegeblattbreite = 3.5
        Dim s2 As New CLS_Settings With {.Datei = s.Datei}
        Assert.Equal(3.5, s2.Saegeblattbreite)
    End Sub

    ''' <summary>A TX lot whose last line ends with the continuation "C" is refused with a message naming that line.</summary>
    <Fact>
    Public Sub DataServer_TxLotEndingInContinuation_NamesItsLastLine()
        Env.Start()
        Dim dir As String = Path.Combine(Env.appPath, "DataServer")
        File.WriteAllText(Path.Combine(dir, "Los7.tmp"), "KBN001TBP1      L60000" & vbCrLf & "KSN001" & vbCrLf & "KTN0001L15000BIB71;C")
        File.Move(Path.Combine(dir, "Los7.tmp"), Path.Combine(dir, "Los7.TX"))
        Dim fehler As String = Path.Combine(dir, "Los7_Error.TXT")
        Assert.True(Env.WarteAuf(Function() File.Exists(fehler) AndAlso File.ReadAllText(fehler).Contains("keine weiteren Zeile 3:KTN0001L15000BIB71;C")))
    End Sub

    ''' <summary>A lot whose steel part has no PVC part number (empty attribute) is imported like the others.</summary>
    <Fact>
    Public Sub DataServer_ImportsLotWithSteelPartWithoutPvcNumber()
        Env.Start()
        Dim dir As String = Path.Combine(Env.appPath, "DataServer")
        File.WriteAllText(Path.Combine(dir, "Los9.tmp"), "<Datei Name=""Los9""><OptiZuschnittdaten><Optidaten Name=""Los9""><Stabdaten StabNr=""1"" Rohlaenge=""6000"" ProfilName=""P1"" Farbe=""weiss"">" &
            "<Teiledaten StabNr=""1"" TeileNr=""1"" Laenge=""900"" AnGehrung=""90"" AbGehrung=""90"" Barcode=""B91""/></Stabdaten></Optidaten>" &
            "<StahlOptidaten Name=""Los9""><StahlStabdaten StabNr=""1"" Rohlaenge=""6000""><StahlTeiledaten StabNr=""1"" TeileNr=""1"" Laenge=""850"" PVCTeileNr=""""/></StahlStabdaten></StahlOptidaten></OptiZuschnittdaten></Datei>")
        File.Move(Path.Combine(dir, "Los9.tmp"), Path.Combine(dir, "Los9.XML"))
        Assert.True(Env.WarteAuf(Function() File.Exists(Path.Combine(dir, "Backup", "Los9.XML")) OrElse File.Exists(Path.Combine(dir, "Los9.XML.ERR"))))
        Assert.Equal(1L, CLng(Env.Wert("SELECT COUNT(*) FROM TeileDaten WHERE LosName='Los9'")))
    End Sub

    ''' <summary>A data server whose folder does not exist yet creates it and imports a lot dropped there.</summary>
    <Fact>
    Public Sub DataServer_CreatesMissingFolder_AndImportsLotDroppedThere()
        Env.Start()
        Dim alt As String = Mod_Main.Settings.DataServerPath
        Dim neu As String = Path.Combine(Env.appPath, "DataServerNeu")
        Mod_Main.Settings.DataServerPath = neu
        Try
            Dim server As New SYRINEX_DataServer
            File.WriteAllText(Path.Combine(neu, "Los8.tmp"), "<Datei Name=""Los8""><OptiZuschnittdaten><Optidaten Name=""Los8""><Stabdaten StabNr=""1"" Rohlaenge=""6000"" ProfilName=""P1"" Farbe=""weiss"">" &
                "<Teiledaten StabNr=""1"" TeileNr=""1"" Laenge=""900"" AnGehrung=""90"" AbGehrung=""90"" Barcode=""B81""/></Stabdaten></Optidaten></OptiZuschnittdaten></Datei>")
            File.Move(Path.Combine(neu, "Los8.tmp"), Path.Combine(neu, "Los8.XML"))
            Assert.True(Env.WarteAuf(Function() CLng(Env.Wert("SELECT COUNT(*) FROM TeileDaten WHERE LosName='Los8'")) = 1))
        Finally
            Mod_Main.Settings.DataServerPath = alt
        End Try
    End Sub
End Class
