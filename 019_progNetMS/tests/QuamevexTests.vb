''' <summary>
''' QUAMEVEX from the PLC, in TwinCAT mode on the shipped Maschine.tpy: 001, which the start creates (EarlyInit3Class),
''' answers the PLC's part request (MAIN.QuamevexTeil) with the part asked for by its barcode and the profile of its bar.
''' </summary>
Public Class QuamevexTests

    <Fact>
    Public Sub PlcPartRequestIsAnsweredWithThePart()
        Start()
        ' A released bar of the shipped profile S50 with its part.
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(machine, "System", "prog.mdb"))
            c.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand("INSERT INTO LosNamen (LosName, LadeDatum) VALUES ('Q1','2026-03-01 08:00:00');" &
                "INSERT INTO StabDaten (ID, LosName, StabNr, Laufbahn, ProfilName, Farbe, RohLaenge, Freigabe) VALUES (90,'Q1',1,0,'S50','weiss',6000,'2026-03-01 09:00:00');" &
                "INSERT INTO TeileDaten (LosName, StabNr, TeileNr, Bezeichnung, TeileLaenge, AnGehrung, AbGehrung, Barcode) VALUES ('Q1',1,4,'Oben',1500,90,90,'BC-Q1-4')", c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        plc.WriteSymbol("MAIN.QuamevexTeil.Barcode", "BC-Q1-4", False)
        plc.WriteSymbol("MAIN.QuamevexTeil.Stablaenge", 6000.0, False)
        plc.WriteSymbol("MAIN.QuamevexTeil.Trigger", True, False)
        Assert.True(WarteAuf(Function() Not CBool(Wert("MAIN.QuamevexTeil.Trigger", GetType(Boolean)))))
        Assert.Equal("", CStr(Wert("MAIN.QuamevexTeil.FehlerS", GetType(String))))
        Assert.Equal(4, CInt(Wert("MAIN.QuamevexTeil.TD_TeileNr", GetType(Integer))))
        Assert.Equal("S50", CStr(Wert("MAIN.QuamevexTeil.P.P_Kopf.P_Name", GetType(String))))
    End Sub
End Class
