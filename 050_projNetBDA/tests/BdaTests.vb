' Drives the BDA views, exports, maintenance forms and reason dialogs through their menus and
' methods, against the log and tool rows that Env.Start seeds. Start builds everything on its
' first call only and returns the same object after that, so databases, forms and timers carry
' over from test to test. Background work, such as a grid filling after a date change, is awaited
' with WarteAuf. Dialogs that block the calling method are answered by a WinForms timer once they
' are visible.
Imports projNetBDA.modBDA

''' <summary>The jobs of clsNetBDA as 029 and 019 reach them, on the test machine folder.</summary>
Public Class BdaTests

    ''' <summary>
    ''' Checks the condition, calling Warte(100) between checks, until it holds or ms milliseconds
    ''' pass. A timeout returns silently and leaves the failure to the next Assert.
    ''' </summary>
    Private Shared Sub WarteAuf(bedingung As Func(Of Boolean), Optional ms As Integer = 30000)
        Dim ende As Date = Now.AddMilliseconds(ms)
        While Not bedingung() AndAlso Now < ende
            Warte(100)
        End While
    End Sub

    <Fact>
    Public Sub DailyViewShowsTheMessagesOfTheChosenDayAndStepsToTheNextLoggedDay()
        Dim bda = Start()
        bda.showBDA()
        Dim f = fBDA
        WarteAuf(Function() f.canRefresh() AndAlso projNetBDA.modExportExcel.doExport = 0)
        f.dtDate.Value = New Date(2026, 11, 2)
        WarteAuf(Function() f.gMeld.RowCount = 1)
        Assert.Equal(1, f.gMeld.RowCount)
        ' Start logs nothing on the days between the one-message day and the two-message day.
        ' Stepping forward therefore skips them and lands on the day with two rows, and stepping
        ' back returns to the first day.
        f.mnuPlusDate.PerformClick()
        Assert.Equal(New Date(2026, 11, 5), f.dtDate.Value.Date)
        WarteAuf(Function() f.gMeld.RowCount = 2)
        Assert.Equal(2, f.gMeld.RowCount)
        f.mnuMinusDate.PerformClick()
        Assert.Equal(New Date(2026, 11, 2), f.dtDate.Value.Date)
    End Sub

    <Fact>
    Public Sub ExcelExportWritesOneSheetPerGridOfTheShownDay()
        Dim bda = Start()
        bda.showBDA()
        Dim f = fBDA
        f.dtDate.Value = New Date(2026, 10, 12)
        WarteAuf(Function() f.gMeld.RowCount = 1)
        f.mnuExportToExcel.PerformClick()
        ' The file is named after the shown day as year, month and day separated by spaces. Its
        ' first sheet carries that name, and another sheet carries the grid's caption.
        Dim datei = Path.Combine(appPath, "ExcelExport", "2026 10 12.xls")
        Assert.True(File.Exists(datei))
        Dim book As New C1.C1Excel.C1XLBook()
        book.Load(datei)
        Assert.Equal("2026 10 12", book.Sheets(0).Name)
        Assert.NotNull(book.Sheets(f.gMeld.Caption))
    End Sub

    <Fact>
    Public Sub AutomaticExportWritesEachLoggedDayWhileTheViewIsHidden()
        Dim bda = Start()
        ' With the view hidden and the refresh timer at 200 ms, the file of a day that was never
        ' shown can only come from the automatic export.
        fBDA.Hide()
        fRefresh.tmrRefresh.Interval = 200
        Dim datei = Path.Combine(appPath, "ExcelExport", "2026 09 01.xls")
        Dim ende As Date = Now.AddSeconds(60)
        While Not File.Exists(datei) AndAlso Now < ende
            Warte(200)
            fRefresh.tmrRefresh.Interval = 200
        End While
        Assert.True(File.Exists(datei), datei)
        ' Waits until the export is over and the view can refresh, so the next test starts with
        ' the view idle.
        WarteAuf(Function() projNetBDA.modExportExcel.doExport = 0 AndAlso fBDA.canRefresh())
    End Sub

    <Fact>
    Public Sub PrintingWithoutAPrinterReportsTheErrorAndKeepsTheGridsData()
        Dim bda = Start()
        bda.showBDA()
        Dim f = fBDA
        f.dtDate.Value = New Date(2026, 11, 5)
        WarteAuf(Function() f.gMeld.RowCount = 2)
        Dim quelle = f.gMeld.DataSource
        f.mnuPrintMeldungen.PerformClick()
        Assert.Same(quelle, f.gMeld.DataSource)
        Assert.Equal(2, f.gMeld.RowCount)
        ' Cleared so that only message texts raised by the form print count. Env.Formular records
        ' each message box it answers in this list.
        Meldungen.Clear()
        f.mnuPrintFormular.PerformClick()
        WarteAuf(Function() Meldungen.Any(Function(m) m.Contains("Error print to Printer")))
        Assert.Contains(Meldungen, Function(m) m.Contains("Error print to Printer"))
    End Sub

    <Fact>
    Public Sub MdbExportCopiesTheLogIntoANewDatabase()
        Dim bda = Start()
        bda.showBDA()
        WarteAuf(Function() aktmPath <> "")
        Dim ziel = Path.Combine(appPath, "Export", "Kopie.mdb")
        ' The view's menu Export > MDB shows the export form and waits until it is hidden.
        Dim t As New Timer With {.Interval = 100}
        ' mnuExportToMDB returns only once the export form is hidden, so this handler acts during
        ' that wait. At the first tick that finds the form visible, it stops itself, enters the
        ' target, starts the copy and closes the form.
        AddHandler t.Tick, Sub()
                               If fExport.Visible Then
                                   t.Stop()
                                   fExport.txtDest.Text = ziel
                                   fExport.btnStart.PerformClick()
                                   fExport.btnClose.PerformClick()
                               End If
                           End Sub
        t.Start()
        fBDA.mnuExportToMDB.PerformClick()
        t.Dispose()
        Assert.False(fExport.Visible)
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & ziel)
            c.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand("SELECT COUNT(*) FROM ProductionLog WHERE MsgText = 'Export'", c)
                Assert.Equal(1L, CLng(cmd.ExecuteScalar()))
            End Using
        End Using
        ' The source still holds its single row, so the copy neither moves nor doubles it.
        Assert.Equal(1, Sql("ProductionLog.mdb", "SELECT * FROM ProductionLog WHERE MsgText = 'Export'").Rows.Count)
    End Sub

    <Theory>
    <InlineData("mnuWoche", "2026 KW 28", "Woche")>
    <InlineData("mnuMonat", "2026 November", "Tuer offen,Not-Aus,Luftdruck")>
    <InlineData("mnuJahr", "2025", "Vorjahr")>
    Public Sub SumsListTheLoggedPeriodsAndShowTheMessagesOfTheChosenOne(menu As String, wahl As String, texte As String)
        Dim bda = Start()
        bda.showBDA()
        WarteAuf(Function() fBDA.dicDay IsNot Nothing AndAlso fBDA.dicDay.ContainsKey("2026 07 06"))
        Select Case menu
            Case "mnuWoche" : fBDA.mnuWoche.PerformClick()
            Case "mnuMonat" : fBDA.mnuMonat.PerformClick()
            Case Else : fBDA.mnuJahr.PerformClick()
        End Select
        Dim f = fBDASum
        Dim perioden = f.cboWahl.Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToList()
        Assert.True(perioden.Contains(wahl), String.Join(",", perioden))
        f.cboWahl.SelectedItem = wahl
        Dim meldungen = CType(f.gMeld.DataSource, DataSet).Tables("Meldungen")
        ' Both sides are sorted, so only the set of texts counts. The month case expects the three
        ' messages logged on two days of that month.
        Assert.Equal(texte.Split(","c).OrderBy(Function(x) x), meldungen.Rows.Cast(Of DataRow)().Select(Function(r) r("MsgText").ToString()).OrderBy(Function(x) x))
    End Sub

    <Fact>
    Public Sub MaintenanceChartShowsTheToolsAndMaintenanceDoneRestartsTheCounters()
        Dim bda = Start()
        bda.showWartung()
        Dim f = fShowWartungChart
        Assert.True(f.Visible)
        ' Percent in dtTools stays uncapped, and only the drawn bar is cut at chartYAxisMax. With
        ' the seeded counter 15 and MaxTreatmentCounter 10, the expected value is Round(15 * 100 /
        ' 10) = 150. The counter is read from ToolReady, so the check follows whatever it holds.
        Dim row = f.dtTools.Rows.Cast(Of DataRow)().First(Function(r) CInt(r("ToolNo")) = 10000)
        Dim zaehler = CLng(Sql("ProductionLog.mdb", "SELECT TreatmentCounter FROM ToolReady WHERE ToolNo = 10000").Rows(0)(0))
        Assert.Equal(Math.Round(zaehler * 100 / 10.0), Val(row("Percent").ToString()))
        ' -1 is the TreatmentNo seeded for tool 10000.
        fShowWartung.maintenanceDone(10000, -1)
        Dim t = Sql("ProductionLog.mdb", "SELECT TreatmentCounter, DeleteDate FROM ToolReady WHERE ToolNo = 10000")
        Assert.Equal(0L, CLng(t.Rows(0)(0)))
        Assert.False(IsDBNull(t.Rows(0)(1)))
        Dim log = Sql("ProductionLog.mdb", "SELECT MsgText FROM ProductionLog WHERE LogType = 'MaintenanceDoneMsg' AND MsgId = 10000")
        Assert.Equal("Saegeblatt", log.Rows(0)(0).ToString())
    End Sub

    <Fact>
    Public Sub MaintenanceFiguresShowATimeOf900OrMoreInRed()
        Dim bda = Start()
        ' MaxTreatmentTime 1200 is at or above 900, so tool 20's cell must be red in the daily
        ' view and again in the weekly sums.
        Sql("ProductionLog.mdb", "INSERT INTO ToolReady (Machine, Area, ToolNo, ToolDescription, TreatmentNo, TreatmentDescription, TreatmentCounter, MaxTreatmentCounter, TreatmentTime, MaxTreatmentTime, Visible) " &
            "VALUES ('Machine1', 'A1', 20, 'Fraeser', -1, 'Wechsel', 0, 10, 0, 1200, -1)")
        bda.showBDA()
        WarteAuf(Function() fBDA.canRefresh())
        fBDA.mnuProdanzeigeWartungszahlen.PerformClick()
        Assert.Equal(Drawing.Color.Red.ToArgb(), Farbe(fBDA, fBDA.gTool))
        fBDA.mnuWoche.PerformClick()
        Assert.Equal(Drawing.Color.Red.ToArgb(), Farbe(fBDASum, fBDASum.gTool))
        fBDA.mnuProdanzeigeProduktionszahlen.PerformClick()
    End Sub

    ''' <summary>The colour that a grid draws in the MaxTreatmentTime cell of tool 20, on a window wide enough to show it.</summary>
    Private Shared Function Farbe(f As Form, g As C1.Win.C1TrueDBGrid.C1TrueDBGrid) As Integer
        WarteAuf(Function() g.Visible AndAlso Enumerable.Range(0, g.RowCount).Any(Function(r) g.Columns("ToolNo").CellText(r) = "20"))
        Dim zeile = Enumerable.Range(0, g.RowCount).First(Function(r) g.Columns("ToolNo").CellText(r) = "20")
        ' The wide form brings the MaxTreatmentTime column on screen before its rectangle is read.
        f.Width = 2000
        Warte()
        Dim zelle = g.GetCellDisplayRectangle(g.Columns.IndexOf("MaxTreatmentTime"), zeile, False)
        Using bild As New Drawing.Bitmap(g.Width, g.Height)
            g.DrawToBitmap(bild, New Drawing.Rectangle(0, 0, bild.Width, bild.Height))
            ' The grid is drawn to a bitmap, and the pixel 2 px inside the cell's top-left corner
            ' is read, which gives the cell background.
            Return bild.GetPixel(zelle.X + 2, zelle.Y + 2).ToArgb()
        End Using
    End Function

    <Fact>
    Public Sub StartSeedsTheReasonsAndEditedReasonsAreSaved()
        Dim bda = Start()
        Assert.Equal(8, Sql("BDA-UserTexte.mdb", "SELECT * FROM UserReasons").Rows.Count)
        bda.editUserReason()
        Dim f = fEditUserReason
        Assert.True(f.Visible)
        ' Row index 1 must be the reason with ID 2, which the read-back after btnSave checks.
        dsUR.Tables("UserReasons").Rows(1)("MsgText") = "Werkzeugwechsel"
        f.btnSave.PerformClick()
        Assert.Equal("Werkzeugwechsel", Sql("BDA-UserTexte.mdb", "SELECT MsgText FROM UserReasons WHERE ID = 2").Rows(0)(0).ToString())
    End Sub

    <Fact>
    Public Sub NewToolIsInsertedWithTheProposedNumberAndInterval()
        Start()
        ' toolAction blocks while the new-tool dialog is open. The timer types a description and
        ' confirms at the first tick that finds the dialog visible.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               If fInsToolNo.Visible Then
                                   t.Stop()
                                   fInsToolNo.txtDescription.Text = "Bohrer"
                                   fInsToolNo.btnOK.PerformClick()
                               End If
                           End Sub
        t.Start()
        fShowWartung.toolAction(fShowWartung.mnuInsTool, Nothing)
        t.Dispose()
        Dim r = Sql("ProductionLog.mdb", "SELECT ToolNo, TreatmentNo, MaxTreatmentCounter, Machine FROM ToolReady WHERE ToolDescription = 'Bohrer'")
        ' 10001 is one above tool 10000, which Start seeds. Only the description is typed, so the
        ' treatment, interval and machine are the values the dialog fills in itself.
        Assert.Equal(10001L, CLng(r.Rows(0)("ToolNo")))
        Assert.Equal(-1L, CLng(r.Rows(0)("TreatmentNo")))
        Assert.Equal(14L, CLng(r.Rows(0)("MaxTreatmentCounter")))
        Assert.Equal("Machine1", r.Rows(0)("Machine").ToString())
    End Sub

    <Fact>
    Public Sub StopReasonDialogOffersTheStoredReasonsAndHidesOnExit()
        Dim bda = Start()
        bda.getUserReason()
        Dim f = fgetUserReason
        Assert.True(f.Visible)
        Assert.Contains("Pause", f.grid(0, 0).ToString())
        f.mnuExit.PerformClick()
        Assert.False(f.Visible)
    End Sub

End Class
