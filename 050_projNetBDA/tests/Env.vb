''' <summary>
''' BDA as 029 starts it: a copy of the sample machine folder, the connection builder over it and
''' clsNetBDA. Message boxes are answered (and kept) by the timer of the shared Env (023's, without its Start).
''' </summary>
Partial Friend Module Env
    Friend cBda As projNetBDA.clsNetBDA
    Friend plc As TwinCAT.Ads.TcAdsClient

    Friend Function Start() As projNetBDA.clsNetBDA
        ZeitgeberHier()
        If cBda Is Nothing Then
            Kopie()
            ' The machine with its PLC, as 051 detects TwinCAT 3 (registry key, the folder c:\twincat in the
            ' working folder, the shipped setting): BDA's ADS client talks to the PLC stand-in on port 851, booted with
            ' the shipped Maschine.tpy (setting PLC-TpyFile), which holds the BDA block GVL.productionConfig.
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Beckhoff\TwinCAT3").Close()
            Directory.CreateDirectory("c:\twincat")
            TwinCAT.Ads.PlcRuntime.SetState("", 851, TwinCAT.Ads.AdsState.Run)
            plc = New TwinCAT.Ads.TcAdsClient()
            plc.Connect(851)
            ' The log of the test days, there before the view first reads its date lists.
            For Each m As String() In {({"2026-11-02", "08:00:00", "5", "Tuer offen"}), ({"2026-11-05", "09:00:00", "6", "Not-Aus"}),
                                       ({"2026-11-05", "10:00:00", "7", "Luftdruck"}), ({"2026-10-12", "08:00:00", "8", "Saege"}),
                                       ({"2026-09-01", "08:00:00", "9", "Kuehlung"}), ({"2026-08-03", "11:00:00", "10", "Export"}),
                                       ({"2026-07-06", "08:00:00", "11", "Woche"}), ({"2025-12-30", "08:00:00", "12", "Vorjahr"})}
                Sql("ProductionLog.mdb", "INSERT INTO ProductionLog (MsgDate, MsgTime, Machine, Area, UserName, ShiftNo, LogType, MsgType, MsgId, MsgText, Duration) " &
                    "VALUES ('" & m(0) & " 00:00:00', '1899-12-30 " & m(1) & "', 'Machine1', 'A1', 'Operator', 1, 'PLCMsg', '1', " & m(2) & ", '" & m(3) & "', 60)")
            Next
            Sql("ProductionLog.mdb", "INSERT INTO ToolReady (Machine, Area, ToolNo, ToolDescription, TreatmentNo, TreatmentDescription, TreatmentCounter, MaxTreatmentCounter, TreatmentTime, MaxTreatmentTime, Visible) " &
                "VALUES ('Machine1', 'A1', 10000, 'Saegeblatt', -1, 'Wechsel', 15, 10, 0, 0, -1)")
            cBuild = New ProjNetMain.clsConnBuilder(appPath, "")
            cBda = New projNetBDA.clsNetBDA
        End If
        Return cBda
    End Function

    ''' <summary>A value of the BDA block in the PLC.</summary>
    Friend Function PlcWert(name As String, typ As Type) As Object
        Return plc.ReadSymbol("GVL.productionConfig." & name, typ, False)
    End Function

    ''' <summary>Answers the program's own message window (ProjNetMain's msgBoxComm) and keeps its text.</summary>
    Private Sub Formular(f As Form)
        If f.Name = "frmMsgBox" AndAlso f.Visible Then
            Dim m = f.Controls.Find("lblMsg", True)
            Meldungen.Add(If(m.Length > 0, m(0).Text, f.Text))
            ' OK, or function key 1 where the message maps OK onto it.
            Dim ok = f.Controls.Find("btnOK", True).Concat(f.Controls.Find("btnFunc1", True)).FirstOrDefault(Function(b) b.Visible)
            If ok IsNot Nothing Then DirectCast(ok, Button).PerformClick() Else f.Hide()
        End If
    End Sub
End Module
