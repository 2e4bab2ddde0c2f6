''' <summary>
''' ListErrors' two jobs as its start runs them: /E exports every event log and ends; a file argument
''' is imported by its main form (projAutostart's frmListErrors, which Load reads sDir into).
''' </summary>
Public Class ListErrorsTests
    Implements IDisposable

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "listerrors_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(dir, True)
        Catch
        End Try
    End Sub

    <Fact>
    Public Sub SwitchEExportsTheLogsAndEnds()
        ' Both logs the export reads must exist; an unreadable one stops it with a message box.
        If Not EventLog.SourceExists("projListErrorsTest") Then EventLog.CreateEventSource("projListErrorsTest", "Application")
        If Not EventLog.SourceExists("projListErrorsTestSys") Then EventLog.CreateEventSource("projListErrorsTestSys", "System")
        EventLog.WriteEntry("projListErrorsTest", "<User>ben</User><Msg>Clamp open</Msg>", EventLogEntryType.Warning)
        ' The program writes to c:\EventExports below its current folder.
        Dim exports = Path.Combine(dir, "c:", "EventExports")
        Directory.CreateDirectory(exports)
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(AppContext.BaseDirectory, "ListErrors.exe") & """ /E")
        psi.UseShellExecute = False
        psi.WorkingDirectory = dir
        Using p = Process.Start(psi)
            Dim ended = p.WaitForExit(60000)
            If Not ended Then p.Kill()
            Assert.True(ended)
        End Using
        Dim ev = Directory.GetFiles(exports, "*.ev").Single()
        Assert.Contains("<Message>Clamp open</Message>", File.ReadAllText(ev))
    End Sub

    <Fact>
    Public Sub AnEvFileNamedAtTheStartIsShown()
        Dim ds As DataSet = Nothing
        Dim t = projAutostart.modListErrors.addConnTable(ds)
        Dim r = t.NewRow()
        r("Nr") = 1 : r("LogType") = 1 : r("Time") = Now : r("Protocol") = "Application"
        r("Source") = "projNetMain" : r("Message") = "Saw blade stuck" : r("EntryType") = "projNetMain"
        t.Rows.Add(r)
        Dim file = Path.Combine(dir, "shift.ev")
        ds.WriteXml(file)

        projAutostart.modListErrors.sDir = file
        Using f As New projAutostart.frmListErrors
            f.Show()
            Application.DoEvents()
            Assert.Equal(1, f.grid.Rows.Count)
            Assert.Equal("Saw blade stuck", f.grid.Rows(0).Cells("Message").Value)
        End Using
    End Sub
End Class
