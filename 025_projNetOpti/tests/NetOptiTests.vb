''' <summary>
''' The cut-length optimisation through clsOpti.doOptimize, as a caller hands it its settings and a bar.
''' </summary>
Public Class NetOptiTests
    ''' <summary>The caller has not confirmed a registration: the optimiser refuses before any database.</summary>
    <Fact>
    Public Sub DoOptimizeRefusesWithoutRegistration()
        Dim conf As New projNetOpti.clsNetOpti.struct_config With {.regOk = False, .profilPath = "/nonexistent/Profile.mdb", .flagNoMsg = True}
        Dim prod As New projNetOpti.clsNetOpti.struct_prodDat With {.rohLaenge = 6000, .losName = "L1", .profilName = "P1"}
        Assert.Equal("Error: Registration not found!", New projNetOpti.clsOpti().doOptimize(conf, prod))
    End Sub
End Class
