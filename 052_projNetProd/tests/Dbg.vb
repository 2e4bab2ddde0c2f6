Public Class Dbg
    <Fact>
    Public Sub Dump()
        Dim sb As New Text.StringBuilder
        Try
            Dim p = Start()
            p.showNachf()
            sb.AppendLine("plcRecut=" & projNetProd.modNetProd.plcRecut & " visible=" & projNetProd.modNetProd.fNachf.Visible)
            SetPlc("Value", "AddPieceIfVisible#A1#2")
            SetPlc("bReq", True)
            Warte(1500)
            sb.AppendLine("bReq=" & Plc("bReq", GetType(Boolean)).ToString & " err=" & Plc("errNumber", GetType(Integer)).ToString & " " & Plc("errText", GetType(String)).ToString)
            Dim mt = GetType(ProjNetMain.clsAppData).Assembly.GetType("ProjNetMain.modConnBuilder")
            For Each fi In mt.GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
                If fi.Name.ToLower.Contains("office") Or fi.Name.ToLower.Contains("twincat") Or fi.Name.ToLower.Contains("plcruntime") Then sb.AppendLine(" M " & fi.Name & "=" & Convert.ToString(fi.GetValue(Nothing)))
            Next
            sb.AppendLine(File.ReadAllText(Path.Combine(appPath, "System", "ProjectSettings.xse")))
            sb.AppendLine("HOME=" & Environment.GetEnvironmentVariable("HOME"))
            Dim a = projNetProd.modNetProd.cAds
            For Each fi In a.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                sb.AppendLine("  " & fi.Name & "=" & Convert.ToString(fi.GetValue(a)))
            Next
            For Each pi In a.GetType().GetProperties(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                Try : If pi.GetIndexParameters().Length = 0 Then sb.AppendLine("  P " & pi.Name & "=" & Convert.ToString(pi.GetValue(a)))
                Catch : End Try
            Next
            sb.AppendLine("direct=" & projNetProd.modNetProd.callBackReCut(1, True))
            sb.AppendLine("bReq=" & Plc("bReq", GetType(Boolean)).ToString & " err=" & Plc("errNumber", GetType(Integer)).ToString & " " & Plc("errText", GetType(String)).ToString)
        Catch ex As Exception
            sb.AppendLine(ex.ToString)
        End Try
        File.WriteAllText("/tmp/prod.log", sb.ToString)
    End Sub
End Class
