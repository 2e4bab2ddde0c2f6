''' <summary>
''' Holds the grid and the workbook that modExportExcel.ExportToExcelSheet fills; it is never shown.
''' </summary>
Friend Class frmExcelExport
    Inherits System.Windows.Forms.Form

    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend Excel As C1.C1Excel.C1XLBook

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.Excel = New C1.C1Excel.C1XLBook()
        Me.SuspendLayout()
        Me.grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grid.Name = "grid"
        Me.Controls.Add(Me.grid)
        Me.Name = "frmExcelExport"
        Me.Text = "Excel Export"
        Me.ResumeLayout(False)
    End Sub
End Class
