Imports valroLix

''' <summary>
''' The loading station acknowledges bars of the loading list, the query BeladeProdMenge of prog.mdb:
''' clsCommWithPLC stamps the bar's StabDaten.BarInput in the database and in the list.
''' </summary>
Public Class BarLoadingTests
    <Fact>
    Public Sub QuitBarStampsTheFirstOpenBarOfTheLoadingList()
        Env.Start()
        Env.Sql("prog.mdb", "INSERT INTO LosNamen (LosName) VALUES ('Q1'); INSERT INTO StabDaten (ID, LosName, StabNr, ProfilName, Freigabe) VALUES " &
                "(1,'Q1',1,'P70','2026-03-01 08:00:00'),(2,'Q1',2,'P70','2026-03-01 08:00:00')")
        Dim ds As New Data.DataSet("PVC")
        ds.Tables.Add(Env.Sql("prog.mdb", "SELECT * FROM BeladeProdMenge WHERE LosName = 'Q1'"))
        ds.Tables(0).TableName = "BeladeProdMenge"
        ' The part's own Jet connection (System.Data.OleDb of the part, as its callers hand it over).
        Dim conn As Object = Activator.CreateInstance(GetType(clsCommWithPLC).Assembly.GetType("System.Data.OleDb.OleDbConnection"),
                                                      "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(Env.appPath, "System", "prog.mdb"))
        Dim daten As New clsCommWithPLC.clsCommData With {.ds = ds, .dsListe = "BeladeProdMenge"}
        daten.connDatabase = conn

        Assert.Equal(2, New clsCommWithPLC(Env.appPath).Set_QuitBar(daten, New clsCommWithPLC.cAdsConnection With {.msgPlcVarName = ""}))

        Dim bars = Env.Sql("prog.mdb", "SELECT StabNr, BarInput FROM StabDaten WHERE LosName = 'Q1' ORDER BY StabNr")
        Assert.NotEqual("", bars.Rows(0)("BarInput").ToString())
        Assert.True(IsDBNull(bars.Rows(1)("BarInput")))
        Assert.Equal(bars.Rows(0)("BarInput").ToString(), ds.Tables(0).Rows(0)("BarInput").ToString())
    End Sub
End Class
