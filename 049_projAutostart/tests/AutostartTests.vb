' Runs the tray program's start-up list, settings, database upkeep, backup cleanup and watchdog
' through the projAutostart modules, each test on its own temp folder that plays appPath, with a
' System subfolder. The tests share module globals such as modAutostart.cStartup and
' modSettings.cs, so parallel runs are turned off for the assembly and Dispose resets those
' globals. Databases are SQLite files with .mdb names, built or copied per test through Sql. Ids
' of processes a test starts are recorded so Dispose can kill any still running.
Imports Mono.Data.Sqlite
Imports projAutostart

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tray program's jobs through its own classes and modules, as frmAutostart, frmStartup and
''' frmListErrors call them, on an appPath folder made by each test. Programs on the start-up list are
''' a copy of /bin/sleep under a name of the test's own, so stopping them touches no other process.
''' </summary>
Public Class AutostartTests
    Implements IDisposable

    ''' <summary>
    ''' A GUID name keeps each test's folder apart, since xUnit builds a new instance for every
    ''' test.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "autostart_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly sys As String = Path.Combine(dir, "System")
    Private ReadOnly started As New List(Of Integer)

    Public Sub New()
        ' CreateDirectory also creates the parent, so dir and its System folder both exist.
        Directory.CreateDirectory(sys)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Module globals outlive the test instance, so they are cleared to keep the next test from
        ' seeing this one's list or settings.
        modAutostart.cStartup = Nothing
        modSettings.cs = Nothing
        For Each id In started
            ' A process may already have exited, so the failing Kill is ignored.
            Try
                Process.GetProcessById(id).Kill()
            Catch
            End Try
        Next
        ' Deletion failures are ignored so Dispose never throws.
        Try
            Directory.Delete(dir, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs each command in order on one opened connection and returns it still open; every caller
    ''' closes it, either with Close or through Using in Scalar.
    ''' </summary>
    Private Function Sql(db As String, ParamArray commands() As String) As SqliteConnection
        Dim conn As New SqliteConnection("Data Source=" & db)
        conn.Open()
        For Each c In commands
            Using cmd As New SqliteCommand(c, conn)
                cmd.ExecuteNonQuery()
            End Using
        Next
        Return conn
    End Function

    Private Function Scalar(db As String, query As String) As Object
        ' Sql with no commands only opens the connection, and Using closes it after ExecuteScalar.
        Using conn = Sql(db), cmd As New SqliteCommand(query, conn)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Shared Function Day(daysAgo As Integer) As String
        ' Text timestamp for the test tables; Day(60), for example, is 60 days before now.
        Return Now.AddDays(-daysAgo).ToString("yyyy-MM-dd HH:mm:ss")
    End Function

    Private Function Running(name As String) As Integer()
        ' The unique copy name keeps other sleep processes out of this list.
        Return Process.GetProcessesByName(name).Select(Function(p) p.Id).ToArray()
    End Function

    ''' <summary>Waits, at most half a minute, until the condition holds.</summary>
    Private Shared Function WarteAuf(bedingung As Func(Of Boolean)) As Boolean
        ' Polls every 50 ms; the last call returns the condition's own result, so a timeout gives
        ' False instead of throwing.
        Dim ende As Date = Now.AddSeconds(30)
        While Not bedingung() AndAlso Now < ende
            Threading.Thread.Sleep(50)
        End While
        Return bedingung()
    End Function

    <Fact>
    Public Sub RunRestartAndStopTheStartupList()
        ' Eight hex characters of a GUID give the copy a process name that no other process
        ' shares.
        Dim name = "asdemo" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim exe = Path.Combine(dir, name)
        File.Copy("/bin/sleep", exe)
        ' chmod makes the copy executable, and WaitForExit ensures the bit is set before the list
        ' runs it.
        Process.Start("chmod", "+x " & exe).WaitForExit()
        ' A single startExe entry whose Parameter 60 keeps sleep alive for a minute, long enough
        ' for the restart and stop below to find it.
        File.WriteAllText(Path.Combine(sys, "Startup.xml"),
            "<StartUpFunctions Active=""1"">" & vbLf &
            "<StartUp Typ=""startExe"" File=""" & exe & """ Parameter=""60"" CheckRunning=""1"" RestartOff=""0""/>" & vbLf &
            "</StartUpFunctions>")
        ' The constructor is given dir, whose System folder holds the list just written.
        modAutostart.cStartup = New clsStartup(dir)

        modAutostart.cStartup.runStartup(False)
        WarteAuf(Function() Running(name).Length > 0)
        Dim first = Running(name)
        ' Ids are recorded before the assertion, so Dispose kills them even when it fails.
        started.AddRange(first)
        Assert.Single(first)

        ' CheckRunning: a second start leaves the running copy alone (the wait gives a wrong second copy
        ' time to show; there is nothing to poll for).
        modAutostart.cStartup.runStartup(False)
        Threading.Thread.Sleep(500)
        Assert.Equal(first, Running(name))

        Assert.True(modAutostart.cStartup.runRestart(False))
        ' runRestart is expected to end the running copy and start a new one, so the wait is for a
        ' process whose id differs from the first.
        WarteAuf(Function() Running(name).Length > 0 AndAlso Not Running(name).Contains(first(0)))
        Dim second = Running(name)
        started.AddRange(second)
        Assert.Single(second)
        Assert.NotEqual(first(0), second(0))

        Assert.True(modAutostart.cStartup.runStop(False))
        ' The check follows at once with no wait, so the stop is expected to be complete when
        ' runStop returns.
        Assert.Empty(Running(name))
    End Sub

    <Fact>
    Public Sub EditedStartupListIsSavedAndLoadedAgain()
        File.WriteAllText(Path.Combine(sys, "Startup.xml"), "<StartUpFunctions Active=""1""></StartUpFunctions>")
        modAutostart.cStartup = New clsStartup(dir)
        ' The two Booleans end up as CheckRunning and RestartOff, as the XML check below shows
        ' (True gives 1, False gives 0).
        modAutostart.cStartup.add(clsStartup.enumStartUpTyp.startExe, dir & "\Server\projServerProd.exe", "/Start", True, False)
        modAutostart.cStartup.add(clsStartup.enumStartUpTyp.startBat, "D:\Tools\backup.bat", "", False, True, 1)
        modAutostart.cStartup.save()

        Dim xml = File.ReadAllText(Path.Combine(sys, "Startup.xml"))
        ' A file under appPath is kept relative to it ("#").
        Assert.Contains("<StartUp Typ=""startExe"" File=""#Server\projServerProd.exe"" Parameter=""/Start"" CheckRunning=""1"" RestartOff=""0""/>", xml)

        ' A new clsStartup reloads from disk, so the list below comes from the saved file, not
        ' from memory.
        modAutostart.cStartup = New clsStartup(dir)
        Dim lst As New ListBox
        modAutostart.cStartup.fillLst(lst)
        Assert.Equal(2, lst.Items.Count)
        ' zielIndex 1 put the batch in front.
        Assert.Contains("backup.bat", lst.Items(0).ToString())
        Assert.Contains("projServerProd.exe", lst.Items(1).ToString())
    End Sub

    <Fact>
    Public Sub SettingsComeFromTheOldNachfertigungFileAndGetTheirDefaults()
        ' Only the old Nachfertigung.xse exists, holding one setting with the value 123.
        File.WriteAllText(Path.Combine(sys, "Nachfertigung.xse"),
            "<?xml version=""1.0"" standalone=""yes""?><dataentry><Nachfertigung index=""0""><Setting>TestDatabaseSize(MB)</Setting><Value>123</Value></Nachfertigung></dataentry>")
        ' cs is cleared so getSettings starts without previously loaded settings.
        modSettings.cs = Nothing
        Dim info As String = ""
        modSettings.getSettings(dir, info)

        Assert.Equal(123, modSettings.testDatabaseSize)
        ' 123 comes from the old file; 24 is the value given to a setting absent from it.
        Assert.Equal(24, modSettings.zyklischerRestartEveryHour)
        Dim xse = File.ReadAllText(Path.Combine(sys, "Autostart.xse"))
        Assert.Contains("<Setting>ZyklischerRestart(Std)</Setting>", xse)
        ' The new Autostart.xse carries the full settings and none of the old file's element name.
        Assert.DoesNotContain("Nachfertigung", xse)
        Assert.True(Directory.Exists(Path.Combine(dir, "Prod")))
    End Sub

    <Fact>
    Public Sub OldLotsAreDeletedWithTheirBarsAndUndatedLotsGetToday()
        Dim prog = Path.Combine(sys, "prog.mdb")
        ' Two tables linked by LosName: OLD is 60 days old, NEW 2 days, and UNDATED has no
        ' LadeDatum.
        Sql(prog,
            "CREATE TABLE LosNamen (ID INTEGER PRIMARY KEY AUTOINCREMENT, LosName TEXT(255), LadeDatum DATETIME)",
            "CREATE TABLE StabDaten (ID INT, LosName TEXT(50), StabNr INT)",
            "INSERT INTO LosNamen (LosName, LadeDatum) VALUES ('OLD', '" & Day(60) & "')",
            "INSERT INTO LosNamen (LosName, LadeDatum) VALUES ('NEW', '" & Day(2) & "')",
            "INSERT INTO LosNamen (LosName) VALUES ('UNDATED')",
            "INSERT INTO StabDaten VALUES (1, 'OLD', 1)",
            "INSERT INTO StabDaten VALUES (2, 'NEW', 1)").Close()

        ' With a limit of 30 days, 60 days is beyond it and 2 days is not.
        modCompress.delTermin(30, prog, "LosNamen", "LosName", "LadeDatum", True)

        Assert.Equal(0L, Scalar(prog, "SELECT COUNT(*) FROM LosNamen WHERE LosName='OLD'"))
        Assert.Equal(1L, Scalar(prog, "SELECT COUNT(*) FROM LosNamen WHERE LosName='NEW'"))
        ' The undated lot is kept and given a date instead of being deleted.
        Assert.NotEqual(DBNull.Value, Scalar(prog, "SELECT LadeDatum FROM LosNamen WHERE LosName='UNDATED'"))
        ' group_concat over StabDaten yields only NEW, so the OLD lot's bar rows went with it.
        Assert.Equal("NEW", Scalar(prog, "SELECT group_concat(LosName) FROM StabDaten"))
    End Sub

    <Fact>
    Public Sub CompactingKeepsTheDataAndLeavesAGoodCopy()
        Dim db = Path.Combine(sys, "Storage.mdb")
        Sql(db,
            "CREATE TABLE JoData (ID INTEGER PRIMARY KEY AUTOINCREMENT, JobName TEXT(50), LoadDate DATETIME)",
            "INSERT INTO JoData (JobName, LoadDate) VALUES ('A1', '" & Day(1) & "')").Close()

        modCompress.compressMDB(db)

        Assert.Equal("A1", Scalar(db, "SELECT JobName FROM JoData"))
        ' A .ok copy remains as the good copy, and no temporary file with a doubled .mdb name is
        ' left behind.
        Assert.True(File.Exists(db & ".ok"))
        Assert.False(File.Exists(db & ".mdb.mdb"))
    End Sub

    ''' <summary>The start-up list's database upkeep on the sample prog.mdb: compacted, found sound, kept as the good copy.</summary>
    <Fact>
    Public Sub UpkeepCompactsTheSampleProgMdbAndFindsItSound()
        Dim prog = Path.Combine(sys, "prog.mdb")
        Dim repo As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        ' Walks up from the output folder to the first ancestor that holds a machine folder with
        ' the sample database.
        While Not Directory.Exists(Path.Combine(repo.FullName, "machine"))
            repo = repo.Parent
        End While
        File.Copy(Path.Combine(repo.FullName, "machine", "System", "prog.mdb"), prog)
        ' An added row makes it possible to check that the data survives compaction.
        Sql(prog, "INSERT INTO LosNamen (LosName) VALUES ('A1')").Close()
        ' The list's only entry is the compressProgMdb job, with its other attributes empty.
        File.WriteAllText(Path.Combine(sys, "Startup.xml"),
            "<StartUpFunctions Active=""1""><StartUp Typ=""compressProgMdb"" File="""" Parameter="""" CheckRunning="""" RestartOff="""" /></StartUpFunctions>")
        ' copyMdbData is cleared first, so any value after the run comes from this run.
        modAutostart.copyMdbData = ""
        modAutostart.cStartup = New clsStartup(dir)

        modAutostart.cStartup.runStartup(False)

        ' No damaged copy was put aside and prog.mdb was not put back from a copy.
        Assert.Equal("", modAutostart.copyMdbData)
        Assert.True(File.Exists(prog & ".ok"))
        Assert.Equal("A1", Scalar(prog, "SELECT LosName FROM LosNamen"))
    End Sub

    ''' <summary>The sample prog.mdb with the optional Bauteildaten table and its relation to TeileDaten is sound too.</summary>
    <Fact>
    Public Sub AProgMdbWithBauteildatenIsFoundSound()
        Dim prog = Path.Combine(sys, "prog.mdb")
        ' The build copies the sample's System folder beside the program.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "System", "prog.mdb"), prog)
        ' Adds Bauteildaten with an index over its three key columns, whose bracketed name
        ' contains a bar.
        Sql(prog, "CREATE TABLE Bauteildaten (LosName TEXT(50), StabNr INT, TeileNr INT)",
            "CREATE INDEX [Bauteildaten|TeileDatenBauteildaten] ON Bauteildaten (LosName, StabNr, TeileNr)").Close()
        ' ClearAllPools closes pooled connections, so testProgMdb opens the file afresh with the
        ' new table.
        SqliteConnection.ClearAllPools()

        ' False from testProgMdb is what a sound database gives here.
        Assert.False(modCompress.testProgMdb(prog, True))
    End Sub

    <Fact>
    Public Sub ADamagedDatabaseIsRestoredFromTheGoodCopy()
        Dim prog = Path.Combine(sys, "Storage.mdb")
        ' The .ok file is the good copy, holding the row GOOD.
        Sql(prog & ".ok",
            "CREATE TABLE JoData (ID INTEGER PRIMARY KEY AUTOINCREMENT, JobName TEXT(50), LoadDate DATETIME)",
            "INSERT INTO JoData (JobName) VALUES ('GOOD')").Close()
        ' The working file holds an MSysCompactError table, which compressMDB is expected to treat
        ' as damage and answer by putting back the .ok copy.
        Sql(prog,
            "CREATE TABLE JoData (ID INTEGER PRIMARY KEY AUTOINCREMENT, JobName TEXT(50), LoadDate DATETIME)",
            "CREATE TABLE MSysCompactError (ErrorCode INT)").Close()
        SqliteConnection.ClearAllPools()

        modCompress.compressMDB(prog)

        Assert.Equal("GOOD", Scalar(prog, "SELECT JobName FROM JoData"))
    End Sub

    <Fact>
    Public Sub OldBackupFilesAreDeleted()
        modSettings.prodBakDir = Path.Combine(dir, "Prog.bak")
        Directory.CreateDirectory(modSettings.prodBakDir)
        Dim old = Path.Combine(modSettings.prodBakDir, "J1.xml")
        Dim young = Path.Combine(modSettings.prodBakDir, "J2.xml")
        File.WriteAllText(old, "x")
        File.WriteAllText(young, "x")
        File.SetLastWriteTime(old, Now.AddDays(-10))
        File.SetLastWriteTime(young, Now.AddDays(-3))
        ' With 7 days, the file written 10 days ago is past the limit and the 3-day-old one is
        ' not.
        modSettings.terminProgBak = 7

        modDelete.killOldBakFiles()

        Assert.False(File.Exists(old))
        Assert.True(File.Exists(young))
    End Sub
    <Fact>
    Public Sub ADatabaseOverItsSizeLimitAsksForCompaction()
        File.WriteAllText(Path.Combine(sys, "Startup.xml"), "<StartUpFunctions Active=""1""></StartUpFunctions>")
        ' New Byte(1500000) allocates 1,500,001 bytes, about 1.43 MB, which is above the 1 MB
        ' limit set below whichever megabyte is meant.
        File.WriteAllBytes(Path.Combine(sys, "prog.mdb"), New Byte(1500000) {})
        modAutostart.cStartup = New clsStartup(dir)
        modAutostart.cStartup.runStartup(False)
        ' Only the database rule: Mono has no memory performance counters.
        modSettings.testDatabaseSize = 1
        modSettings.testMemInUse = 0
        modSettings.testZeroPaged = 0
        modSettings.zyklischerRestartEveryHour = 0

        Dim watch As New clsMsg
        ' tmr_Tick is private, so it is invoked through reflection with a null sender, running one
        ' watchdog check without waiting for the timer.
        GetType(clsMsg).GetMethod("tmr_Tick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(watch, {Nothing, EventArgs.Empty})

        ' regValCompress 1 and the file name in fileSizeMDB show that the size rule fired for
        ' prog.mdb.
        Assert.Equal(1S, modAutostart.regValCompress)
        Assert.Contains("(prog.mdb)", modSettings.fileSizeMDB)
    End Sub
End Class
