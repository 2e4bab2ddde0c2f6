Imports System.IO
Imports System.Xml.Linq
Imports System.Windows.Forms
Imports Xunit
Imports valroLix

Public Class ExplorerTests
    ''' <summary>
    ''' 019 opens the production explorer on a source and a target folder; "copy all to production"
    ''' copies the listed job files into the target.
    ''' </summary>
    <Fact>
    Public Sub ShowsSourceFilesAndCopiesAllToProduction()
        Dim p As String = Env.Start()
        Dim trg As String = Path.Combine(p, "PROD")
        Dim ex As New clsProdExplorer
        ex.showProdExplorer(p, "JOBS", "PROD", "*.xml", clsProdExplorer.PRODLOAD_DELFUNC.DEL_NONE)
        Env.WarteAuf(Function() Env.OpenForm("frmExplorer") IsNot Nothing AndAlso Ctl(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid)(Env.OpenForm("frmExplorer"), "gridProductionFiles").RowCount >= 2)
        Dim f As Form = Env.OpenForm("frmExplorer")
        Assert.NotNull(f)
        Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Ctl(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid)(f, "gridProductionFiles")
        Assert.True(grid.RowCount >= 2)

        Click(f, "mnuCopyAllToProd")
        Env.WarteAuf(Function() File.Exists(Path.Combine(trg, "A100.xml")) AndAlso File.Exists(Path.Combine(trg, "B200.xml")))
        Assert.True(File.Exists(Path.Combine(trg, "A100.xml")))
        Assert.True(File.Exists(Path.Combine(trg, "B200.xml")))
        ex.close()
    End Sub

    ''' <summary>
    ''' 019's /PRODEXPLORER (showProdExplorer(True)) opens on the shipped setting's sample production folder
    ''' JOBS (a relative SourcePath, taken once with appPath), its names in a column fitted to them; copy,
    ''' release and optimise put the selected job into PROD with the attributes of each, and delete removes
    ''' the selected job after its question.
    ''' </summary>
    <Fact>
    Public Sub FromTheSettingBrowsesCopiesReleasesOptimisesAndDeletes()
        Dim p As String = Env.Start()
        Dim ex As New clsProdExplorer
        ex.showProdExplorer(True)
        Env.WarteAuf(Function() Ctl(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid)(Env.OpenForm("frmExplorer"), "gridProductionFiles").RowCount = 2)
        Dim f As Form = Env.OpenForm("frmExplorer")
        Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Ctl(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid)(f, "gridProductionFiles")
        Assert.Equal(2, grid.RowCount)
        Assert.True(grid.Splits(0).DisplayColumns(0).Width > 20)
        Dim job As Func(Of Integer, String) = Function(r) grid.Columns(0).CellText(r)
        Dim opti As Func(Of String, XElement) = Function(j) XDocument.Load(Path.Combine(p, "PROD", j)).Root.Element("OptiData")

        grid.Row = 0
        Click(f, "mnuCopyToProd")
        Assert.Null(opti(job(0)).Attribute("Release"))
        grid.Row = 1
        Click(f, "mnuRelaeaseToProd")
        Assert.Equal("1", opti(job(1)).Attribute("Release").Value)
        Assert.Null(opti(job(1)).Attribute("Optimize"))
        grid.Row = 0
        Click(f, "mnuOptiToProd")
        Assert.Equal("1", opti(job(0)).Attribute("Optimize").Value)

        Dim gone As String = job(1)
        grid.SelectedRows.Clear()
        grid.SelectedRows.Add(1)
        Env.DialogAction = Sub(d) CType(d.Controls.Find("Yes_Button", True)(0), Button).PerformClick()
        Click(f, "mnuDelete")
        Env.WarteAuf(Function() Not File.Exists(Path.Combine(p, "JOBS", gone)))
        Assert.False(File.Exists(Path.Combine(p, "JOBS", gone)))
        Assert.Equal(1, Directory.GetFiles(Path.Combine(p, "JOBS")).Length)
        ex.close()
    End Sub

    ''' <summary>
    ''' The function-to-production key's parameter "R/NOTDELFILE" (release, keep the source) puts the
    ''' selected job into PROD released only: the option word's letters are no attributes.
    ''' </summary>
    <Fact>
    Public Sub ReleaseWithTheKeepOptionWritesOnlyRelease()
        Dim p As String = Env.Start()
        Dim ex As New clsProdExplorer
        ex.showProdExplorer(True)
        Env.WarteAuf(Function() Ctl(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid)(Env.OpenForm("frmExplorer"), "gridProductionFiles").RowCount = 2)
        Dim f As Form = Env.OpenForm("frmExplorer")
        Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Ctl(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid)(f, "gridProductionFiles")
        grid.Row = 0
        Invoke(f, "writeToProduction", "R/NOTDELFILE")
        Dim opti As XElement = XDocument.Load(Path.Combine(p, "PROD", grid.Columns(0).CellText(0))).Root.Element("OptiData")
        Assert.Equal("1", opti.Attribute("Release").Value)
        Assert.Null(opti.Attribute("Optimize"))
        ex.close()
    End Sub
End Class
