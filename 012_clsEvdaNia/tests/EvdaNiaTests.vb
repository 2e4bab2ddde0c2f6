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
    ''' Presses a function key on the form; its function opens the file dialog, which gets the file name (the key's
    ''' release goes to that dialog).
    ''' </summary>
    Private Shared Sub Taste(f As Form, k As Keys, datei As String)
        Env.DialogAction = Sub(d)
                               Dim fl = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                               Dim fd As Object = d.GetType().GetField("owner", fl).GetValue(d)
                               CType(GetType(FileDialog).GetField("fileNameComboBox", fl).GetValue(fd), ComboBox).Text = datei
                               CType(GetType(FileDialog).GetField("openSaveButton", fl).GetValue(fd), Button).PerformClick()
                           End Sub
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {New KeyEventArgs(k)})
    End Sub

    ''' <summary>
    ''' The manual entry in the columns of HandEingabe.def (seeded with Zarge and Farbe): the rows saved with
    ''' F1 come back with F3, and the file's name names the grid.
    ''' </summary>
    <Fact>
    Public Sub HandEingabeLoadsWhatF1Saved()
        Fire("DRE~showHandEingabe")
        Dim g As C1TrueDBGrid = Grid(Of C1TrueDBGrid)("frmHandEingabe")
        Dim t As DataTable = CType(g.DataSource, DataSet).Tables("dataentry")
        Assert.Equal({" 01 Zarge", " 02 Farbe"}, t.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        t.Rows.Clear()
        t.Rows.Add("Z70", "weiss")
        t.Rows.Add("Z80", "grau")
        Dim datei As String = Path.Combine(Env.appPath, "prod", "HandEingabe", "Auftrag7.txt")
        Taste(g.FindForm(), Keys.F1, datei)
        Assert.True(Env.WarteAuf(Function() File.Exists(datei)), "F1 saves the entry")
        t.Rows.Clear()
        g.Caption = ""
        Taste(g.FindForm(), Keys.F3, datei)
        Assert.True(Env.WarteAuf(Function() t.Rows.Count = 2), String.Join("|", Env.Meldungen))
        Assert.Equal("Auftrag7.txt", g.Caption)
        Assert.Equal({"Z70", "weiss", "Z80", "grau"}, t.Rows.Cast(Of DataRow).SelectMany(Function(r) r.ItemArray).Select(Function(v) CStr(v)).ToArray())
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
        ' A lot typed into the filter box stays there when the list is left and opened again, and so does its filter.
        Dim m As MenuStrip = CType(g.FindForm().Controls.Find("MenuStrip1", True)(0), MenuStrip)
        m.Items("mnuJobFilter").Text = "A1"
        m.Items("mnuExit").PerformClick()
        Fire("DRE~showProdData")
        lose.Clear()
        For r As Integer = g.Rows.Fixed To g.Rows.Count - 1
            lose.Add(Convert.ToString(g(r, "LosName")))
        Next
        Assert.Contains("A1", lose)
        Assert.DoesNotContain("B2", lose)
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

    ''' <summary>A formula renamed in its own name cell, in the formula table opened from the conversion table, is stored under the new name.</summary>
    <Fact>
    Public Sub FormulaRenamedInItsNameCellIsStored()
        Fire("DRE~showKonvertData")
        Dim k As Form = Env.OpenForm("frmKonvertData")
        CType(k.Controls.Find("MenuStrip1", True)(0), MenuStrip).Items("mnuFormeln").PerformClick()
        Env.Warte()
        Dim g As C1TrueDBGrid = Grid(Of C1TrueDBGrid)("frmKonvertFormeln")
        g.CurrentCell = CType(g, DataGridView)(CType(g, DataGridView).Columns("Formelname").Index, 0)
        g.BeginEdit(True)
        g.EditingControl.Text = "Mitte2"
        g.EndEdit()
        Env.Warte()
        Assert.Equal({"Mitte2"}, Env.Sql("konvert.mdb", "SELECT Formelname FROM Formeln").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
    End Sub

    ''' <summary>A conversion table of the old structure, without ID, gets its ID column when the table opens, and its active rows show.</summary>
    <Fact>
    Public Sub KonvertDataWithoutIdGetsItsIdColumn()
        Env.Start()
        Env.Sql("konvert.mdb", "CREATE TABLE k AS SELECT ProfilName, Farbe, AVBearbNr, BearbNr, Bezeichnung, Macro, WerkzNr, XOffset, Formelname, Aktiv FROM Konvert;" &
                "DROP TABLE Konvert; ALTER TABLE k RENAME TO Konvert;")
        Fire("DRE~showKonvertData")
        Dim g As C1TrueDBGrid = Grid(Of C1TrueDBGrid)("frmKonvertData")
        Assert.NotEqual(-1, g.Columns.IndexOf("ID"))
        Assert.Equal(2, g.RowCount)
    End Sub
End Class
