Public Class ZzTmp
    <Fact>
    Public Sub Dump()
        Start()
        Warte(2000)
        File.AppendAllLines("/tmp/bda_meld2.txt", Meldungen.Distinct())
    End Sub
End Class
