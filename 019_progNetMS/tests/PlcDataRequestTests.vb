''' <summary>
''' The PLC asks for the machine data (GVL.GlobalDataRequest set back to False, shipped Maschine.tpy): the program writes
''' the operator (GVL.GlobalHMIUser) and the values of the machine-data list, then sets the request again.
''' </summary>
Public Class PlcDataRequestTests

    <Fact>
    Public Sub PlcDataRequestGetsTheOperatorAndTheMachineData()
        StartTests.Maschine()
        Assert.True(WarteAuf(Function() CBool(Wert("GVL.GlobalDataRequest", GetType(Boolean)))))
        plc.WriteSymbol("GVL.GlobalHMIUser", "-", False)
        plc.WriteSymbol("MAIN.Accel", -1, False)
        plc.WriteSymbol("GVL.GlobalDataRequest", False, False)
        Assert.True(WarteAuf(Function() CBool(Wert("GVL.GlobalDataRequest", GetType(Boolean)))), String.Join(" // ", Meldungen))
        Assert.Equal(ProjNetMain.modUserList.cUser.currentUser, CStr(Wert("GVL.GlobalHMIUser", GetType(String))))
        Dim accel = XDocument.Load(Path.Combine(machine, "Maschdat", "MData.xml")).Root.Element("MAIN").Element("Accel").Value
        Assert.Equal(accel, CStr(Wert("MAIN.Accel", GetType(Integer))))
    End Sub
End Class
