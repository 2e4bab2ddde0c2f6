Imports Mono.Data.Sqlite

' The part keeps one form, one PLC client and one settings set per process, so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The web-service feedback as 019 starts it: a copy of the sample machine folder with a lot in prog.mdb,
''' the feedback and state structures on the PLC stand-in, the MX02 service stand-in on a free loopback
''' port (the setting RemoteEndpointAddress points at it), the connection builder and clsWebServiceAlmetra.
''' </summary>
Friend Module Env
    Friend cBuild As ProjNetMain.clsConnBuilder
    Friend cWeb As projWebServiceAlmetra.clsWebServiceAlmetra
    Friend Mx As Mx02Service.Mx02Server
    Friend appPath As String
    Friend ReadOnly Meldungen As New List(Of String)
    Private client As TwinCAT.Ads.TcAdsClient
    Private WithEvents Zeitgeber As Timer

    ' Lot L42: bar 2 (bar barcode 4711-3) with pieces 7 (1234.6 mm) and 8.
    Private Const Daten As String =
        "INSERT INTO StabDaten (ID, LosName, StabNr, ProfilName, Farbe, RohLaenge, Barcode) VALUES (1,'L42',2,'P70','weiss',6000,'4711-3');" &
        "INSERT INTO TeileDaten (LosName, StabNr, TeileNr, Bezeichnung, TeileLaenge, Barcode) VALUES ('L42',2,7,'Oben',1234.6,'BC-7'),('L42',2,8,'Unten',800,'BC-8');"

    Friend Function Start() As projWebServiceAlmetra.clsWebServiceAlmetra
        If cWeb Is Nothing Then
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            appPath = Path.Combine(Path.GetTempPath(), "projWebServiceAlmetraTests", Guid.NewGuid.ToString("N"))
            copyDir(machineDir(), appPath)
            Process.Start("ln", "-s System " & Path.Combine(appPath, "system")).WaitForExit()
            Directory.SetCurrentDirectory(appPath)
            Sql("prog.mdb", Daten)
            Mx = New Mx02Service.Mx02Server()
            SetSetting("RemoteEndpointAddress", Mx.Address)
            ' TwinCAT 3 as the builder detects it (registry key, the folder c:\twincat it looks for, made here in the
            ' test's working folder, and the setting): the clients then talk to the PLC stand-in on port 851.
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Beckhoff\TwinCAT3").Close()
            Directory.CreateDirectory("c:\twincat")
            File.WriteAllText(Path.Combine(appPath, "System", "ProjectSettings.xse"), File.ReadAllText(Path.Combine(appPath, "System", "ProjectSettings.xse")).Replace("</dataentry>",
                "  <ProjectSettings index=""1""><Setting>TwinCAT-Version</Setting><Value>3</Value></ProjectSettings>" & vbLf & "</dataentry>"))
            TwinCAT.Ads.PlcRuntime.LoadTpy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plc.tpy"), "", 851)
            TwinCAT.Ads.PlcRuntime.SetState("", 851, TwinCAT.Ads.AdsState.Run)
            client = New TwinCAT.Ads.TcAdsClient()
            client.Connect(851)
            Zeitgeber = New Timer With {.Interval = 50}
            Zeitgeber.Start()
            cBuild = New ProjNetMain.clsConnBuilder(appPath, "")
            cWeb = New projWebServiceAlmetra.clsWebServiceAlmetra
            cWeb.ShowDataMenu(True)
        End If
        Return cWeb
    End Function

    ''' <summary>The part's window, as 019's menu shows it.</summary>
    Friend Function Frm() As projWebServiceAlmetra.frmWebServiceAlmetra
        Return Application.OpenForms.OfType(Of projWebServiceAlmetra.frmWebServiceAlmetra)().First()
    End Function

    Friend Function Ctrl(Of T)(name As String) As T
        Dim f = Frm()
        Dim fld = f.GetType().GetField("_" & name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return CType(fld.GetValue(f), T)
    End Function

    ''' <summary>Rewrites one value of the part's settings file (System\WebFeedbackConfig.xse).</summary>
    Friend Sub SetSetting(name As String, value As String)
        Dim xse As String = Path.Combine(appPath, "System", "WebFeedbackConfig.xse")
        Dim doc As New Xml.XmlDocument
        doc.Load(xse)
        For Each n As Xml.XmlNode In doc.SelectNodes("//WebFeedbackConfig")
            If n("Setting").InnerText = name Then n("Value").InnerText = value
        Next
        doc.Save(xse)
    End Sub

    Friend Function client_Read(name As String) As Object
        Return client.ReadSymbol(name, GetType(Boolean), False)
    End Function

    Friend Sub SetPlc(name As String, value As Object)
        client.WriteSymbol(name, value, False)
    End Sub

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

    ''' <summary>Pumps the message loop until the condition holds or the time is up.</summary>
    Friend Sub WarteAuf(bedingung As Func(Of Boolean), Optional ms As Integer = 10000)
        Dim ende As Date = Now.AddMilliseconds(ms)
        While Not bedingung() AndAlso Now < ende
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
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
            If Path.GetFileName(d) <> "schema" AndAlso Path.GetFileName(d) <> "system" Then copyDir(d, Path.Combine(trg, Path.GetFileName(d)))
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
