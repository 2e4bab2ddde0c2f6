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

    ''' <summary>
    ''' The editor opens without error boxes; a profile added from its menu (edit mode on) is listed in the profile
    ''' grid, as konvert.mdb holds it.
    ''' </summary>
    <Fact>
    Public Sub AddedProfileIsListed()
        Env.Start()
        Meldungen.Clear()
        Dim c As New dalleRiaEditConvertData.clsABEditConvertData
        c.ShowDataMenu(True)
        Env.Warte()
        Dim f As Form = Env.OpenForm("frmEditConvertData")
        ' The program shows its queued message boxes one after another: their time is given.
        Assert.False(Env.WarteAuf(Function() Meldungen.Any(Function(m) m.Contains("CONV")), 3000), String.Join(" | ", Meldungen))
        Dim menu = Function(name As String) CType(f.GetType().GetField("_" & name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), ToolStripMenuItem)
        menu("mnuEditOnOff").PerformClick()
        Env.DialogAction = Sub(d)
                               CType(d, valroLix.MyDataInputBox).cmbLabel0.Text = "P99"
                               CType(d, valroLix.MyDataInputBox).cmbLabel2.Text = "10"
                               d.DialogResult = DialogResult.OK
                           End Sub
        menu("cMnuProfilAddNew").PerformClick()
        Assert.Equal(1, Env.Sql("konvert.mdb", "SELECT COUNT(*) FROM Konvert WHERE ProfilName='P99'").Rows(0)(0))
        Assert.True(Env.WarteAuf(Function() Spalte(f, "gridProfile", "ProfilName").Contains("P99")), String.Join(",", Spalte(f, "gridProfile", "ProfilName")))
        c.close()
        Env.Warte()
    End Sub
End Class
