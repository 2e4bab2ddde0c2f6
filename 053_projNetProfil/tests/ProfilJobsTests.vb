' Drives the profile editor's menu jobs through its real forms and checks each result in the
' profile database or in an exported file. Each test opens the profile list with Liste, which
' starts the shared Env and makes one profile row current. Menu clicks then open dialogs that
' Env's timer answers: Dialog registers a one-shot action for the next form of a given name,
' Env.Eingabe fills the next input box and Env.Datei the next file dialog. Sql and Wert read and
' change the test folder's database directly, and Env.WarteAuf waits for the program's effects.
' Start copies the folder only once, so rows added by one test stay for the others.
Imports System.Reflection
Imports projNetProfil

''' <summary>
''' The jobs of the profile list as a user runs them: header data, copy, delete, catalogue inserts,
''' XML export and import, manufacturer, saw corrections and the formula calculation.
''' </summary>
Public Class ProfilJobsTests

    ''' <summary>The profile list, shown, with the row of that profile current.</summary>
    Friend Shared Function Liste(profil As String) As frmProfilListe
        Env.Start().showProfilListe()
        ' The wait needs at least one row, because the search below would otherwise fail at once
        ' on an empty grid.
        Env.WarteAuf(Function() modNetProfil.fProfListe.Visible AndAlso modNetProfil.fProfListe.grid.RowCount > 0)
        Dim f = modNetProfil.fProfListe
        ' Refresh reloads the grid from the database, so profiles that Sql inserted behind the
        ' program's back are in it before the search.
        f.mnuRefresh.PerformClick()
        ' The first row whose Profilname matches becomes current and the form is returned at once,
        ' so a later row with the same name is never reached.
        For i As Integer = 0 To f.grid.RowCount - 1
            If f.grid(i, "Profilname").ToString = profil Then f.grid.Row = i : Return f
        Next
        ' Reaching this line means the name is missing even after the refresh.
        Throw New Exception("no profile " & profil)
    End Function

    Private Shared Function Wert(sql As String) As Object
        ' Only the first column of the first row is returned; a query with no rows throws here
        ' instead of giving Nothing.
        Return Env.Abfrage(sql).Rows(0)(0)
    End Function

    ''' <summary>Test data and changes made behind the program's back.</summary>
    Private Shared Sub Sql(text As String)
        ' Start comes first so that the database copy exists even when this is the first call of a
        ' test run.
        Env.Start()
        Env.Abfrage(text)
    End Sub

    ''' <summary>
    ''' Only one action can be pending: a second call before the dialog shows replaces the first.
    ''' Env runs it after its own timer tick and only on a visible form whose Name matches.
    ''' </summary>
    Private Shared Sub Dialog(name As String, tu As Action(Of Form))
        Env.BeiDialogName = name
        Env.BeiDialog = tu
    End Sub

    <Fact>
    Public Sub KopfdatenEditWritesTheHeaderValue()
        ' F80 is made current in the list so that the header form opens on its row, which the
        ' first assert checks.
        Liste("F80").mnuKopfdaten.PerformClick()
        Env.WarteAuf(Function() modNetProfil.fKopfdaten.Visible)
        Dim g = modNetProfil.fKopfdaten.grid
        Assert.Equal("F80", g(g.Row, "Profilname").ToString)
        ' BeginEdit, the editing control's text and EndEdit stand for a user typing into the cell.
        ' The value is read back with no save step, so the header form must write it when the cell
        ' is committed.
        g.CurrentCell = g.Rows(g.Row).Cells(g.Columns.IndexOf("Bezeichnung"))
        g.BeginEdit(True)
        g.EditingControl.Text = "Fluegel 81"
        g.EndEdit()
        Assert.Equal("Fluegel 81", Wert("SELECT Bezeichnung FROM ProfilListe WHERE Profilname='F80'"))
        modNetProfil.fKopfdaten.Hide()
    End Sub

    <Fact>
    Public Sub CopyProfilCopiesHeaderAndMachiningsIntoTheChosenProfile()
        ' K10 under manufacturer 2 is the copy target. It starts without machinings, so a count of
        ' 1 afterwards can only come from the copy.
        Sql("INSERT INTO ProfilListe (IDHersteller, Profilname) VALUES (2, 'K10')")
        Dim f = Liste("P70")
        ' The copy job shows frmExport as a picker of the target profile. The action selects K10's
        ' row and confirms with Save.
        Dialog("frmExport", Sub(d)
                                Dim e = DirectCast(d, frmExport)
                                For i As Integer = 0 To e.grid.RowCount - 1
                                    ' The loop has no Exit, so the last row named K10 is the one
                                    ' that becomes current.
                                    If e.grid(i, "Profilname").ToString = "K10" Then e.grid.Row = i
                                Next
                                e.btnSave.PerformClick()
                            End Sub)
        f.mnuCopyKopfBearb.PerformClick()
        ' The wait covers both parts of the copy: the header value Rohlaenge and the machining
        ' Entwaesserung with tool 1 and number 12 taken from P70.
        Env.WarteAuf(Function() CDbl(Wert("SELECT Rohlaenge FROM ProfilListe WHERE Profilname='P70'")) = CDbl(Wert("SELECT Rohlaenge FROM ProfilListe WHERE Profilname='K10'")) AndAlso
                         CLng(Wert("SELECT COUNT(*) FROM ProfilBearbeitungsdaten WHERE Profilname='K10' AND Bezeichnung='Entwaesserung' AND Wkz=1 AND BNr=12")) = 1)
        Assert.Equal(CDbl(Wert("SELECT Rohlaenge FROM ProfilListe WHERE Profilname='P70'")), CDbl(Wert("SELECT Rohlaenge FROM ProfilListe WHERE Profilname='K10'")))
        Assert.Equal(1L, CLng(Wert("SELECT COUNT(*) FROM ProfilBearbeitungsdaten WHERE Profilname='K10' AND Bezeichnung='Entwaesserung' AND Wkz=1 AND BNr=12")))
    End Sub

    <Fact>
    Public Sub DeleteProfilRemovesTheProfile()
        ' A throwaway profile is used, so the delete leaves the sample profiles in place for the
        ' other tests.
        Sql("INSERT INTO ProfilListe (IDHersteller, Profilname) VALUES (1, 'D10')")
        Dim f = Liste("D10")
        ' Env types D10 into the input box that the delete shows. Without Eingabe, Env would
        ' cancel that box.
        Env.Eingabe = "D10"
        f.mnuLöscheProfil.PerformClick()
        Env.WarteAuf(Function() CLng(Wert("SELECT COUNT(*) FROM ProfilListe WHERE Profilname='D10'")) = 0)
        ' The message texts that Env collected become the failure text, so a refusal by the
        ' program shows in the test output.
        Assert.True(0L = CLng(Wert("SELECT COUNT(*) FROM ProfilListe WHERE Profilname='D10'")), String.Join(" | ", Env.Meldungen))
    End Sub

    <Fact>
    Public Sub ChooseManufacturerMovesTheProfileToTheChosenOne()
        ' H10 starts under manufacturer 1. The check expects 2, which this test takes to be the ID
        ' of the row named Beispiel.
        Sql("INSERT INTO ProfilListe (IDHersteller, Profilname) VALUES (1, 'H10')")
        Dim f = Liste("H10")
        Dialog("frmGetHersteller", Sub(d)
                                       Dim h = DirectCast(d, frmGetHersteller)
                                       For i As Integer = 0 To h.grid.RowCount - 1
                                           If h.grid(i, "ProfilHersteller").ToString = "Beispiel" Then h.grid.Row = i
                                       Next
                                       ' Enter on the row takes it.
                                       GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(h.grid, {New KeyEventArgs(Keys.Return)})
                                   End Sub)
        f.mnuRenameHersteller.PerformClick()
        Env.WarteAuf(Function() CLng(Wert("SELECT IDHersteller FROM ProfilListe WHERE Profilname='H10'")) = 2)
        Assert.True(2L = CLng(Wert("SELECT IDHersteller FROM ProfilListe WHERE Profilname='H10'")), String.Join(" | ", Env.Meldungen))
    End Sub

    ''' <summary>Answers the next machining catalogue (frmInsBearb): the contour Entwaesserung as tool wkz, machining bnr.</summary>
    Private Shared Sub EntwaesserungAusKatalog(wkz As Integer, bnr As Integer)
        ' Tool and number are written into the catalogue row before it is clicked, so the inserted
        ' machining takes them. Every row named Entwaesserung gets them and is clicked, and Save
        ' then closes the catalogue.
        Dialog("frmInsBearb", Sub(d)
                                  Dim k = DirectCast(d, frmInsBearb)
                                  For i As Integer = 0 To k.grid.RowCount - 1
                                      If k.grid(i, "Bezeichnung").ToString = "Entwaesserung" Then
                                          k.grid(i, "Wkz") = wkz
                                          k.grid(i, "BNr") = bnr
                                          ' Klick sets the current cell and also sends mouse down
                                          ' and up to its middle, the way a user selects the row.
                                          Env.Klick(k.grid, i, "Bezeichnung")
                                      End If
                                  Next
                                  k.btnSave.PerformClick()
                              End Sub)
    End Sub

    <Fact>
    Public Sub InsertFromCatalogueAddsMachiningAndParameter()
        Sql("INSERT INTO ProfilListe (IDHersteller, Profilname) VALUES (1, 'B10')")
        ' B10 gets one machining row directly, with IDBearbeitung 1, tool 1 and number 5. This
        ' gives the machinings form a row to select.
        Sql("INSERT INTO Bearbeitungsdaten (IDProfilname, IDBearbeitung, Wkz, BNr) SELECT IDProfilname, 1, 1, 5 FROM ProfilListe WHERE Profilname='B10'")
        Liste("B10").mnuBearbeitungen.PerformClick()
        Env.WarteAuf(Function() modNetProfil.fBearbeitungen.Visible AndAlso modNetProfil.fBearbeitungen.grid.RowCount > 0)
        Dim f = modNetProfil.fBearbeitungen
        ' The catalogue answer must be registered before the menu click, because the dialog opens
        ' inside that click.
        f.grid.Row = 0
        EntwaesserungAusKatalog(3, 30)
        f.mnuNeueBearb.PerformClick()
        Env.WarteAuf(Function() CLng(Wert("SELECT COUNT(*) FROM ProfilBearbeitungsdaten WHERE Profilname='B10' AND Wkz=3 AND BNr=30 AND Bezeichnung='Entwaesserung'")) = 1)
        Assert.Equal(1L, CLng(Wert("SELECT COUNT(*) FROM ProfilBearbeitungsdaten WHERE Profilname='B10' AND Wkz=3 AND BNr=30 AND Bezeichnung='Entwaesserung'")))

        ' The parameter catalogue of the first machining: Vorschub ticked.
        f.grid.Row = 0
        ' The IDParameter of row 0 is read before the catalogue opens. The wait then looks under
        ' it for a parameter row with IDParameterName 2, the one this test expects for a ticked
        ' Vorschub.
        Dim idPara = CLng(f.grid(0, "IDParameter"))
        Dialog("frmInsParam", Sub(d)
                                  Dim p = DirectCast(d, frmInsParam)
                                  For i As Integer = 0 To p.grid.RowCount - 1
                                      ' The column to click is the form's private colPara index,
                                      ' read by reflection, so the click lands on the tick column
                                      ' and not on the name.
                                      If p.grid(i, "ParameterName").ToString = "Vorschub" Then Env.Klick(p.grid, i, p.grid.Columns(CInt(GetType(frmInsParam).GetField("colPara", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(p))).DataField)
                                  Next
                                  p.btnOK.PerformClick()
                              End Sub)
        f.mnuEditParameter.PerformClick()
        Env.WarteAuf(Function() CLng(Wert("SELECT COUNT(*) FROM [NC-ParameterListe] WHERE IDParameter=" & idPara & " AND IDParameterName=2")) = 1)
        Assert.Equal(1L, CLng(Wert("SELECT COUNT(*) FROM [NC-ParameterListe] WHERE IDParameter=" & idPara & " AND IDParameterName=2")))
        f.Hide()
    End Sub

    <Fact>
    Public Sub ParameterTickedAndThenHiddenBySearchIsInserted()
        ' Uses the sample profile F80 and its first machining, so this test adds no data of its
        ' own.
        Liste("F80").mnuBearbeitungen.PerformClick()
        Env.WarteAuf(Function() modNetProfil.fBearbeitungen.Visible AndAlso modNetProfil.fBearbeitungen.grid.RowCount > 0)
        Dim f = modNetProfil.fBearbeitungen
        f.grid.Row = 0
        Dim idPara = CLng(f.grid(0, "IDParameter"))
        Dialog("frmInsParam", Sub(d)
                                  Dim p = DirectCast(d, frmInsParam)
                                  For i As Integer = 0 To p.grid.RowCount - 1
                                      If p.grid(i, "ParameterName").ToString = "Vorschub" Then Env.Klick(p.grid, i, p.grid.Columns(CInt(GetType(frmInsParam).GetField("colPara", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(p))).DataField)
                                  Next
                                  ' The search text Dreh is set after ticking, so Vorschub drops
                                  ' out of view before OK. The row is hidden but still ticked, and
                                  ' it must be inserted anyway.
                                  p.mnuTextSuche.Text = "Dreh"
                                  p.btnOK.PerformClick()
                              End Sub)
        f.mnuEditParameter.PerformClick()
        Env.WarteAuf(Function() CLng(Wert("SELECT COUNT(*) FROM [NC-ParameterListe] WHERE IDParameter=" & idPara & " AND IDParameterName=2")) = 1)
        ' The search text stays on the catalogue form kept in modNetProfil. Clearing it lets later
        ' tests find Vorschub again.
        modNetProfil.fInsParamBearb.mnuTextSuche.Text = ""
        Assert.Equal(1L, CLng(Wert("SELECT COUNT(*) FROM [NC-ParameterListe] WHERE IDParameter=" & idPara & " AND IDParameterName=2")))
        f.Hide()
    End Sub

    <Fact>
    Public Sub ExportParamWertWritesTheCalculatedFormulaValue()
        ' W10 gets one machining with number 12 and a parameter row with IDParameterName 2 and
        ' value 2.5. That row goes to the highest IDParameter, taken to be the row just inserted.
        Sql("INSERT INTO ProfilListe (IDHersteller, Profilname) VALUES (1, 'W10')")
        Sql("INSERT INTO Bearbeitungsdaten (IDProfilname, IDBearbeitung, Wkz, BNr) SELECT IDProfilname, 1, 1, 12 FROM ProfilListe WHERE Profilname='W10'")
        Sql("INSERT INTO [NC-ParameterListe] (IDParameter, IDParameterName, Wert) SELECT MAX(IDParameter), 2, 2.5 FROM Bearbeitungsdaten")
        Liste("W10").mnuBearbeitungen.PerformClick()
        Env.WarteAuf(Function() modNetProfil.fBearbeitungen.Visible AndAlso modNetProfil.fBearbeitungen.gridPara.RowCount > 0)
        Dim f = modNetProfil.fBearbeitungen
        ' The file takes the value that the profile's formula gives.
        For Each m In {f.mnuExportParamWert, f.mnuExportAllParamWert}
            ' Each export gets its own formula value, 3.5 and 4.5, and its own file name. A file
            ' left over from the first pass therefore cannot satisfy the second check.
            Dim wert = If(m Is f.mnuExportParamWert, "3.5", "4.5")
            ' The formula is stored for W10's machining (Entwaesserung, tool 1, number 12) on
            ' @Vorschub, under a name that differs per pass. The export must write the formula's
            ' value, not the stored 2.5.
            Assert.True(modNetProfil.cFormel.setFormel("Entwaesserung", 1, 12, "@Vorschub", "W10", "Vorschub" & m.Name, wert))
            Dim datei = Path.Combine(Env.appPath, m.Name & ".xml")
            ' Datei is set inside the action, just before Save, so Env fills the file dialog that
            ' Save opens.
            Dialog("frmExport", Sub(d)
                                    Env.Datei = datei
                                    DirectCast(d, frmExport).btnSave.PerformClick()
                                End Sub)
            m.PerformClick()
            ' The wait requires the file to exist and to name W10, because the write may still be
            ' running when the menu click returns.
            Env.WarteAuf(Function() File.Exists(datei) AndAlso File.ReadAllText(datei).Contains("W10"))
            ' On the first pass this expects the attribute Vorschub="3.5" in the file.
            Assert.Contains("Vorschub=""" & wert & """", File.ReadAllText(datei))
        Next
        f.Hide()
    End Sub

    ''' <summary>A new profile, without machinings yet, gets its first one from the catalogue ("Neue Bearbeitung").</summary>
    <Fact>
    Public Sub NewProfileGetsItsFirstMachiningFromTheCatalogue()
        ' N10 has no machinings, so the machinings grid stays empty. The wait uses the header grid
        ' gridKopf, which holds N10's row.
        Sql("INSERT INTO ProfilListe (IDHersteller, Profilname) VALUES (1, 'N10')")
        Liste("N10").mnuBearbeitungen.PerformClick()
        Env.WarteAuf(Function() modNetProfil.fBearbeitungen.Visible AndAlso modNetProfil.fBearbeitungen.gridKopf.RowCount > 0)
        Dim f = modNetProfil.fBearbeitungen
        Assert.Equal(0, f.grid.RowCount)
        EntwaesserungAusKatalog(4, 40)
        f.mnuNeueBearb.PerformClick()
        ' Once the grid shows the one new row, the database must hold it with tool 4 and number
        ' 40, as given to the catalogue.
        Env.WarteAuf(Function() f.grid.RowCount = 1)
        Assert.True(1L = CLng(Wert("SELECT COUNT(*) FROM ProfilBearbeitungsdaten WHERE Profilname='N10' AND Wkz=4 AND BNr=40 AND Bezeichnung='Entwaesserung'")), String.Join(" | ", Env.Meldungen))
        Assert.Equal("Entwaesserung", f.grid(0, "Bezeichnung").ToString)
        f.Hide()
    End Sub

    <Fact>
    Public Sub ExportAndImportXmlRestoreTheProfile()
        Dim f = Liste("P70")
        ' The file is placed in the copied test folder.
        Dim datei = Path.Combine(Env.appPath, "P70.xml")
        Dialog("frmExport", Sub(d)
                                Env.Datei = datei
                                DirectCast(d, frmExport).btnSave.PerformClick()
                            End Sub)
        f.mnuExportKopfBearb.PerformClick()
        Env.WarteAuf(Function() File.ReadAllText(datei).Contains("P70"))
        Assert.Contains("P70", File.ReadAllText(datei))

        ' The original depth of machining row 1 is kept so it can be compared after the import.
        Dim tiefe = CDbl(Wert("SELECT Tiefe FROM Bearbeitungsdaten WHERE IDParameter=1"))
        ' Header and machining values are changed behind the program's back, so only a working
        ' import brings back Rahmen 70 and the stored depth.
        Sql("UPDATE ProfilListe SET Bezeichnung='anders' WHERE Profilname='P70'")
        Sql("UPDATE Bearbeitungsdaten SET Tiefe=99 WHERE IDParameter=1")
        ' Import goes straight to the file dialog, without frmExport, so setting Datei is enough.
        Env.Datei = datei
        f.mnuImport.PerformClick()
        Env.WarteAuf(Function() Wert("SELECT Bezeichnung FROM ProfilListe WHERE Profilname='P70'").ToString = "Rahmen 70" AndAlso
                         CDbl(Wert("SELECT Tiefe FROM Bearbeitungsdaten WHERE IDParameter=1")) = tiefe)
        Assert.Equal("Rahmen 70", Wert("SELECT Bezeichnung FROM ProfilListe WHERE Profilname='P70'"))
        Assert.Equal(tiefe, CDbl(Wert("SELECT Tiefe FROM Bearbeitungsdaten WHERE IDParameter=1")))
    End Sub

    <Fact>
    Public Sub ImportReadsAFileThatStartsWithAnXmlDeclaration()
        Dim f = Liste("P70")
        Dim datei = Path.Combine(Env.appPath, "X20.xml")
        ' The file starts with an XML declaration and a line feed before the root Datei. It
        ' describes a new profile X20 of manufacturer Muster with one header value.
        File.WriteAllText(datei, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf &
                          "<Datei><Profildaten ProfilName=""X20"" Profilhersteller=""Muster""><Profilkopf><Bezeichnung>Import 20</Bezeichnung></Profilkopf></Profildaten></Datei>")
        Env.Datei = datei
        f.mnuImport.PerformClick()
        ' Rows are counted here instead of using Wert, which would throw while X20 is still
        ' missing.
        Env.WarteAuf(Function() Env.Abfrage("SELECT * FROM ProfilListe WHERE Profilname='X20'").Rows.Count = 1)
        Assert.True("Import 20" = Wert("SELECT Bezeichnung FROM ProfilListe WHERE Profilname='X20'").ToString, String.Join(" | ", Env.Meldungen))
    End Sub

    <Fact>
    Public Sub SaegeKorrekturIsOfferedAndEditsTheCorrection()
        Dim f = Liste("P70")
        ' The sawing correction has no menu here and is reached through the private handler
        ' resF_evUserFkt. The handler is called with function Profilliste, sub-function
        ' EditSaegeKorrektur and the button-up flag.
        Dim args As New ProjNetMain.clsFormRes.evUserFktArgs With {.fktName = "Profilliste", .subFktName = "EditSaegeKorrektur", .buttonUp = True}
        GetType(frmProfilListe).GetMethod("resF_evUserFkt", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {args})
        Env.WarteAuf(Function() modNetProfil.fSaegeKorr.Visible AndAlso modNetProfil.fSaegeKorr.grid.RowCount > 0)
        Dim s = modNetProfil.fSaegeKorr
        Assert.True(s.Visible)
        Dim g = s.grid
        Assert.Equal(1, g.RowCount)
        g.CurrentCell = g.Rows(0).Cells(g.Columns.IndexOf("Korrektur"))
        g.BeginEdit(True)
        g.EditingControl.Text = "0.75"
        g.EndEdit()
        ' There is no save step before this read, so the committed cell must already be in table
        ' SaegeKorrektur as 0.75.
        Assert.Equal("0.75", Wert("SELECT Korrektur FROM SaegeKorrektur WHERE ID=1").ToString)
        s.Hide()
    End Sub

    <Fact>
    Public Sub StahlKorrekturEditsTheSteelOfTheProfile()
        Liste("P70").mnuStahlkorrektur.PerformClick()
        Env.WarteAuf(Function() modNetProfil.fStahlKorr.Visible AndAlso modNetProfil.fStahlKorr.grid.RowCount > 0)
        Dim s = modNetProfil.fStahlKorr
        Dim g = s.grid
        ' P70 is expected to have two steel rows.
        Assert.Equal(2, g.RowCount)
        ' The menu toggles editing. It is clicked only when editing is off, so a state left by an
        ' earlier test does not turn editing off again.
        If Not s.mnuEditOnOff.Checked Then s.mnuEditOnOff.PerformClick()
        g.Row = 0
        g.CurrentCell = g.Rows(0).Cells(g.Columns.IndexOf("Stahlbreite"))
        g.BeginEdit(True)
        g.EditingControl.Text = "33"
        g.EndEdit()
        ' The check uses IDProfilname 1 together with the steel name read from the first grid row,
        ' taking P70 as profile 1.
        Assert.Equal(33.0, CDbl(Wert("SELECT Stahlbreite FROM Stahldaten WHERE IDProfilname=1 AND Stahlname='" & g(0, "Stahlname").ToString & "'")))
        s.Hide()
    End Sub

    <Fact>
    Public Sub SaegeAnKorrekturShowsTheActiveLeadCutRows()
        Dim f = Liste("P70")
        Dim args As New ProjNetMain.clsFormRes.evUserFktArgs With {.fktName = "Profilliste", .subFktName = "EditSaegeAnKorrektur", .buttonUp = True}
        GetType(frmProfilListe).GetMethod("resF_evUserFkt", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {args})
        Dim n As Integer
        ' The expected count is read straight from konvert.mdb, opened as an SQLite database: the
        ' rows whose Aktiv is not 0.
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(Env.appPath, "System", "konvert.mdb"))
            c.Open()
            n = CInt(New Mono.Data.Sqlite.SqliteCommand("SELECT COUNT(*) FROM Konvert WHERE Aktiv<>0", c).ExecuteScalar())
        End Using
        ' The wait needs exactly that count, so a grid that is still loading does not end it
        ' early.
        Env.WarteAuf(Function() modNetProfil.fSaegeAnKorr.Visible AndAlso modNetProfil.fSaegeAnKorr.grid.RowCount = n)
        Dim s = modNetProfil.fSaegeAnKorr
        Assert.True(s.Visible)
        Assert.Equal(n, s.grid.RowCount)
        s.Hide()
    End Sub

    <Fact>
    Public Sub FormelCalcProfilWritesTheValuesBack()
        Dim f = Liste("F80")
        ' The one machining of F80 (its contour may have been renamed by another test).
        Dim bez = Wert("SELECT p.Bezeichnung FROM Bearbeitungsdaten b INNER JOIN [NC-ProgrammeListe] p ON b.IDBearbeitung = p.IDBearbeitung WHERE b.IDParameter=3").ToString
        ' Two formulas for tool 2, number 20: YPos = 40+5 and @Drehzahl = 7000+500. The
        ' calculation must write 45 into the machining and 7500 into its parameter row with name
        ' 1.
        Assert.True(modNetProfil.cFormel.setFormel(bez, 2, 20, "YPos", "F80", "YMitte", "40+5"))
        Assert.True(modNetProfil.cFormel.setFormel(bez, 2, 20, "@Drehzahl", "F80", "DrehzahlF", "7000+500"))
        f.mnuFormelCalcProfil.PerformClick()
        Env.WarteAuf(Function() CDbl(Wert("SELECT YPos FROM Bearbeitungsdaten WHERE IDParameter=3")) = 45.0 AndAlso
                         CDbl(Wert("SELECT Wert FROM [NC-ParameterListe] WHERE IDParameter=3 AND IDParameterName=1")) = 7500.0)
        Assert.Equal(45.0, CDbl(Wert("SELECT YPos FROM Bearbeitungsdaten WHERE IDParameter=3")))
        Assert.Equal(7500.0, CDbl(Wert("SELECT Wert FROM [NC-ParameterListe] WHERE IDParameter=3 AND IDParameterName=1")))
    End Sub

    <Fact>
    Public Sub ExportKeepsAHeaderTextWithAnAmpersand()
        ' The ampersand must be escaped in the file. XmlDocument.Load below fails on a bare one,
        ' and the text read back must equal the original.
        Sql("INSERT INTO ProfilListe (IDHersteller, Profilname, Bezeichnung) VALUES (1, 'E10', 'Rahmen & Co')")
        Dim f = Liste("E10")
        Dim datei = Path.Combine(Env.appPath, "E10.xml")
        Dialog("frmExport", Sub(d)
                                Env.Datei = datei
                                DirectCast(d, frmExport).btnSave.PerformClick()
                            End Sub)
        f.mnuExportKopfBearb.PerformClick()
        Env.WarteAuf(Function() File.ReadAllText(datei).Contains("E10"))
        Dim xml As New Xml.XmlDocument
        xml.Load(datei)
        Assert.Equal("Rahmen & Co", xml.SelectSingleNode("//Profilkopf/Bezeichnung").InnerText)
    End Sub

    <Fact>
    Public Sub DeleteManufacturerKeepsTheSameNamedProfileOfAnother()
        ' Two profiles are named X10: one under the new manufacturer Dritter and one under
        ' manufacturer 1. Deleting Dritter must leave the second, which the last assert checks.
        Sql("INSERT INTO HerstellerListe (Hersteller, ProfilHersteller) VALUES ('Dritter', 'Dritter')")
        Sql("INSERT INTO ProfilListe (IDHersteller, Profilname) SELECT IDHersteller, 'X10' FROM HerstellerListe WHERE ProfilHersteller='Dritter'")
        Sql("INSERT INTO ProfilListe (IDHersteller, Profilname) VALUES (1, 'X10')")
        Dim f = Liste("P70")
        Dialog("frmGetHersteller", Sub(d)
                                       Dim h = DirectCast(d, frmGetHersteller)
                                       For i As Integer = 0 To h.grid.RowCount - 1
                                           If h.grid(i, "ProfilHersteller").ToString = "Dritter" Then h.grid.Row = i
                                       Next
                                       ' Cancel then closes the picker without any manufacturer
                                       ' being chosen for P70.
                                       h.mnuDeleteHersteller.PerformClick()
                                       h.btnCancel.PerformClick()
                                   End Sub)
        f.mnuRenameHersteller.PerformClick()
        Env.WarteAuf(Function() CLng(Wert("SELECT COUNT(*) FROM HerstellerListe WHERE ProfilHersteller='Dritter'")) = 0)
        Assert.Equal(0L, CLng(Wert("SELECT COUNT(*) FROM HerstellerListe WHERE ProfilHersteller='Dritter'")))
        Assert.Equal(1L, CLng(Wert("SELECT COUNT(*) FROM ProfilListe WHERE Profilname='X10' AND IDHersteller=1")))
    End Sub

    ''' <summary>A profile without an overlap (Ueberschlag) gets the same result each time, not the last profile's UE.</summary>
    <Fact>
    Public Sub FormulaOfAProfileWithoutOverlapKeepsItsResult()
        ' U10 has a width and a height but no overlap value.
        Sql("INSERT INTO ProfilListe (IDHersteller, Profilname, ProfilBreite, ProfilHoehe) VALUES (1, 'U10', 50, 60)")
        Liste("U10")
        Dim cF = modNetProfil.cFormel
        ' P70 is evaluated first and gives UE 10, so a value left over from it would show in U10's
        ' result.
        Assert.Equal("10", cF.evalFormel("P70", "", 0, 0, "UE"))
        Dim erst = cF.evalFormel("U10", "", 0, 0, "UE")
        ' The two evaluations of U10 must agree. The value itself is not fixed by the test.
        Assert.Equal(erst, cF.evalFormel("U10", "", 0, 0, "UE"))
    End Sub

    ''' <summary>
    ''' A header formula saved in the formula editor with "all profiles" ticked is kept (Profil\Formeln.xml, the
    ''' formula tables) and "calculate all profiles" writes its value into every profile.
    ''' </summary>
    <Fact>
    Public Sub HeaderFormulaForAllProfilesIsKeptAndCalculatedForEveryProfile()
        Dim f = Liste("P70")
        f.mnuKopfdaten.PerformClick()
        Env.WarteAuf(Function() modNetProfil.fKopfdaten.Visible)
        Dim k = modNetProfil.fKopfdaten
        ' Col makes the ProfilKreisRadius column current, so the formula editor opens for that
        ' field.
        k.grid.Col = k.grid.Columns.IndexOf("ProfilKreisRadius")
        Dialog("frmEditFormel", Sub(d)
                                    Dim e = DirectCast(d, frmEditFormel)
                                    ' The new formula's name comes from the input box that
                                    ' mnuNeueFormel opens. Eingabe is set inside the action so
                                    ' that no earlier box takes it.
                                    Env.Eingabe = "RadiusAlle"
                                    e.mnuNeueFormel.PerformClick()
                                    e.txtFormel.Text = "20+5"
                                    ' With all profiles ticked, the formula is stored under the
                                    ' name all, as the check on row 1 of Formeleinsatz expects.
                                    e.chkAllProfile.Checked = True
                                    e.btnOK.PerformClick()
                                End Sub)
        k.mnuFormelEdit.PerformClick()
        ' Hiding the header form saves the formulas.
        k.Hide()
        Assert.Contains("20+5", File.ReadAllText(Path.Combine(Env.appPath, "Profil", "Formeln.xml")))
        Assert.Contains("Name=""all"" FormelName=""RadiusAlle""", Wert("SELECT Formeleinsatz FROM Formeleinsatz WHERE ID=1").ToString)
        f.mnuFormelCalcAlleProfile.PerformClick()
        ' Every row of ProfilListe, including rows added by other tests, must hold 25, the value
        ' of 20+5.
        Env.WarteAuf(Function() Env.Abfrage("SELECT ProfilKreisRadius FROM ProfilListe").Rows.Cast(Of Data.DataRow).All(Function(r) r(0).ToString = "25"))
        For Each r As Data.DataRow In Env.Abfrage("SELECT ProfilKreisRadius FROM ProfilListe").Rows
            Assert.Equal("25", r(0).ToString)
        Next
    End Sub
End Class

''' <summary>
''' The profile's DXF drawing (011's control) in the machining form of 053, opened from the profile list.
''' </summary>
Public Class ProfilDxfTests
    ''' <summary>
    ''' The drawing is reached through the private field ctrlProfilDXFVisu and its picture box. The
    ''' test then polls the control's own loaded profile and the colours shown.
    ''' </summary>
    <Fact>
    Public Sub DxfDrawingShowsTheProfileOutline()
        ' F80: the row the list opens on at the program's start.
        ProfilJobsTests.Liste("F80").mnuBearbeitungen.PerformClick()
        ' The form is read without waiting; the loop below gives the drawing up to 30 seconds to
        ' appear.
        Dim f = modNetProfil.fBearbeitungen
        Dim visu = DirectCast(GetType(frmBearbeitungen).GetField("ctrlProfilDXFVisu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), Control)
        Dim pic = DirectCast(visu.Controls.Find("picVisuDxf", True)(0), PictureBox)
        ' actVisual is read again on each pass, because the control may show another profile
        ' first; its PrfName names the profile drawn.
        Dim geladen = visu.GetType().GetField("actVisual", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' The sample profile's lines are coloured (blue box, green circle, yellow arc) over the grey grid and the
        ' black and red axes: poll until the control holds F80's drawing and they show.
        Dim farbig As Integer = 0
        Dim ende = Now.AddSeconds(30)
        ' The loop goes on until at least 5 coloured pixels show and the profile is F80, or until
        ' the time ends. The two asserts then show which condition failed.
        While (farbig < 5 OrElse CStr(CallByName(geladen.GetValue(visu), "PrfName", CallType.Get)) <> "F80") AndAlso Now < ende
            Env.Warte(200)
            Using b As New Drawing.Bitmap(pic.Width, pic.Height)
                pic.DrawToBitmap(b, New Drawing.Rectangle(0, 0, b.Width, b.Height))
                farbig = 0
                For x As Integer = 0 To b.Width - 1
                    For y As Integer = 0 To b.Height - 1
                        Dim c = b.GetPixel(x, y)
                        ' The span is the highest channel minus the lowest. Blue (0,0,255) has a
                        ' span of 255, while grey (128,128,128) and black have 0.
                        Dim spanne = Math.Max(c.R, Math.Max(c.G, c.B)) - Math.Min(c.R, Math.Min(c.G, c.B))
                        ' Pixels with a span over 30 count, except those whose red tops both green
                        ' and blue by more than 100. This drops the red axis (255,0,0) but keeps
                        ' yellow (255,255,0), since its red does not top its green.
                        If spanne > 30 AndAlso Not (c.R > c.G + 100 AndAlso c.R > c.B + 100) Then farbig += 1
                    Next
                Next
            End Using
        End While
        Assert.Equal("F80", CStr(CallByName(geladen.GetValue(visu), "PrfName", CallType.Get)))
        Assert.True(farbig >= 5, "coloured pixels: " & farbig)
    End Sub
End Class
