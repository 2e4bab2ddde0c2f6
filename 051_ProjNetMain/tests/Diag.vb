Imports System.Windows.Forms
Imports Xunit
Public Class DiagTests
    <Fact>
    Public Sub Diag()
        Dim f As New Form
        Dim g As New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        f.Controls.Add(g)
        f.Show()
        Dim t As New DataTable("A")
        t.Columns.Add("x") : t.Columns.Add("y")
        t.Rows.Add("1", "2")
        g.DataSource = t.DefaultView
        g.DataMember = ""
        Dim s As String = "a=" & CType(g, DataGridView).ColumnCount
        g.Rebind(False)
        s &= " b=" & CType(g, DataGridView).ColumnCount
        g.Rebind(True)
        s &= " c=" & CType(g, DataGridView).ColumnCount
        Application.DoEvents()
        s &= " d=" & CType(g, DataGridView).ColumnCount
        IO.File.WriteAllText("/tmp/scr/diag.txt", s)
    End Sub
End Class
