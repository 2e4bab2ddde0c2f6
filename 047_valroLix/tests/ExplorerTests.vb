Imports System.IO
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
End Class
