''' <summary>The editor's tests: the shared Env (023's) also answers the program's own message window and keeps its text.</summary>
Partial Friend Module Env
    Private Sub Formular(f As Form)
        If f.Name = "frmMsgBox" AndAlso f.Visible Then
            Dim m = f.Controls.Find("lblMsg", True)
            Meldungen.Add(If(m.Length > 0, m(0).Text, f.Text))
            Dim ok = f.Controls.Find("btnOK", True)
            If ok.Length > 0 Then DirectCast(ok(0), Button).PerformClick() Else f.Hide()
        End If
    End Sub
End Module
