''' <summary>
''' Production as 019 starts it: a copy of the sample machine folder with a few lots in prog.mdb, the
''' re-cut structure on the PLC stand-in, the connection builder over the folder and clsNetProd.
''' Message boxes are answered (and kept) by the timer of the shared Env (023's, without its Start); DialogAction
''' answers the next modal dialog.
''' </summary>
Partial Friend Module Env
    Friend cProd As projNetProd.clsNetProd
    Private client As TwinCAT.Ads.TcAdsClient

    ' Lots: A1 not released (bar 1 P70 weiss with pieces 1, 2; bar 2 P80 without colour, piece 3),
    ' B2 released, C3 finished on 2026-02-01, D4 and E5 not released, F6 not released (for the re-order).
    Private Const Daten As String =
        "INSERT INTO LosNamen (LosName, LadeDatum) VALUES ('A1','2026-03-01 08:00:00'),('B2','2026-03-02 08:00:00'),('C3','2026-01-30 08:00:00'),('D4','2026-03-03 08:00:00'),('E5','2026-03-04 08:00:00'),('F6','2026-03-05 08:00:00');" &
        "INSERT INTO StabDaten (ID, LosName, StabNr, Laufbahn, Bezeichnung, ProfilName, Farbe, RohLaenge, Freigabe, Fertig) VALUES " &
        "(1,'A1',1,0,'Rahmen','P70','weiss',6000,NULL,NULL),(2,'A1',2,0,'Fluegel','P80',NULL,6000,NULL,NULL)," &
        "(7,'B2',1,0,'Rahmen','P70','weiss',6000,'2026-03-02 09:00:00',NULL),(3,'C3',1,0,'Rahmen','P70','weiss',6000,'2026-01-31 09:00:00','2026-02-01 10:00:00')," &
        "(4,'D4',1,0,'Rahmen','P70','weiss',6000,NULL,NULL),(5,'E5',1,0,'Rahmen','P60','grau',6000,NULL,NULL),(6,'E5',2,0,'Rahmen','P60','grau',6000,NULL,NULL)," &
        "(8,'F6',1,0,'Pfosten','P90','rot',6500,NULL,NULL);" &
        "INSERT INTO TeileDaten (LosName, StabNr, TeileNr, Bezeichnung, TeileLaenge, AnGehrung, AbGehrung, Barcode, FensterNr) VALUES " &
        "('A1',1,1,'Oben',1200,45,45,'BC-A1-1',7),('A1',1,2,'Unten',1200,45,45,'BC-A1-2',7),('A1',2,3,'Links',800,90,90,'BC-A1-3',8)," &
        "('B2',1,1,'Oben',1000,45,45,'BC-B2-1',1),('B2',1,2,'Unten',1000,45,45,'BC-B2-2',1),('C3',1,1,'Oben',900,90,90,'BC-C3-1',1)," &
        "('D4',1,1,'Oben',700,90,90,'BC-D4-1',1),('E5',1,1,'Oben',500,90,90,'BC-E5-1',1),('E5',2,2,'Unten',500,90,90,'BC-E5-2',1)," &
        "('F6',1,1,'Mitte',2000,90,90,'BC-F6-1',1),('F6',1,2,'Mitte',2100,90,90,'BC-F6-2',1);" &
        "INSERT INTO Druckdaten (LosName, StabNr, TeileNr, Etikettendaten) VALUES ('D4',1,1,'Etikett D4');"

    Friend Function Start() As projNetProd.clsNetProd
        ZeitgeberHier()
        If cProd Is Nothing Then
            Kopie()
            Sql("prog.mdb", Daten)
            ' The re-cut requests come from MAIN.stReCut of the PLC (machine/'s setting PLCStructureNameReCut); the PLC
            ' stand-in runs the symbols on 801, the port of a machine without TwinCAT 3.
            TwinCAT.Ads.PlcRuntime.LoadTpy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "recut.tpy"), "", 801)
            TwinCAT.Ads.PlcRuntime.SetState("", 801, TwinCAT.Ads.AdsState.Run)
            client = New TwinCAT.Ads.TcAdsClient()
            client.Connect(801)
            cBuild = New ProjNetMain.clsConnBuilder(appPath, "")
            ' Without TwinCAT found the builder takes the office version (no PLC); 051 finds it only by
            ' creating COM objects, which Mono cannot. The machine is switched to PLC mode instead.
            cBuild.setOfficeVers = False
            cProd = New projNetProd.clsNetProd
        End If
        Return cProd
    End Function

    Friend Function Plc(name As String, t As Type) As Object
        Return client.ReadSymbol("MAIN.stReCut." & name, t, False)
    End Function

    Friend Sub SetPlc(name As String, value As Object)
        client.WriteSymbol("MAIN.stReCut." & name, value, False)
    End Sub

    ''' <summary>Makes the grid row holding value in column the current row.</summary>
    Friend Sub Waehle(grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, column As String, value As String)
        ' 051's clsGridRes hides every column of a grid layout it makes new (VisibleUserRights 4096, the
        ' language test takes neutral columns for foreign ones); a current cell needs a shown column.
        For Each c As DataGridViewColumn In CType(grid, DataGridView).Columns
            c.Visible = True
        Next
        For r As Integer = 0 To grid.Rows.Count - 1
            If Convert.ToString(grid(r, column)) = value Then
                grid.Row = r
                Return
            End If
        Next
        Throw New Exception(value & " not in " & column)
    End Sub
End Module
