Imports System.IO
Imports System.Windows.Forms
Imports Mono.Data.Sqlite
Imports Xunit

' The program keeps its state in modules (appPath, resources, PLC memory), so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The running program as 019 starts it: a copy of the sample machine folder and the connection
''' builder over it. Message boxes are answered (and kept) by a timer.
''' </summary>
Friend Module Env
    Friend cBuild As ProjNetMain.clsConnBuilder
    Friend cApp As ProjNetMain.clsAppData
    Friend appPath As String
    Friend ReadOnly Meldungen As New List(Of String)
    Private WithEvents Zeitgeber As Timer

    Friend Function Start() As String
        If cBuild Is Nothing Then
            appPath = Path.Combine(Path.GetTempPath(), "valroLixTests", Guid.NewGuid.ToString("N"))
            copyDir(machineDir(), appPath)
            Directory.SetCurrentDirectory(appPath)
            Zeitgeber = New Timer With {.Interval = 50}
            Zeitgeber.Start()
            ' TwinCAT 3 as the builder detects it (registry key, folder c:\twincat, setting): clients talk to the PLC stand-in on port 851.
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Beckhoff\TwinCAT3").Close()
            Directory.CreateDirectory("c:\twincat")
            File.WriteAllText(Path.Combine(appPath, "System", "ProjectSettings.xse"), File.ReadAllText(Path.Combine(appPath, "System", "ProjectSettings.xse")).Replace("</dataentry>",
                "  <ProjectSettings index=""1""><Setting>TwinCAT-Version</Setting><Value>3</Value></ProjectSettings>" & vbLf & "</dataentry>"))
            For Each port As Integer In {801, 851}
                TwinCAT.Ads.PlcRuntime.LoadTpy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plc.tpy"), "", port)
                TwinCAT.Ads.PlcRuntime.SetState("", port, TwinCAT.Ads.AdsState.Run)
            Next
            Sql("prog.mdb", "INSERT INTO Druckdaten (LosName, StabNr, TeileNr, Etikettendaten) VALUES ('L7', 1, 15, 'Etikett 15')")
            cBuild = New ProjNetMain.clsConnBuilder(appPath, "")
            cApp = New ProjNetMain.clsAppData
        End If
        Return appPath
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

    ''' <summary>Waits, at most half a minute, until the condition holds.</summary>
    Friend Function WarteAuf(bedingung As Func(Of Boolean)) As Boolean
        Dim ende As Date = Now.AddSeconds(30)
        While Not bedingung() AndAlso Now < ende
            Warte(50)
        End While
        Return bedingung()
    End Function

    Friend Function OpenForm(name As String) As Form
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = name AndAlso f.Visible)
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
            If (New DirectoryInfo(d).Attributes And FileAttributes.ReparsePoint) <> 0 Then
                Process.Start("cp", "-P """ & d & """ """ & trg & """").WaitForExit()
            ElseIf Path.GetFileName(d) <> "schema" Then
                copyDir(d, Path.Combine(trg, Path.GetFileName(d)))
            End If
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
