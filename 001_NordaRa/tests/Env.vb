' The part keeps its state in modules (Settings, cApp), so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The running program as its host starts it: a copy of the sample machine folder and the connection
''' builder over it, which creates the part's entry class from ProjectSettings (EarlyInit3Class).
''' </summary>
Friend Module Env
    Friend cBuild As ProjNetMain.clsConnBuilder
    Friend appPath As String
    Private WithEvents Zeitgeber As Timer

    Friend Function Start() As String
        If cBuild Is Nothing Then
            appPath = Path.Combine(Path.GetTempPath(), "NordaRaTests", Guid.NewGuid.ToString("N"))
            copyDir(machineDir(), appPath)
            Process.Start("ln", "-s System " & Path.Combine(appPath, "system")).WaitForExit()
            Directory.SetCurrentDirectory(appPath)
            Directory.CreateDirectory(Path.Combine(appPath, "DataServer"))
            ' The sample lot is imported without the offcut dialog (ResteVerwaltenUndOptimieren off).
            File.WriteAllText(Path.Combine(appPath, "System", "NordaRa.Settings.xml"), "<Settings><Setting Name=""ResteVerwaltenUndOptimieren"">False</Setting></Settings>")
            File.WriteAllText(Path.Combine(appPath, "DataServer", "Los1.XML"),
                "<Datei Name=""Los1""><OptiZuschnittdaten><Optidaten Name=""Los1"">" &
                "<Stabdaten StabNr=""1"" Rohlaenge=""6000"" ProfilName=""P1"" Farbe=""weiss"">" &
                "<Teiledaten StabNr=""1"" TeileNr=""1"" Laenge=""1500"" AnGehrung=""45"" AbGehrung=""90"" Barcode=""B1""/>" &
                "<Teiledaten StabNr=""1"" TeileNr=""2"" Laenge=""800"" AnGehrung=""90"" AbGehrung=""90"" Barcode=""B2""/>" &
                "</Stabdaten></Optidaten></OptiZuschnittdaten></Datei>")
            Zeitgeber = New Timer With {.Interval = 50}
            Zeitgeber.Start()
            cBuild = New ProjNetMain.clsConnBuilder(appPath, "")
        End If
        Return appPath
    End Function

    ''' <summary>Message boxes of the program are answered with OK.</summary>
    Private Sub Zeitgeber_Tick(sender As Object, e As EventArgs) Handles Zeitgeber.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name.Contains("MessageBox") Then f.DialogResult = DialogResult.OK
        Next
    End Sub

    Friend Function Wert(text As String) As Object
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(appPath, "System", "prog.mdb"))
            c.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand(text, c)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Friend Sub Sql(text As String)
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(appPath, "System", "prog.mdb"))
            c.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand(text, c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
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
            If Not {"schema", "system", "c:"}.Contains(Path.GetFileName(d)) Then copyDir(d, Path.Combine(trg, Path.GetFileName(d)))
        Next
    End Sub
End Module
