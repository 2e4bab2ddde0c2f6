Public Class Dbg
    <Fact>
    Public Sub D()
        Dim bda = Start()
        Dim s = "mv=" & bda.MachineVersion & " cads=" & (projNetBDA.modBDA.cADS IsNot Nothing) & " app=" & projNetBDA.modBDA.appPath & " flagBDA=" & projNetBDA.modBDA.flagBDA & " machine=" & projNetBDA.modBDA.BDAMachine
        Try
            projNetBDA.modBDA.cADS.WriteToPLC(".productionConfig.machine", "X", True)
        Catch ex As Exception
            s &= ex.ToString
        End Try
        s &= " after=" & CStr(Plc("machine", GetType(String))) & " msgs=" & String.Join("|", Meldungen)
        Throw New Exception(s)
    End Sub
End Class
