''' <summary>Answers message boxes with OK by a timer and keeps their texts, so an error box cannot stop a test.</summary>
Friend Module Env
    Friend ReadOnly Meldungen As New List(Of String)
    Private WithEvents Zeitgeber As Timer

    Friend Sub Start()
        If Zeitgeber Is Nothing Then
            Zeitgeber = New Timer With {.Interval = 50}
            Zeitgeber.Start()
        End If
    End Sub

    Private Sub Zeitgeber_Tick(sender As Object, e As EventArgs) Handles Zeitgeber.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name.Contains("MessageBox") Then
                Dim t = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Meldungen.Add(If(t Is Nothing, f.Text, CStr(t.GetValue(f))))
                f.DialogResult = DialogResult.OK
            End If
        Next
    End Sub
End Module
