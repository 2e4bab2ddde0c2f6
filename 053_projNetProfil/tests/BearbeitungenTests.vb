' Each test opens the shared frmBearbeitungen for a profile after Env.Start, drives it through its
' menu items, its timer or private members reached by reflection, and then checks the result in
' the database through Env.Abfrage or in the grid and cFormel. Many effects land after the click
' returns, so the tests poll with Env.WarteAuf until the expected state appears and only then
' assert. Env.Eingabe is set before any menu click that takes a name, so it must come first. The
' tests that change data assume the fixed sample profiles P70 and F80 with their known rows.
Imports System.Reflection
Imports projNetProfil

''' <summary>
''' The machining form of a profile (frmBearbeitungen), driven through its menus and timer.
''' </summary>
Public Class BearbeitungenTests

    ''' <summary>
    ''' The form is only usable once it is visible and its grid holds rows, so every test waits for
    ''' both before it selects a row or reads a column.
    ''' </summary>
    Private Shared Function Oeffne(profil As String) As frmBearbeitungen
        Env.Start()
        ' The form instance lives in the module, so all tests work on the same form and only
        ' switch its profile through showBearb.
        Dim f = modNetProfil.fBearbeitungen
        f.showBearb(profil)
        Env.WarteAuf(Function() f.Visible AndAlso f.grid.RowCount > 0)
        Return f
    End Function

    ''' <summary>
    ''' The match is on the Bezeichnung text, and the first matching row becomes the current grid
    ''' row. An unknown name throws, so a test fails at once instead of acting on whichever row was
    ''' current.
    ''' </summary>
    Private Shared Sub Zeile(f As frmBearbeitungen, bez As String)
        For i As Integer = 0 To f.grid.RowCount - 1
            If f.grid(i, "Bezeichnung").ToString = bez Then
                f.grid.Row = i
                Return
            End If
        Next
        Throw New Exception("no row " & bez)
    End Sub

    Private Shared Function Feld(f As frmBearbeitungen, name As String) As FieldInfo
        ' Private instance fields are looked up on the type, so a test can read or set state that
        ' the form exposes in no other way.
        Return GetType(frmBearbeitungen).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

    <Fact>
    Public Sub LoescheFilterClearsTheColumnFiltersOfTheMachinings()
        Dim f = Oeffne("P70")
        Dim alle As Integer = f.grid.RowCount
        ' Setting FilterText alone does not narrow the rows; the test applies it by invoking the
        ' private getFilter. In P70 the filter "Griff" leaves exactly one row.
        Dim getFilter = GetType(frmBearbeitungen).GetMethod("getFilter", BindingFlags.NonPublic Or BindingFlags.Instance)
        f.grid.Columns("Bezeichnung").FilterText = "Griff"
        getFilter.Invoke(f, Nothing)
        Assert.Equal(1, f.grid.RowCount)

        ' Both the main menu item and the popup item must clear the filter and bring back the full
        ' row count taken before filtering.
        f.mnuLoescheFilter.PerformClick()
        Assert.Equal("", f.grid.Columns("Bezeichnung").FilterText)
        Assert.Equal(alle, f.grid.RowCount)

        f.grid.Columns("Bezeichnung").FilterText = "Griff"
        getFilter.Invoke(f, Nothing)
        f.mnuPopUpBearbDelFilter.PerformClick()
        Assert.Equal(alle, f.grid.RowCount)
    End Sub

    <Fact>
    Public Sub AendereKonturRenamesTheContourInTheCatalogue()
        Dim f = Oeffne("F80")
        Zeile(f, "Griffbohrung")
        Env.Eingabe = "Griff Neu"
        f.mnuAendereKontur.PerformClick()
        ' Waits until the renamed row exists with the same IDBearbeitung 2 and the old name is
        ' gone. This shows the catalogue row is renamed in place rather than copied under a new
        ' ID.
        Env.WarteAuf(Function() Env.Abfrage("SELECT * FROM [NC-ProgrammeListe] WHERE Bezeichnung='Griff Neu' AND IDBearbeitung=2").Rows.Count = 1 AndAlso
                         Env.Abfrage("SELECT * FROM [NC-ProgrammeListe] WHERE Bezeichnung='Griffbohrung'").Rows.Count = 0)
        Assert.Equal(1, Env.Abfrage("SELECT * FROM [NC-ProgrammeListe] WHERE Bezeichnung='Griff Neu' AND IDBearbeitung=2").Rows.Count)
        Assert.Equal(0, Env.Abfrage("SELECT * FROM [NC-ProgrammeListe] WHERE Bezeichnung='Griffbohrung'").Rows.Count)
        ' Throws if the grid does not show the new name after the rename.
        Zeile(f, "Griff Neu")
    End Sub

    <Fact>
    Public Sub DupliziereKonturMakesANewContourWithOrWithoutTheParameters()
        Dim f = Oeffne("P70")
        Zeile(f, "Entwaesserung")
        ' The parameters of the selected row are loaded before duplicating, since the duplicate
        ' menus act on them.
        f.refreshPara(f.grid.Row)
        Env.Eingabe = "Entwaesserung 2"
        f.mnuDupliziereEinzelbearbeitung.PerformClick()
        ' A plain duplicate must give profile 1 one new machining with the same Upr ENTW, Wkz 1
        ' and BNr 12, but no rows in NC-ParameterListe for its IDParameter.
        Env.WarteAuf(Function() Env.Abfrage("SELECT b.IDParameter FROM Bearbeitungsdaten b INNER JOIN [NC-ProgrammeListe] p ON b.IDBearbeitung = p.IDBearbeitung WHERE p.Bezeichnung='Entwaesserung 2' AND b.IDProfilname=1").Rows.Count = 1)
        Dim neu = Env.Abfrage("SELECT b.IDParameter, b.Wkz, b.BNr, p.Upr FROM Bearbeitungsdaten b INNER JOIN [NC-ProgrammeListe] p ON b.IDBearbeitung = p.IDBearbeitung WHERE p.Bezeichnung='Entwaesserung 2' AND b.IDProfilname=1")
        Assert.Equal(1, neu.Rows.Count)
        Assert.Equal("ENTW", neu.Rows(0)("Upr"))
        Assert.Equal(1L, CLng(neu.Rows(0)("Wkz")))
        Assert.Equal(12L, CLng(neu.Rows(0)("BNr")))
        Assert.Equal(0, Env.Abfrage("SELECT * FROM [NC-ParameterListe] WHERE IDParameter=" & neu.Rows(0)("IDParameter").ToString).Rows.Count)

        Zeile(f, "Entwaesserung")
        f.refreshPara(f.grid.Row)
        Env.Eingabe = "Entwaesserung 3"
        f.mnuDupliziereEinzelbearbeitungMitPara.PerformClick()
        ' The copy with parameters is awaited until two parameter rows join it. Ordered by
        ' ParameterName, Drehzahl comes first with 12000 and the other has 2.5.
        Env.WarteAuf(Function() Env.Abfrage("SELECT l.IDParameter FROM [NC-ParameterListe] l INNER JOIN Bearbeitungsdaten b ON l.IDParameter = b.IDParameter INNER JOIN [NC-ProgrammeListe] p ON b.IDBearbeitung = p.IDBearbeitung WHERE p.Bezeichnung='Entwaesserung 3'").Rows.Count = 2)
        neu = Env.Abfrage("SELECT b.IDParameter FROM Bearbeitungsdaten b INNER JOIN [NC-ProgrammeListe] p ON b.IDBearbeitung = p.IDBearbeitung WHERE p.Bezeichnung='Entwaesserung 3'")
        Assert.Equal(1, neu.Rows.Count)
        Dim para = Env.Abfrage("SELECT n.ParameterName, l.Wert FROM [NC-ParameterListe] l INNER JOIN [NC-ParameterNamen] n ON l.IDParameterName = n.IDParameterName WHERE l.IDParameter=" & neu.Rows(0)("IDParameter").ToString & " ORDER BY n.ParameterName")
        Assert.Equal(2, para.Rows.Count)
        Assert.Equal("Drehzahl", para.Rows(0)("ParameterName"))
        Assert.Equal(12000.0, CDbl(para.Rows(0)("Wert")))
        Assert.Equal(2.5, CDbl(para.Rows(1)("Wert")))
    End Sub

    <Fact>
    Public Sub FormelKopierenUndEinfuegenCopiesTheFormulaOfACell()
        Dim f = Oeffne("P70")
        Dim cF = modNetProfil.cFormel
        ' The formula is stored on the Tiefe cell of Entwaesserung in P70, copied from that cell
        ' and pasted onto the Tiefe cell of Griffbohrung. getFormel there must then return the
        ' same name and text.
        Assert.True(cF.setFormel("Entwaesserung", 1, 12, "Tiefe", "P70", "TiefeSieben", "7"))
        Zeile(f, "Entwaesserung")
        f.grid.Col = f.grid.Columns.IndexOf("Tiefe")
        f.mnuPopUpFormelKopieren.PerformClick()

        Zeile(f, "Griffbohrung")
        f.grid.Col = f.grid.Columns.IndexOf("Tiefe")
        f.mnuPopUpFormelEinfuegen.PerformClick()
        Dim name As String = "", formel As String = ""
        Env.WarteAuf(Function() cF.getFormel("Griffbohrung", 2, 10, "Tiefe", "P70", name, formel, New Collection))
        Assert.True(cF.getFormel("Griffbohrung", 2, 10, "Tiefe", "P70", name, formel, New Collection))
        Assert.Equal("TiefeSieben", name)
        Assert.Equal("7", formel)
    End Sub

    <Fact>
    Public Sub FormelCalcAllProfilesCalculatesTheHeaderOfEveryProfile()
        Dim f = Oeffne("P70")
        ' A formula for the profile "all" on the header field Rohlaenge; the menu must write 6100
        ' into every ProfilListe row. The wait would also pass on an empty table, because All is
        ' True when there are no rows.
        Assert.True(modNetProfil.cFormel.setFormel("Kopfdatum", 0, 0, "Rohlaenge", "all", "Stangenlaenge", "6100"))
        f.mnuPopUpBearbFormelCalcAllProfile.PerformClick()
        Env.WarteAuf(Function() Env.Abfrage("SELECT Rohlaenge FROM ProfilListe").Rows.Cast(Of Data.DataRow).All(Function(r) CDbl(r(0)) = 6100.0))
        For Each r As Data.DataRow In Env.Abfrage("SELECT Rohlaenge FROM ProfilListe").Rows
            Assert.Equal(6100.0, CDbl(r(0)))
        Next
    End Sub

    <Fact>
    Public Sub TimerRebuildsTheParameterGridAfterAFormulaOverrun()
        Dim f = Oeffne("P70")
        ' Keeps a reference to the current parameter result so that a rebuild can be recognised as
        ' a different object.
        Dim alt = Feld(f, "_resGPara").GetValue(f)
        Feld(f, "bRefreshGridPara").SetValue(f, True)
        ' Raising bRefreshGridPara by hand stands for a formula overrun; the form's timer must
        ' clear the flag and replace _resGPara, compared by reference.
        Env.WarteAuf(Function() Not CBool(Feld(f, "bRefreshGridPara").GetValue(f)) AndAlso Feld(f, "_resGPara").GetValue(f) IsNot alt)
        Assert.False(CBool(Feld(f, "bRefreshGridPara").GetValue(f)))
        Assert.NotSame(alt, Feld(f, "_resGPara").GetValue(f))
    End Sub

    <Fact>
    Public Sub RefreshShowsTheDatabaseValuesOfTheMachinings()
        Dim f = Oeffne("F80")
        ' Another user changes the depth of the profile's machining (IDParameter 3) in the database.
        Env.Abfrage("UPDATE Bearbeitungsdaten SET Tiefe=7.5 WHERE IDParameter=3")
        f.mnuRefresh.PerformClick()
        ' Finds the row by IDParameter 3, since its position in the grid is not fixed. First
        ' throws if refreshing dropped the row.
        Dim row = Enumerable.Range(0, f.grid.RowCount).First(Function(i) CInt(f.grid(i, "IDParameter")) = 3)
        Assert.Equal(7.5, CDbl(f.grid(row, "Tiefe")))
    End Sub
End Class
