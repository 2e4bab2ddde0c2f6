' Exercises AdsConnection against a PLC runtime whose symbols come from a .tpy file that each test
' writes to the temp folder. PlcRuntime.LoadTpy registers those symbols for the port that both a
' raw TcAdsClient and the AdsConnection use. The raw client seeds or checks values independently
' of AdsConnection, so each test compares what AdsConnection wrote or read with what the PLC
' actually holds. WriteToPLC and ReadFromPLC are expected to give 0 on success and 1 for an
' unknown symbol.
Imports projADS
Imports TwinCAT.Ads

Public Class AdsConnectionTests
    <Fact>
    Public Sub WriteToPLC_ThenReadFromPLC_RoundTrips()
        ' The PLC's variable, as its .tpy declares it.
        Dim tpy = IO.Path.Combine(IO.Path.GetTempPath(), "projADS.Tests.tpy")
        IO.File.WriteAllText(tpy, "<PlcProjectInfo><Symbols><Symbol><Name>MAIN.nBar</Name><Type>INT</Type><IGroup>16448</IGroup><IOffset>0</IOffset><BitSize>16</BitSize></Symbol></Symbols></PlcProjectInfo>")
        ' Loading comes before both connections, so MAIN.nBar is known when either client asks for
        ' it by name.
        PlcRuntime.LoadTpy(tpy, "", 851)
        Dim plc As New TcAdsClient()
        plc.Connect(851)
        ' Seeding 7 first means the later read of 12 can only come from AdsConnection's own write.
        plc.WriteSymbol("MAIN.nBar", 7S, False)
        Dim ads As New AdsConnection("", -1, "", 851, "test")
        Try
            Dim val As Short = 0
            Assert.Equal(0L, ads.WriteToPLC("MAIN.nBar", 12S, True))
            Assert.Equal(0L, ads.ReadFromPLC("MAIN.nBar", val, True))
            Assert.Equal(12S, val)
            ' An unknown symbol is no success.
            Assert.Equal(1L, ads.ReadFromPLC("MAIN.nMissing", val, True))
        Finally
            ' Closing in the Finally releases the connection even when an assertion fails; the raw
            ' client is disposed after it.
            ads.close()
            plc.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub PlcInRunOnlyAfterTheStart_IsReached()
        ' The connection is made while the PLC is still stopped.
        Dim tpy = IO.Path.Combine(IO.Path.GetTempPath(), "projADS.Tests.tpy")
        IO.File.WriteAllText(tpy, "<PlcProjectInfo><Symbols><Symbol><Name>MAIN.nBar</Name><Type>INT</Type><IGroup>16448</IGroup><IOffset>0</IOffset><BitSize>16</BitSize></Symbol></Symbols></PlcProjectInfo>")
        PlcRuntime.LoadTpy(tpy, "", 851)
        ' The PLC is stopped before the AdsConnection is built, so the connection starts against a
        ' PLC that is not in Run.
        PlcRuntime.SetState("", 851, AdsState.Stop)
        Dim ads As New AdsConnection("", -1, "", 851, "test")
        Try
            PlcRuntime.SetState("", 851, AdsState.Run)
            Dim val As Short = 0
            Dim until As Date = Now.AddSeconds(10)
            ' Polls for up to 10 seconds; DoEvents pumps pending messages on this thread between
            ' reads.
            While ads.ReadFromPLC("MAIN.nBar", val, True) <> 0 AndAlso Now < until
                System.Windows.Forms.Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            ' A final read outside the loop fails the test if the 10 seconds ran out.
            Assert.Equal(0L, ads.ReadFromPLC("MAIN.nBar", val, True))
        Finally
            ads.close()
            ' Run is restored even on failure, so later tests do not meet a stopped runtime.
            PlcRuntime.SetState("", 851, AdsState.Run)
        End Try
    End Sub

    <Fact>
    Public Sub WriteToPLC_SignedByteAndEightByteBigType_AreWritten()
        ' A SINT of the PLC takes a negative value, an LTIME (a big type of 8 bytes) an integer.
        Dim tpy = IO.Path.Combine(IO.Path.GetTempPath(), "projADS.Tests.sint.tpy")
        ' One .tpy with two symbols: a SINT of 8 bits at offset 2 and an LTIME of 64 bits at
        ' offset 8.
        IO.File.WriteAllText(tpy, "<PlcProjectInfo><Symbols><Symbol><Name>MAIN.nTemp</Name><Type>SINT</Type><IGroup>16448</IGroup><IOffset>2</IOffset><BitSize>8</BitSize></Symbol><Symbol><Name>MAIN.tRun</Name><Type>LTIME</Type><IGroup>16448</IGroup><IOffset>8</IOffset><BitSize>64</BitSize></Symbol></Symbols></PlcProjectInfo>")
        PlcRuntime.LoadTpy(tpy, "", 851)
        Dim plc As New TcAdsClient()
        plc.Connect(851)
        Dim ads As New AdsConnection("", -1, "", 851, "test")
        Try
            ' -5 is an Integer literal, so WriteToPLC has to fit it to the symbol's one-byte type;
            ' the raw read as SByte checks the stored byte.
            Assert.Equal(0L, ads.WriteToPLC("MAIN.nTemp", -5, True))
            Assert.Equal(CSByte(-5), plc.ReadSymbol("MAIN.nTemp", GetType(SByte), False))
            Dim typName As String = "", size As Integer
            ' getSymbol hands the type name and size back through its arguments; SByte is the .NET
            ' name expected for a SINT.
            ads.getSymbol("MAIN.nTemp", typName, size)
            Assert.Equal("SByte", typName)
            ' 5000 is again an Integer, written into the 8-byte LTIME and read back as Long.
            Assert.Equal(0L, ads.WriteToPLC("MAIN.tRun", 5000, True))
            Assert.Equal(5000L, plc.ReadSymbol("MAIN.tRun", GetType(Long), False))
        Finally
            ads.close()
            plc.Dispose()
        End Try
    End Sub
End Class
