''' <summary>
''' The running program as its host starts it (the shared Start of 023's test Env): a copy of the sample machine
''' folder and the connection builder over it, which creates the part's entry class from ProjectSettings (EarlyInit3Class).
''' Before the builder: the settings and the sample lot.
''' </summary>
Partial Friend Module Env
    Private Sub Vorbereiten()
        Directory.CreateDirectory(Path.Combine(appPath, "DataServer"))
        ' The sample settings, but the sample lot is imported without the offcut dialog (ResteVerwaltenUndOptimieren off).
        Dim einstellungen As String = Path.Combine(appPath, "System", "NordaRa.Settings.xml")
        File.WriteAllText(einstellungen, File.ReadAllText(einstellungen).Replace("""ResteVerwaltenUndOptimieren"">True", """ResteVerwaltenUndOptimieren"">False"))
        File.WriteAllText(Path.Combine(appPath, "DataServer", "Los1.XML"),
            "<Datei Name=""Los1""><OptiZuschnittdaten><Optidaten Name=""Los1"">" &
            "<Stabdaten StabNr=""1"" Rohlaenge=""6000"" ProfilName=""P1"" Farbe=""weiss"">" &
            "<Teiledaten StabNr=""1"" TeileNr=""1"" Laenge=""1500"" AnGehrung=""45"" AbGehrung=""90"" Barcode=""B1""/>" &
            "<Teiledaten StabNr=""1"" TeileNr=""2"" Laenge=""800"" AnGehrung=""90"" AbGehrung=""90"" Barcode=""B2""/>" &
            "</Stabdaten></Optidaten></OptiZuschnittdaten></Datei>")
    End Sub

    Friend Function Wert(text As String) As Object
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(appPath, "System", "prog.mdb"))
            c.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand(text, c)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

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
            Sql(Path.Combine(appPath, "Profil", "Profildatenbank.mdb"), text)
        Next
    End Sub
    Private profilDa As Boolean
End Module
