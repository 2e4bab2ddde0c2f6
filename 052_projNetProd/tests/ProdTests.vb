''' <summary>The jobs of clsNetProd as 019 reaches them, on the test machine folder.</summary>
Public Class ProdTests

    ''' <summary>
    ''' Returns the bar rows of one lot ordered by StabNr, or an empty table once the lot is
    ''' deleted; the deletion and re-order tests count these rows.
    ''' </summary>
    Private Shared Function Stab(los As String) As DataTable
        Return Sql("prog.mdb", "SELECT * FROM StabDaten WHERE LosName='" & los & "' ORDER BY StabNr")
    End Function

    <Fact>
    Public Sub ProddatenListsOpenLotsAndReleasesTheCurrentOneBehindTheRunningBars()
        Dim p = Start()
        p.showProddaten()
        Dim f = projNetProd.modNetProd.fProdDaten
        Assert.True(f.Visible)
        ' Reads the LosName cell of every grid row; C3 must be missing because its bar has Fertig
        ' set.
        Dim lose = Enumerable.Range(0, f.gridProd.Rows.Count).Select(Function(r) Convert.ToString(f.gridProd(r, "LosName"))).ToList()
        Assert.Contains("A1", lose)
        Assert.Contains("B2", lose)
        Assert.DoesNotContain("C3", lose)
        ' The highest ID among bars that are released but not finished; in the seeded data that is
        ' only bar 7 of B2, so E5's two bars are expected at IDs 8 and 9.
        Dim laufend = CInt(Sql("prog.mdb", "SELECT MAX(ID) FROM StabDaten WHERE Freigabe IS NOT NULL AND Fertig IS NULL").Rows(0)(0))
        Waehle(f.gridProd, "LosName", "E5")
        f.mnuFreigabe.PerformClick()
        Dim t = Sql("prog.mdb", "SELECT ID, Freigabe IS NOT NULL FROM StabDaten WHERE LosName='E5' ORDER BY StabNr")
        ' The IS NOT NULL test comes back as a Long here, hence 1L rather than True.
        Assert.Equal(1L, t.Rows(0)(1))
        ' The released bars get the places behind the bars still in production.
        Assert.Equal({laufend + 1, laufend + 2}, t.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ID"))).ToArray())
        ' The third entry of the view menu switches the layout, after which the fourth grid column
        ' is bound to StabNr.
        f.mnuAnsicht.DropDownItems(2).PerformClick()
        Assert.Equal("StabNr", f.gridProd.Columns(3).DataField)
    End Sub

    <Fact>
    Public Sub ProddatenDeletesTheCurrentJobAndTheBarsFinishedUpToTheDate()
        Dim p = Start()
        p.showProddaten()
        Dim f = projNetProd.modNetProd.fProdDaten
        ' The overview form is shared between tests, so view 0 is set explicitly in case another
        ' test left a different view active.
        f.setAnsicht(0)
        Waehle(f.gridProd, "LosName", "D4")
        f.mnuDelJob.PerformClick()
        Assert.Equal(0, Stab("D4").Rows.Count)
        Assert.Equal(0, Sql("prog.mdb", "SELECT * FROM Druckdaten WHERE LosName='D4'").Rows.Count)
        Assert.Equal(0, Sql("prog.mdb", "SELECT * FROM LosNamen WHERE LosName='D4'").Rows.Count)
        ' C3 was finished on 2026-02-01, before this date, so it is removed, while A1's two
        ' unfinished bars must survive.
        f.dtpTermin.Value = New Date(2026, 2, 15)
        f.mnuDelTermin.PerformClick()
        Assert.Equal(0, Stab("C3").Rows.Count)
        Assert.Equal(2, Stab("A1").Rows.Count)
    End Sub

    <Fact>
    Public Sub EditProdListsReleasedPiecesAndInsertsANewBarAsReCutLot()
        Dim p = Start()
        p.editProddaten()
        Dim f = projNetProd.modNetProd.fEditProd
        Assert.True(f.Visible)
        Dim lose = Enumerable.Range(0, f.gridList.Rows.Count).Select(Function(r) Convert.ToString(f.gridList(r, "LosName"))).ToList()
        Assert.Contains("B2", lose)
        Assert.DoesNotContain("A1", lose)
        ' DialogAction must be set before the call that opens the modal insert dialog; it fills
        ' profile, piece length and name and confirms with OK.
        DialogAction = Sub(d)
                           Dim b = CType(d, projNetProd.frmInsertBar)
                           b.cboProf.Text = "P99"
                           b.txtTeil.Text = "1500"
                           b.txtBez.Text = "Neu"
                           b.btnOK.PerformClick()
                       End Sub
        ' NewBar opens the dialog; Insert then writes the new bar and piece to the database as a
        ' lot whose name starts with ReCut.
        Fkt(f, "EditProduktion", "NewBar")
        Fkt(f, "EditProduktion", "Insert")
        Dim stab = Sql("prog.mdb", "SELECT LosName, Bezeichnung FROM StabDaten WHERE ProfilName='P99'")
        Assert.Equal(1, stab.Rows.Count)
        Dim los = CStr(stab.Rows(0)("LosName"))
        Assert.StartsWith("ReCut", los)
        ' The stored name gets a leading # in front of the entered "Neu".
        Assert.Equal("#Neu", stab.Rows(0)("Bezeichnung"))
        Dim teil = Sql("prog.mdb", "SELECT * FROM TeileDaten WHERE LosName='" & los & "'")
        Assert.Equal(1500.0, CDbl(teil.Rows(0)("TeileLaenge")))
        ' No angle is entered in the dialog, yet the piece is stored with a start mitre of 90.
        Assert.Equal(90.0, CDbl(teil.Rows(0)("AnGehrung")))
    End Sub

    <Fact>
    Public Sub EditProdInsertsTheFirstLotIntoEmptyLotTables()
        Dim p = Start()
        ' The lots are put aside for the other tests and brought back afterwards.
        Sql("prog.mdb", "CREATE TABLE L0 AS SELECT * FROM LosNamen; CREATE TABLE S0 AS SELECT * FROM StabDaten; DELETE FROM LosNamen; DELETE FROM StabDaten;")
        Try
            p.editProddaten()
            DialogAction = Sub(d)
                               Dim b = CType(d, projNetProd.frmInsertBar)
                               b.cboProf.Text = "P98"
                               b.txtTeil.Text = "900"
                               b.btnOK.PerformClick()
                           End Sub
            ' With both lot tables empty, the insert must still create the first lot.
            Fkt(projNetProd.modNetProd.fEditProd, "EditProduktion", "NewBar")
            Fkt(projNetProd.modNetProd.fEditProd, "EditProduktion", "Insert")
            Assert.Equal(1, Sql("prog.mdb", "SELECT LosName FROM StabDaten WHERE ProfilName='P98'").Rows.Count)
        Finally
            Sql("prog.mdb", "DELETE FROM LosNamen; DELETE FROM StabDaten; INSERT INTO LosNamen SELECT * FROM L0; INSERT INTO StabDaten SELECT * FROM S0; DROP TABLE L0; DROP TABLE S0;")
        End Try
    End Sub

    <Fact>
    Public Sub NachfertigungWritesTheSelectedPieceAsReCutJobFile()
        Dim p = Start()
        p.showNachf()
        Dim f = projNetProd.modNetProd.fNachf
        Assert.True(f.Visible)
        ' Fluegel is A1's bar 2 (profile P80) with its single piece 3 "Links", which the job file
        ' must carry.
        Waehle(f.gridWahl, "Bezeichnung", "Fluegel")
        f.mnuAddSelect.PerformClick()
        ' The existing ReCut files are recorded first, so the new file is found by difference;
        ' Single fails if none or more than one was written.
        Dim vorher = Directory.GetFiles(Path.Combine(appPath, "Prod"), "ReCut*.xml")
        f.mnuNachf.PerformClick()
        Dim neu = Directory.GetFiles(Path.Combine(appPath, "Prod"), "ReCut*.xml").Except(vorher).Single()
        Dim x = XDocument.Load(neu)
        Dim stab = x.Descendants("Stabdaten").Single()
        Assert.Equal("P80", stab.Attribute("ProfilName").Value)
        Assert.Equal("Links", stab.Element("Teiledaten").Attribute("Bezeichnung").Value)
        Assert.Equal("1", x.Descendants("Optidaten").Single().Attribute("Release").Value)
    End Sub

    <Fact>
    Public Sub NachfertigungWritesAProfileNameWithAnAmpersandAsAValidJobFile()
        Dim p = Start()
        ' Adds lot G7 with a profile name containing &, which must be escaped in the XML so the
        ' file loads and gives back P&80 unchanged.
        Sql("prog.mdb", "INSERT INTO LosNamen (LosName, LadeDatum) VALUES ('G7','2026-03-06 08:00:00');" &
            "INSERT INTO StabDaten (ID, LosName, StabNr, Laufbahn, Bezeichnung, ProfilName, RohLaenge) VALUES (9,'G7',1,0,'Sprosse','P&80',6000);" &
            "INSERT INTO TeileDaten (LosName, StabNr, TeileNr, Bezeichnung, TeileLaenge, AnGehrung, AbGehrung) VALUES ('G7',1,1,'Quer',600,90,90);")
        p.showNachf()
        Dim f = projNetProd.modNetProd.fNachf
        Waehle(f.gridWahl, "Bezeichnung", "Sprosse")
        f.mnuAddSelect.PerformClick()
        Dim vorher = Directory.GetFiles(Path.Combine(appPath, "Prod"), "ReCut*.xml")
        f.mnuNachf.PerformClick()
        Dim neu = Directory.GetFiles(Path.Combine(appPath, "Prod"), "ReCut*.xml").Except(vorher).Single()
        Assert.Equal("P&80", XDocument.Load(neu).Descendants("Stabdaten").Single().Attribute("ProfilName").Value)
    End Sub

    <Fact>
    Public Sub PlcReCutRequestOfAnUnknownBarcodeAnswersNoDataFound()
        Start().showNachf()
        ' The request is a command and a barcode separated by #; BC-XX matches no row in
        ' TeileDaten.
        SetPlc("Value", "AddPieceBarcodeIfVisible#BC-XX")
        SetPlc("bReq", True)
        ' The program answers the request by resetting bReq, after its result.
        Assert.True(WarteAuf(Function() Not CBool(Plc("bReq", GetType(Boolean)))))
        Assert.Equal(3, CInt(Plc("errNumber", GetType(Integer))))
        Assert.Equal("No Data found!", CStr(Plc("errText", GetType(String))))
    End Sub

    <Fact>
    Public Sub ReorderJobMovesTheSelectedGroupIntoAnOptiCutJob()
        Dim p = Start()
        p.showReorderJob()
        Dim f = projNetProd.modNetProd.fReorderJob
        Assert.True(f.Visible)
        ' F6 has one bar with two pieces, so the generated OptiCut file must hold two Teiledaten
        ' while the lot's rows disappear from TeileDaten and StabDaten.
        Waehle(f.gridWahl, "LosName", "F6")
        f.mnuAddSelect.PerformClick()
        f.mnuGenJob.PerformClick()
        ' Single presumes no other OptiCut file sits in the Prod folder.
        Dim datei = Directory.GetFiles(Path.Combine(appPath, "Prod"), "OptiCut*.xml").Single()
        Assert.Equal(2, XDocument.Load(datei).Descendants("Teiledaten").Count)
        Assert.Equal(0, Sql("prog.mdb", "SELECT * FROM TeileDaten WHERE LosName='F6'").Rows.Count)
        Assert.Equal(0, Stab("F6").Rows.Count)
    End Sub

    <Fact>
    Public Sub FlexProdanzeigeShowsTheLotsAndTheirPieces()
        Dim p = Start()
        p.showFlexProdanzeige("")
        Dim f = projNetProd.modNetProd.fFlexProdanzeige
        Assert.True(f.Visible)
        Dim texte As New List(Of String)
        ' Every cell is read, so the lot name is found whichever row or column the display puts it
        ' in.
        For r As Integer = 0 To f.grid.Rows.Count - 1
            For c As Integer = 0 To f.grid.Cols.Count - 1
                texte.Add(Convert.ToString(f.grid(r, c)))
            Next
        Next
        Assert.Contains("A1", texte)
    End Sub

    <Fact>
    Public Sub AuftragLadenCopiesThePickedOrderIntoTheProductionFolder()
        Dim p = Start()
        Dim auftrag = Path.Combine(appPath, "JOBS", "A100.xml")
        ' In the file dialog the visible editable combo box is the file name field; the Open
        ' button is matched with any & mnemonic marker removed.
        DialogAction = Sub(d)
                           Dim name = AlleControls(d).OfType(Of ComboBox)().First(Function(c) c.Visible AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                           name.Text = auftrag
                           AlleControls(d).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                       End Sub
        p.showProddaten()
        ' The dialog answer is already set, so this click picks A100.xml and copies it into Prod.
        projNetProd.modNetProd.fProdDaten.mnuAuftragLaden.PerformClick()
        Assert.True(File.Exists(Path.Combine(appPath, "Prod", "A100.xml")))
    End Sub

    Private Shared Function AlleControls(c As Control) As IEnumerable(Of Control)
        ' Walks the control tree depth first, yielding each control followed by all its
        ' descendants.
        Return c.Controls.Cast(Of Control)().SelectMany(Function(k) {k}.Concat(AlleControls(k)))
    End Function

    ''' <summary>A function key of the form, as clsFormRes hands it on when the key is released.</summary>
    Private Shared Sub Fkt(f As Form, fkt As String, subFkt As String)
        ' buttonUp True stands for the key release, the moment the handler acts on.
        Dim e As New ProjNetMain.clsFormRes.evUserFktArgs With {.fktName = fkt, .subFktName = subFkt, .buttonUp = True}
        ' The handler is private, so it is found and called through reflection with NonPublic and
        ' Instance binding flags.
        f.GetType().GetMethod("resF_evUserFkt", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {e})
    End Sub

End Class
