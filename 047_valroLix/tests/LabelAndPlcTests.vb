Imports System.Windows.Forms
Imports Xunit
Imports valroLix

Public Class LabelAndPlcTests
    ''' <summary>
    ''' The reprint form opens through clsLabelFunc's ProgId with the parts of Druckdaten; "print
    ''' this label" takes the selected part and raises the request bit of the PLC structure .RePrint.
    ''' </summary>
    <Fact>
    Public Sub ReprintListsPartsAndSendsRequestToPlc()
        Env.Start()
        ShowComObject("valroLix.clsLabelFunc", "ShowRePrintLabelMnu", "frmPrinting")
        Dim f As Form = Env.OpenForm("frmPrinting")
        Assert.NotNull(f)
        Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Ctl(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid)(f, "gridPieces")
        Assert.Equal(1, grid.RowCount)
        grid.Row = 0
        Env.WarteAuf(Function() CLng(Ctl(Of Object)(f, "aktTeileNr")) > 0)

        Click(f, "cMnuPrintThisLabel")
        Dim plc As New clsCommWithPLC(Env.appPath)
        Dim req As Object = False
        Env.WarteAuf(Function() plc.ReadVarFromPLC(".RePrint.bReq", req) AndAlso CBool(req))
        Assert.True(plc.ReadVarFromPLC(".RePrint.bReq", req))
        Assert.True(CBool(req))
        Assert.Equal(15L, CLng(Ctl(Of Object)(f, "aktTeileNr")))
    End Sub

    ''' <summary>
    ''' The label format editor opens through the same ProgId.
    ''' </summary>
    <Fact>
    Public Sub LabelFormatOpens()
        Env.Start()
        ShowComObject("valroLix.clsLabelFunc", "ShowLabelFormatMnu", "frmPrintformat")
        Assert.NotNull(Env.OpenForm("frmPrintformat"))
    End Sub

    ''' <summary>
    ''' A value goes to a PLC structure with the request handshake; a name the PLC lacks is refused.
    ''' </summary>
    <Fact>
    Public Sub WritesValueWithRequestAndRefusesUnknownName()
        Env.Start()
        Dim plc As New clsCommWithPLC(Env.appPath)
        Assert.True(plc.WriteVarToPLC(".LoadCount", 42, True))
        Dim v As Object = 0
        Assert.True(plc.ReadVarFromPLC(".LoadCount.value", v))
        Assert.Equal(42, CInt(v))
        Dim r As Object = False
        Assert.True(plc.ReadVarFromPLC(".LoadCount.bReq", r))
        Assert.True(CBool(r))
        Assert.False(plc.WriteVarToPLC(".NoSuchVar", 1, True))
    End Sub
End Class
