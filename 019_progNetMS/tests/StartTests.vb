Imports System.Collections.ObjectModel
Imports System.Reflection
Imports Microsoft.VisualBasic.ApplicationServices

' The program keeps its state in modules (cBuild, the module objects, the flags), so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' progNetMS as the README starts it: a copy of the machine folder as working directory, MyApplication's
''' start without switches (clsNetMS builds the connection builder), then each switch as a later launch
''' hands it to the running program (StartupNextInstance). Message boxes are answered by a timer.
''' </summary>
Friend Module Env
    Friend app As progNetMS.My.MyApplication
    Friend machine As String
    Friend Mx As Mx02Service.Mx02Server
    Friend plc As TwinCAT.Ads.TcAdsClient
    ''' <summary>A modal form this answers itself (True) is left open by the timer.</summary>
    Friend Antwort As Func(Of Form, Boolean)
    Friend ReadOnly Gesehen As New HashSet(Of String)
    Friend ReadOnly Meldungen As New List(Of String)
    Friend ReadOnly AlleGesehen As New HashSet(Of String)
    Friend Eingabe As String
    Private WithEvents Zeitgeber As Timer

    Friend Sub Start()
        ' The program's UI thread has the Forms context (xunit's own would hide it): the PLC's notifications come back on it.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        If app IsNot Nothing Then Return
        machine = Kopie()
        Directory.SetCurrentDirectory(machine)
        ' The README's step to TwinCAT mode (machine/ ships the setting and the folder c:\twincat).
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Beckhoff\TwinCAT3").Close()
        ' The MX02 service stand-in on a free loopback port, where the web-service feedback's setting points.
        Mx = New Mx02Service.Mx02Server()
        Dim xse = Path.Combine(machine, "System", "WebFeedbackConfig.xse")
        File.WriteAllText(xse, File.ReadAllText(xse).Replace("http://127.0.0.1:8733/Mx02/", Mx.Address))
        ' The external parts display (018) opens at the start.
        xse = Path.Combine(machine, "System", "ProjectSettings.xse")
        File.WriteAllText(xse, File.ReadAllText(xse).Replace("</dataentry>", "  <ProjectSettings index=""90""><Setting>ExtAnzeigeOnOff</Setting><Value>1</Value></ProjectSettings>" & vbLf & "</dataentry>"))
        ' The NC channel; the PLC stand-in on port 851 boots with the shipped Maschine.tpy (setting PLC-TpyFile).
        File.WriteAllText(xse, File.ReadAllText(xse).Replace("</dataentry>",
            "<ProjectSettings index=""10""><Setting>NCI-OnOff</Setting><Value>1</Value></ProjectSettings></dataentry>"))
        TwinCAT.Ads.PlcRuntime.SetState("", 851, TwinCAT.Ads.AdsState.Run)
        plc = New TwinCAT.Ads.TcAdsClient()
        plc.Connect(851)
        Tc3.Einrichten()
        Zeitgeber = New Timer With {.Interval = 100}
        Zeitgeber.Start()
        app = New progNetMS.My.MyApplication
        rufe("MyApplication_Startup", New StartupEventArgs(New ReadOnlyCollection(Of String)(New List(Of String))))
        ' Mono's Windows Forms has one X connection for all threads: the print server thread's DoEvents (001, whose tests
        ' run it) takes X events the UI thread waits for, which hangs or aborts this process now and then; it ends here.
        NordaRa.Mod_Main.PrintServer.Close()
    End Sub

    ''' <summary>A copy of machine/ as it ships.</summary>
    Friend Function Kopie() As String
        Dim ziel = Path.Combine(Path.GetTempPath(), "progNetMSTests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.GetDirectoryName(ziel))
        ' cp -a keeps the folder's links as links.
        Process.Start("cp", "-a """ & machineDir() & """ """ & ziel & """").WaitForExit()
        Return ziel
    End Function

    ''' <summary>Runs a statement on a database in System of the machine copy, as another program of the plant does.</summary>
    Friend Sub Sql(datei As String, befehl As String)
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(machine, "System", datei))
            c.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand(befehl, c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Hands the switches to the running program as a second launch does.</summary>
    Friend Sub Schalter(ParamArray args As String())
        Start()
        Verstecke()
        rufe("MyApplication_StartupNextInstance", New StartupNextInstanceEventArgs(New ReadOnlyCollection(Of String)(args), False))
        Warte(1500)
    End Sub

    Private Sub rufe(name As String, e As EventArgs)
        GetType(progNetMS.My.MyApplication).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, {app, e})
    End Sub

    ''' <summary>Hides the open windows, so that only those shown afterwards count.</summary>
    Friend Sub Verstecke()
        For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(o) o.Visible).ToList
            AlleGesehen.Add(f.GetType.Name)
            f.Hide()
        Next
        Gesehen.Clear()
    End Sub

    Friend Sub Warte(ms As Integer)
        Dim ende As Date = Now.AddMilliseconds(ms)
        While Now < ende
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>Waits, at most half a minute, until the condition holds.</summary>
    Friend Function WarteAuf(bedingung As Func(Of Boolean)) As Boolean
        Dim ende As Date = Now.AddSeconds(30)
        While Not bedingung() AndAlso Now < ende
            Warte(50)
        End While
        Return bedingung()
    End Function

    ''' <summary>Forms shown since the last Verstecke (also modal ones, which the timer closes).</summary>
    Friend Function Offen(name As String) As Boolean
        Return Gesehen.Contains(name)
    End Function

    Private Sub Zeitgeber_Tick(sender As Object, e As EventArgs) Handles Zeitgeber.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If f.Visible Then Gesehen.Add(f.GetType.Name) : AlleGesehen.Add(f.GetType.Name)
            If f.Modal AndAlso Antwort IsNot Nothing AndAlso Antwort(f) Then
            ElseIf f.Modal AndAlso Eingabe IsNot Nothing AndAlso f.Controls.OfType(Of TextBox).Any() Then
                ' An input box gets the text of Eingabe.
                f.Controls.OfType(Of TextBox).First().Text = Eingabe
                Eingabe = Nothing
                f.DialogResult = DialogResult.OK
            ElseIf f.Name = "frmMsgBox" AndAlso f.Visible AndAlso f.Controls.Find("btnOK", True).Any(Function(b) b.Visible) Then
                ' The program's own message window (051's msgBoxComm), which waits for its OK.
                Meldungen.Add(String.Join(" | ", f.Controls.Find("lblMsg", True).Select(Function(c) c.Text)))
                CType(f.Controls.Find("btnOK", True).First(Function(b) b.Visible), Button).PerformClick()
            ElseIf f.Modal Then
                Dim text = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Meldungen.Add(f.GetType.Name & ": " & String.Join(" | ", alleTexte(f)) & If(text Is Nothing, "", " " & CStr(text.GetValue(f))))
                f.Close()
            End If
        Next
    End Sub

    Private Function alleTexte(c As Control) As IEnumerable(Of String)
        Return {c.Text}.Concat(c.Controls.Cast(Of Control).SelectMany(Function(k) alleTexte(k))).Where(Function(t) t <> "")
    End Function

    Friend Function machineDir() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not Directory.Exists(Path.Combine(d.FullName, "machine"))
            d = d.Parent
        End While
        Return Path.Combine(d.FullName, "machine")
    End Function
End Module

Public Class StartTests

    <Fact>
    Public Sub StartWithoutSwitchesBuildsOnTheWorkingFolderAndAsksForRegistration()
        Start()
        Assert.Equal(machine, progNetMS.modNetMS.appPath)
        Assert.NotNull(progNetMS.modNetMS.cBuild)
        ' No switch: silent start of the application set with the rework list.
        Assert.True(progNetMS.modNetMS.flagApp)
        Assert.True(progNetMS.modNetMS.flagNachF)
        Assert.NotNull(progNetMS.modNetMS.cProd)
        ' Its new grid layout hides no column that is not a language column of another language.
        Dim grd = XDocument.Load(Path.Combine(machine, "LangRes", "Grid", "Nachfertigung", "NachfertigungsListe.xgrd"))
        Dim losName = grd.Root.Elements("Columns").First(Function(c) c.@DataField = "LosName")
        Assert.NotEqual("4096", losName.@VisibleUserRights)
        ' Unregistered: the prompt comes four seconds after the start.
        Assert.True(WarteAuf(Function() AlleGesehen.Contains("frmRegister")))
    End Sub

    ''' <summary>
    ''' With the TwinCAT 3 key, the start on the machine folder as shipped runs with the PLC (TwinCAT 3 found, not
    ''' the office version), and the PLC stand-in knows the variables of the .tpy that PLC-TpyFile names.
    ''' </summary>
    <Fact>
    Public Sub StartRunsWithThePlcOfTheProjectTpy()
        Start()
        Assert.False(progNetMS.modNetMS.cBuild.isOffice())
        Assert.Equal(3, progNetMS.modNetMS.cBuild.TwinCATVersNo)
        Dim gefunden = GetType(ProjNetMain.clsConnBuilder).Assembly.GetType("ProjNetMain.modConnBuilder").GetField("isTwinCATVersion", BindingFlags.NonPublic Or BindingFlags.Static)
        Assert.Equal(3, CInt(gefunden.GetValue(Nothing)))
        Dim plc As New TwinCAT.Ads.TcAdsClient()
        plc.Connect(851)
        Assert.Equal("ARRAY [0..9] OF STRING(80)", plc.ReadSymbolInfo("GVL.BauteilListe").Type)
        plc.Dispose()
    End Sub

    <Theory>
    <InlineData("/BDA", "frmBDAStart")>
    <InlineData("/BDA/MASTER", "frmMasterBdaVisu")>
    <InlineData("/SHOWWARTUNG", "frmShowWartungChart")>
    <InlineData("/BDA /GETUSERREASON", "frmGetUserReason")>
    <InlineData("/BDA /EDITUSERREASON", "frmEditUserReasons")>
    <InlineData("/PRODINP", "frmEditProd")>
    <InlineData("/NACHF", "frmNachfertigung")>
    <InlineData("/PRODENABLE", "frmNetProd")>
    <InlineData("/REORDERJOB", "frmReorderJob")>
    <InlineData("/PRODEXPLORER", "frmExplorer")>
    <InlineData("/PROFILEDIT", "frmProfilListe")>
    <InlineData("/EDITCONVERTDATA", "frmEditConvertData")>
    <InlineData("/INPMAINTENANCE", "frmInpMaintenance")>
    <InlineData("/WEBSERVICE-ALMETRA", "frmWebServiceAlmetra")>
    Public Sub SwitchOpensItsModule(switches As String, form As String)
        Schalter(switches.Split(" "c))
        Assert.True(WarteAuf(Function() Offen(form)), String.Join(", ", Gesehen) & " / " & String.Join(" // ", Meldungen))
    End Sub

    ''' <summary>
    ''' /WEBSERVICE-ALMETRA with the MX02 service stand-in running: a piece that the PLC feeds back reaches the
    ''' service through the client endpoint of the program's own configuration (these tests run with its App.config).
    ''' </summary>
    <Fact>
    Public Sub WebServiceSwitchReportsAPieceFedBackByThePlc()
        Schalter("/WEBSERVICE-ALMETRA")
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(machine, "System", "prog.mdb"))
            c.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand("INSERT INTO StabDaten (ID, LosName, StabNr, ProfilName, Farbe, RohLaenge, Barcode) VALUES (1,'L42',2,'P70','weiss',6000,'4711-3');" &
                    "INSERT INTO TeileDaten (LosName, StabNr, TeileNr, Bezeichnung, TeileLaenge, Barcode) VALUES ('L42',2,7,'Oben',1234.6,'BC-7')", c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Dim plc As New TwinCAT.Ads.TcAdsClient()
        plc.Connect(851)
        plc.WriteSymbol("MAIN.stPieceFeedback.value", "OP1#FBCODE#L42#7", False)
        plc.WriteSymbol("MAIN.stPieceFeedback.bReq", True, False)
        Dim log = Application.OpenForms.OfType(Of projWebServiceAlmetra.frmWebServiceAlmetra).First.Controls.Find("lsvLogs", True).OfType(Of ListView).First
        Assert.True(WarteAuf(Function() Mx.ItemsDone.Any(Function(i) i.BarCode = "BC-7" AndAlso i.BarBarCode = "4711-3")),
                    String.Join(" // ", log.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(3).Text)))
        plc.Dispose()
    End Sub

    ''' <summary>
    ''' The external parts display that the start opens (ExtAnzeigeOnOff 1) shows the part list that the PLC gives
    ''' it (a header "rows#columns#widths", then one "#"-separated row each) when the PLC flags it as new.
    ''' </summary>
    <Fact>
    Public Sub ExternalDisplayShowsThePartListOfThePlc()
        Start()
        Dim f = Application.OpenForms.OfType(Of projNetAnzeige.frmExtAnzeige).Single
        f.Show() ' shown again (the tests hide the windows; the display reads the list when it paints)
        Dim plc As New TwinCAT.Ads.TcAdsClient()
        plc.Connect(851)
        plc.WriteSymbol("GVL.BauteilListe", {"2#2#30#70", "A1#Rahmen", "A2#Fluegel", "", "", "", "", "", "", ""}, False)
        plc.WriteSymbol("GVL.refreshBauteilListe", True, False)
        Dim zellen = Function() f.Controls.Find("Panel1", True).First.Controls.OfType(Of RichTextBox).Select(Function(c) c.Text.Trim).ToList
        Assert.True(WarteAuf(Function()
                                 f.Refresh()
                                 Return zellen().Contains("Fluegel")
                             End Function), f.Text & " / " & String.Join(", ", zellen()))
        Assert.StartsWith("Externe Anzeige Aktuelle Zeile", f.Text)
        plc.Dispose()
    End Sub

    ''' <summary>
    ''' F8 of the machine screen opens 026's watch dialog over the shipped watch file (Watch\Achsen.xml); the opened
    ''' tree shows a value written to the PLC.
    ''' </summary>
    <Fact>
    Public Sub WatchDialogShowsLivePlcValues()
        Start()
        Verstecke()
        progNetMS.modNetMS.cBuild.showMachine()
        Assert.True(WarteAuf(Function() Offen("frmMain")))
        Dim taste = Application.OpenForms.Cast(Of Form).First(Function(o) o.Name = "frmMain").Controls.Find("btnF08", True).OfType(Of Button).First
        Dim m As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        For Each ereignis In {"OnMouseDown", "OnClick", "OnMouseUp"}
            GetType(Button).GetMethod(ereignis, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(taste, {If(ereignis = "OnClick", EventArgs.Empty, m)})
        Next
        Assert.True(WarteAuf(Function() Offen("frmPLCData")), String.Join(", ", Gesehen) & " / " & String.Join(" // ", Meldungen))
        Dim baum = Application.OpenForms.OfType(Of projShowPLCVars.frmPLCData).First.Controls.Find("Panel4", True).First.Controls.OfType(Of projShowPLCVars.clsShowPLCVars).Single
        Dim flex = CType(baum.Controls.Find("flex", True).First, C1.Win.C1FlexGrid.C1FlexGrid)
        Dim zeile = Function() Enumerable.Range(0, flex.Rows.Count).FirstOrDefault(Function(r) CStr(flex(r, 0)) = "NSPEED")
        Assert.True(WarteAuf(Function() zeile() > 0))
        flex.Tree.Show(9)
        Dim plc As New TwinCAT.Ads.TcAdsClient()
        plc.Connect(851)
        plc.WriteSymbol("MAIN.nSpeed", CShort(42), False)
        Assert.True(WarteAuf(Function() CStr(flex(zeile(), 1)) = "42"), CStr(flex(zeile(), 1)) & " / " & String.Join(" // ", Meldungen))
        plc.Dispose()
    End Sub

    <Fact>
    Public Sub TrayMenuListsTheModulesOfTheStartAndOpensThem()
        Start()
        Dim f As New progNetMS.frmStart
        Dim menu = CType(GetType(progNetMS.frmStart).GetField("_mnuNotify", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), ContextMenuStrip)
        GetType(progNetMS.frmStart).GetMethod("mnuNotify_Opening", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {menu, New ComponentModel.CancelEventArgs})
        Dim texte = menu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToList
        Assert.Contains("Close", texte)
        ' The start without switches sets the rework list.
        Verstecke()
        menu.Show(Drawing.Point.Empty)
        menu.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = "Nachfertigung").PerformClick()
        Assert.True(WarteAuf(Function() Offen("frmNachfertigung")), String.Join(", ", texte))
    End Sub

    ''' <summary>
    ''' The header item opens 051's main screen; its F6 (LangRes\Form\System\Default.xfrm) creates 030's class
    ''' by its ProgId in this program, which shows its form.
    ''' </summary>
    <Fact>
    Public Sub HeaderItemOpensTheMachineScreenWhoseKeyOpensAPlugIn()
        Dim taste = Maschine().Controls.Find("btnF06", True).OfType(Of Button).First
        Dim m As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        For Each ereignis In {"OnMouseDown", "OnClick", "OnMouseUp"}
            GetType(Button).GetMethod(ereignis, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(taste, {If(ereignis = "OnClick", EventArgs.Empty, m)})
        Next
        Assert.True(WarteAuf(Function() Offen("frmClsUserForm")), String.Join(", ", Gesehen) & " / " & String.Join(" // ", Meldungen))
    End Sub

    ''' <summary>The machine screen (frmMain) as the tray menu's header item opens it.</summary>
    Friend Shared Function Maschine() As ProjNetMain.frmMain
        Start()
        Dim f As New progNetMS.frmStart
        Dim menu = CType(GetType(progNetMS.frmStart).GetField("_mnuNotify", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), ContextMenuStrip)
        GetType(progNetMS.frmStart).GetMethod("mnuNotify_Opening", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {menu, New ComponentModel.CancelEventArgs})
        Verstecke()
        menu.Show(Drawing.Point.Empty)
        menu.Items(0).PerformClick()
        Assert.True(WarteAuf(Function() Offen("frmMain")), String.Join(", ", Gesehen))
        ' The area of the machine-data list, chosen in the tree, on its machine-data tab.
        Dim m = Application.OpenForms.OfType(Of ProjNetMain.frmMain).First
        m.flex.Row = Enumerable.Range(0, m.flex.Rows.Count).First(Function(r) Convert.ToString(m.flex(r, m.flex.Cols.Count - 1)) = "\MAIN")
        GetType(ProjNetMain.frmMain).GetMethod("flex_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m, {m.flex, EventArgs.Empty})
        m.TabMain.SelectedTab = m.TabPageMaschdat
        Return m
    End Function

    ''' <summary>
    ''' The start adds the machine's areas (initMachine): the machine screen's tree holds the area of the
    ''' shipped machine-data list with its constants, a click shows the list's values, and the menus of the
    ''' areas show.
    ''' </summary>
    <Fact>
    Public Sub StartAddsTheAreasOfTheMachineScreen()
        Dim f = Maschine()
        Assert.True(f.mnuMaschdat.Visible)
        Assert.True(f.mnuSPSHand.Visible)
        Assert.True(WarteAuf(Function() f.grid1.Rows.Count = 2 AndAlso Convert.ToString(f.grid1(0, "Bezeichnung")) = "Speed"))
        Assert.Contains(f.TabPageMaschkonst, f.TabMain.TabPages.Cast(Of TabPage))
    End Sub

    ''' <summary>The machine screen's key F7 does what its button does: it opens 031's resource tools.</summary>
    <Fact>
    Public Sub KeyF7OpensTheResourceToolsAsItsButtonDoes()
        Dim f = Maschine()
        For Each ereignis In {"OnKeyDown", "OnKeyUp"}
            GetType(Control).GetMethod(ereignis, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {New KeyEventArgs(Keys.F7)})
        Next
        Assert.True(WarteAuf(Function() Offen("frmResTools")), String.Join(", ", Gesehen) & " / " & String.Join(" // ", Meldungen))
    End Sub

    ''' <summary>An entry of the machine screen's system menu as the menu shows it when it opens.</summary>
    Friend Shared Function SystemMenu(f As Form, name As String) As ToolStripItem
        f.ContextMenuStrip.Show(f, New Drawing.Point(10, 10))
        Dim item = f.ContextMenuStrip.Items.Find(name, True).First
        f.ContextMenuStrip.Close()
        Return item
    End Function

    ''' <summary>
    ''' After a login as Admin from the machine screen's system menu, that menu's StartUp entry (built for the
    ''' operator) is open to him and opens the start-up list.
    ''' </summary>
    <Fact>
    Public Sub LoginHandsItsRightsToTheOpenMachineScreen()
        Dim f = Maschine()
        Antwort = Function(d)
                      Dim l = TryCast(d, ProjNetMain.frmLogin)
                      If l Is Nothing Then Return False
                      Antwort = Nothing
                      l.cboUser.Text = "Admin"
                      l.txtPassword.Text = "admin"
                      l.btnOK.PerformClick()
                      Return True
                  End Function
        Try
            Assert.False(SystemMenu(f, "Set StartUp").Enabled)
            SystemMenu(f, "Login").PerformClick()
            Assert.Equal("Admin", ProjNetMain.modUserList.cUser.currentUser)
            Dim startUp = SystemMenu(f, "Set StartUp")
            Assert.True(startUp.Enabled)
            startUp.PerformClick()
            Assert.True(WarteAuf(Function() Offen("frmStartup")), String.Join(", ", Gesehen))
        Finally
            Antwort = Nothing
            ProjNetMain.modUserList.cUser.autoLogin()
        End Try
    End Sub

    ''' <summary>
    ''' Start-up list: two programs added one after the other in frmStartup (system menu → StartUp, as Admin) are
    ''' both saved in System\Startup.xml.
    ''' </summary>
    <Fact>
    Public Sub StartupListSavesTwoEntriesAddedOneAfterTheOther()
        Dim f = Maschine()
        ProjNetMain.modUserList.cUser.login("Admin", "admin")
        Dim dateien As New Queue(Of String)({"Eins.exe", "Zwei.bat"})
        Dim offen As Boolean
        Antwort = Function(d)
                      Dim p = TryCast(d, ProjNetMain.frmStartupParameter)
                      If p IsNot Nothing AndAlso dateien.Count > 0 Then
                          p.txtFile.Text = Path.Combine(machine, dateien.Dequeue)
                          p.btnSave.PerformClick()
                          Return True
                      End If
                      Dim s = TryCast(d, ProjNetMain.frmStartup)
                      If s Is Nothing OrElse offen Then Return offen
                      offen = True
                      ' The user's clicks, on a timer of their own (the dialogs they open are answered by the Env's).
                      Dim klicks As New Timer With {.Interval = 10}
                      AddHandler klicks.Tick, Sub()
                                                  klicks.Dispose()
                                                  s.mnuAddStartup.PerformClick()
                                                  s.mnuAddStartup.PerformClick()
                                                  s.mnuSave.PerformClick()
                                                  s.Close()
                                              End Sub
                      klicks.Start()
                      Return True
                  End Function
        Try
            SystemMenu(f, "Set StartUp").PerformClick()
            Dim xml = File.ReadAllText(Path.Combine(machine, "System", "Startup.xml"))
            Assert.Contains("File=""#Eins.exe""", xml)
            Assert.Contains("File=""#Zwei.bat""", xml)
        Finally
            Antwort = Nothing
            ProjNetMain.modUserList.cUser.autoLogin()
        End Try
    End Sub

    ''' <summary>
    ''' progNetMS.exe started as a process of its own with the switch, on a copy of machine/ as it ships (the
    ''' PLC stand-in of the other tests is in this process only).
    ''' </summary>
    Private Shared Function Programm(schalter As String) As Process
        ' A copy of the machine folder as shipped (the in-process start's copy opens the external display).
        Static ordner As String = Path.Combine(Path.GetTempPath(), "progNetMSTests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.GetDirectoryName(ordner))
        If Not Directory.Exists(ordner) Then Process.Start("cp", "-a """ & machineDir() & """ """ & ordner & """").WaitForExit()
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "progNetMS.exe")
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & schalter) With {.WorkingDirectory = ordner, .UseShellExecute = False}
        ' A HOME without Mono's registry, so without the TwinCAT key: the office version, as in TwinCAT mode the start
        ' first warns that the number group separator is no space, in a box that no timer answers in that process.
        psi.EnvironmentVariables("HOME") = ordner
        Return Process.Start(psi)
    End Function

    ''' <summary>
    ''' /Ende from a later launch: the running copy runs the launch's switches and then ends, also on a desktop whose
    ''' tray shows the program's icon (029's Tray).
    ''' </summary>
    <Fact>
    Public Sub EndeFromALaterLaunchEndsTheRunningProgram()
        Dim ordner As String = Nothing
        Using tray As New Tray(), erste = tray.Starte("progNetMS.exe", "/BDA", ordner)
            Dim laeuft = Not erste.WaitForExit(20000)
            tray.Starte("progNetMS.exe", "/Ende", ordner).WaitForExit(60000)
            Dim ended = erste.WaitForExit(60000)
            If Not ended Then erste.Kill()
            Assert.True(laeuft)
            Assert.True(ended)
            Assert.Equal(0, erste.ExitCode)
        End Using
    End Sub

    ''' <summary>
    ''' /Ende after the machine screen's Scan TPY in TwinCAT mode, on a desktop with a tray, where the scan's status
    ''' window showed its icon. The user's clicks on the 1280x1024 screen: OK on the start's boxes, the tray menu's
    ''' header item, the system menu's Login as Admin (OK on its box), then its Scan TPY and the parser's SCAN. The machine
    ''' screen opens one cascade step down and right of the plug-in's start notices.
    ''' </summary>
    <Fact>
    Public Sub EndeAfterAScanTpyEndsTheProgram()
        Dim ordner As String = Nothing
        Using tray As New Tray(), p = tray.Starte("progNetMS.exe", "", ordner, True)
            Dim klicke = Sub(x As Integer, y As Integer, taste As Integer, warte As Integer)
                             tray.Klicke(x, y, taste)
                             Threading.Thread.Sleep(warte)
                         End Sub
            ' OK on the message boxes the start and the login show, one after another; where none is left, the click lands beside the forms.
            Dim ok = Sub()
                         For i = 1 To 3
                             klicke(700, 722, 1, 3000)
                         Next
                     End Sub
            ' The icon docks once the culture box is answered.
            For i = 1 To 12
                klicke(594, 522, 1, 0)
                If tray.Angedockt.Wait(10000) Then Exit For
            Next
            ok()
            klicke(8, 8, 3, 2000)
            klicke(50, 20, 1, 25000)
            ok()
            klicke(622, 543, 3, 2000)
            klicke(683, 672, 1, 3000)
            klicke(774, 462, 1, 1500)
            klicke(620, 482, 1, 1000)
            klicke(680, 494, 1, 500)
            tray.Tippe("admin")
            klicke(634, 534, 1, 4000)
            ok()
            klicke(622, 543, 3, 2000)
            klicke(697, 410, 1, 5000)
            klicke(750, 466, 1, 20000)
            Dim gescannt = File.Exists(Path.Combine(ordner, "Maschine.tpe"))
            tray.Starte("progNetMS.exe", "/Ende", ordner).WaitForExit(60000)
            Dim code = tray.EndeCode(p)
            Assert.True(gescannt)
            Assert.Equal(0, code)
        End Using
    End Sub

    <Fact>
    Public Sub StopSwitchEndsTheProgram()
        Using p = Programm("/Stop")
            Dim ended = p.WaitForExit(60000)
            If Not ended Then p.Kill()
            Assert.True(ended)
        End Using
    End Sub
End Class
