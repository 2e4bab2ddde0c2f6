' Tests drive the input maintenance window the way the launcher opens it, reaching its private
' timer, grid, menu items and table through reflection with Feld. Each test first calls Start,
' then prepares the log database, the table rows or the settings. It then either runs the refresh
' timer with Zaehle or clicks a menu item with Menue, and reads the results from the window's
' DataTable through Zeile. Dialogs that a menu click opens are answered beforehand: Eingabe,
' JaAntworten or a lambda sets DialogAction before the click.
Imports C1.Win.C1TrueDBGrid

''' <summary>The jobs of the input maintenance as 019 opens it, on the sample InputMaintenance.xml.</summary>
Public Class InpMaintenanceTests

    ''' <summary>
    ''' The first test calls Single() on this array, so exactly one question window is expected to
    ''' be open.
    ''' </summary>
    Private Shared Function Fragen() As Form()
        Return Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "frmInpMaintenanceQuestion").ToArray()
    End Function

    ''' <summary>
    ''' Shortens the refresh timer to 100 ms and waits, with 3000 as the limit, until minutenCount
    ''' changes, which shows that at least one tick has run. The timer is stopped again so that no
    ''' later tick changes the counters while the test asserts.
    ''' </summary>
    Private Shared Sub Zaehle()
        Dim tmr = Feld(Of Timer)(Frm(), "_tmrRefresh")
        tmr.Interval = 100
        tmr.Enabled = True
        Dim n = Feld(Of Integer)(Frm(), "minutenCount")
        WarteAuf(Function() Feld(Of Integer)(Frm(), "minutenCount") <> n, 3000)
        tmr.Enabled = False
    End Sub

    <Fact>
    Public Sub MessagesInTheLogCountUpToTheLimitAndRaiseAMaintenanceRequestThatCanBeAcknowledged()
        Start()
        Dim heute = Now.ToString("yyyy-MM-dd")
        Sql("logdatei.mdb", "DELETE FROM LogDatei; INSERT INTO LogDatei (Datum, MeldeArt, Meldetext) VALUES " &
            "('" & heute & " 06:28:41','2','E124.0 Saegeblatt'),('" & heute & " 06:35:12','2','E124.0 Saegeblatt')," &
            "('" & heute & " 07:01:00','2','E124.0 Saegeblatt'),('" & heute & " 07:02:00','1','E124.1 nur Info')")
        ' Read before counting: the E124.1 log line has MeldeArt 1, and the test expects it to
        ' leave this counter unchanged.
        Dim andere = CInt(Zeile("E124.1")("Aktueller_Zähler"))
        ' E124.0's maintenance picture is a file that is no image: the question shows without it.
        Dim bilder = Directory.CreateDirectory(Path.Combine(appPath, "Bilder", "Wartung", "ToolPicture")).FullName
        ' The text "kein Bild" is not image data, so the question window has to open without a
        ' picture.
        File.WriteAllText(Path.Combine(bilder, "E124.0.jpg"), "kein Bild")
        Zaehle()
        Dim r = Zeile("E124.0")
        ' The three MeldeArt 2 lines for E124.0 give a counter of 3, which is the limit of that
        ' entry.
        Assert.Equal(3, CInt(r("Aktueller_Zähler")))
        Assert.Equal(andere, CInt(Zeile("E124.1")("Aktueller_Zähler")))
        Assert.Contains("06:35", CStr(r("Einträge")))
        ' The limit 3 is reached: the question pops up and the table was saved.
        Dim frage = Fragen().Single()
        Assert.Contains("E124.0", frage.Text & String.Join(" ", frage.Controls.Cast(Of Control).Select(Function(c) c.Text)))
        Assert.Contains("<Aktueller_Zähler>3</Aktueller_Zähler>", File.ReadAllText(Path.Combine(appPath, "System", "InputMaintenance.xml")))
        ' Priority 0: anyone acknowledges; the counter restarts after the last counted message.
        Feld(Of Button)(frage, "_Yes_Button").PerformClick()
        Assert.Equal(0, CInt(r("Aktueller_Zähler")))
        Assert.NotEqual("", CStr(r("Letzte_Quittierung")))
        ' The last counted message was at 07:01:00, so the next counting starts at 07:01:01 and
        ' the three messages are not counted again.
        Assert.Equal(CDate(heute & " 07:01:01"), CDate(r("Erstes_Ereignis")))
        Zaehle()
        Assert.Equal(0, CInt(Zeile("E124.0")("Aktueller_Zähler")))
        Assert.Empty(Fragen())
    End Sub

    <Fact>
    Public Sub MessagesOfAnEarlierDayAreNotCounted()
        Start()
        Sql("logdatei.mdb", "DELETE FROM LogDatei; INSERT INTO LogDatei (Datum, MeldeArt, Meldetext) VALUES ('" & Now.AddDays(-1).ToString("yyyy-MM-dd") & " 06:28:41','2','E124.1 Spannzange')")
        Dim r = Zeile("E124.1")
        ' Clearing the first event and the counter means a count above 0 could only come from
        ' yesterday's message.
        r("Erstes_Ereignis") = ""
        r("Aktueller_Zähler") = 0
        Zaehle()
        Assert.Equal(0, CInt(r("Aktueller_Zähler")))
    End Sub
    Private Shared Function Grid() As C1TrueDBGrid
        Return Feld(Of C1TrueDBGrid)(Frm(), "_gridInpMaintenance")
    End Function

    ''' <summary>
    ''' Makes the row with this Eingang the current grid row, so that the next Edit, Delete or Quit
    ''' menu item acts on it.
    ''' </summary>
    Private Shared Sub Waehle(eingang As String)
        Dim g = Grid()
        For r As Integer = 0 To g.RowCount - 1
            If Convert.ToString(g(r, "Eingang")) = eingang Then
                g.Row = r
                Return
            End If
        Next
        Throw New Exception(eingang & " not in the grid")
    End Sub

    Private Shared Sub Menue(name As String)
        ' Each menu item is read from its backing field, which is the item's name with a leading
        ' "_".
        Feld(Of ToolStripMenuItem)(Frm(), "_" & name).PerformClick()
    End Sub

    ''' <summary>Fills the entry dialog (name, description, maximum, priority) and answers OK (Cancel without values); returns the offered input names.</summary>
    Private Shared Function Eingabe(ParamArray werte As String()) As List(Of String)
        Dim angeboten As New List(Of String)
        ' Runs only when the next dialog opens, so angeboten stays empty until the menu click. The
        ' offered names are taken before the fields are filled. With fewer than four values the
        ' remaining fields are left unchanged.
        DialogAction = Sub(f)
                           Dim box = DirectCast(f, valroLix.MyDataInputBox)
                           angeboten.AddRange(box.cmbLabel0.Items.Cast(Of Object).Select(Function(o) CStr(o)))
                           Dim felder = {box.cmbLabel0, box.cmbLabel1, box.cmbLabel2, box.cmbLabel3}
                           For i As Integer = 0 To werte.Length - 1
                               felder(i).Text = werte(i)
                           Next
                           f.DialogResult = If(werte.Length = 0, DialogResult.Cancel, DialogResult.OK)
                       End Sub
        Return angeboten
    End Function

    Private Shared Sub JaAntworten()
        DialogAction = Sub(f) f.DialogResult = DialogResult.Yes
    End Sub

    <Fact>
    Public Sub EntriesAreAddedRenamedDeletedSavedAndLoadedWithInputNamesFromThePlcXmlOrATextFile()
        Start()
        Dim datei = Path.Combine(appPath, "System", "InputMaintenance.xml")
        Menue("mnuEditOnOff")
        ' These values stand for name, description, maximum and priority. The priority text "2 -
        ' Meister" is expected to be stored as 2.
        Dim angeboten = Eingabe("E124.2", "Schutzhaube", "4", "2 - Meister")
        Menue("cMnuInpTabNewEntry")
        Assert.Equal({"E124.0", "E124.1", "E124.2"}, angeboten.ToArray())
        Assert.Equal(4, CInt(Zeile("E124.2")("Maximalwert")))
        Assert.Equal(2, CInt(Zeile("E124.2")("Quittpriorität")))
        Waehle("E124.2")
        ' Only the name and description are given, so the renamed row keeps its other values.
        Eingabe("E124.3", "Schutzhaube links")
        Menue("cMnuInpTabEditEntry")
        Assert.Null(Zeile("E124.2"))
        Assert.NotNull(Zeile("E124.3"))
        Menue("mnuSaveData")
        Assert.Contains("<Eingang>E124.3</Eingang>", File.ReadAllText(datei))
        Waehle("E124.3")
        JaAntworten()
        Menue("cMnuInpTabDelEntry")
        Assert.Null(Zeile("E124.3"))
        JaAntworten()
        ' Loading the saved file brings back the E124.3 row that was deleted after the save.
        Menue("mnuLoadData")
        Assert.NotNull(Zeile("E124.3"))
        ' Format 3 offers the lines of a text file (scanned from the 3rd character) instead of the PLC XML.
        File.WriteAllText(Path.Combine(appPath, "Eingaenge.txt"), "X E200.0" & vbLf & vbTab & "X E200.1" & vbLf & vbLf)
        SetSetting("ScanInputBeschreibung", "3")
        SetSetting("FilepathInputBeschreibung", "Eingaenge.txt")
        SetSetting("CodeInputBeschreibungsformat", "3")
        angeboten = Eingabe()
        Menue("cMnuInpTabCopyEntry")
        Assert.Equal({"E200.0", "E200.1"}, angeboten.ToArray())
        ' Restores the PLC XML source, so later tests are offered the E124 names again.
        SetSetting("ScanInputBeschreibung", "0")
        SetSetting("CodeInputBeschreibungsformat", "1")
        Menue("mnuEditOnOff")
    End Sub

    <Fact>
    Public Sub SeveralSelectedEntriesAreDeletedTogether()
        Start()
        Menue("mnuEditOnOff")
        For Each eingang In {"E300.0", "E300.1"}
            Eingabe(eingang, "Test", "4")
            Menue("cMnuInpTabNewEntry")
        Next
        Dim g = Grid()
        ' Clears the selection first, so that only the two new E300 rows are selected for one
        ' delete.
        g.SelectedRows.Clear()
        For r As Integer = 0 To g.RowCount - 1
            If Convert.ToString(g(r, "Eingang")).StartsWith("E300") Then g.SelectedRows.Add(r)
        Next
        JaAntworten()
        Menue("cMnuInpTabDelEntry")
        Assert.Null(Zeile("E300.0"))
        Assert.Null(Zeile("E300.1"))
        Assert.NotNull(Zeile("E124.0"))
        Menue("mnuEditOnOff")
    End Sub

    <Fact>
    Public Sub AcknowledgingAPriorityEntryNeedsTheRightsOfTheUser()
        Start()
        Dim r = Zeile("E124.1")
        r("Aktueller_Zähler") = 2
        Dim hinweis As String = Nothing
        ' Collects the text of every nested control of the dialog, so that the hint can be found
        ' wherever it is placed.
        DialogAction = Sub(f)
                           hinweis = String.Join(" ", Alle(f).Select(Function(c) c.Text))
                           f.DialogResult = DialogResult.OK
                       End Sub
        Waehle("E124.1")
        Menue("cMnuInpTabQuit")
        Assert.Contains("Keine Berechtigung", hinweis)
        ' Without the rights, the acknowledgment is refused and the counter keeps its value.
        Assert.Equal(2, CInt(r("Aktueller_Zähler")))
        ' Priority 0 needs no rights.
        Zeile("E124.0")("Aktueller_Zähler") = 2
        Waehle("E124.0")
        JaAntworten()
        Menue("cMnuInpTabQuit")
        Assert.Equal(0, CInt(Zeile("E124.0")("Aktueller_Zähler")))
    End Sub

    Private Shared Function Alle(c As Control) As IEnumerable(Of Control)
        ' Depth-first walk: each control is followed by all of its descendants.
        Return c.Controls.Cast(Of Control)().SelectMany(Function(k) {k}.Concat(Alle(k)))
    End Function

    <Fact>
    Public Sub WithoutAWindowsEventLogTheEventLogSourceCountsNothing()
        Start()
        Dim heute = Now.ToString("yyyy-MM-dd")
        Sql("logdatei.mdb", "INSERT INTO LogDatei (Datum, MeldeArt, Meldetext) VALUES ('" & heute & " 09:00:00','2','E124.1 Spannzange')")
        Dim vorher = CInt(Zeile("E124.1")("Aktueller_Zähler"))
        ' Setting CodeLogging to 1 switches the source to the Windows event log, so the row just
        ' inserted into logdatei.mdb is not read. The value 2 is restored afterwards for the other
        ' tests.
        SetSetting("CodeLogging", "1")
        Zaehle()
        Assert.Equal(vorher, CInt(Zeile("E124.1")("Aktueller_Zähler")))
        SetSetting("CodeLogging", "2")
    End Sub
End Class
