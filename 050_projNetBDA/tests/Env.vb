Imports Mono.Data.Sqlite

' The part keeps its state in modules (appPath, the forms), so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' BDA as 029 starts it: a copy of the sample machine folder, the connection builder over it and
''' clsNetBDA. Message boxes are answered (and kept) by a timer.
''' </summary>
Friend Module Env
    Friend cBuild As ProjNetMain.clsConnBuilder
    Friend cBda As projNetBDA.clsNetBDA
    Friend appPath As String
    Friend ReadOnly Meldungen As New List(Of String)
    Private WithEvents Zeitgeber As Timer

    Friend Function Start() As projNetBDA.clsNetBDA
        If cBda Is Nothing Then
            appPath = Path.Combine(Path.GetTempPath(), "projNetBDATests", Guid.NewGuid.ToString("N"))
            copyDir(machineDir(), appPath)
            Process.Start("ln", "-s System " & Path.Combine(appPath, "system")).WaitForExit()
            Directory.SetCurrentDirectory(appPath)
            ' The log of the test days, there before the view first reads its date lists.
            For Each m As String() In {({"2026-11-02", "08:00:00", "5", "Tuer offen"}), ({"2026-11-05", "09:00:00", "6", "Not-Aus"}),
                                       ({"2026-11-05", "10:00:00", "7", "Luftdruck"}), ({"2026-10-12", "08:00:00", "8", "Saege"}),
                                       ({"2026-09-01", "08:00:00", "9", "Kuehlung"}), ({"2026-08-03", "11:00:00", "10", "Export"}),
                                       ({"2026-07-06", "08:00:00", "11", "Woche"})}
                Sql("ProductionLog.mdb", "INSERT INTO ProductionLog (MsgDate, MsgTime, Machine, Area, UserName, ShiftNo, LogType, MsgType, MsgId, MsgText, Duration) " &
                    "VALUES ('" & m(0) & " 00:00:00', '1899-12-30 " & m(1) & "', 'Machine1', 'A1', 'Operator', 1, 'PLCMsg', '1', " & m(2) & ", '" & m(3) & "', 60)")
            Next
            Sql("ProductionLog.mdb", "INSERT INTO ToolReady (Machine, Area, ToolNo, ToolDescription, TreatmentNo, TreatmentDescription, TreatmentCounter, MaxTreatmentCounter, TreatmentTime, MaxTreatmentTime, Visible) " &
                "VALUES ('Machine1', 'A1', 10000, 'Saegeblatt', -1, 'Wechsel', 20, 10, 0, 0, -1)")
            Zeitgeber = New Timer With {.Interval = 50}
            Zeitgeber.Start()
            cBuild = New ProjNetMain.clsConnBuilder(appPath, "")
            cBda = New projNetBDA.clsNetBDA
        End If
        Return cBda
    End Function

    ''' <summary>Runs SQL on a database of the test folder's System folder.</summary>
    Friend Function Sql(db As String, text As String) As DataTable
        Dim t As New DataTable
        Using c As New SqliteConnection("Data Source=" & Path.Combine(appPath, "System", db))
            c.Open()
            Using a As New SqliteDataAdapter(text, c)
                a.Fill(t)
            End Using
        End Using
        Return t
    End Function

    Friend Sub Warte(Optional ms As Integer = 300)
        Dim ende As Date = Now.AddMilliseconds(ms)
        While Now < ende
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    Friend Function machineDir() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing AndAlso Not Directory.Exists(Path.Combine(d.FullName, "machine"))
            d = d.Parent
        End While
        Return Path.Combine(d.FullName, "machine")
    End Function

    Private Sub copyDir(src As String, trg As String)
        Directory.CreateDirectory(trg)
        For Each f As String In Directory.GetFiles(src)
            File.Copy(f, Path.Combine(trg, Path.GetFileName(f)), True)
        Next
        For Each d As String In Directory.GetDirectories(src)
            If Path.GetFileName(d) <> "schema" AndAlso Path.GetFileName(d) <> "system" Then copyDir(d, Path.Combine(trg, Path.GetFileName(d)))
        Next
    End Sub

    ''' <summary>Answers open message boxes with OK and keeps their text.</summary>
    Private Sub Zeitgeber_Tick(sender As Object, e As EventArgs) Handles Zeitgeber.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name.Contains("MessageBox") Then
                Dim t = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Meldungen.Add(If(t Is Nothing, f.Text, CStr(t.GetValue(f))))
                f.DialogResult = DialogResult.OK
            End If
        Next
    End Sub
End Module
