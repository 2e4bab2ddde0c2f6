' Checks the profile list and the forms opened from it against the test folder's database. Liste
' shows the list through the shared Env and waits until it has rows. The tests then pick a row by
' profile name, click a menu and let Env answer the input box or the named dialog.
Imports projNetProfil

''' <summary>
''' The profile list and the forms it leads to, as the running program shows them.
''' </summary>
Public Class ProfilListeTests
    Private Shared Function Liste() As frmProfilListe
        ' Unlike the helper in the jobs tests, this one neither refreshes the grid nor selects a
        ' row.
        Env.Start().showProfilListe()
        Env.WarteAuf(Function() modNetProfil.fProfListe.Visible AndAlso modNetProfil.fProfListe.grid.RowCount > 0)
        Return modNetProfil.fProfListe
    End Function

    <Fact>
    Public Sub ProfilListeOpensWithTheProfilesOfTheDatabase()
        Dim f = Liste()
        Assert.True(f.Visible)
        Assert.Equal(Env.Abfrage("SELECT * FROM ProfilListe").Rows.Count, f.grid.RowCount)
    End Sub

    <Fact>
    Public Sub RenameProfilRenamesTheSelectedProfile()
        Dim f = Liste()
        For i As Integer = 0 To f.grid.RowCount - 1
            If f.grid(i, "Profilname").ToString = "S50" Then f.grid.Row = i
        Next
        ' The rename takes S55 from the input box that Env answers. The wait also checks that
        ' IDProfilname 3, taken as S50's row, now carries the new name.
        Env.Eingabe = "S55"
        f.mnuRenameProfil.PerformClick()
        Env.WarteAuf(Function() Env.Abfrage("SELECT * FROM ProfilListe WHERE Profilname='S55' AND IDProfilname=3").Rows.Count = 1)
        Assert.Equal(1, Env.Abfrage("SELECT * FROM ProfilListe WHERE Profilname='S55' AND IDProfilname=3").Rows.Count)
    End Sub

    <Fact>
    Public Sub FarbKorrekturShowsTheColoursOfTheProfile()
        Dim l = Liste()
        For i As Integer = 0 To l.grid.RowCount - 1
            If l.grid(i, "Profilname").ToString = "P70" Then l.grid.Row = i
        Next
        l.mnuEditFarben.PerformClick()
        Dim f = modNetProfil.fFarbKorr
        Env.WarteAuf(Function() f.grid.RowCount > 0)
        Assert.True(f.Visible)
        Assert.Equal(1, f.grid.RowCount)
        Assert.Equal("RAL9016", f.grid(0, "Farbe").ToString)
        f.Hide()
    End Sub

    <Fact>
    Public Sub MacroEditorListsTheMacrosOfTheCatalogue()
        Dim f = Liste()
        Dim zeilen As Integer = -1
        ' No wait follows the click. The assert relies on the action having run, counting the rows
        ' and clicking Exit, before PerformClick returns.
        Env.BeiDialogName = "frmMacroEditor"
        Env.BeiDialog = Sub(d)
                            zeilen = DirectCast(DirectCast(d, frmMacroEditor).grid.DataSource, Data.DataView).Count
                            DirectCast(d, frmMacroEditor).mnuExit.PerformClick()
                        End Sub
        f.mnuMacroeditor.PerformClick()
        Assert.Equal(Env.Abfrage("SELECT * FROM [NC-ProgrammeListe]").Rows.Count, zeilen)
    End Sub
End Class
