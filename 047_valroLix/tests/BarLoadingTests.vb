Imports valroLix

''' <summary>
''' The loading station acknowledges bars of the loading list, the query BeladeProdMenge of prog.mdb:
''' clsCommWithPLC stamps the bar's StabDaten.BarInput in the database and in the list.
''' </summary>
Public Class BarLoadingTests
    ''' <summary>
    ''' The loading list as the part's callers hand it over: the list's rows in the data set "PVC", with the
    ''' part's own Jet connection (System.Data.OleDb of the part).
    ''' </summary>
    Private Shared Function LoadingList(rows As Data.DataTable) As clsCommWithPLC.clsCommData
        Dim ds As New Data.DataSet("PVC")
        ds.Tables.Add(rows)
        rows.TableName = "BeladeProdMenge"
        Dim conn As Object = Activator.CreateInstance(GetType(clsCommWithPLC).Assembly.GetType("System.Data.OleDb.OleDbConnection"),
                                                      "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(Env.appPath, "System", "prog.mdb"))
        Return New clsCommWithPLC.clsCommData With {.ds = ds, .dsListe = "BeladeProdMenge", .connDatabase = conn}
    End Function

    <Fact>
    Public Sub QuitBarStampsTheFirstOpenBarOfTheLoadingList()
        Env.Start()
        Env.Sql("prog.mdb", "INSERT INTO LosNamen (LosName) VALUES ('Q1'); INSERT INTO StabDaten (ID, LosName, StabNr, ProfilName, Freigabe) VALUES " &
                "(1,'Q1',1,'P70','2026-03-01 08:00:00'),(2,'Q1',2,'P70','2026-03-01 08:00:00')")
        Dim daten = LoadingList(Env.Sql("prog.mdb", "SELECT * FROM BeladeProdMenge WHERE LosName = 'Q1'"))

        Assert.Equal(2, New clsCommWithPLC(Env.appPath).Set_QuitBar(daten, New clsCommWithPLC.cAdsConnection With {.msgPlcVarName = ""}))

        Dim bars = Env.Sql("prog.mdb", "SELECT StabNr, BarInput FROM StabDaten WHERE LosName = 'Q1' ORDER BY StabNr")
        Assert.NotEqual("", bars.Rows(0)("BarInput").ToString())
        Assert.True(IsDBNull(bars.Rows(1)("BarInput")))
        Assert.Equal(bars.Rows(0)("BarInput").ToString(), daten.ds.Tables(0).Rows(0)("BarInput").ToString())
    End Sub

    ''' <summary>
    ''' The cut lengths of a bar: its pieces in their order on the bar (TeileDaten.TeilePos), measured
    ''' against the bar's standard length (StabDaten.Normlaenge) where that is longer than the raw length.
    ''' </summary>
    <Fact>
    Public Sub CutLengthsFollowThePiecePositionsUpToTheStandardLength()
        Env.Start()
        Env.Sql("prog.mdb", "INSERT INTO StabDaten (ID, LosName, StabNr, ProfilName, RohLaenge, Normlaenge) VALUES (1,'N1',1,'P70',6000,6500);" &
                "INSERT INTO TeileDaten (LosName, StabNr, TeileNr, TeileLaenge, TeilePos) VALUES ('N1',1,1,3000,2),('N1',1,2,3200,1)")
        Dim bar As New clsBarData(Env.appPath, Path.Combine(Env.appPath, "System", "prog.mdb"), "P70", "", "N1", {1L}, 0, 0)

        Assert.True(bar.SetBarCutLengths())

        Dim liste = bar.TextMinBarList
        Assert.True(liste.IndexOf(Format(3200.0, "0.0")) < liste.IndexOf(Format(3000.0, "0.0")), liste)
        Assert.DoesNotContain("!!", liste)
    End Sub

    ''' <summary>
    ''' An acknowledgement taken back while every listed bar is acknowledged puts the bar behind them.
    ''' </summary>
    <Fact>
    Public Sub ClearedAcknowledgementOfAFullyAcknowledgedListGoesLast()
        Env.Start()
        Env.Sql("prog.mdb", "INSERT INTO LosNamen (LosName) VALUES ('Q2'); INSERT INTO StabDaten (ID, LosName, StabNr, ProfilName, Freigabe, BarInput) VALUES " &
                "(1,'Q2',1,'P70','2026-03-01 08:00:00','x'),(2,'Q2',2,'P70','2026-03-01 08:00:00','x'),(3,'Q2',3,'P70','2026-03-01 08:00:00','x')")
        Dim daten = LoadingList(Env.Sql("prog.mdb", "SELECT * FROM BeladeProdMenge WHERE LosName = 'Q2'"))

        Assert.Equal(2, New clsCommWithPLC(Env.appPath).Set_QuitBar(daten, New clsCommWithPLC.cAdsConnection With {.msgPlcVarName = ""}, 1))

        Dim bars = Env.Sql("prog.mdb", "SELECT StabNr FROM StabDaten WHERE LosName = 'Q2' ORDER BY ID")
        Assert.Equal({1L, 3L, 2L}, bars.Rows.Cast(Of Data.DataRow).Select(Function(r) CLng(r("StabNr"))))
    End Sub

    ''' <summary>
    ''' A bar cancelled from the list leaves it, so the next bar can still be acknowledged.
    ''' </summary>
    <Fact>
    Public Sub BarAfterACancelledBarIsAcknowledged()
        Env.Start()
        Env.Sql("prog.mdb", "INSERT INTO LosNamen (LosName) VALUES ('Q3'); INSERT INTO StabDaten (ID, LosName, StabNr, ProfilName, Freigabe) VALUES " &
                "(1,'Q3',1,'P70','2026-03-01 08:00:00'),(2,'Q3',2,'P70','2026-03-01 08:00:00');" &
                "INSERT INTO TeileDaten (LosName, StabNr, TeileNr, TeileLaenge) VALUES ('Q3',1,1,1000),('Q3',2,2,1000)")
        Dim daten = LoadingList(Env.Sql("prog.mdb", "SELECT * FROM BeladeProdMenge WHERE LosName = 'Q3'"))
        Dim plc As New clsCommWithPLC(Env.appPath)

        Assert.Equal(2, plc.CancelDelete_PVCBarFromDB(12, daten, "Q3", 1))
        Assert.Equal(2, plc.Set_QuitBar(daten, New clsCommWithPLC.cAdsConnection With {.msgPlcVarName = ""}))

        Assert.NotEqual("", Env.Sql("prog.mdb", "SELECT BarInput FROM StabDaten WHERE LosName = 'Q3' AND StabNr = 2").Rows(0)(0).ToString())
    End Sub
End Class
