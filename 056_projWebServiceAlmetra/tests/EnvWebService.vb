''' <summary>
''' The web-service feedback as 019 starts it, over the shared Env (023/tests/Env.vb, linked): German culture, a lot
''' in prog.mdb, the feedback and state structures on the PLC stand-in, the MX02 service stand-in on a free loopback
''' port (the setting RemoteEndpointAddress points at it), then clsWebServiceAlmetra.
''' </summary>
Partial Friend Module Env
    Friend cWeb As projWebServiceAlmetra.clsWebServiceAlmetra
    Friend Mx As Mx02Service.Mx02Server
    Private client As TwinCAT.Ads.TcAdsClient

    ' Lot L42: bar 2 (bar barcode 4711-3) with pieces 7 (1234.6 mm) and 8.
    Private Const Daten As String =
        "INSERT INTO StabDaten (ID, LosName, StabNr, ProfilName, Farbe, RohLaenge, Barcode) VALUES (1,'L42',2,'P70','weiss',6000,'4711-3');" &
        "INSERT INTO TeileDaten (LosName, StabNr, TeileNr, Bezeichnung, TeileLaenge, Barcode) VALUES ('L42',2,7,'Oben',1234.6,'BC-7'),('L42',2,8,'Unten',800,'BC-8');"

    Private Sub Vorbereiten()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Sql("prog.mdb", Daten)
        Mx = New Mx02Service.Mx02Server()
        SetSetting("RemoteEndpointAddress", Mx.Address)
        ' TwinCAT 3 as the builder detects it (registry key, the folder c:\twincat it looks for, made here in the
        ' test's working folder, and the shipped setting): the clients then talk to the PLC stand-in on port 851.
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Beckhoff\TwinCAT3").Close()
        Directory.CreateDirectory("c:\twincat")
        TwinCAT.Ads.PlcRuntime.LoadTpy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plc.tpy"), "", 851)
        TwinCAT.Ads.PlcRuntime.SetState("", 851, TwinCAT.Ads.AdsState.Run)
        client = New TwinCAT.Ads.TcAdsClient()
        client.Connect(851)
    End Sub

    Private Sub Gestartet()
        cWeb = New projWebServiceAlmetra.clsWebServiceAlmetra
        cWeb.ShowDataMenu(True)
    End Sub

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
End Module
