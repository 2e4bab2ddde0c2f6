Imports System.Reflection

''' <summary>The machine screen's label keys in TwinCAT mode: what F1 and F2 send reaches the PLC of the shipped Maschine.tpy.</summary>
Public Class LabelTests

    ''' <summary>F2 opens the label formats on the shipped format; its download writes the format into GVL.LabelFormat and raises its request.</summary>
    <Fact>
    Public Sub LabelFormatDownloadReachesThePlc()
        Taste("btnF02")
        Assert.True(WarteAuf(Function() Formular("frmPrintformat") IsNot Nothing AndAlso Feld(Of ToolStripTextBox)(Formular("frmPrintformat"), "txtFormatIdent").Text = "1"))
        Feld(Of ToolStripMenuItem)(Formular("frmPrintformat"), "mnuDownload").PerformClick()
        Assert.True(CBool(Wert("GVL.LabelFormat.bReq", GetType(Boolean))))
        Assert.Equal("Zebra", CStr(Wert("GVL.LabelFormat.Typ", GetType(String))))
        Assert.StartsWith("^XA", CStr(Wert("GVL.LabelFormat.Text", GetType(String))))
        Assert.Equal(2S, CShort(Wert("GVL.LabelFormat.iFunctionCall", GetType(Short))))
    End Sub

    ''' <summary>F1 lists the printed pieces; "print this label" sends the selected piece to GVL.RePrint and raises its request.</summary>
    <Fact>
    Public Sub ReprintSendsTheSelectedPieceToThePlc()
        Start()
        Sql("prog.mdb", "INSERT INTO Druckdaten (LosName, StabNr, TeileNr, Etikettendaten) VALUES ('L7', 1, 15, 'Etikett 15')")
        Taste("btnF01")
        Assert.True(WarteAuf(Function() Formular("frmPrinting") IsNot Nothing))
        Dim f = Formular("frmPrinting")
        Feld(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid)(f, "gridPieces").Row = 0
        Dim teil = f.GetType().GetField("aktTeileNr", BindingFlags.NonPublic Or BindingFlags.Instance)
        Assert.True(WarteAuf(Function() CLng(teil.GetValue(f)) = 15))
        Feld(Of ToolStripMenuItem)(f, "cMnuPrintThisLabel").PerformClick()
        Assert.True(CBool(Wert("GVL.RePrint.bReq", GetType(Boolean))))
        Assert.Equal("L7", CStr(Wert("GVL.RePrint.LOSNAME", GetType(String))))
        Assert.Equal(15, CInt(Wert("GVL.RePrint.TEILENR", GetType(Integer))))
    End Sub
End Class
