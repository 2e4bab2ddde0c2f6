Imports C1.Win.C1TrueDBGrid

''' <summary>
''' The loading display export: for each line of the loading grid, up to the default of 10 (lot, bar, piece length,
''' piece count), PVCLoading.XML gets the fields of the query SummenBeladungExtern from prog.mdb, the bar's
''' number among the bars alike and their count.
''' </summary>
Public Class LoadingInfoTests

    ''' <summary>An app folder with a copy of the sample prog.mdb holding the given rows.</summary>
    Private Shared Sub Programm(ByRef app As String, ByRef db As String, sql As String)
        ' Starts the message box timer once; later calls leave it running.
        Env.Start()
        app = Path.Combine(Path.GetTempPath(), "LoadingInfoTests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(app, "System"))
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        ' Walks up from the test output folder to the first parent that holds a machine folder,
        ' the source of the sample prog.mdb.
        While Not Directory.Exists(Path.Combine(d.FullName, "machine"))
            d = d.Parent
        End While
        db = Path.Combine(app, "System", "prog.mdb")
        File.Copy(Path.Combine(d.FullName, "machine", "System", "prog.mdb"), db)
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & db)
            c.Open()
            ' Runs the given SQL on the copy; one call may hold several statements separated by
            ' ";".
            Call New Mono.Data.Sqlite.SqliteCommand(sql, c).ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub Mode1WritesTheLoadingLines()
        Dim app As String = Nothing, db As String = Nothing
        ' Bars 1 to 3 share profile, colour and raw length, bar 4 stands alone, and bars 5 and 6
        ' have no profile but equal other fields; the doubled quote stores "Eiche d'Or".
        Programm(app, db, "INSERT INTO StabDaten (ID, LosName, StabNr, ProfilName, Farbe, RohLaenge) VALUES " &
                "(1,'A1',1,'P70','Eiche d''Or',6000),(2,'A1',2,'P70','Eiche d''Or',6000),(3,'A1',3,'P70','Eiche d''Or',6000),(4,'A1',4,'P80','grau',6500),(5,'A1',5,NULL,'rot',6000),(6,'A1',6,NULL,'rot',6000)")

        Dim t As New DataTable
        t.Columns.Add("LosName") : t.Columns.Add("StabNr") : t.Columns.Add("Teilelaenge") : t.Columns.Add("TeileZahl")
        t.Rows.Add("A1", "2", "1200", "2")
        t.Rows.Add("A1", "4", "800", "1")
        t.Rows.Add("A1", "6", "500", "1") ' no profile name: the bars alike are those of its other fields
        Dim grid As New C1TrueDBGrid With {.DataSource = t}
        Dim f As New Form
        f.Controls.Add(grid)
        f.Show()

        Dim info As New dalleRiaLoadingInfo.ClsLoadingInfo(app, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & db)
        ' InstResult is compared as an Integer with INSTResults.OK; if it fails, the recorded
        ' message texts show why.
        Assert.True(CInt(dalleRiaLoadingInfo.ClsLoadingInfo.INSTResults.OK) = info.InstResult, String.Join("|", Env.Meldungen))
        Assert.True(info.WriteActualData(grid), String.Join("|", Env.Meldungen))
        f.Close()

        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(app, "PVCLoading", "PVCLoading.XML"))
        Assert.Equal("PVC-Loading", ds.DataSetName)
        Dim zeilen As DataTable = ds.Tables("Line")
        ' There is one Line element per grid line, numbered from 1 in LineNr.
        Assert.Equal(3, zeilen.Rows.Count)
        Dim z1 As DataRow = zeilen.Rows(0)
        ' Bar 2 is the second of the three matching P70 bars (1, 2, 3), giving BarRunNr 2 and
        ' BarCounter 3; piece length and count come from the grid line.
        Assert.Equal({"1", "2", "2", "3", "1200", "2", "P70", "Eiche d'Or"},
                     {z1("LineNr"), z1("StabNr"), z1("BarRunNr"), z1("BarCounter"), z1("PieceLengths"), z1("PieceCounter"), z1("ProfilName"), z1("Farbe")}.Select(Function(v) Convert.ToString(v)).ToArray())
        Dim z2 As DataRow = zeilen.Rows(1)
        Assert.Equal({"2", "4", "1", "1", "P80"},
                     {z2("LineNr"), z2("StabNr"), z2("BarRunNr"), z2("BarCounter"), z2("ProfilName")}.Select(Function(v) Convert.ToString(v)).ToArray())
        ' Bar 6 is the second of bars 5 and 6, which match by their other fields although the
        ' profile is NULL.
        Assert.Equal({"6", "2", "2"}, {zeilen.Rows(2)("StabNr"), zeilen.Rows(2)("BarRunNr"), zeilen.Rows(2)("BarCounter")}.Select(Function(v) Convert.ToString(v)).ToArray())
    End Sub

    ''' <summary>
    ''' The loading state (mode 101): BAZLoadingState.XML lists the bars of the query BeladeProdMenge, an
    ''' acknowledged bar (StabDaten.BarInput) with its time.
    ''' </summary>
    <Fact>
    Public Sub LoadingStateListsTheBarsToLoadWithTheirAcknowledgement()
        Dim app As String = Nothing, db As String = Nothing
        Programm(app, db, "INSERT INTO LosNamen (LosName) VALUES ('A1'); INSERT INTO StabDaten (ID, LosName, StabNr, ProfilName, Freigabe, BarInput) VALUES " &
                "(1,'A1',1,'P70','2026-03-01 08:00:00','08:15'),(2,'A1',2,'P70','2026-03-01 08:00:00',NULL)")
        Dim t As New DataTable
        t.Columns.Add("LosName") : t.Columns.Add("StabNr")
        t.Rows.Add("A1", "1")
        Dim grid As New C1TrueDBGrid With {.DataSource = t}
        Dim f As New Form
        f.Controls.Add(grid)
        f.Show()

        ' STATELoading writes BAZLoadingState.XML from the query BeladeProdMenge instead of the
        ' per-line fields.
        Dim info As New dalleRiaLoadingInfo.ClsLoadingInfo(app, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & db, displMode:=dalleRiaLoadingInfo.ClsLoadingInfo.INFOModes.STATELoading)
        Assert.True(CInt(dalleRiaLoadingInfo.ClsLoadingInfo.INSTResults.OK) = info.InstResult, String.Join("|", Env.Meldungen))
        Assert.True(info.WriteActualData(grid, True), String.Join("|", Env.Meldungen))
        f.Close()

        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(app, "PVCLoading", "BAZLoadingState.XML"))
        Dim zeilen As DataTable = ds.Tables("Line")
        ' Both bars with Freigabe set are listed, although the grid holds only bar 1.
        Assert.Equal(2, zeilen.Rows.Count)
        ' Bar 1 has BarInput "08:15", so it is marked acknowledged (1) with that time.
        Assert.Equal({"A1", "1", "08:15", "1"}, {zeilen.Rows(0)("JobName"), zeilen.Rows(0)("BarNo"), zeilen.Rows(0)("AcknowledgedTime"), zeilen.Rows(0)("Acknowledged")}.Select(Function(v) Convert.ToString(v)).ToArray())
        Assert.Equal("2", Convert.ToString(zeilen.Rows(1)("BarNo")))
        ' Bar 2 has no BarInput, so its AcknowledgedTime reads back as DBNull.
        Assert.True(IsDBNull(zeilen.Rows(1)("AcknowledgedTime")))
    End Sub
End Class
