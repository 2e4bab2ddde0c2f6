' Drives the watch dialog frmPLCData, created through COM by its ProgId, on a copy of the machine
' folder. The PLC values come from the in-process PlcRuntime, loaded from plc.tpy at port 801. The
' first call to Start sets up the shared state (appPath, client and the message-box timer), and
' later tests reuse it. That shared state is why parallel test execution is turned off for the
' assembly. Tests reach private controls by reflection through Feld and Flex, and write PLC
' symbols through client. They wait with WarteAuf, which pumps messages so the form's timers and
' refreshes run on the test thread.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The watch dialog as ProjNetMain's user function "Shell~ShowCOMObject~projShowPLCVars.frmPLCData"
''' makes it: by its ProgId, on a copy of machine/ with the PLC stand-in holding .ShowPlcVars.
''' </summary>
Public Class ShowPLCVarsTests
    ''' <summary>
    ''' Nothing until the first Start; from then on it marks that the one-time setup is done.
    ''' </summary>
    Private Shared appPath As String
    Private Shared client As TwinCAT.Ads.TcAdsClient
    ''' <summary>
    ''' Being Shared WithEvents, the Handles clause below attaches once the timer is assigned in
    ''' Start.
    ''' </summary>
    Private Shared WithEvents Zeitgeber As Timer

    ' Message boxes are answered with OK (their text goes to the test log).
    Private Shared Sub Zeitgeber_Tick(sender As Object, e As EventArgs) Handles Zeitgeber.Tick
        ' ToList takes a snapshot, because closing a box changes OpenForms during the loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name.Contains("MessageBox") Then
                ' The box text is read from its private field msgbox_text; without that field the
                ' caption is logged.
                Dim t = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Console.WriteLine("MessageBox: " & If(t Is Nothing, f.Text, CStr(t.GetValue(f))))
                ' Setting DialogResult on a modal form closes it, so the blocked call resumes with
                ' OK.
                f.DialogResult = DialogResult.OK
            End If
        Next
    End Sub

    Private Shared Function Start() As projShowPLCVars.frmPLCData
        Dim m As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        ' Walks up from the test's base folder to the first ancestor that holds machine.
        While Not Directory.Exists(Path.Combine(m.FullName, "machine"))
            m = m.Parent
        End While
        ' each test starts on the shipped watch files (a PLC request replaces them)
        If appPath IsNot Nothing Then Directory.Delete(Path.Combine(appPath, "Watch"), True)
        ' On later calls only Watch is deleted and copied again, because System stays unchanged.
        If appPath IsNot Nothing Then Process.Start("cp", "-r " & Path.Combine(m.FullName, "machine", "Watch") & " " & appPath).WaitForExit()
        If appPath Is Nothing Then
            appPath = Path.Combine(Path.GetTempPath(), "projShowPLCVarsTests", Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(appPath)
            ' The first call creates a fresh GUID-named folder and copies both System and Watch
            ' into it.
            Process.Start("cp", "-r " & Path.Combine(m.FullName, "machine", "System") & " " & Path.Combine(m.FullName, "machine", "Watch") & " " & appPath).WaitForExit()
            ' The lower-case link lets lookups of either spelling of system reach the same folder
            ' on a case-sensitive file system.
            Process.Start("ln", "-s System " & Path.Combine(appPath, "system")).WaitForExit()
            ' Relative paths then resolve inside the copy.
            Directory.SetCurrentDirectory(appPath)
            TwinCAT.Ads.PlcRuntime.LoadTpy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plc.tpy"), "", 801)
            ' The runtime must hold the symbols and be in Run before the client at 801 reads or
            ' writes them.
            TwinCAT.Ads.PlcRuntime.SetState("", 801, TwinCAT.Ads.AdsState.Run)
            client = New TwinCAT.Ads.TcAdsClient()
            client.Connect(801)
            Zeitgeber = New Timer With {.Interval = 50}
            Zeitgeber.Start()
            Dim cBuild As New ProjNetMain.clsConnBuilder(appPath, "")
            cBuild.setOfficeVers = False
        End If
        ' CreateObject by ProgId builds the form as the main program does.
        Dim f As projShowPLCVars.frmPLCData = CreateObject("projShowPLCVars.frmPLCData")
        f.Show()
        ' Show returns at once; the form becomes visible only after its messages are pumped.
        Assert.True(WarteAuf(Function() f.Visible))
        Return f
    End Function

    ''' <summary>Waits (pumping messages) until the condition holds or 20 s have passed.</summary>
    Private Shared Function WarteAuf(bis As Func(Of Boolean)) As Boolean
        ' 20 s deadline with 10 ms sleeps between pumps.
        Dim ende As Date = Now.AddSeconds(20)
        While Not bis() AndAlso Now < ende
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        ' The condition is checked once more after the loop, so one that became true at the
        ' deadline still counts.
        Return bis()
    End Function

    Private Shared Function Feld(o As Object, name As String) As Object
        ' VB exposes WithEvents controls as properties, so GetProperty finds them where GetField
        ' would not.
        Return o.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(o)
    End Function

    Private Shared Function Flex(c As Object) As C1.Win.C1FlexGrid.C1FlexGrid
        Return Feld(c, "flex")
    End Function

    Private Shared Function Zeile(flex As C1.Win.C1FlexGrid.C1FlexGrid, text As String) As Integer
        For r As Integer = 0 To flex.Rows.Count - 1
            ' Returns the first row whose column 0 shows the text, or -1.
            If CStr(flex(r, 0)) = text Then Return r
        Next
        Return -1
    End Function

    <Fact>
    Public Sub WatchTreeShowsLivePlcValuesAndWritesEdits()
        Dim f = Start()
        Dim c As projShowPLCVars.clsShowPLCVars = CType(Feld(f, "Panel4"), Panel).Controls.OfType(Of projShowPLCVars.clsShowPLCVars).Single
        ' A result above 0 means the node row was found past row 0.
        Assert.True(WarteAuf(Function() Zeile(Flex(c), "NSPEED") > 0), "tree row of Watch\Achsen.xml")
        Dim r As Integer = Zeile(Flex(c), "NSPEED")
        Flex(c).Tree.Show(9) ' the user opens the tree (it starts collapsed; only visible rows refresh)
        client.WriteSymbol("MAIN.nSpeed", CShort(42), False)
        ' The value was written straight to the PLC, so the test waits for the dialog's periodic
        ' refresh to show it.
        Assert.True(WarteAuf(Function() CStr(Flex(c)(r, 1)) = "42"), CStr(Flex(c)(r, 1)))
        ' the value refresh of the visible rows reads the PLC at once
        client.WriteSymbol("MAIN.nSpeed", CShort(43), False)
        ' updateFlexValues is private and Shared in the module, so reflection calls it; after the
        ' call the new value shows without waiting.
        c.GetType().Assembly.GetType("projShowPLCVars.modShowPLCVars").GetMethod("updateFlexValues", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {Flex(c)})
        Assert.Equal("43", CStr(Flex(c)(r, 1)))
        ' an edit of the value goes to the PLC
        Flex(c)(r, 1) = "17"
        Flex(c).Row = r
        ' The handler is called directly with the row and column a user edit would pass; Row was
        ' set to the edited row first.
        c.GetType().GetMethod("flex_AfterEdit", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {Flex(c), New C1.Win.C1FlexGrid.RowColEventArgs(r, 1)})
        ' nSpeed is written and read as Short (INT), so the literal is 17S.
        Assert.Equal(17S, CShort(client.ReadSymbol("MAIN.nSpeed", GetType(Short), False)))
        f.Dispose()
    End Sub

    <Fact>
    Public Sub PlcRequestDumpsSymbolWithFileProperties()
        Dim f = Start()
        Dim c As projShowPLCVars.clsShowPLCVars = CType(Feld(f, "Panel4"), Panel).Controls.OfType(Of projShowPLCVars.clsShowPLCVars).Single
        client.WriteSymbol(".ShowPlcVars.PLCVars", "MAIN.nSpeed:0", False)
        client.WriteSymbol(".ShowPlcVars.ContextMenu", "Reset", False)
        ' Request goes True last, after PLCVars and ContextMenu are in place, because it starts
        ' the dump.
        client.WriteSymbol(".ShowPlcVars.Request", True, False)
        Dim dump As String = Path.Combine(appPath, "Watch", "~0~MAIN.nSpeed.XML")
        ' The dialog clears Request and writes the dump; both must hold before the properties are
        ' read.
        Assert.True(WarteAuf(Function() Not CBool(client.ReadSymbol(".ShowPlcVars.Request", GetType(Boolean), False)) AndAlso File.Exists(dump)))
        Dim v As String = ""
        ' readFileProp returns 0 when it finds the property and writes the value into v by
        ' reference.
        Assert.Equal(0L, c.readFileProp(dump, "PLC", v))
        Assert.Equal("MAIN.nSpeed", v)
        c.readFileProp(dump, "AllowUpdate", v)
        Assert.Equal("0", v)
        c.readFileProp(dump, "ContextMenu", v)
        Assert.Equal("Reset", v)
        ' a property the file lacks leaves the default
        v = "1"
        c.readFileProp(dump, "Fehlt", v)
        Assert.Equal("1", v)
        f.Dispose()
    End Sub

    <Fact>
    Public Sub AnXmlFileWithoutTablesLeavesTheTreeUsable()
        ' Start does the shared setup and a fresh Watch copy; the extra file is written after it,
        ' so this form reads it.
        Start().Dispose()
        File.WriteAllText(Path.Combine(appPath, "Watch", "Leer.xml"), "<dataentry />")
        Dim f As projShowPLCVars.frmPLCData = CreateObject("projShowPLCVars.frmPLCData")
        f.Show()
        Dim c As projShowPLCVars.clsShowPLCVars = CType(Feld(f, "Panel4"), Panel).Controls.OfType(Of projShowPLCVars.clsShowPLCVars).Single
        ' Achsen.xml still loads beside the table-less Leer.xml.
        Assert.True(WarteAuf(Function() Zeile(Flex(c), "NSPEED") > 0), "tree row of Watch\Achsen.xml")
        Assert.True(Flex(c).Visible And Flex(c).Enabled)
        f.Dispose()
    End Sub
End Class
