Public Class Scratch
    <Fact>
    Public Sub Dbg()
        Start()
        Dim got As New List(Of String)
        Dim c As New valroLix.clsCommWithPLC(appPath)
        Dim con As New valroLix.clsCommWithPLC.cAdsConnection With {.resName = "X", .connectID = 5, .plcVarNameStructBase = "MAIN.stPieceFeedback", .updateHdl = 5, .bWithVB6Comm = False}
        con.updateCallBack = New ProjNetMain.clsADS.UpdateCallback(Function(h As Integer, d As Object) As Integer
                                                                     got.Add(h & "=" & CStr(d))
                                                                     Return 1
                                                                 End Function)
        c.Add_Connection(con)
        SetPlc("MAIN.stPieceFeedback.bReq", True)
        WarteAuf(Function() got.Count > 1, 3000)
        Dim s As Object = ""
        Dim ok = c.ReadVarFromPLC("MAIN.stPieceFeedback", s, False)
        Dim ty = GetType(ProjNetMain.clsADS).Assembly.GetType("ProjNetMain.modConnBuilder")
        Dim info As String = ""
        If ty IsNot Nothing Then
            For Each f In ty.GetFields(Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
                If f.Name.ToLower.Contains("office") OrElse f.Name.ToLower.Contains("runtime") OrElse f.Name.ToLower.Contains("twincat") Then info &= f.Name & "=" & CStr(f.GetValue(Nothing)) & ";"
            Next
        End If
        Assert.True(False, String.Join(",", got) & " | read " & ok & " | " & info & " | " & String.Join(" | ", Meldungen))
    End Sub
End Class
