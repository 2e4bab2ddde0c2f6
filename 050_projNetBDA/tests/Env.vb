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
            ' working folder, the shipped setting): BDA's ADS client talks to the PLC stand-in on port 851.
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Beckhoff\TwinCAT3").Close()
            Directory.CreateDirectory("c:\twincat")
            File.WriteAllText(Path.Combine(appPath, "bda.tpy"), plcSymbole())
            TwinCAT.Ads.PlcRuntime.LoadTpy(Path.Combine(appPath, "bda.tpy"), "", 851)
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

    ''' <summary>The variables of the BDA block .productionConfig in the PLC's global list GVL.</summary>
    Private Function plcSymbole() As String
        Dim vars As New List(Of String()) From {({"machine", "STRING(80)"}), ({"Area", "STRING(80)"}), ({"xmlpath", "STRING(255)"}),
            ({"username", "STRING(80)"}), ({"shiftno", "DINT"}), ({"bLogOnOff", "BOOL"}), ({"ApplicationStart", "BOOL"}), ({"Pause", "BOOL"}),
            ({"PauseStart", "BOOL"}), ({"PauseStop", "BOOL"}), ({"CloseActEntrys", "BOOL"}), ({"ReasonEnd", "BOOL"}), ({"Response", "BOOL"}),
            ({"ReasonFaultText", "STRING(80)"}), ({"ReasonFaultDuration", "DINT"}), ({"ReasonFaultStartTime", "STRING(80)"})}
        For Each r As String In {"UserReason", "SystemReason"}
            vars.AddRange({({r & ".Request", "BOOL"}), ({r & ".Response", "BOOL"}), ({r & ".MsgText", "STRING(80)"}), ({r & ".MsgID", "DINT"}), ({r & ".PauseStart", "BOOL"})})
        Next
        For i As Integer = 1 To 15
            vars.Add({"MsgTexte[" & i & "]", "STRING(80)"})
        Next
        Dim sb As New Text.StringBuilder("<PlcProjectInfo><Symbols>")
        Dim offset As Integer = 0
        For Each v As String() In vars
            Dim bytes As Integer = If(v(1) = "BOOL", 1, If(v(1) = "DINT", 4, CInt(v(1).Substring(7).TrimEnd(")"c)) + 1))
            sb.Append("<Symbol><Name>GVL.productionConfig." & v(0) & "</Name><Type>" & v(1) & "</Type><IGroup>16448</IGroup><IOffset>" & offset &
                      "</IOffset><BitSize>" & bytes * 8 & "</BitSize></Symbol>")
            offset += ((bytes + 3) \ 4) * 4
        Next
        Return sb.Append("</Symbols></PlcProjectInfo>").ToString()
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
