''' <summary>
''' Drives the main window through its controls as a user would, on a new sample machine folder that
''' Umgebung sets up for each test, and checks the typed rows of DataSet1 and DataSet2, the
''' generated XML files and the texts of the message boxes. Most tests add a bar and a part through
''' StabMitTeil. Generating only writes a file once Variablen._CopyValid is set True, because
''' Umgebung starts every test with it False. Program state lives in shared Variablen fields and in
''' default form instances, so each test builds its own Umgebung and the assembly runs its tests one
''' at a time.
''' </summary>
Public Class DatensatzgeneratorTests

    ''' <summary>
    ''' Takes the bar that StabdatenBindingSource currently points at, unwrapped from its
    ''' DataRowView into the typed row, so tests can read and set its columns directly; a current
    ''' bar must exist.
    ''' </summary>
    Private Shared Function Stab(ByVal f As Form1) As DataSet1.StabdatenRow
        Return CType(CType(f.StabdatenBindingSource.Current, DataRowView).Row, DataSet1.StabdatenRow)
    End Function

    ''' <summary>Adds a bar of the profile and one part of the given length to it.</summary>
    Private Shared Sub StabMitTeil(ByVal f As Form1, ByVal Profil As String, ByVal Laenge As String)
        ' The profile is chosen in the list before the add button is clicked, and the new bar
        ' takes that profile name (P70 gives Profilname "P70").
        f.lststabeinfügen.SelectedItem = Profil
        f.cmdstabhinzufügen.PerformClick()
        ' Selects the last grid row, the bar just added, so that this bar is the selected one when
        ' the part is added.
        f.dgvStabdaten.Rows(f.dgvStabdaten.RowCount - 1).Selected = True
        f.txtteilelaenge.Text = Laenge
        f.cmdteilhinzufuegen.PerformClick()
    End Sub

    <Fact>
    Public Sub DatensatzBearbeiten_StabTeilStahlUndKopie()
        Using u As New Umgebung()
            Dim f = u.Hauptfenster()
            ' Index 2 of lstStahl is automatic steel, so depth and length come from the profile
            ' data and not from the text boxes.
            f.lstStahl.SelectedIndex = 2
            f.cmbStahlNr.Text = "ST-30"
            StabMitTeil(f, "P70", "1000")

            Assert.Equal("P70", Stab(f).Profilname)
            Assert.Equal(6500.0, Stab(f).Rohlaenge)
            ' 6500 - 10 - (1000 + 7)
            Assert.Equal(5483.0, Stab(f).Restlaenge)
            ' Stahldaten(0) is the steel row of the only part, tied to it by TeilID.
            Dim Stahl = f.DataSet1.Stahldaten(0)
            Assert.Equal(f.DataSet1.Teiledaten(0).TeilID, Stahl.TeilID)
            ' automatic: depth = height 80 - overlap 10 + correction 0, length = 1000 - 2 * 70
            Assert.Equal(70.0, Stahl.Stahleinschubtiefe)
            Assert.Equal(860.0, Stahl.Stahllaenge)
            Assert.Equal("ST-30", Stahl.StahlNr)

            ' Copying the selected bar also copies its part and the part's steel; each copied row
            ' points to the new StabID and TeilID, and the copy is placed second (StabOrder 2).
            f.cmdStabKopieren.PerformClick()
            Assert.Equal(2, f.DataSet1.Stabdaten.Count)
            Assert.Equal(2, f.DataSet1.Teiledaten.Count)
            Assert.Equal(f.DataSet1.Stabdaten(1).StabID, f.DataSet1.Teiledaten(1).StabID)
            Assert.Equal(f.DataSet1.Teiledaten(1).TeilID, f.DataSet1.Stahldaten(1).TeilID)
            Assert.Equal(2, f.DataSet1.Stabdaten(1).StabOrder)
        End Using
    End Sub

    <Fact>
    Public Sub TeilHinzufuegen_OhneStahllaengeLegtKeinTeilOhneStahlAn()
        Using u As New Umgebung()
            Dim f = u.Hauptfenster()
            ' Manual calculation with manual steel (index 1) takes the steel length from
            ' txtStahllaenge, which is left empty here.
            f.optStahlManCalc.Checked = True
            f.lstStahl.SelectedIndex = 1
            f.txtStahllaenge.Text = ""
            ' The bar is created before adding the part fails with an InvalidCastException or a
            ' type derived from it, so the result is one bar and no part.
            Assert.ThrowsAny(Of InvalidCastException)(Sub() StabMitTeil(f, "P70", "1000"))
            Assert.Equal(1, f.DataSet1.Stabdaten.Count)
            Assert.Empty(f.DataSet1.Teiledaten)
        End Using
    End Sub

    <Fact>
    Public Sub Stahlberechnung_AktualisiertStahlDesStabes()
        Using u As New Umgebung()
            Dim f = u.Hauptfenster()
            f.lstStahl.SelectedIndex = 2
            StabMitTeil(f, "P70", "1000")
            ' With correction 5 the update recalculates the automatic steel of the part: depth 80
            ' - 10 + 5 = 75, length 1000 - 2 * 75 = 850.
            f.txtKorrTiefe.Text = "5"
            f.cmdUpdateStahl.PerformClick()
            Assert.Equal(75.0, f.DataSet1.Stahldaten(0).Stahleinschubtiefe)
            Assert.Equal(850.0, f.DataSet1.Stahldaten(0).Stahllaenge)

            ' manual: the entered length and depth are taken as they are
            f.optStahlManCalc.Checked = True
            f.lstStahl.SelectedIndex = 1
            f.txtStahllaenge.Text = "900"
            f.txtStahleinschubtiefe.Text = "40"
            ' The update writes the manual values into the same steel row, replacing the automatic
            ' ones.
            f.cmdUpdateStahl.PerformClick()
            Assert.Equal(900.0, f.DataSet1.Stahldaten(0).Stahllaenge)
            Assert.Equal(40.0, f.DataSet1.Stahldaten(0).Stahleinschubtiefe)
        End Using
    End Sub

    <Fact>
    Public Sub Datensatz_ErzeugtProduktionsXmlMitEtikett()
        Using u As New Umgebung()
            Dim f = u.Hauptfenster()
            ' Generating writes nothing unless the copy counts as registered, and Umgebung leaves
            ' _CopyValid False.
            Variablen._CopyValid = True
            f.lstStahl.SelectedIndex = 2
            f.cmbStahlNr.Text = "ST-30"
            StabMitTeil(f, "P70", "1000")
            ' The machining row is added straight to the typed table and bound to the part by
            ' TeilID; it comes out as the part's ProfilBearb element, with BNr taken from
            ' QuamevexNr and the same XPos.
            Dim Bearbeitung = f.DataSet1.Bearbeitungen.NewBearbeitungenRow()
            Bearbeitung.TeilID = f.DataSet1.Teiledaten(0).TeilID
            Bearbeitung.QuamevexNr = "12"
            Bearbeitung.XPos = 150
            Bearbeitung.YPos = 0
            Bearbeitung.ZPos = 0
            f.DataSet1.Bearbeitungen.AddBearbeitungenRow(Bearbeitung)
            f.txtDateiname.Text = "Test"
            ' Chooses the Zebra printer, whose template ZebraEtkProdformat.txt Umgebung copies
            ' into Etiketten, so a Druckdaten label is written.
            f.mnuZebraAutomatisch.PerformClick()

            ' The file goes to Projekte, where Umgebung points the path settings, and is named
            ' after txtDateiname.
            f.cmdGenXML.PerformClick()

            Dim Text = File.ReadAllText(Path.Combine(u.Ordner, "Projekte/Test.xml"))
            Dim Datei = XDocument.Parse(Text)
            Dim StabX = Datei.Descendants("Stabdaten").Single()
            Assert.Equal("P70", StabX.Attribute("ProfilName").Value)
            Dim TeilX = StabX.Element("Teiledaten")
            Assert.Equal("1000", TeilX.Attribute("Laenge").Value)
            ' Lengths are written without decimals: 860.0 becomes "860".
            Assert.Equal("860", TeilX.Attribute("Stahllaenge").Value)
            ' The part got compartment 1 under the plain numbering, and the sorter then counted
            ' on, so the box shows 2 after generating.
            Assert.Equal("1", TeilX.Attribute("FachNr").Value)
            Assert.Equal("12", TeilX.Descendants("ProfilBearb").Single().Attribute("BNr").Value)
            Assert.Equal("150", TeilX.Descendants("ProfilBearb").Single().Attribute("XPos").Value)
            ' the label template with #P and #L replaced by profile and length
            Assert.Contains("^FO40,30^A0N,40,40^FDP70  1000 mm^FS", Datei.Descendants("Druckdaten").Single().Value)
            Assert.Equal("ST-30", Datei.Descendants("StahlStabdaten").Single().Attribute("StahlName").Value)
            Assert.Equal("2", f.txtFachNr.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Parts added one after the other ("Teil hinzufügen") all reach the XML ("XML erzeugen"): the XML holds the
    ''' selected bars (the bar added last and the one chosen with it), here both, the first with two parts.
    ''' </summary>
    <Fact>
    Public Sub Datensatz_TeileNacheinanderImXml()
        Using u As New Umgebung()
            Dim f = u.Hauptfenster()
            Variablen._CopyValid = True
            ' The first bar ends up with parts of 1000 and 800, and the second bar with one part
            ' of 1200.
            StabMitTeil(f, "P70", "1000")
            f.txtteilelaenge.Text = "800"
            ' No bar is added here; the click adds an 800 part to the bar that is still selected
            ' after StabMitTeil.
            f.cmdteilhinzufuegen.PerformClick()
            StabMitTeil(f, "P70", "1200")
            ' Selects the first bar as well, so both bars are selected and both go into the XML.
            f.dgvStabdaten.Rows(0).Selected = True
            f.txtDateiname.Text = "Teile"
            f.cmdGenXML.PerformClick()

            Dim Datei = XDocument.Load(Path.Combine(u.Ordner, "Projekte/Teile.xml"))
            ' The lengths are sorted as strings, so "800" comes after "1200"; this keeps the check
            ' independent of the order in which parts are written.
            Assert.Equal({"1000", "1200", "800"}, Datei.Descendants("Teiledaten").Select(Function(t) t.Attribute("Laenge").Value).OrderBy(Function(l) l).ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' A steel piece longer than the raw steel bar still gets its cut, and a description with "&amp;" gives a
    ''' readable file.
    ''' </summary>
    <Fact>
    Public Sub Datensatz_LangerStahlUndBezeichnungMitUnd()
        Using u As New Umgebung()
            Dim f = u.Hauptfenster()
            Variablen._CopyValid = True
            f.lstStahl.SelectedIndex = 2
            StabMitTeil(f, "P70", "6400")
            ' The description is set on the typed row directly; the ampersand has to be escaped in
            ' the file for XDocument.Load to read it, and it comes back as a plain "&".
            Stab(f).Bezeichnung = "Rahmen & Flügel"
            f.txtDateiname.Text = "Lang"
            f.cmdGenXML.PerformClick()

            Dim Datei = XDocument.Load(Path.Combine(u.Ordner, "Projekte/Lang.xml"))
            Assert.Equal("Rahmen & Flügel", Datei.Descendants("Stabdaten").Single().Attribute("Bezeichnung").Value)
            ' 6400 - 2 * 70 = 6260, longer than the 6000 raw steel
            Assert.Equal("6260", Datei.Descendants("StahlTeiledaten").Single().Attribute("TeileLaenge").Value)
        End Using
    End Sub

    <Fact>
    Public Sub Datensatz_UnregistrierteKopieErzeugtNichts()
        Using u As New Umgebung()
            Dim f = u.Hauptfenster()
            ' The part exists, so a missing file can only come from the registration check.
            StabMitTeil(f, "P70", "1000")
            f.txtDateiname.Text = "Demo"
            ' _CopyValid is cleared after the setup, and Generate_Datensatz is called directly
            ' instead of through the button.
            Variablen._CopyValid = False
            Datensatz.Generate_Datensatz()
            Assert.False(File.Exists(Path.Combine(u.Ordner, "Projekte/Demo.xml")))
            ' Umgebung's timer closes the message box and keeps its text in Meldungen.
            Assert.Contains(u.Meldungen, Function(m) m.Contains("nicht registriert"))
        End Using
    End Sub

    <Fact>
    Public Sub Etikettendrucker_WahlIstExklusivUndBestimmtEtikett()
        Using u As New Umgebung()
            Dim f = u.Hauptfenster()
            Variablen._CopyValid = True
            ' The two printer menu items exclude each other: checking the laser item clears the
            ' Zebra item.
            f.mnuLaser.PerformClick()
            Assert.True(f.mnuLaser.Checked)
            Assert.False(f.mnuZebraAutomatisch.Checked)
            StabMitTeil(f, "P70", "1000")
            f.txtDateiname.Text = "Laser"
            Datensatz.Generate_Datensatz()
            ' the laser writes TintenDruckdaten; its template is missing here, which the program reports
            Dim Datei = XDocument.Load(Path.Combine(u.Ordner, "Projekte/Laser.xml"))
            Assert.Single(Datei.Descendants("TintenDruckdaten"))
            Assert.Contains(u.Meldungen, Function(m) m.Contains("LaserEtkProdformat.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub SortiererFach_ZaehltFaecherUndWagen()
        Using u As New Umgebung()
            Dim f = u.Hauptfenster()
            ' SortiererFach reads only chkNummernTyp11, which selects the numbering 11, 12, 13,
            ' 14.
            f.chkNummernTyp11.Checked = True
            f.chkNummernTyp1.Checked = False
            f.txtMaxFächer.Text = "21"
            Dim s As New SortiererFach
            ' The counters live in Variablen and outlast any one SortiererFach, so reset sets
            ' compartment 11 on trolley 1 first.
            s.reset()
            Dim Faecher As New List(Of String)
            ' Traced with max 21: 11, 12, 13, 14; then the sub-compartment passes 4 and goes back
            ' to 1 while the main one steps to 20, giving 21, which is not above 21; the next step
            ' gives 22, so counting restarts at 11 on trolley 2.
            For i = 1 To 6
                ' Each value is recorded before counting up, so the first entry is the state right
                ' after reset.
                Faecher.Add(s.Fachnummer() & "/" & s.WagenNr())
                s.Count_Up()
            Next
            Assert.Equal({"11/1", "12/1", "13/1", "14/1", "21/1", "11/2"}, Faecher)
        End Using
    End Sub

    <Fact>
    Public Sub Profildatenbank_LaedtProfileBearbeitungenUndStaehle()
        Using u As New Umgebung()
            Dim f = u.Hauptfenster()
            ' DataSet2 is cleared first, so the counts below come only from loading
            ' Profil/Profildatenbank.mdb, which Umgebung fills from Profildatenbank.sql.
            f.DataSet2.Clear()
            f.cmdProfildatenbankLaden.PerformClick()
            Assert.Equal(3, f.DataSet2.Stabdaten.Count)
            Assert.Equal({"F80", "P70", "S50"}, f.lststabeinfügen.Items.Cast(Of String)().ToArray())
            Assert.Equal(3, f.DataSet2.Quamevex.Count)
            Assert.Equal(3, f.DataSet2.Stahldaten.Count)
            Assert.Equal(10.0, f.DataSet2.Stabdaten(0).Ueberschlag)
        End Using
    End Sub

    <Fact>
    Public Sub DxfZeichnung_WirdInGrafikElementeGelesen()
        Using u As New Umgebung()
            Dim f = u.Hauptfenster()
            ' Setting the profile name loads Bilder/Profile/P70.dxf into the Profil table of
            ' GrafikElementeDataSet, one row per drawing element.
            f.txtInfoProfilname.Text = "P70"
            Dim Profil = f.GrafikElementeDataSet.Profil
            Assert.Equal(7, Profil.Count)
            Assert.Equal(5, Profil.Where(Function(r) r.ElementTyp = "Line").Count())
            ' a circle keeps its diameter in column 40
            Assert.Equal(30.0F, Profil.Single(Function(r) r.ElementTyp = "Circle")._40)
            ' Columns are named after DXF group codes, so _8 holds the element's layer.
            Assert.Equal("ACHSE", Profil(4)._8)
            ' Painting the panel from these rows must not show an error box, which Umgebung would
            ' record in Meldungen.
            f.panDraw.Refresh()
            Assert.Empty(u.Meldungen)
        End Using
    End Sub

    ''' <summary>
    ''' The drawing's layers and line types are read, once however often it is loaded, and a decimal
    ''' point reads as one where the culture writes it so.
    ''' </summary>
    <Fact>
    Public Sub DxfZeichnung_LayerLinientypenUndDezimalpunkt()
        ' The culture belongs to the thread and would carry into later tests, so it is set to
        ' en-US here and restored in Finally.
        Dim Kultur = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Try
            Using u As New Umgebung()
                Dim f = u.Hauptfenster()
                ' Loading P70, then another name, then P70 again must not add the layers a second
                ' time.
                f.txtInfoProfilname.Text = "P70"
                f.txtInfoProfilname.Text = "P7"
                f.txtInfoProfilname.Text = "P70"
                Assert.Equal({"ACHSE", "0"}, f.GrafikElementeDataSet.Layer.Select(Function(l) l._2).ToArray())
                ' The DASHED line type's pattern is kept as the text "5;3".
                Assert.Equal("5;3", f.GrafikElementeDataSet.Linien.Single(Function(l) l._2 = "DASHED")._LineRaster)

                ' A minimal drawing of one circle on layer 0, written as pairs of group-code and
                ' value lines: x 12.5 (code 10), y 0 (code 20), radius 2.5 (code 40).
                File.WriteAllLines(Path.Combine(u.Ordner, "Bilder/Profile/R12.dxf"), {"  0", "SECTION", "  2", "ENTITIES", "  0", "CIRCLE", "  8", "0", " 10", "12.5", " 20", "0", " 40", "2.5", "  0", "ENDSEC", "  0", "EOF"})
                f.txtInfoProfilname.Text = "R12"
                Assert.Equal(12.5F, f.GrafikElementeDataSet.Profil.Single()._10)
                ' The radius 2.5 is stored doubled as 5.0, the diameter, and 12.5 keeps its
                ' decimal point under en-US.
                Assert.Equal(5.0F, f.GrafikElementeDataSet.Profil.Single()._40)
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Kultur
        End Try
    End Sub

    <Fact>
    Public Sub EinstellungenUndDatensatz_WerdenUnterDataGespeichertUndGeladen()
        Using u As New Umgebung()
            Dim f = u.Hauptfenster()
            ' a dataset file without order columns gets the ids as order
            Dim Datei = Path.Combine(u.Ordner, "Projekte/alt.xml")
            ' An old dataset file: one bar with StabID 4 and no StabOrder column.
            File.WriteAllText(Datei, "<DataSet1><Stabdaten><StabID>4</StabID><Profilname>P70</Profilname><Rohlaenge>6000</Rohlaenge><Restlaenge>6000</Restlaenge></Stabdaten></DataSet1>")
            Variablen.Pfad_Dataset = Datei
            Variablen._Barcode = 10000042
            ' Settings are saved to Data/Settings.safe as lines of key;value.
            SpeichernLaden.Settings_schreiben()
            Assert.Contains("Barcode;10000042", File.ReadAllLines(Path.Combine(u.Ordner, "Data/Settings.safe")))

            Variablen._Barcode = 0
            Variablen.Pfad_Dataset = ""
            f.DataSet1.Clear()
            ' Any message box shown while loading is answered Yes.
            u.Antwort = DialogResult.Yes
            SpeichernLaden.Settings_laden()
            Assert.Equal(10000042, Variablen._Barcode)
            Assert.Equal(Datei, Variablen.Pfad_Dataset)
            ' With no order column in the file, loading sets StabOrder from StabID, here 4.
            Assert.Equal(4, f.DataSet1.Stabdaten.Single().StabOrder)
            ' The window title becomes the dataset file name without its extension.
            Assert.Equal("alt", f.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SetLaden_AbbrechenBehaeltDaten()
        Using u As New Umgebung()
            Dim f = u.Hauptfenster()
            StabMitTeil(f, "P70", "1000")
            ' Umgebung's timer only handles a file dialog when Dateiname is set, so this test uses
            ' its own timer to cancel the dialog.
            Dim Abbruch As New Timer With {.Interval = 50}
            AddHandler Abbruch.Tick, Sub()
                                         For Each d As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "DialogForm").ToList()
                                             Abbruch.Stop()
                                             ' Stops the timer and cancels the dialog, which
                                             ' returns control from the modal call made by
                                             ' PerformClick below.
                                             d.DialogResult = DialogResult.Cancel
                                         Next
                                     End Sub
            Abbruch.Start()
            f.SetLadenToolStripMenuItem.PerformClick()
            Assert.Equal(1, f.DataSet1.Teiledaten.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ToDo_NotizenAnlegenUndErledigen()
        Using u As New Umgebung()
            Dim f = u.Hauptfenster()
            ' Umgebung.Hauptfenster cleared FormToDo and its show flag, so this opens a fresh
            ' default instance.
            f.mnuToDo.PerformClick()
            Dim t = Global.Datensatzgenerator.My.MyProject.Forms.FormToDo
            Assert.True(t.Visible)
            Assert.Same(f.DataSet1, t.DataSet1)
            t.cmdNeu.PerformClick()
            f.ToDoBindingSource.Position = 0
            t.cmdErledigt.PerformClick()
            Dim Eintrag = f.DataSet1.ToDo(0)
            Assert.True(Eintrag.Erledigt)
            Assert.False(Eintrag.IsNull("TimeReady"))
            t.Close()
            ' Closing the window clears Variablen.FormToDo_show.
            Assert.False(Variablen.FormToDo_show)
        End Using
    End Sub

    <Fact>
    Public Sub Excel_ToDoListeImportieren()
        Using u As New Umgebung()
            Dim f = u.Hauptfenster()
            Dim Alt = f.DataSet1.ToDo.NewToDoRow()
            Alt.Kategorie = "Stahl"
            f.DataSet1.ToDo.AddToDoRow(Alt)
            ' a sheet as CreateExcelWorksheet writes it from Data\Template.xlsx: header, then one row an entry
            Dim Datei = Path.Combine(u.Ordner, "todo.xlsx")
            ' The sheet starts from the template so it has the header row; the columns used are A
            ' id, B category, C text, E time added, G done.
            Using p As New OfficeOpenXml.ExcelPackage(New FileInfo(Path.Combine(u.Ordner, "Data/Template.xlsx")))
                Dim ws = p.Workbook.Worksheets("ToDo")
                ' Row 2 carries Alt's NotizID, so its text and done state are applied to that
                ' existing entry.
                ws.Cells("A2").Value = Alt.NotizID
                ws.Cells("B2").Value = "Stahl"
                ws.Cells("C2").Value = "Einschub prüfen"
                ws.Cells("G2").Value = True
                ' Row 3 has no id, so it becomes a new entry, and the count goes from 1 to 2.
                ws.Cells("B3").Value = "Profil"
                ws.Cells("E3").Value = New Date(2024, 3, 1, 8, 0, 0)
                p.SaveAs(New FileInfo(Datei))
            End Using

            Dim t = Global.Datensatzgenerator.My.MyProject.Forms.FormToDo
            ' The form was not opened through the menu, so its DataSet1 is set by hand.
            t.DataSet1 = f.DataSet1
            t.ToDoImportieren(New XLS()._ReadXML(Datei))

            Assert.Equal(2, f.DataSet1.ToDo.Count)
            Assert.Equal("Einschub prüfen", Alt.NotizText)
            Assert.True(Alt.Erledigt)
            Dim Neu = f.DataSet1.ToDo(1)
            Assert.Equal("Profil", Neu.Kategorie)
            ' The times are compared within one second, because the value is stored in the sheet
            ' as an Excel serial date.
            Assert.Equal(New Date(2024, 3, 1, 8, 0, 0), Neu.TimeAdd, TimeSpan.FromSeconds(1))
            Assert.True(Neu.IsNull("TimeReady"))
        End Using
    End Sub

End Class
