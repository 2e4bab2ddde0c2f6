''' <summary>The jobs of the MX02 feedback as 019 opens it, against the service stand-in on loopback.</summary>
Public Class WebServiceTests

    Private Shared Function Logs() As String()
        ' Each log row becomes "subitem 2: subitem 3", and the tests search that text.
        Return Ctrl(Of ListView)("lsvLogs").Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(2).Text & ": " & i.SubItems(3).Text).ToArray()
    End Function

    <Fact>
    Public Sub PieceFeedbackFromThePlcIsReportedAsItemDoneAndMarksThePieceFinished()
        Start()
        ' The count taken before the report lets the wait detect a new item, whatever earlier
        ' tests have sent.
        Dim vorher = Mx.ItemsDone.Length
        ' The value is written before bReq is raised, and it is a #-separated record: OP1, FBCODE,
        ' lot L42, piece 7.
        SetPlc("MAIN.stPieceFeedback.value", "OP1#FBCODE#L42#7")
        SetPlc("MAIN.stPieceFeedback.bReq", True)
        WarteAuf(Function() Mx.ItemsDone.Length > vorher)
        Dim item = Mx.ItemsDone.Last()
        Assert.Equal("4711-3", item.BarBarCode)
        Assert.Equal("BC-7", item.BarCode)
        ' The length of piece 7, 1234.6 mm, arrives as 123500, which is 1235 mm in hundredths, not
        ' 123460.
        Assert.Equal(123500, item.LengthHundredthMM)
        Assert.False(item.IsRemnant)
        Assert.Equal("OK", item.Status)
        ' The station number comes from the MachineNumber setting, which the endpoint test
        ' restores to 1000.
        Assert.Equal(1000, item.Station)
        ' Fertig is cast to text, so an unset value stays DBNull until the piece is marked.
        WarteAuf(Function() Sql("prog.mdb", "SELECT CAST(Fertig AS TEXT) FROM TeileDaten WHERE TeileNr = 7").Rows(0)(0) IsNot DBNull.Value)
        Assert.NotEqual(DBNull.Value, Sql("prog.mdb", "SELECT CAST(Fertig AS TEXT) FROM TeileDaten WHERE TeileNr = 7").Rows(0)(0))
        ' The PLC's request flag is taken back once the message is read.
        Assert.False(CBool(client_Read("MAIN.stPieceFeedback.bReq")))
    End Sub

    <Fact>
    Public Sub RemnantFeedbackReportsTheRestBarWithItsNewBarcodeAndLength()
        Start()
        Dim vorher = Mx.ItemsDone.Length
        ' Piece 0 followed by FB_RESTDATA, bar 2 and 850 reports the 850 mm remnant of bar 2.
        SetPlc("MAIN.stPieceFeedback.value", "OP1#FBCODE#L42#0#FB_RESTDATA#2#850")
        SetPlc("MAIN.stPieceFeedback.bReq", True)
        WarteAuf(Function() Mx.ItemsDone.Length > vorher)
        Dim item = Mx.ItemsDone.Last()
        Assert.True(item.IsRemnant)
        Assert.Equal("4711-3", item.BarBarCode)
        ' The remnant's barcode is built from the bar barcode's prefix 4711 and the length 850.
        Assert.Equal("4711-850", item.BarCode)
        Assert.Equal(85000, item.LengthHundredthMM)
    End Sub

    <Fact>
    Public Sub UnknownPieceAndBadFormatAreLoggedAndNothingIsSent()
        Start()
        Dim vorher = Mx.ItemsDone.Length
        ' Lot L99 is not in prog.mdb, so no piece matches it.
        SetPlc("MAIN.stPieceFeedback.value", "OP1#FBCODE#L99#1")
        SetPlc("MAIN.stPieceFeedback.bReq", True)
        WarteAuf(Function() Logs().Any(Function(l) l.Contains("L99") AndAlso l.Contains("No piece found")))
        ' A value without the #-separated fields is logged as a format error.
        SetPlc("MAIN.stPieceFeedback.value", "kaputt")
        SetPlc("MAIN.stPieceFeedback.bReq", True)
        WarteAuf(Function() Logs().Any(Function(l) l.Contains("Error: Format <kaputt>")))
        Assert.Contains(Logs(), Function(l) l.Contains("Error: Format <kaputt>"))
        Assert.Contains(Logs(), Function(l) l.Contains("No piece found"))
        ' Neither report reaches the service.
        Assert.Equal(vorher, Mx.ItemsDone.Length)
    End Sub

    <Fact>
    Public Sub MachineStateIsSentAsRunningModeAndShownInTheHint()
        Start()
        ' State code 1 is expected to give running mode Rest and the hint Wait, and code 0 later
        ' gives Automatic and Runs.
        SetPlc("MAIN.stMachineState.iRunningMode", CShort(1))
        SetPlc("MAIN.stMachineState.iStateCode", CShort(1))
        SetPlc("MAIN.stMachineState.sStateText", "Warte auf Material")
        SetPlc("MAIN.stMachineState.bTrig", True)
        WarteAuf(Function() Mx.RunningModeOf(1000) IsNot Nothing AndAlso Mx.RunningModeOf(1000).RunningMode = "Rest")
        Assert.Equal("Rest", Mx.RunningModeOf(1000).RunningMode)
        Assert.Equal(1, Mx.RunningModeOf(1000).DefaultCode)
        Assert.Equal("Warte auf Material", Mx.RunningModeOf(1000).DefaultLabel)
        Assert.Equal("Wait", Ctrl(Of ToolStripButton)("btnHint").Text)
        ' bTrig is set back to False before the state changes, so raising it again gives a new
        ' rising edge.
        SetPlc("MAIN.stMachineState.bTrig", False)
        SetPlc("MAIN.stMachineState.iStateCode", CShort(0))
        SetPlc("MAIN.stMachineState.bTrig", True)
        WarteAuf(Function() Mx.RunningModeOf(1000).RunningMode = "Automatic")
        Assert.Equal("Automatic", Mx.RunningModeOf(1000).RunningMode)
        Assert.Equal("Runs", Ctrl(Of ToolStripButton)("btnHint").Text)
        SetPlc("MAIN.stMachineState.bTrig", False)
    End Sub

    <Fact>
    Public Sub LoggedOutFromTheServiceTheFeedbackIsOnlyLoggedAndAfterLoginSentAgain()
        Start()
        Dim btn = Ctrl(Of ToolStripButton)("btnLogMxService")
        ' The click logs out from the service, and the caption then offers switching the feedback
        ' back on.
        btn.PerformClick()
        Assert.Equal("Switch:MX-Feedback On", btn.Text)
        Dim vorher = Mx.ItemsDone.Length
        Dim zeilen = Logs().Length
        SetPlc("MAIN.stPieceFeedback.value", "OP1#FBCODE#L42#8")
        SetPlc("MAIN.stPieceFeedback.bReq", True)
        ' While logged out, the report only appears as the newest log row, at index 0, naming lot
        ' and piece.
        WarteAuf(Function() Logs().Length > zeilen AndAlso Logs()(0).Contains("L42 / 8"))
        Assert.Contains("L42 / 8", Logs()(0))
        Assert.Equal(vorher, Mx.ItemsDone.Length)
        btn.PerformClick()
        Assert.Equal("Switch:MX-Feedback Off", btn.Text)
        ' The same piece, reported again after the login, now reaches the service.
        SetPlc("MAIN.stPieceFeedback.value", "OP1#FBCODE#L42#8")
        SetPlc("MAIN.stPieceFeedback.bReq", True)
        WarteAuf(Function() Mx.ItemsDone.Length > vorher)
        Assert.Equal("BC-8", Mx.ItemsDone.Last().BarCode)
    End Sub

    <Fact>
    Public Sub SavedSettingsSwitchToTheConfiguredEndpointAndTheStationNumber()
        Start()
        SetSetting("EndpointModus", "1")
        SetSetting("RemoteEndpointAddress", "")
        SetSetting("MachineNumber", "2000")
        ' Reloading makes the part read the rewritten file. Mode 1 then uses the configured
        ' endpoint instead of the empty address.
        cBuild.reloadSettings("WebFeedbackConfig")
        Assert.Contains(Logs(), Function(l) l.Contains("Mode:1 / EndpointConfigurationName: BasicHttpBinding_IInterfacesMachiningCenterToMx02"))
        ' Mode 1 takes the endpoint of the configuration (app.config), here the stand-in on port 8733.
        Using other As New Mx02Service.Mx02Server(8733)
            SetPlc("MAIN.stPieceFeedback.value", "OP1#FBCODE#L42#7")
            SetPlc("MAIN.stPieceFeedback.bReq", True)
            WarteAuf(Function() other.ItemsDone.Length > 0)
            Assert.Equal(2000, other.ItemsDone.Single().Station)
        End Using
        SetSetting("EndpointModus", "0")
        SetSetting("RemoteEndpointAddress", Mx.Address)
        SetSetting("MachineNumber", "1000")
        cBuild.reloadSettings("WebFeedbackConfig")
    End Sub

    <Fact>
    Public Sub RemnantWithFractionalMillimetresIsSentInHundredths()
        Start()
        ' The PLC's text is read in the current culture: the program's German one (Env's Vorbereiten sets it for the first test only).
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Dim vorher = Mx.ItemsDone.Length
        ' In de-DE the comma is the decimal separator, so 850,25 mm becomes 85025 hundredths.
        SetPlc("MAIN.stPieceFeedback.value", "OP1#FBCODE#L42#0#FB_RESTDATA#2#850,25")
        SetPlc("MAIN.stPieceFeedback.bReq", True)
        WarteAuf(Function() Mx.ItemsDone.Length > vorher)
        Assert.Equal(85025, Mx.ItemsDone.Last().LengthHundredthMM)
    End Sub

    <Fact>
    Public Sub FeedbackIsStillSentAfterMoreThanTenQueuedMessagesAreDrained()
        Start()
        ' Stopping this timer holds the queued messages back until it runs again.
        Dim tmr = Ctrl(Of Timer)("tmrWriteMsg")
        Dim vorher = Mx.ItemsDone.Length
        ' Eleven reports while the sender waits (the queue grows), ten sent, nine more, all sent, then one more.
        tmr.Stop()
        ' Eleven reports queue up while the timer is stopped, and the wait below only needs ten of
        ' them sent.
        Melde(11)
        tmr.Start()
        WarteAuf(Function() Mx.ItemsDone.Length >= vorher + 10)
        tmr.Stop()
        ' Nine more are queued with the timer stopped again, which makes 20 in all.
        Melde(9)
        tmr.Start()
        WarteAuf(Function() Mx.ItemsDone.Length >= vorher + 20)
        ' The 21st report goes out with the timer running.
        Melde(1)
        WarteAuf(Function() Mx.ItemsDone.Length >= vorher + 21)
        ' Exactly 21 items arrive, with none lost or sent twice.
        Assert.Equal(vorher + 21, Mx.ItemsDone.Length)
    End Sub

    Private Shared Sub Melde(anzahl As Integer)
        For i As Integer = 1 To anzahl
            SetPlc("MAIN.stPieceFeedback.value", "OP1#FBCODE#L42#8")
            SetPlc("MAIN.stPieceFeedback.bReq", True)
            ' Each report waits until bReq is cleared, so the next value cannot overwrite one not
            ' yet read.
            WarteAuf(Function() Not CBool(client_Read("MAIN.stPieceFeedback.bReq")))
        Next
    End Sub
End Class
