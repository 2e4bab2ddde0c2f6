Imports C1.Win.C1TrueDBGrid
Imports C1.Win.C1FlexGrid

''' <summary>
''' The part as the program joins it: the setting EarlyInit1Class makes the connection builder create
''' clsEvdaNia.clsEvdaNia at start, which registers the DRE user functions; the program then fires them.
''' </summary>
Public Class EvdaNiaTests

    Private Shared Sub Fire(fkt As String)
        Env.Start()
        Call New ProjNetMain.clsAppData("Test").handleFkt(fkt)
        Env.Warte()
    End Sub

    Private Shared Function Grid(Of T As Control)(formName As String) As T
        Dim f As Form = Env.OpenForm(formName)
        Assert.NotNull(f)
        Return CType(f.Controls.Find("grid", True)(0), T)
    End Function

    <Fact>
    Public Sub EarlyInitRegistersTheUserFunctions()
        Env.Start()
        Dim fkt As String = New ProjNetMain.clsAppData("Test").getFkt()
        Assert.Contains("DRE~showHandEingabe", fkt)
        Assert.Contains("DRE~showProdData", fkt)
        Assert.Contains("DRE~showKonvertData", fkt)
    End Sub

    ''' <summary>
    ''' The manual entry shows the columns of HandEingabe.def and the rows last saved; a line needs more
    ''' than 30 fields to become a row, and the header line names the grid.
    ''' </summary>
    <Fact>
    Public Sub HandEingabeLoadsTheLastSavedEntries()
        Env.Start()
        Dim dir As String = Path.Combine(Env.appPath, "prod", "HandEingabe")
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "HandEingabe.def"), "Zarge" & vbCrLf & "Farbe" & vbCrLf)
        Dim zeile As String = "Z70;""weiss""" & String.Concat(Enumerable.Repeat(";""""", 30))
        File.WriteAllText(Path.Combine(dir, "lastSaved.dat"), "<Auftrag7.txt>" & vbCrLf & zeile & vbCrLf & "Z80;""kurz""" & vbCrLf)
        Fire("DRE~showHandEingabe")
        Dim g As C1TrueDBGrid = Grid(Of C1TrueDBGrid)("frmHandEingabe")
        Assert.Equal("Auftrag7.txt", g.Caption)
        Dim t As DataTable = CType(g.DataSource, DataSet).Tables("dataentry")
        Assert.Equal({" 01 Zarge", " 02 Farbe"}, t.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal(1, t.Rows.Count)
        Assert.Equal("Z70", t.Rows(0)(0))
        Assert.Equal("weiss", t.Rows(0)(1))
    End Sub

    ''' <summary>The production data list shows the bars and pieces of prog.mdb, with the lot filter applied.</summary>
    <Fact>
    Public Sub ProdDataListsTheProduction()
        Env.Start()
        Env.Sql("prog.mdb", "INSERT INTO LosNamen (LosName) VALUES ('A1'),('B2');" &
                "INSERT INTO StabDaten (ID, LosName, StabNr) VALUES (1,'A1',1),(2,'B2',1);" &
                "INSERT INTO TeileDaten (LosName, StabNr, TeileNr) VALUES ('A1',1,1),('A1',1,2),('B2',1,1);")
        Fire("DRE~showProdData")
        Dim g As C1FlexGrid = Grid(Of C1FlexGrid)("frmProdData")
        Dim lose As New List(Of String)
        For r As Integer = g.Rows.Fixed To g.Rows.Count - 1
            lose.Add(Convert.ToString(g(r, "LosName")))
        Next
        Assert.Contains("A1", lose)
        Assert.Contains("B2", lose)
    End Sub

    ''' <summary>The conversion table shows only the active rows of konvert.mdb until editing is switched on.</summary>
    <Fact>
    Public Sub KonvertDataShowsTheActiveRows()
        Fire("DRE~showKonvertData")
        Dim g As C1TrueDBGrid = Grid(Of C1TrueDBGrid)("frmKonvertData")
        Dim profile As New List(Of String)
        For r As Integer = 0 To g.RowCount - 1
            profile.Add(Convert.ToString(g.Columns("ProfilName").CellText(r)))
        Next
        Assert.Equal({"P70", "P70"}, profile.ToArray())
    End Sub
End Class
