''' <summary>
''' Shows and sets the paths of the program (project, profile database, dataset output and Prod
''' folder). They are written to Data\Settings.safe when the program closes.
''' </summary>
Public Class Konfiguration

    Private Sub Konfiguration_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        txtATName.Text = ATName
        txtPfadDatenbank.Text = PfadDatenbank
        txtPfadDatensatz.Text = PfadDatensatz
        txtPfadProd.Text = PfadProd
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ATName = txtATName.Text
        PfadDatenbank = txtPfadDatenbank.Text
        PfadDatensatz = txtPfadDatensatz.Text
        PfadProd = txtPfadProd.Text
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
