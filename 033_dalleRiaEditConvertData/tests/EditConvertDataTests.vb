Imports C1.Win.C1TrueDBGrid

''' <summary>The editor as 019 drives it: New, ShowDataMenu, close.</summary>
Public Class EditConvertDataTests

    Private Shared Function Feld(f As Form, name As String) As Object
        Return f.GetType().GetField("_" & name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
    End Function

    Private Shared Function Spalte(f As Form, grid As String, name As String) As String()
        Dim g = CType(Feld(f, grid), C1TrueDBGrid)
        Return Enumerable.Range(0, g.RowCount).Select(Function(r) g.Columns(name).CellText(r)).ToArray()
    End Function

    ''' <summary>
    ''' Runs a job in the editor as 019 opens it, its edit mode switched on from the menu, and closes it; neither the
    ''' editor nor its grids have shown an error box by then.
    ''' </summary>
    Private Shared Sub Bearbeiten(job As Action(Of Form))
        Env.Start()
        Meldungen.Clear()
        Dim c As New dalleRiaEditConvertData.clsABEditConvertData
        c.ShowDataMenu(True)
        Env.Warte()
        Dim f As Form = Env.OpenForm("frmEditConvertData")
        Klick(f, "mnuEditOnOff")
        Try
            job(f)
            ' The program shows its queued message boxes one after another, a grid's fault at its next paint: their time is given.
            Assert.False(Env.WarteAuf(Function() Meldungen.Any(Function(m) m.Contains("CONV") OrElse m.Contains("Unhandled exception")), 3000), String.Join(" | ", Meldungen))
        Finally
            c.close()
            Env.Warte()
        End Try
    End Sub

    Private Shared Sub Klick(f As Form, menu As String)
        CType(Feld(f, menu), ToolStripMenuItem).PerformClick()
        Env.Warte()
    End Sub

    ''' <summary>The next input box is answered with these values in its fields and OK.</summary>
    Private Shared Sub Eingabe(ParamArray werte() As String)
        Env.DialogAction = Sub(d)
                               For i = 0 To werte.Length - 1
                                   d.Controls.Find("cmbLabel" & i, True)(0).Text = werte(i)
                               Next
                               d.DialogResult = DialogResult.OK
                           End Sub
    End Sub

    Private Shared Function Zeile(sql As String) As String
        Return String.Join("|", Env.Sql("konvert.mdb", sql).Rows(0).ItemArray)
    End Function

    ''' <summary>
    ''' ShowDataMenu opens konvert.mdb with its profiles and the AV machinings of the current one, the profile's
    ''' picture (Bilder\Profile\P70.bmp) behind its machine machinings; close closes the editor.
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
        Assert.NotNull(CType(Feld(f, "gridConvertData"), C1TrueDBGrid).BackgroundImage)
        c.close()
        Env.Warte()
        Assert.Null(Env.OpenForm("frmEditConvertData"))
    End Sub

    ''' <summary>
    ''' A profile added from the editor's menu (edit mode on, its editor open in the conversion grid) is listed in the
    ''' profile grid with its AV machining, as konvert.mdb holds it; renamed after that, it is listed by its new name.
    ''' </summary>
    <Fact>
    Public Sub AddedProfileIsListed()
        Bearbeiten(
            Sub(f)
                Eingabe("P95", "gruen", "30")
                Klick(f, "cMnuProfilAddNew")
                Assert.Equal("P95|gruen", Zeile("SELECT ProfilName, Farbe FROM Konvert WHERE AVBearbNr=30"))
                Assert.Contains("P95", Spalte(f, "gridProfile", "ProfilName"))
                Assert.Equal({"30"}, Spalte(f, "gridAVBearb", "AVBearbNr"))
                Eingabe("P96", "gruen")
                Klick(f, "cMnuProfilRename")
                Assert.Equal("P96|gruen", Zeile("SELECT ProfilName, Farbe FROM Konvert WHERE AVBearbNr=30"))
                Assert.Contains("P96", Spalte(f, "gridProfile", "ProfilName"))
            End Sub)
    End Sub

    ''' <summary>
    ''' An AV machining copied (P70/weiss AV 10 to 78) and a profile copied (P70/weiss to P90/rot) keep each value in
    ''' its column.
    ''' </summary>
    <Fact>
    Public Sub CopiesKeepTheirColumns()
        Bearbeiten(
            Sub(f)
                Eingabe("78")
                Klick(f, "cMnuAVBearbCopy")
                Assert.Equal("P70|weiss|110|Entwaesserung", Zeile("SELECT ProfilName, Farbe, BearbNr, Bezeichnung FROM Konvert WHERE AVBearbNr=78"))
                Assert.Contains("78", Spalte(f, "gridAVBearb", "AVBearbNr"))
                Eingabe("P90", "rot")
                Klick(f, "cMnuProfileCopy")
                Assert.Equal("P90|rot|110|Entwaesserung", Zeile("SELECT ProfilName, Farbe, BearbNr, Bezeichnung FROM Konvert WHERE ProfilName='P90' AND AVBearbNr=10"))
                Assert.Contains("P90", Spalte(f, "gridProfile", "ProfilName"))
            End Sub)
    End Sub

    ''' <summary>An AV machining copied to another profile (P70/weiss AV 10 to P91/blau) keeps its numbers.</summary>
    <Fact>
    Public Sub AVMachiningCopiedToAProfileKeepsItsNumbers()
        Bearbeiten(
            Sub(f)
                Eingabe("P91", "blau")
                Klick(f, "cMnuAVBearbCopyToProfile")
                Assert.Equal(Zeile("SELECT BearbNr, WerkzNr FROM Konvert WHERE ProfilName='P70' AND AVBearbNr=10"),
                             Zeile("SELECT BearbNr, WerkzNr FROM Konvert WHERE ProfilName='P91' AND AVBearbNr=10"))
            End Sub)
    End Sub

    ''' <summary>A new macro name (with its AV machining) and a renamed formula are written to konvert.mdb.</summary>
    <Fact>
    Public Sub MacroAddedAndFormulaRenamed()
        Bearbeiten(
            Sub(f)
                Klick(f, "mnuMacroNameTab")
                Eingabe("BOHR", "20")
                Klick(f, "cMnuAdditionalAddMacro")
                Assert.Equal("20", Zeile("SELECT AVBearbNr FROM MacroKonverter WHERE Macro='BOHR'"))
                Klick(f, "mnuFormelTab")
                Eingabe("Mitte2", "L/2+1")
                Klick(f, "cMnuAdditionalRenFormel")
                Assert.Equal("L/2+1", Zeile("SELECT Formel FROM Formeln WHERE Formelname='Mitte2'"))
            End Sub)
    End Sub

    ''' <summary>Edit mode on, a profile clicked, a value typed in the conversion grid: it is stored.</summary>
    <Fact>
    Public Sub EditAfterProfileClickIsStored()
        Bearbeiten(
            Sub(f)
                Dim p = CType(Feld(f, "gridProfile"), C1TrueDBGrid)
                Dim r = p.GetCellDisplayRectangle(CType(p, DataGridView).Columns("ProfilName").Index, 0, False)
                For Each n In {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
                    p.GetType().GetMethod(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {GetType(MouseEventArgs)}, Nothing).Invoke(p, {New MouseEventArgs(MouseButtons.Left, 1, r.X + 5, r.Y + 5, 0)})
                Next
                Env.Warte()
                Dim g = CType(Feld(f, "gridConvertData"), C1TrueDBGrid)
                g.CurrentCell = CType(g, DataGridView)(CType(g, DataGridView).Columns("WerkzNr").Index, 0)
                g.BeginEdit(True)
                g.EditingControl.Text = "77"
                g.EndEdit()
                Env.Warte()
                Assert.Equal("77", Zeile("SELECT WerkzNr FROM Konvert WHERE ProfilName='P70' AND AVBearbNr=10"))
            End Sub)
    End Sub
End Class
