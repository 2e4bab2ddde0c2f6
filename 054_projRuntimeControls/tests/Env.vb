' The part keeps its state in modules (colForm, cAdsCtrl, cBuild), so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The constructed screens as 051 reaches them: a copy of machine/ with the screens' .xcon files, the
''' connection builder over it as TwinCAT 3 (PLC stand-in with plc.tpy), then
''' CreateObject("projRuntimeControls.clsConstruction"), which loads every FormConstruction-*.xcon.
''' </summary>
Friend Module Env
    Friend appPath As String
    Friend cConstr As Object
    Friend sps As TwinCAT.Ads.TcAdsClient
    ''' <summary>What the timer does with the next modal dialog of a type (by type name).</summary>
    Friend ReadOnly Dialoge As New Dictionary(Of String, Action(Of Form))
    Friend ReadOnly Meldungen As New List(Of String)
    Friend ReadOnly Menue As New ToolStripMenuItem("DynForms")
    Private WithEvents Zeitgeber As Timer

    Friend Sub Start()
        If cConstr IsNot Nothing Then
            ' A Mono timer ticks on the thread that starts it: re-armed on the thread of this test.
            Zeitgeber.Stop()
            Zeitgeber.Start()
            Return
        End If
        Dim m As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not Directory.Exists(Path.Combine(m.FullName, "machine"))
            m = m.Parent
        End While
        appPath = Path.Combine(Path.GetTempPath(), "projRuntimeControlsTests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(appPath)
        Process.Start("cp", "-r " & Path.Combine(m.FullName, "machine", "System") & " " & Path.Combine(m.FullName, "machine", "LangRes") & " " & appPath).WaitForExit()
        Process.Start("ln", "-s System " & Path.Combine(appPath, "system")).WaitForExit()
        Directory.SetCurrentDirectory(appPath)
        ' One screen a test: Demo ships in machine/ (its label bound to .Status), the others are written here.
        Dim dir As String = Path.Combine(appPath, "LangRes", "Form", "FormConstruction")
        Dim demo As String = Path.Combine(dir, "FormConstruction-Demo.xcon")
        For Each f As String In {"Anlage", "Edit", "Fkt"}
            File.Copy(demo, Path.Combine(dir, "FormConstruction-" & f & ".xcon"))
        Next
        ' Edit also holds a text box that shows a value of a database.
        Dim edit As String = Path.Combine(dir, "FormConstruction-Edit.xcon")
        File.WriteAllText(edit, File.ReadAllText(edit).Replace("<PLCReadText>.Status</PLCReadText>", "").Replace("  <CtrlSettingBase>",
            "  <CtrlSetting><ID>2</ID><Name>txtWert</Name><CtrlTypName>TextBox</CtrlTypName><Visible>1</Visible><XPos>20</XPos><YPos>60</YPos>" &
            "<Width>120</Width><Height>24</Height><MDBWriteText>~APPPATH~\System\Visu.mdb#TEXTE#ID#1#Wert</MDBWriteText></CtrlSetting>" & vbLf & "  <CtrlSettingBase>"))
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(appPath, "System", "Visu.mdb"))
            c.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand("CREATE TABLE Texte (ID INTEGER, Wert TEXT); INSERT INTO Texte VALUES (1, 'Eins'); INSERT INTO Texte VALUES (2, 'Zwei')", c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        ' TwinCAT 3 as the builder detects it (registry key, folder c:\twincat, the shipped setting; GVL "." keeps the
        ' names as they are); otherwise it runs as the office version, which reads nothing from the PLC.
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Beckhoff\TwinCAT3").Close()
        Directory.CreateDirectory("c:\twincat")
        Dim xse As String = Path.Combine(appPath, "System", "ProjectSettings.xse")
        File.WriteAllText(xse, File.ReadAllText(xse).Replace("</dataentry>",
            "  <ProjectSettings index=""91""><Setting>TwinCAT3-GVL</Setting><Value>.</Value></ProjectSettings>" & vbLf & "</dataentry>"))
        TwinCAT.Ads.PlcRuntime.LoadTpy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plc.tpy"), "", 851)
        TwinCAT.Ads.PlcRuntime.SetState("", 851, TwinCAT.Ads.AdsState.Run)
        sps = New TwinCAT.Ads.TcAdsClient()
        sps.Connect(851)
        Zeitgeber = New Timer With {.Interval = 50}
        Zeitgeber.Start()
        Dim cBuild As New ProjNetMain.clsConnBuilder(appPath, "UnitView")
        ' The host's main window is the root form that the PLC updates are handed to.
        Dim host As New Form
        Dim griff As IntPtr = host.Handle
        cBuild.setRootForm(host)
        cConstr = CreateObject("projRuntimeControls.clsConstruction")
        ' The administrator's menu of the screens, as 051's resource editor builds it.
        cConstr.addKonstructionMenus(Menue)
    End Sub

    ''' <summary>Message boxes are answered with OK (their text is kept); a modal dialog named in Dialoge
    ''' gets its action, posted to its message loop.</summary>
    Private Sub Zeitgeber_Tick(sender As Object, e As EventArgs) Handles Zeitgeber.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name.Contains("MessageBox") Then
                Dim t = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Meldungen.Add(If(t Is Nothing, f.Text, CStr(t.GetValue(f))))
                f.DialogResult = DialogResult.OK
            ElseIf f.Visible AndAlso f.Modal AndAlso Dialoge.ContainsKey(f.GetType().Name) Then
                Dim a As Action(Of Form) = Dialoge(f.GetType().Name)
                Dialoge.Remove(f.GetType().Name)
                f.BeginInvoke(Sub()
                                  Try
                                      a(f)
                                  Catch ex As Exception
                                      Meldungen.Add(f.GetType().Name & ": " & ex.ToString())
                                      f.Close()
                                  End Try
                              End Sub)
            End If
        Next
    End Sub

    ''' <summary>Waits (pumping messages) until the condition holds or 20 s have passed.</summary>
    Friend Function WarteAuf(bis As Func(Of Boolean)) As Boolean
        Dim ende As Date = Now.AddSeconds(20)
        While Not bis() AndAlso Now < ende
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return bis()
    End Function

    ''' <summary>Shows a screen through the administrator's menu and returns it once visible.</summary>
    Friend Function Zeige(name As String) As Form
        Start()
        Menue.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = " Show Form " & name).PerformClick()
        Dim frm As Form = Nothing
        Assert.True(WarteAuf(Function()
                                 frm = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = name AndAlso f.Visible)
                                 Return frm IsNot Nothing
                             End Function), name)
        Return frm
    End Function

    Friend Function Element(frm As Form, name As String) As Control
        Dim c As Control = Nothing
        Assert.True(WarteAuf(Function()
                                 c = frm.Controls.Find(name, True).FirstOrDefault()
                                 Return c IsNot Nothing
                             End Function), name)
        Return c
    End Function

    ''' <summary>The menu item of a strip (searched through the sub-menus) by its name.</summary>
    Friend Function Punkt(items As ToolStripItemCollection, name As String) As ToolStripItem
        For Each i As ToolStripItem In items
            If i.Name = name Then Return i
            Dim mi = TryCast(i, ToolStripMenuItem)
            If mi IsNot Nothing Then
                Dim d = Punkt(mi.DropDownItems, name)
                If d IsNot Nothing Then Return d
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>Opens a control's context menu as a right click does (source control, then Show) and clicks an item.</summary>
    Friend Sub Kontext(c As Control, name As String)
        GetType(ContextMenuStrip).GetMethod("SetSourceControl", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c.ContextMenuStrip, {c})
        c.ContextMenuStrip.Show(c, New Drawing.Point(c.Width \ 2, c.Height \ 2))
        Punkt(c.ContextMenuStrip.Items, name).PerformClick()
        c.ContextMenuStrip.Close()
    End Sub

    ''' <summary>Raises a protected event method (OnMouseDown, OnKeyDown, OnClick ...) of a control.</summary>
    Friend Sub Ereignis(c As Control, methode As String, e As EventArgs)
        c.GetType().GetMethod(methode, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    Friend Function Maus(knopf As MouseButtons, x As Integer, y As Integer) As MouseEventArgs
        Return New MouseEventArgs(knopf, If(knopf = MouseButtons.None, 0, 1), x, y, 0)
    End Function

    Friend Function SpsBit(name As String) As Boolean
        Return CBool(sps.ReadSymbol(name, GetType(Boolean), False))
    End Function

    Friend Function Xcon(name As String) As XDocument
        Return XDocument.Load(Path.Combine(appPath, "LangRes", "Form", "FormConstruction", "FormConstruction-" & name & ".xcon"))
    End Function
End Module

''' <summary>The class a PLC names for CreateObject; counts the calls of its method.</summary>
<Runtime.InteropServices.ProgId("projRuntimeControlsTests.Zaehler")>
Public Class Zaehler
    Public Shared Aufrufe As Integer
    Public Sub Zaehle()
        Aufrufe += 1
    End Sub
End Class
