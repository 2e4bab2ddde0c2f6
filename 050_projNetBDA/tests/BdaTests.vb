Imports projNetBDA.modBDA

''' <summary>The jobs of clsNetBDA as 029 and 019 reach them, on the test machine folder.</summary>
Public Class BdaTests

    Private Shared Sub Meldung(tag As String, zeit As String, id As Integer, text As String)
        Sql("ProductionLog.mdb", "INSERT INTO ProductionLog (MsgDate, MsgTime, Machine, Area, UserName, ShiftNo, LogType, MsgType, MsgId, MsgText, Duration) " &
            "VALUES ('" & tag & " 00:00:00', '1899-12-30 " & zeit & "', 'Machine1', 'A1', 'Operator', 1, 'PLCMsg', '1', " & id & ", '" & text & "', 60)")
    End Sub

    Private Shared Sub WarteAuf(bedingung As Func(Of Boolean), Optional ms As Integer = 15000)
        Dim ende As Date = Now.AddMilliseconds(ms)
        While Not bedingung() AndAlso Now < ende
            Warte(100)
        End While
    End Sub

    <Fact>
    Public Sub DailyViewShowsTheMessagesOfTheChosenDayAndStepsToTheNextLoggedDay()
        Dim bda = Start()
        Meldung("2026-11-02", "08:00:00", 5, "Tuer offen")
        Meldung("2026-11-05", "09:00:00", 6, "Not-Aus")
        Meldung("2026-11-05", "10:00:00", 7, "Luftdruck")
        bda.showBDA()
        Dim f = fBDA
        f.dtDate.Value = New Date(2026, 11, 2)
        WarteAuf(Function() f.gMeld.RowCount = 1)
        Assert.Equal(1, f.gMeld.RowCount)
        f.mnuPlusDate.PerformClick()
        Assert.Equal(New Date(2026, 11, 5), f.dtDate.Value.Date)
        WarteAuf(Function() f.gMeld.RowCount = 2)
        Assert.Equal(2, f.gMeld.RowCount)
        f.mnuMinusDate.PerformClick()
        Assert.Equal(New Date(2026, 11, 2), f.dtDate.Value.Date)
    End Sub

End Class
