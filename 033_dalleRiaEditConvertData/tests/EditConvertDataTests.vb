Imports C1.Win.C1TrueDBGrid

''' <summary>The editor as 019 drives it: New, ShowDataMenu, close.</summary>
Public Class EditConvertDataTests

    Private Shared Function Spalte(f As Form, grid As String, name As String) As String()
        Dim g = CType(f.GetType().GetField("_" & grid, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), C1TrueDBGrid)
        Return Enumerable.Range(0, g.RowCount).Select(Function(r) g.Columns(name).CellText(r)).ToArray()
    End Function

    ''' <summary>
    ''' ShowDataMenu opens konvert.mdb with its profiles and the AV machinings of the current one; close
    ''' closes the editor.
    ''' </summary>
    <Fact>
    Public Sub ShowDataMenuListsProfilesAndCloseHides()
        Env.Start()
        Dim c As New dalleRiaEditConvertData.clsABEditConvertData
        c.ShowDataMenu(False)
        Env.Warte()
        Dim f As Form = Env.OpenForm("frmEditConvertData")
        Assert.NotNull(f)
        Assert.Equal({"P70", "P80"}, Spalte(f, "gridProfile", "ProfilName").Take(2).ToArray())
        Assert.Contains("10", Spalte(f, "gridAVBearb", "AVBearbNr"))
        c.close()
        Env.Warte()
        Assert.Null(Env.OpenForm("frmEditConvertData"))
    End Sub
End Class
