' Drives the event viewer's module functions with files in a per-test temp folder and checks the
' export files that appear in the exports folder. The constructor records which files that folder
' already holds, so NewExports and Dispose see and delete only the files this test made. Rows
' reads an .ev file back through its LogDateiTable table. Dispose also closes the viewer form that
' showErrors leaves in modListErrors.fListErrors.
Imports projAutostart

''' <summary>
''' The event viewer's jobs (frmListErrors with 035's module): import and filter .ev files and Windows XML
''' exports, export the logs, the daily export and deleting the logs. Mono's event log is the local
''' store that test.runsettings names; the exports go to the code's c:\EventExports, which Mono
''' reaches as the folder c:/EventExports below the current folder.
''' </summary>
Public Class EventTests
    Implements IDisposable

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "events_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Using "c:" as a path segment gives a relative folder named c: below the current directory.
    ''' </summary>
    Private ReadOnly exports As String = Path.Combine(Environment.CurrentDirectory, "c:", "EventExports")
    Private ReadOnly before As String()

    Public Sub New()
        Directory.CreateDirectory(dir)
        Directory.CreateDirectory(exports)
        ' Snapshot of files already present, so they are never counted or deleted.
        before = Directory.GetFiles(exports)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If modListErrors.fListErrors IsNot Nothing Then modListErrors.fListErrors.Close()
        For Each f In Directory.GetFiles(exports).Except(before)
            File.Delete(f)
        Next
        Try
            Directory.Delete(dir, True)
        Catch
        End Try
    End Sub

    Private Function NewExports() As String()
        Return Directory.GetFiles(exports).Except(before).ToArray()
    End Function

    Private Shared Function Rows(file As String) As DataRow()
        Dim ds As New DataSet
        ds.ReadXml(file)
        Return ds.Tables("LogDateiTable").Rows.Cast(Of DataRow)().ToArray()
    End Function

    <Fact>
    Public Sub AnEvFileIsShownAndFilteredByText()
        Dim ds As DataSet = Nothing
        ' ds is passed as Nothing and comes back filled, so the rows added below land in the
        ' DataSet written out after the loop.
        Dim t = modListErrors.addConnTable(ds)
        Dim n = 1
        For Each m In {"Saw blade stuck", "Door open"}
            Dim r = t.NewRow()
            r("Nr") = n : r("LogType") = 1 : r("Time") = Now : r("Protocol") = "Application"
            r("Source") = "projNetMain" : r("Message") = m : r("Detail") = "" : r("User") = "anna" : r("EntryType") = "projNetMain"
            t.Rows.Add(r)
            n += 1
        Next
        Dim file = Path.Combine(dir, "shift.ev")
        ' The DataSet's XML is the .ev form that showErrors reads.
        ds.WriteXml(file)

        modListErrors.showErrors(Nothing, file)
        ' DoEvents lets the form finish loading before its grid is read.
        Application.DoEvents()
        Dim f = modListErrors.fListErrors
        Assert.Equal(2, f.grid.Rows.Count)
        ' Setting the filter text alone is enough to narrow the grid.
        f.mnuFilter.Text = "Door"
        Assert.Equal(1, f.grid.Rows.Count)
        Assert.Equal("Door open", f.grid.Rows(0).Cells("Message").Value)
    End Sub

    <Fact>
    Public Sub AWindowsXmlExportIsReadWithTheTagsOfItsText()
        Dim file = Path.Combine(dir, "win.xml")
        ' A Windows event XML export whose Message holds escaped User, Msg and Detail tags, from
        ' which the three fields are taken.
        System.IO.File.WriteAllText(file,
            "<Events xmlns=""http://schemas.microsoft.com/win/2004/08/events/event""><Event><System>" &
            "<Provider Name=""projNetMain""/><Level>2</Level><TimeCreated SystemTime=""" & Now.ToString("s") & """/>" &
            "<Channel>Application</Channel></System><RenderingInfo><Message>&lt;User&gt;anna&lt;/User&gt;&lt;Msg&gt;Saw blade stuck&lt;/Msg&gt;&lt;Detail&gt;axis 2&lt;/Detail&gt;</Message>" &
            "</RenderingInfo></Event></Events>")

        modListErrors.showErrors(Nothing, file)
        Application.DoEvents()

        ' The import is kept beside the file as an .ev.
        Dim r = Rows(Path.Combine(dir, "win.ev")).Single()
        Assert.Equal("anna", r("User"))
        Assert.Equal("Saw blade stuck", r("Message"))
        Assert.Equal("axis 2", r("Detail"))
        Assert.Equal("projNetMain", r("EntryType"))
        ' Level 2 appears as LogType 1, and the Provider name becomes EntryType.
        Assert.Equal("1", r("LogType").ToString())
    End Sub

    <Fact>
    Public Sub TheLogsAreExportedDailyExportedAndDeleted()
        For Each src In {"projTestExport", "projTestExportSys"}
            ' Sources are created only once; the Sys source goes to the System log, the other to
            ' Application.
            If Not EventLog.SourceExists(src) Then EventLog.CreateEventSource(src, If(src.EndsWith("Sys"), "System", "Application"))
        Next
        ' The message uses the same tag format as the XML export, so the export can split it into
        ' fields.
        EventLog.WriteEntry("projTestExport", "<User>anna</User><Area>projTestExport</Area><Msg>Saw blade stuck</Msg><Detail>axis 2</Detail>", EventLogEntryType.Error)

        modListErrors.exportEvents()
        ' Single expects exactly one new file from exportEvents.
        Dim all = NewExports().Single()
        Dim r = Rows(all).First(Function(x) x("Source").ToString() = "projTestExport")
        Assert.Equal("anna", r("User"))
        Assert.Equal("Saw blade stuck", r("Message"))
        Assert.Equal("axis 2", r("Detail"))
        Assert.Equal("projTestExport", r("EntryType"))

        ' exportDailyEvents takes a short date string and writes a yyyyMMdd.ev file; today's file
        ' must hold the entry and yesterday's must not.
        modListErrors.exportDailyEvents(Now.ToShortDateString)
        Dim daily = Path.Combine(exports, Now.ToString("yyyyMMdd") & ".ev")
        Assert.Contains(Rows(daily), Function(x) x("Message").ToString() = "Saw blade stuck")
        modListErrors.exportDailyEvents(Now.AddDays(-1).ToShortDateString)
        Assert.DoesNotContain("Saw blade stuck", File.ReadAllText(Path.Combine(exports, Now.AddDays(-1).ToString("yyyyMMdd") & ".ev")))

        modListErrors.deleteAllEvents()
        ' After deleteAllEvents the Application log must be empty.
        Assert.Equal(0, New EventLog("Application").Entries.Count)
    End Sub
End Class
