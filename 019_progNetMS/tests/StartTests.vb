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
    Friend ReadOnly Gesehen As New HashSet(Of String)
    Friend ReadOnly Meldungen As New List(Of String)
    Friend ReadOnly AlleGesehen As New HashSet(Of String)
    Friend Eingabe As String
    Private WithEvents Zeitgeber As Timer

    Friend Sub Start()
        If app IsNot Nothing Then Return
        machine = Path.Combine(Path.GetTempPath(), "progNetMSTests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.GetDirectoryName(machine))
        ' cp -a keeps the folder's links as links.
        Process.Start("cp", "-a """ & machineDir() & """ """ & machine & """").WaitForExit()
        Directory.SetCurrentDirectory(machine)
        Tc3.Einrichten()
        Zeitgeber = New Timer With {.Interval = 100}
        Zeitgeber.Start()
        app = New progNetMS.My.MyApplication
        rufe("MyApplication_Startup", New StartupEventArgs(New ReadOnlyCollection(Of String)(New List(Of String))))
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
            If f.Modal AndAlso Eingabe IsNot Nothing AndAlso f.Controls.OfType(Of TextBox).Any() Then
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
        Start()
        Dim f As New progNetMS.frmStart
        Dim menu = CType(GetType(progNetMS.frmStart).GetField("_mnuNotify", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), ContextMenuStrip)
        GetType(progNetMS.frmStart).GetMethod("mnuNotify_Opening", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {menu, New ComponentModel.CancelEventArgs})
        Verstecke()
        menu.Show(Drawing.Point.Empty)
        menu.Items(0).PerformClick()
        Assert.True(WarteAuf(Function() Offen("frmMain")), String.Join(", ", Gesehen))
        Dim taste = Application.OpenForms.Cast(Of Form).First(Function(o) o.Name = "frmMain").Controls.Find("btnF06", True).OfType(Of Button).First
        Dim m As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        For Each ereignis In {"OnMouseDown", "OnClick", "OnMouseUp"}
            GetType(Button).GetMethod(ereignis, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(taste, {If(ereignis = "OnClick", EventArgs.Empty, m)})
        Next
        Assert.True(WarteAuf(Function() Offen("frmClsUserForm")), String.Join(", ", Gesehen) & " / " & String.Join(" // ", Meldungen))
    End Sub

    ''' <summary>progNetMS.exe started as a process of its own with the switch, on the machine copy.</summary>
    Private Shared Function Programm(schalter As String) As Process
        Start()
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "progNetMS.exe")
        ' A copy of machine/ of its own, as shipped (the tests' copy is in TwinCAT mode against this process's PLC).
        Dim ordner = machine & "-eigen"
        If Not Directory.Exists(ordner) Then Process.Start("cp", "-a """ & machineDir() & """ """ & ordner & """").WaitForExit()
        Return Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & schalter) With {.WorkingDirectory = ordner, .UseShellExecute = False})
    End Function

    ''' <summary>
    ''' /Ende from a later launch: the running copy runs the launch's switches and then ends.
    ''' </summary>
    <Fact>
    Public Sub EndeFromALaterLaunchEndsTheRunningProgram()
        Using erste = Programm("/BDA")
            Dim laeuft = Not erste.WaitForExit(20000)
            Programm("/Ende").WaitForExit(60000)
            Dim ended = erste.WaitForExit(60000)
            If Not ended Then erste.Kill()
            Assert.True(laeuft)
            Assert.True(ended)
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
