Imports C1.Win.C1TrueDBGrid

''' <summary>
''' The part as the program joins it: the setting EarlyInit2Class makes the connection builder create
''' projShowKonvertData.clsUserForm at start, which registers KonvertData~showKonvertData.
''' </summary>
Public Class KonvertDataTests

    Private Shared Function Show() As Form
        Env.Start()
        Call New ProjNetMain.clsAppData("Test").handleFkt("KonvertData~showKonvertData")
        Env.Warte()
        Dim f As Form = Env.OpenForm("frmKonvertData")
        Assert.NotNull(f)
        Return f
    End Function

    Private Shared Function Feld(Of T)(f As Form, name As String) As T
        Return CType(f.GetType().GetField("_" & name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), T)
    End Function

    Private Shared Function Spalte(g As C1TrueDBGrid, name As String) As String()
        Return Enumerable.Range(0, g.RowCount).Select(Function(r) g.Columns(name).CellText(r)).ToArray()
    End Function

    ''' <summary>The profile list holds each profile and colour once; the conversion rows shown are the active ones.</summary>
    <Fact>
    Public Sub ProfileListAndActiveConversionRows()
        Dim f As Form = Show()
        Assert.Equal({"P70", "P80"}, Spalte(Feld(Of C1TrueDBGrid)(f, "gridL"), "ProfilName").Take(2).ToArray())
        Assert.Equal({"110", "120"}, Spalte(Feld(Of C1TrueDBGrid)(f, "grid"), "BearbNr").Take(2).ToArray())
        Assert.DoesNotContain("210", Spalte(Feld(Of C1TrueDBGrid)(f, "grid"), "BearbNr"))
    End Sub

    ''' <summary>
    ''' A new profile line takes profile, colour and description from three input dialogs and lands in
    ''' konvert.mdb; a pair that exists already is refused.
    ''' </summary>
    <Fact>
    Public Sub InsertProfileLineAsksThreeTimes()
        Dim f As Form = Show()
        Dim antworten As New Queue(Of String)({"P90", "rot", "Neu"})
        Dim antworte As Action(Of Form) = Nothing
        antworte = Sub(d As Form)
                       Dim m = CType(d, ProjNetMain.frmInputModal)
                       m.txtInput1.Text = antworten.Dequeue()
                       If antworten.Count > 0 Then Env.DialogAction = antworte
                       m.OK = True
                       m.DialogResult = DialogResult.OK
                   End Sub
        Env.DialogAction = antworte
        Feld(Of ToolStripMenuItem)(f, "mnuPopUpInsertLineGridL").PerformClick()
        Env.Warte()
        Assert.Empty(antworten)
        Assert.Contains("P90", Spalte(Feld(Of C1TrueDBGrid)(f, "gridL"), "ProfilName"))
        Assert.Equal(1, Anzahl("ProfilName='P90' AND Farbe='rot' AND Bezeichnung='Neu'"))

        antworten = New Queue(Of String)({"P90", "rot", "Doppelt"})
        Env.DialogAction = antworte
        Feld(Of ToolStripMenuItem)(f, "mnuPopUpInsertLineGridL").PerformClick()
        Env.Warte()
        Assert.Equal(1, Anzahl("ProfilName='P90' AND Farbe='rot'"))
    End Sub

    ''' <summary>A profile with an apostrophe in its name, picked in the list, shows its own conversion rows only.</summary>
    <Fact>
    Public Sub ProfileWithApostropheShowsItsRowsOnly()
        Env.Start()
        Env.Sql("konvert.mdb", "INSERT INTO Konvert (ProfilName, Farbe, BearbNr, Aktiv) VALUES ('Q''70', 'rot', 310, 1)")
        Dim f As Form = Show()
        Dim gl As DataGridView = Feld(Of C1TrueDBGrid)(f, "gridL")
        Dim spalteL As Integer = gl.Columns.Cast(Of DataGridViewColumn)().First(Function(c) c.DataPropertyName = "ProfilName").Index
        gl.CurrentCell = gl(spalteL, Array.IndexOf(Spalte(gl, "ProfilName"), "Q'70"))
        Env.Warte()
        Dim bearbNr As String() = Spalte(Feld(Of C1TrueDBGrid)(f, "grid"), "BearbNr")
        gl.CurrentCell = gl(spalteL, 0)
        Assert.Contains("310", bearbNr)
        Assert.DoesNotContain("110", bearbNr)
    End Sub

    ''' <summary>A formula renamed in its grid is stored under the new name.</summary>
    <Fact>
    Public Sub RenamedFormulaIsStored()
        Feld(Of ToolStripMenuItem)(Show(), "mnuFormeln").PerformClick()
        Env.Warte()
        Dim g As DataGridView = Feld(Of C1TrueDBGrid)(Env.OpenForm("frmKonvertFormeln"), "grid")
        g.CurrentCell = g(g.Columns.Cast(Of DataGridViewColumn)().First(Function(c) c.DataPropertyName = "Formelname").Index, 0)
        Assert.True(g.BeginEdit(True))
        g.EditingControl.Text = "Halb"
        g.NotifyCurrentCellDirty(True)
        g.EndEdit()
        Env.Warte()
        Assert.Equal(1, Env.Sql("konvert.mdb", "SELECT * FROM Formeln WHERE Formelname='Halb' AND Formel='L/2'").Rows.Count)
    End Sub

    Private Shared Function Anzahl(where As String) As Long
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(Env.appPath, "System", "konvert.mdb"))
            c.Open()
            Return CLng(New Mono.Data.Sqlite.SqliteCommand("SELECT COUNT(*) FROM Konvert WHERE " & where, c).ExecuteScalar())
        End Using
    End Function
End Class
