Imports System.Windows.Forms
Imports Xunit

Public Class SmokeTests
    <Fact>
    Public Sub Starts()
        Env.Start()
        cApp.handleFkt("Shell~ShowCOMObject~valroLix.clsLabelFunc~ShowLabelFormatMnu")
        Env.Warte(500)
        Assert.True(Env.OpenForm("frmPrintformat") IsNot Nothing, String.Join(" | ", Meldungen) & " / " & String.Join(",", Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType.Name & f.Visible & texts(f))))
    End Sub
    Private Function texts(c As Control) As String
        Dim s As String = c.Text
        For Each x As Control In c.Controls
            s &= ";" & texts(x)
        Next
        If TypeOf c Is ListBox Then s &= String.Join(";", CType(c, ListBox).Items.Cast(Of Object))
        If TypeOf c Is DataGridView Then s &= String.Join(";", CType(c, DataGridView).Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(",", r.Cells.Cast(Of DataGridViewCell).Select(Function(cc) CStr(cc.FormattedValue)))))
        Return s
    End Function
    End Sub
End Class
