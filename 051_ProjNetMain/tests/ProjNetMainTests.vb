Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports ProjNetMain
Imports ProjNetMain.clsConnBuilder

''' <summary>
''' A fresh machine folder (appPath with its System folder), as clsConnBuilder sets it up first. The
''' log (cLog) is left out: the test host has no application title, and the log's event source
''' would then stop on its modal error box.
''' </summary>
Friend Module TestEnv
    Friend Function newAppPath() As String
        Dim p As String = Path.Combine(Path.GetTempPath(), "ProjNetMainTests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(p, "System"))
        modPublic.appPath = p
        Return p
    End Function
End Module

Public Class ResourceTests
    Implements IDisposable
    Private ReadOnly sprache As String = modLanguage.aktLanguageStr

    ''' <summary>The texts' dataset and connection are module globals: the running program of the screen tests loads its own again.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        modLanguage.aktLanguageStr = sprache
        If Env.cBuild IsNot Nothing Then modResource.res.loadResourceDB()
    End Sub

    ''' <summary>
    ''' Texts come in the current language, fall back to German where the language has none, and an
    ''' unknown text is recorded with its German text for the translators.
    ''' </summary>
    <Fact>
    Public Sub ResStrByLanguageFallsBackToGermanAndRecordsNewTexts()
        TestEnv.newAppPath()
        Dim res As New clsResource("")
        res.loadResourceDB()
        res.resName = "System"
        Dim key As String = clsResourceKeys.msgText.ToString("System", "Ende")

        modLanguage.aktLanguageStr = "German"
        Assert.Equal("Ende", res.resStr("Ende"))
        Assert.Equal("", res.setLanguageResStr("End", key, "English"))

        modLanguage.aktLanguageStr = "English"
        Assert.Equal("End", res.resStr("Ende"))
        ' French has no text: the preferred language comes next, then German.
        modLanguage.aktLanguageStr = "French"
        res.prefLanguageStr = "English"
        Assert.Equal("End", res.resStr("Ende"))
        res.prefLanguageStr = "German"
        Assert.Equal("Ende", res.resStr("Ende"))

        Dim rows As DataRow() = res.LangResDataSource.Tables("Resources").Select("ResourceKey = '" & key & "~'")
        Assert.Single(rows)
        Assert.Equal("System", rows(0)("Area"))
    End Sub

    ''' <summary>
    ''' The texts live in System\LanguageStrings.mdb: a new text is written back and is there after a
    ''' reload; the language columns of the table are the implemented languages.
    ''' </summary>
    <Fact>
    Public Sub LanguageDatabaseRoundTrip()
        Dim p As String = TestEnv.newAppPath()
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(p, "System", "LanguageStrings.mdb"))
            conn.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand("CREATE TABLE Resources (ID INTEGER PRIMARY KEY AUTOINCREMENT, ResourceKey TEXT(255) NOT NULL UNIQUE COLLATE NOCASE, LastAccess DATETIME, Area TEXT(50), German MEMO, English MEMO); INSERT INTO Resources (ResourceKey, German, English) VALUES ('~msg.txt~Hallo~', 'Hallo', 'Hello');", conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Dim res As New clsResource("")
        res.loadResourceDB()
        Assert.True(res.langImplemeted("English"))
        Assert.False(res.langImplemeted("French"))

        modLanguage.aktLanguageStr = "English"
        Assert.Equal("Hello", res.resStr("Hallo"))
        res.resStr("Neuer Text")
        Assert.Equal(0, CInt(res.saveResourceDB(True)))

        Dim res2 As New clsResource("")
        res2.loadResourceDB()
        Assert.Single(res2.LangResDataSource.Tables("Resources").Select("German = 'Neuer Text'"))
    End Sub
End Class

Public Class UserListTests

    ''' <summary>
    ''' Users are kept in System\UserList.xml; the right password logs the user in with his rights and
    ''' language, a wrong one logs in the guest without rights.
    ''' </summary>
    <Fact>
    Public Sub LoginWithPasswordAndGuestOnWrongPassword()
        TestEnv.newAppPath()
        Dim users As New clsUserList
        users.addUser("meier", "geheim", CStr(enumUserRights.Service Or enumUserRights.MachineStaff), enumLanguageID.LG_English, 1, 0)
        users.Save()

        Dim loaded As New clsUserList
        Assert.True(loaded.UserExist("MEIER"))
        Assert.True(loaded.login("meier", "geheim"))
        Assert.Equal("meier", loaded.currentUser)
        Assert.Equal(enumUserRights.Service Or enumUserRights.MachineStaff, loaded.currentMember)
        Assert.Equal(enumLanguageID.LG_English, loaded.currentLanguage)
        Assert.Equal(1, loaded.currentHideSystem)
        Assert.False(loaded.isAdmin)

        Assert.False(loaded.login("meier", "falsch"))
        Assert.Equal(enumUserRights.noRights, loaded.currentMember)
        Assert.NotEqual("meier", loaded.currentUser)
    End Sub

    ''' <summary>
    ''' The autostart record logs its user in without the login form, only when it is switched on.
    ''' </summary>
    <Fact>
    Public Sub AutoLoginOnlyWhenSwitchedOn()
        TestEnv.newAppPath()
        Dim users As New clsUserList
        Dim r As DataRow = users.getAutostartRecord
        r("Name") = "linie1"
        r("Member") = CStr(enumUserRights.MachineStaff)
        Assert.False(users.autoLogin)
        r("OnOff") = 1
        Assert.True(users.autoLogin)
        Assert.Equal("linie1", users.currentUser)
        Assert.Equal(enumUserRights.MachineStaff, users.currentMember)
    End Sub

    ''' <summary>
    ''' UserRights of a control as the rights editor writes them: empty for everyone, "0" locked,
    ''' "4096" hidden, else the groups let in (16 the guest), with an optional "#1".
    ''' </summary>
    <Fact>
    Public Sub RightsOfControls()
        TestEnv.newAppPath()
        Dim users As New clsUserList
        users.addUser("service", "", CStr(enumUserRights.Service), enumLanguageID.LG_Neutral, 0, 0)
        users.login("service", "")

        Assert.True(users.getEnabledAccess(""))
        Assert.False(users.getEnabledAccess("0"))
        Assert.False(users.getEnabledAccess("4096"))
        Assert.True(users.getEnabledAccess("3"))
        Assert.True(users.getEnabledAccess("2#1"))
        Assert.False(users.getEnabledAccess("1"))
        Assert.True(users.getVisibleAccess("0"))
        Assert.False(users.getCtrlVisibleAccess("4096", ""))
        Assert.True(users.getCtrlVisibleAccess("1", ""))
        Assert.Equal(0, users.getUserRightsAccess("8"))

        users.login("service", "wrong")
        Assert.False(users.getEnabledAccess("15"))
        Assert.True(users.getEnabledAccess("16"))
    End Sub
End Class

Public Class SettingsTests

    ''' <summary>
    ''' A setting is stored in System\&lt;name&gt;.xse with its default on first use, keeps a changed
    ''' value over a reload, and a path setting is read relative to appPath.
    ''' </summary>
    <Fact>
    Public Sub SettingsKeepValuesAndExpandPaths()
        Dim p As String = TestEnv.newAppPath()
        Dim s As New clsMySettings("TestSettings")
        Assert.Equal("5", s.add("Anzahl", "5"))
        s.item("Anzahl") = "7"
        s.add("ExportPath", "Export")
        s.Save()
        s.close()

        Dim s2 As New clsMySettings("TestSettings")
        Assert.Equal("7", s2.add("Anzahl", "5"))
        Assert.Equal(p & "\Export", s2.item("ExportPath"))
        s2.close()
    End Sub

    ''' <summary>
    ''' A settings file that cannot be written (here its folder is missing) still keeps a value set in
    ''' this session.
    ''' </summary>
    <Fact>
    Public Sub SettingsStayWhenTheirFileCannotBeWritten()
        Env.Start()
        Dim s As New clsInternSettings("frmTest", Path.Combine(Env.Folder(), "Fehlt", "frmTest.split"))
        s("SplitContainer1") = "120"
        Assert.Equal("120", s("SplitContainer1"))
    End Sub
End Class

Public Class AdsTests

    ''' <summary>
    ''' The ADS wrapper writes controller variables and reads them back (PLC stand-in in memory, on a
    ''' port of its own, apart from the running program of the screen tests); a signed byte (SINT)
    ''' keeps a negative value both ways and is named SByte, an unsigned one (USINT) Byte.
    ''' </summary>
    <Fact>
    Public Sub WriteAndReadPlcVariables()
        Dim p As String = TestEnv.newAppPath()
        Dim tpy As String = Path.Combine(p, "Test.tpy")
        File.WriteAllText(tpy, "<PlcProjectInfo><Symbols>" &
            "<Symbol><Name>MAIN.Count</Name><Type>DINT</Type><IGroup>16448</IGroup><IOffset>0</IOffset><BitSize>32</BitSize></Symbol>" &
            "<Symbol><Name>MAIN.On</Name><Type>BOOL</Type><IGroup>16448</IGroup><IOffset>4</IOffset><BitSize>8</BitSize></Symbol>" &
            "<Symbol><Name>MAIN.Offset</Name><Type>SINT</Type><IGroup>16448</IGroup><IOffset>5</IOffset><BitSize>8</BitSize></Symbol>" &
            "<Symbol><Name>MAIN.Small</Name><Type>USINT</Type><IGroup>16448</IGroup><IOffset>6</IOffset><BitSize>8</BitSize></Symbol>" &
            "<Symbol><Name>MAIN.tRun</Name><Type>LTIME</Type><IGroup>16448</IGroup><IOffset>8</IOffset><BitSize>64</BitSize></Symbol>" &
            "</Symbols></PlcProjectInfo>")
        TwinCAT.Ads.PlcRuntime.LoadTpy(tpy, "", 861)
        Dim ads As New clsADS("", 861, "Test", False)
        Try
            Assert.Equal(0L, ads.WriteToPLC("MAIN.Count", 42))
            Dim i As Integer = 0
            Assert.Equal(0L, ads.ReadFromPLC("MAIN.Count", i))
            Assert.Equal(42, i)

            Assert.Equal(0L, ads.WriteToPLC("MAIN.On", True))
            Dim b As Boolean = False
            Assert.Equal(0L, ads.ReadFromPLC("MAIN.On", b))
            Assert.True(b)

            Dim typName As String = "", size As Integer
            ads.getSymbol("MAIN.Offset", typName, size)
            Assert.Equal("SByte", typName)
            ads.getSymbol("MAIN.Small", typName, size)
            Assert.Equal("Byte", typName)
            Assert.Equal(0L, ads.WriteToPLC("MAIN.Offset", -5))
            Dim v As Object = Nothing
            Assert.Equal(0L, ads.ReadFromPLC("MAIN.Offset", v))
            Assert.Equal(-5, CInt(v))
            Assert.Equal(0L, ads.WriteToPLC("MAIN.tRun", 5000))
            Dim plc As New TwinCAT.Ads.TcAdsClient()
            plc.Connect(861)
            Assert.Equal(5000L, plc.ReadSymbol("MAIN.tRun", GetType(Long), False))

            ' An unknown variable is refused.
            Assert.NotEqual(0L, ads.WriteToPLC(".Missing", 1, True))
        Finally
            ads.close()
        End Try
    End Sub
End Class

Public Class StartupTests

    ''' <summary>
    ''' The start-up list (System\Startup.xml) keeps its entries, a file under appPath as "#name"; a
    ''' switched-on list starts its programs when it is loaded.
    ''' </summary>
    <Fact>
    Public Sub StartupListSavesAndStartsItsPrograms()
        Dim p As String = TestEnv.newAppPath()
        Dim cStart As New clsStartup(p)
        modConnBuilder.cStartUp = cStart
        cStart.add(clsStartup.enumStartUpTyp.startExe, p & "\Tool.exe", "-x", True)
        cStart.save()

        Dim lst As New ListBox
        Dim reloaded As New clsStartup(p)
        reloaded.fillLst(lst)
        Assert.Equal(1, lst.Items.Count)
        Assert.Contains("File=""#Tool.exe""", lst.Items(0).ToString)

        Dim marker As String = Path.Combine(Path.GetTempPath(), "ProjNetMainTests", Guid.NewGuid.ToString("N") & ".started")
        File.WriteAllText(Path.Combine(p, "System", "Startup.xml"), "<StartUpFunctions Active=""1""><StartUp Typ=""startExe"" File=""/usr/bin/touch"" Parameter=""" & marker & """ CheckRunning=""0"" /></StartUpFunctions>")
        Dim started As New clsStartup(p)
        Dim t As DateTime = Now
        Do While Not File.Exists(marker) And Now.Subtract(t).TotalSeconds < 10
            Threading.Thread.Sleep(100)
        Loop
        Assert.True(File.Exists(marker))
    End Sub

    ''' <summary>An entry moved past the last line of the start-up list (line asked in an InputBox) stays, as the last.</summary>
    <Fact>
    Public Sub StartupEntryMovedPastTheLastLineStays()
        Dim p As String = TestEnv.newAppPath()
        Dim cStart As New clsStartup(p)
        modConnBuilder.cStartUp = cStart
        cStart.add(clsStartup.enumStartUpTyp.startExe, p & "\A.exe", "", False)
        cStart.add(clsStartup.enumStartUpTyp.startExe, p & "\B.exe", "", False)
        Dim lst As New ListBox
        cStart.fillLst(lst)
        lst.SelectedIndex = 0
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Modal)
                                If f Is Nothing Then Return
                                tm.Stop()
                                f.Controls.OfType(Of TextBox)().Single().Text = "3"
                                f.AcceptButton.PerformClick()
                            End Sub
        tm.Start()
        cStart.moveStartup(lst)
        tm.Dispose()
        cStart.fillLst(lst)
        Assert.Equal(2, lst.Items.Count)
        Assert.Contains("#A.exe", lst.Items(1).ToString)
    End Sub
End Class

Public Class UserFunctionTests

    ''' <summary>
    ''' Function buttons find their user function by "function~subfunction[~path~parameter]": the first
    ''' registration of a pair stays, an unknown one gives no icon.
    ''' </summary>
    <Fact>
    Public Sub UserFunctionsRegisterOnceAndAreFoundByTheirFunctionText()
        TestEnv.newAppPath()
        Dim res As New clsResource("")
        res.addUserFkt("SPS-Hand", "setBit", projStyleIcons.StyleIcons.DefIconNames.File)
        res.addUserFkt("SPS-Hand", "setBit", projStyleIcons.StyleIcons.DefIconNames.Save)
        Assert.Equal(1, res.colFktList.Count)
        Assert.Equal(projStyleIcons.StyleIcons.DefIconNames.File, res.getUserFkt("SPS-Hand~setBit~C:\x~1").DefIcon)
        Dim none As userFktData = res.getUserFkt("Unknown~Show")
        Assert.Null(none.FuncStr)
        Assert.Equal(projStyleIcons.StyleIcons.DefIconNames.NULL, none.DefIcon)
    End Sub
End Class

Public Class FormResourceTests

    ''' <summary>
    ''' The image lists of the function buttons come from the form's .resx with one image a key.
    ''' </summary>
    <Fact>
    Public Sub RefreshFormLoadsItsImageLists()
        TestEnv.newAppPath()
        Using f As New frmRefresh(Nothing)
            Assert.Equal(218, f.imgMnu3.Images.Count)
            Assert.Equal(18, f.imgHand.Images.Count)
        End Using
    End Sub
End Class

Public Class GridResourceTests

    ''' <summary>
    ''' A grid's unbound columns (no data property) each keep their own settings row and header text.
    ''' </summary>
    <Fact>
    Public Sub UnboundColumnsKeepTheirOwnHeaders()
        Env.Start()
        Using f As New Form, grid As New DataGridView
            f.Controls.Add(grid)
            grid.Columns.Add("colErste", "Erste")
            grid.Columns.Add("colZweite", "Zweite")
            Dim r As New clsDataGridRes(Nothing, f, grid, "UnboundColumns", "")
            Assert.Equal({"Erste", "Zweite"}, grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText).ToArray())
        End Using
    End Sub
End Class

Public Class SettingsFavoriteTests

    ''' <summary>
    ''' A new setting given with a favourite keeps that favourite.
    ''' </summary>
    <Fact>
    Public Sub NewSettingKeepsItsFavorite()
        TestEnv.newAppPath()
        Dim s As New clsMySettings("FavSettings")
        s.item("Neu", "Hilfe", "1") = "x"
        Assert.Equal("1", s.Favorite("Neu"))
        s.close()
    End Sub
End Class

Public Class MdbTableTests

    ''' <summary>
    ''' A table without a primary key is written back through the hand-built update command: the row
    ''' (with an empty column) is found and takes the new value.
    ''' </summary>
    <Fact>
    Public Sub TableWithoutKeyIsUpdated()
        Dim db As String = Path.Combine(TestEnv.newAppPath(), "System", "NoKey.mdb")
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & db)
            conn.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand("CREATE TABLE Werte (Wert INTEGER, Text TEXT); INSERT INTO Werte VALUES (5, NULL)", conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Dim c As New clsConn With {.DBtable = "Werte", .DbDataSet = New DataSet}
        c.DbConn = Activator.CreateInstance(GetType(clsConn).Assembly.GetType("System.Data.OleDb.OleDbConnection"), modPublic.getConnString(db))
        c.DbAdap = Activator.CreateInstance(GetType(clsConn).Assembly.GetType("System.Data.OleDb.OleDbDataAdapter"), "Select * from Werte", c.DbConn)
        c.DbAdap.Fill(c.DbDataSet, "Werte")
        c.DbAdap.UpdateCommand = c.DbConn.CreateCommand()
        c.DbAdap.UpdateCommand.CommandText = modConnBuilder.getUpdateCommand(c)

        c.DbDataSet.Tables("Werte").Rows(0)("Wert") = 7
        Assert.Equal(1, c.DbAdap.Update(c.DbDataSet, "Werte"))
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & db)
            conn.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand("SELECT Wert FROM Werte", conn)
                Assert.Equal(7L, cmd.ExecuteScalar())
            End Using
        End Using
    End Sub
End Class
