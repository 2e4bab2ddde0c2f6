' Checks the exchange between BDA and the PLC block GVL.productionConfig, reading and writing its
' symbols through Env's ADS client on port 851. A test raises a PLC request by setting the block's
' Request flag and waits for BDA to react. It then reads back the Response, message text and ID
' that BDA writes. All tests share the instance that Start builds once.
Imports projNetBDA.modBDA

''' <summary>The jobs BDA does with the machine's PLC (the stand-in on port 851), in PLC mode.</summary>
Public Class PlcTests

    ''' <summary>
    ''' Polls every 100 ms until the condition holds or ms milliseconds pass. A timeout is left to
    ''' the following Assert.
    ''' </summary>
    Private Shared Sub WarteAuf(bedingung As Func(Of Boolean), Optional ms As Integer = 30000)
        Dim ende As Date = Now.AddMilliseconds(ms)
        While Not bedingung() AndAlso Now < ende
            Warte(100)
        End While
    End Sub

    <Fact>
    Public Sub StartWritesTheBdaConfigurationToThePlc()
        Start()
        ' Start writes these values into the PLC block: the machine name, the log path appPath &
        ' "\ProductionLog", the logging switch, the start flag and the first message text.
        Assert.Equal("Machine1", PlcWert("machine", GetType(String)))
        Assert.Equal(appPath & "\ProductionLog", PlcWert("xmlpath", GetType(String)))
        Assert.True(CBool(PlcWert("bLogOnOff", GetType(Boolean))))
        Assert.True(CBool(PlcWert("ApplicationStart", GetType(Boolean))))
        Assert.Equal("Stopped Production", PlcWert("MsgTexte[1]", GetType(String)))
    End Sub

    <Theory>
    <InlineData("UserReason")>
    <InlineData("SystemReason")>
    Public Sub PlcRequestOpensTheReasonDialogAndTheChosenTileIsWrittenBack(block As String)
        Start()
        Dim f As Form = If(block = "UserReason", CType(fgetUserReason, Form), fgetSystemReason)
        Dim grid = If(block = "UserReason", fgetUserReason.grid, fgetSystemReason.grid)
        f.Hide()
        ' Response is cleared first, so that a true value later can only come from the dialog's
        ' answer.
        plc.WriteSymbol("GVL.productionConfig." & block & ".Response", False, False)
        plc.WriteSymbol("GVL.productionConfig." & block & ".Request", True, False)
        WarteAuf(Function() f.Visible)
        Assert.True(f.Visible)
        ' BDA resets Request once it has opened the dialog.
        Assert.False(CBool(PlcWert(block & ".Request", GetType(Boolean))))
        ' Clicks a tile by calling the grid's protected OnMouseDown through reflection, 5 px
        ' inside the cell at row 0 of column col.
        Dim tippe = Sub(col As Integer)
                        Dim zelle = grid.GetCellDisplayRectangle(col, 0, False)
                        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid,
                            {New MouseEventArgs(MouseButtons.Left, 1, zelle.X + 5, zelle.Y + 5, 0)})
                    End Sub
        Dim tile = grid(0, 0).ToString()
        tippe(0)
        Assert.False(f.Visible)
        Assert.True(CBool(PlcWert(block & ".Response", GetType(Boolean))))
        ' A tile's text holds its parts separated by "#", and the PLC receives them joined with ":
        ' ". For example, "a#b" becomes "a: b".
        Assert.Equal(tile.Split("#"c)(0) & ": " & tile.Split("#"c)(1), PlcWert(block & ".MsgText", GetType(String)))

        ' That reason is active at the controller; another tile whose overwrite the operator cancels sends it again,
        ' with the ID of a text that brings none (99), not with the other tile's.
        plc.WriteSymbol("GVL.productionConfig.ReasonFaultText", PlcWert(block & ".MsgText", GetType(String)), False)
        plc.WriteSymbol("GVL.productionConfig." & block & ".Request", True, False)
        WarteAuf(Function() f.Visible)
        Env.DialogAction = Sub(d) CType(d.Controls.Find("btnCancel", True)(0), Button).PerformClick()
        tippe(1)
        Assert.Equal(tile.Split("#"c)(0) & ": " & tile.Split("#"c)(1), PlcWert(block & ".MsgText", GetType(String)))
        Assert.Equal(99, CInt(PlcWert(block & ".MsgID", GetType(Integer))))
    End Sub

    <Theory>
    <InlineData("UserReason")>
    <InlineData("SystemReason")>
    Public Sub EndKeyOfTheReasonDialogAnswersThePlcRequest(block As String)
        Start()
        Dim f As Form = If(block = "UserReason", CType(fgetUserReason, Form), fgetSystemReason)
        f.Hide()
        plc.WriteSymbol("GVL.productionConfig." & block & ".Response", False, False)
        plc.WriteSymbol("GVL.productionConfig." & block & ".Request", True, False)
        WarteAuf(Function() f.Visible)
        ' F12 "Ende", as clsFormRes hands it on when the key is released.
        Dim e As New ProjNetMain.clsFormRes.evUserFktArgs With {.fktName = "BDA-" & block, .subFktName = "Ende", .buttonUp = True}
        ' The handler is private, so it is invoked by reflection with the event arguments that
        ' clsFormRes would pass.
        f.GetType().GetMethod("Fres_evUserFkt", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {e})
        Assert.False(f.Visible)
        Assert.True(CBool(PlcWert(block & ".Response", GetType(Boolean))))
    End Sub

    <Fact>
    Public Sub MaintenanceRequestedByTheProdStatServerIsShownOnTheNextRefresh()
        Start()
        ' Tool 9000, treatment 2, stands at counter 30 of a maximum of 25, and this is the pair
        ' that the RunOnce value names.
        Sql("ProductionLog.mdb", "INSERT INTO ToolReady (Machine, Area, ToolNo, ToolDescription, TreatmentNo, TreatmentDescription, TreatmentCounter, MaxTreatmentCounter, TreatmentTime, MaxTreatmentTime, Visible) " &
            "VALUES ('Machine1', 'A1', 9000, 'Fraeser', 2, 'Schleifen', 30, 25, 0, 0, -1)")
        ' The request "<source>-<tool>-<treatment>" that the production statistics server leaves in the registry.
        Dim key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Beckhoff\TWinCat-Application\ProdStat-Server")
        key.SetValue("RunOnce", "Server-9000-2")
        key.Close()
        Meldungen.Clear()
        ' A 200 ms refresh interval brings the next refresh within the wait.
        fRefresh.tmrRefresh.Interval = 200
        WarteAuf(Function() Meldungen.Any(Function(m) m.Contains("9000")))
        Assert.Contains(Meldungen, Function(m) m.Contains("9000") AndAlso m.Contains("Fraeser"))
        ' The RunOnce value must be empty afterwards, so the request is consumed.
        Assert.Equal("", modRegistry.readOptionRegistry("ProdStat-Server", "RunOnce"))
    End Sub

    <Fact>
    Public Sub PauseStartAndStopReachThePlc()
        Dim bda = Start()
        ' PauseStart and PauseStop each set their own flag and clear the other one.
        bda.PauseStart()
        Assert.True(CBool(PlcWert("PauseStart", GetType(Boolean))))
        Assert.False(CBool(PlcWert("PauseStop", GetType(Boolean))))
        bda.PauseStop()
        Assert.False(CBool(PlcWert("PauseStart", GetType(Boolean))))
        Assert.True(CBool(PlcWert("PauseStop", GetType(Boolean))))
    End Sub

End Class
