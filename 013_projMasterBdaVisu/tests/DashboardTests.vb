Imports Mono.Data.Sqlite

''' <summary>
''' The master dashboard as 019 opens it (clsMasterBdaVisu over clsNetBDA), on a copy of the machine
''' folder whose log holds today's automatic and stop times.
''' </summary>
Public Class DashboardTests

    Private Shared Sub copyDir(src As String, trg As String)
        Directory.CreateDirectory(trg)
        For Each f As String In Directory.GetFiles(src)
            File.Copy(f, Path.Combine(trg, Path.GetFileName(f)), True)
        Next
        For Each d As String In Directory.GetDirectories(src)
            If Path.GetFileName(d) <> "schema" AndAlso (File.GetAttributes(d) And FileAttributes.ReparsePoint) = 0 Then copyDir(d, Path.Combine(trg, Path.GetFileName(d)))
        Next
    End Sub

    <Fact>
    Public Sub ShowsTodaysTimesRefreshesAndItsButtonOpensTheBdaTables()
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not Directory.Exists(Path.Combine(d.FullName, "machine"))
            d = d.Parent
        End While
        Dim appPath = Path.Combine(Path.GetTempPath(), "projMasterBdaVisuTests", Guid.NewGuid.ToString("N"))
        copyDir(Path.Combine(d.FullName, "machine"), appPath)
        Process.Start("ln", "-s System " & Path.Combine(appPath, "system")).WaitForExit()
        Directory.SetCurrentDirectory(appPath)
        Dim heute = Now.ToString("yyyy-MM-dd") & " 00:00:00"
        Using c As New SqliteConnection("Data Source=" & Path.Combine(appPath, "System", "ProductionLog.mdb"))
            c.Open()
            Using cmd As New SqliteCommand("INSERT INTO ProductionLog (MsgDate, MsgTime, Machine, LogType, MsgId, MsgText, AutomaticDuration, StopDuration, FaultDuration, PieceCounter) " &
                                           "VALUES (@d, '1899-12-30 08:00:00', 'Machine1', 'ProductionStatusMsg', 2, 'Start', 3600, 1200, 0, 10)", c)
                cmd.Parameters.AddWithValue("@d", heute)
                cmd.ExecuteNonQuery()
                ' The last automatic entry of the day, and a door message of three and a half minutes.
                cmd.CommandText = "INSERT INTO ProductionLog (MsgDate, MsgTime, Machine, LogType, MsgId, MsgText) VALUES (@d, '1899-12-30 09:30:00', 'Machine1', 'ProductionStatusMsg', 2, 'Start')"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "INSERT INTO ProductionLog (MsgDate, MsgTime, Machine, Area, LogType, MsgId, MsgText, Duration) VALUES (@d, '1899-12-30 09:00:00', 'Machine1', 'A1', 'PLCMsg', 5, 'Tuer offen', 210)"
                cmd.ExecuteNonQuery()
            End Using
        End Using
        ' Message boxes of the start (no event log source on this machine) are answered.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each m In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name.Contains("MessageBox")).ToList()
                                   m.DialogResult = DialogResult.OK
                               Next
                           End Sub
        t.Start()
        Dim cBuild As New ProjNetMain.clsConnBuilder(appPath, "")
        Dim cBda As New projNetBDA.clsNetBDA
        Dim master As New projMasterBdaVisu.clsMasterBdaVisu(cBda)
        master.ShowDataMenu()
        Dim f = Application.OpenForms.OfType(Of projMasterBdaVisu.frmMasterBdaVisu)().Single()
        Assert.True(f.Visible)
        f.mnuRefresh.PerformClick()
        Dim punkte = f.CtrlMasterBdaVisu1.chartAutomatik.Series(0).Points
        Assert.Equal(60.0, punkte(0).YValues(0))
        Assert.Equal(20.0, punkte(2).YValues(0))
        ' Each refresh reads the next of four groups of figures: the messages come with the automatic
        ' times, the day's times in the fourth group.
        Dim meldungen = f.CtrlMasterBdaVisu1.lvUserData.Items
        Dim zeiten = f.CtrlMasterBdaVisu1.lvTiming.Items
        Dim dauer As String = Nothing, ende As String = Nothing
        For i As Integer = 1 To 8
            f.mnuRefresh.PerformClick()
            If meldungen.ContainsKey("A1-Tuer offen") Then dauer = meldungen("A1-Tuer offen").SubItems(2).Text
            If zeiten(zeiten.IndexOfKey("TXT_AUTOMATICLAST")).SubItems(1).Text <> "" Then ende = zeiten(zeiten.IndexOfKey("TXT_AUTOMATICLAST")).SubItems(1).Text
        Next
        Assert.Equal("00:03:30", dauer)
        Assert.Equal("09:30", ende)
        ' The day's pauses are all empty: no pause is shown, and the list goes on painting.
        Assert.Equal("00:00:00", zeiten(zeiten.IndexOfKey("TXT_PAUSE")).SubItems(1).Text)
        f.CtrlMasterBdaVisu1.btnCallBdaTables.PerformClick()
        Assert.Contains(Application.OpenForms.Cast(Of Form)(), Function(x) x.Name = "frmBDAStart" AndAlso x.Visible)
        ' The day calendar opened and closed on the same day lets the timer read on.
        Dim kalender = CType(f.CtrlMasterBdaVisu1.ToolStrip1.Items(1), ToolStripControlHost).Control
        For Each ereignis In {"OnDropDown", "OnCloseUp"}
            GetType(DateTimePicker).GetMethod(ereignis, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(kalender, {EventArgs.Empty})
        Next
        Assert.False(f.CtrlMasterBdaVisu1.bSwitchOffDbAccess)
    End Sub
End Class
