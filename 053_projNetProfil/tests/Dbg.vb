Imports projNetProfil
Public Class Dbg
    <Fact>
    Public Sub D()
        Env.Start()
        Dim f = modNetProfil.fBearbeitungen
        f.showBearb("F80")
        Env.Warte()
        Dim s As String = ""
        For i As Integer = 0 To f.grid.RowCount - 1
            s &= f.grid(i, "Bezeichnung").ToString & "|"
        Next
        For i As Integer = 0 To f.grid.RowCount - 1
            If f.grid(i, "Bezeichnung").ToString = "Griffbohrung" Then f.grid.Row = i
        Next
        Env.Eingabe = "Griff Neu"
        f.mnuAendereKontur.PerformClick()
        Env.Warte()
        s &= " EING=" & If(Env.Eingabe, "nothing")
        s &= " MSG=" & String.Join(";", Env.Meldungen)
        For Each fo As Form In Application.OpenForms
            s &= " F:" & fo.Name & "/" & fo.Text & "/" & fo.Visible
        Next
        Dim t = Env.Abfrage("SELECT Bezeichnung FROM [NC-ProgrammeListe]")
        For Each r As Data.DataRow In t.Rows
            s &= " DB:" & r(0).ToString
        Next
        File.WriteAllText("/tmp/profil/dbg.txt", s)
    End Sub
End Class
