Public Class ProfilListeTests
    <Fact>
    Public Sub ProfilListeOpensWithTheProfilesOfTheDatabase()
        Dim p = Env.Start()
        p.showProfilListe()
        Env.Warte()
        Dim f = projNetProfil.modNetProfil.fProfListe
        Assert.True(f.Visible)
        Assert.Equal(3, f.grid.RowCount)
    End Sub
End Class
