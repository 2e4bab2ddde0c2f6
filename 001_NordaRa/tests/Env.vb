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

    Friend Sub Sql(text As String, Optional db As String = "System/prog.mdb")
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(appPath, db))
            c.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand(text, c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Profile SY60 (colour weiss) in the profile database: SYRINEX header values, a colour
    ''' correction and machining WB07 with parameter R1.</summary>
    Friend Sub ProfilSY60()
        If profilDa Then Return
        profilDa = True
        For Each text As String In {
                "INSERT INTO ProfilListe (IDProfilname, IDHersteller, Profilname, Bezeichnung, Rohlaenge, ProfilBreite, ProfilHoehe) VALUES (60, 1, 'SY60', 'Rahmen 60', 6000, 60, 70)",
                "INSERT INTO ProfilSYRINEX (IDProfilname, Anschnitt, ZwischenSchnitt, Zuschnittoffset, MindestRest, GrenzeRest, ProfilAuflage) VALUES (60, 10, 5, 0, 300, 500, 0)",
                "INSERT INTO FarbKorrekturListe (IDProfilname, Farbe, Zuschnittoffset, ProfilAuflage) VALUES (60, 'weiss', 2, 1)",
                "INSERT INTO [NC-ProgrammeListe] (IDBearbeitung, Bezeichnung, Beschreibung) VALUES (60, 'WB07', 'Bohren')",
                "INSERT INTO Bearbeitungsdaten (IDParameter, IDProfilname, IDBearbeitung, BNr, Wkz, QUAMEVEXLaenge, YPos, ZPos) VALUES (60, 60, 60, 7, 1, 20, 30, 15)",
                "INSERT INTO [NC-ParameterNamen] (IDParameterName, ParameterName, Beschreibung) VALUES (60, 'R1', 'Tiefe')",
                "INSERT INTO [NC-ParameterListe] (IDParameter, IDParameterName, Wert) VALUES (60, 60, 12.5)"}
            Sql(text, "Profil/Profildatenbank.mdb")
        Next
    End Sub
    Private profilDa As Boolean

    ''' <summary>Waits (pumping messages) until the condition holds or 20 s have passed.</summary>
    Friend Function Warte(bis As Func(Of Boolean)) As Boolean
        Dim ende As Date = Now.AddSeconds(20)
        While Not bis() AndAlso Now < ende
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Return bis()
    End Function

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
