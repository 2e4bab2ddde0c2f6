''' <summary>The jobs of clsNetBDA as 029 and 019 reach them, on the test machine folder.</summary>
Public Class BdaTests

    <Fact>
    Public Sub StartWritesTheBdaConfigurationToThePlcAndPauseSwitches()
        Dim bda = Start()
        Assert.Equal("Machine1", Plc("machine", GetType(String)))
        Assert.True(CBool(Plc("bLogOnOff", GetType(Boolean))))
        Assert.True(CBool(Plc("ApplicationStart", GetType(Boolean))))
        Assert.EndsWith("ProductionLog", CStr(Plc("xmlpath", GetType(String))))
        bda.PauseStart()
        Assert.True(CBool(Plc("PauseStart", GetType(Boolean))))
        Assert.False(CBool(Plc("PauseStop", GetType(Boolean))))
        bda.PauseStop()
        Assert.False(CBool(Plc("PauseStart", GetType(Boolean))))
        Assert.True(CBool(Plc("PauseStop", GetType(Boolean))))
    End Sub

    <Fact>
    Public Sub PlcRequestShowsTheStopReasonsAndTheChosenReasonGoesBack()
        Start()
        SetPlc("UserReason.Response", False)
        SetPlc("UserReason.Request", True)
        Warte(1500)
        Dim f = projNetBDA.modBDA.fgetUserReason
        Assert.True(f.Visible)
        Assert.False(CBool(Plc("UserReason.Request", GetType(Boolean))))
        Dim r = f.grid.GetCellDisplayRectangle(0, 0, False)
        f.grid_MouseDown(f.grid, New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + 2, 0))
        Assert.True(CBool(Plc("UserReason.Response", GetType(Boolean))))
        Assert.Equal(10, CInt(Plc("UserReason.MsgID", GetType(Integer))))
        Assert.StartsWith("Pause", CStr(Plc("UserReason.MsgText", GetType(String))))
        Assert.False(f.Visible)
    End Sub

End Class
