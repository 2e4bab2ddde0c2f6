Imports System.Reflection

''' <summary>
''' The machine with its PLC in TwinCAT mode (Env.Start; GVL the default global list): the PLC stand-in on port
''' 851 holds the symbols of the shipped Maschine.tpy; the re-cut requests come from MAIN.stReCut (setting PLCStructureNameReCut).
''' </summary>
Friend Module Tc3
    Friend Sub Einrichten()
        ' A lot with one bar and its two pieces.
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(machine, "System", "prog.mdb"))
            c.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand("INSERT INTO LosNamen (LosName, LadeDatum) VALUES ('A1','2026-03-01 08:00:00');" &
                "INSERT INTO StabDaten (ID, LosName, StabNr, Laufbahn, Bezeichnung, ProfilName, Farbe, RohLaenge) VALUES (1,'A1',1,0,'Rahmen','P70','weiss',6000);" &
                "INSERT INTO TeileDaten (LosName, StabNr, TeileNr, Bezeichnung, TeileLaenge, AnGehrung, AbGehrung, Barcode, FensterNr) VALUES " &
                "('A1',1,1,'Oben',1200,45,45,'BC-A1-1',7),('A1',1,2,'Unten',1200,45,45,'BC-A1-2',7)", c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Friend Function Wert(name As String, t As Type) As Object
        Return plc.ReadSymbol(name, t, False)
    End Function

    Friend Function Formular(name As String) As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o.Name = name AndAlso o.Visible)
    End Function

    Friend Function Feld(Of T)(o As Object, name As String) As T
        Return CType(o.GetType().GetField("_" & name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o), T)
    End Function

    ''' <summary>The tray menu's header item opens 051's main screen.</summary>
    Friend Function Hauptbild() As Form
        Start()
        Dim f As New progNetMS.frmStart
        Dim menu = CType(GetType(progNetMS.frmStart).GetField("_mnuNotify", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), ContextMenuStrip)
        GetType(progNetMS.frmStart).GetMethod("mnuNotify_Opening", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {menu, New ComponentModel.CancelEventArgs})
        menu.Show(Drawing.Point.Empty)
        menu.Items(0).PerformClick()
        Assert.True(WarteAuf(Function() Formular("frmMain") IsNot Nothing))
        Return Formular("frmMain")
    End Function

    ''' <summary>Presses a function key of the main screen as the mouse does.</summary>
    Friend Sub Taste(name As String)
        Dim b = Hauptbild().Controls.Find(name, True).OfType(Of Button).First
        Dim m As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        For Each ereignis In {"OnMouseDown", "OnClick", "OnMouseUp"}
            GetType(Button).GetMethod(ereignis, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(b, {If(ereignis = "OnClick", EventArgs.Empty, m)})
        Next
    End Sub

    ''' <summary>The text of the grid's cell in the column of that data field, in the row whose column key holds wert.</summary>
    Friend Function Zelle(g As DataGridView, key As String, wert As String, feld As String) As String
        Dim k = g.Columns.Cast(Of DataGridViewColumn).FirstOrDefault(Function(c) c.DataPropertyName.ToUpper = key.ToUpper)
        Dim f = g.Columns.Cast(Of DataGridViewColumn).FirstOrDefault(Function(c) c.DataPropertyName.ToUpper = feld.ToUpper)
        Dim z = g.Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(r) k IsNot Nothing AndAlso CStr(r.Cells(k.Index).Value) = wert)
        Return If(z Is Nothing OrElse f Is Nothing, Nothing, CStr(z.Cells(f.Index).FormattedValue))
    End Function

End Module

''' <summary>The PLC jobs of the modules, from progNetMS's start in TwinCAT mode.</summary>
Public Class PlcTests

    <Fact>
    Public Sub PauseSwitchesReachBdaInThePlc()
        Schalter("/BDA", "/PAUSESTART")
        Assert.True(CBool(Wert("GVL.productionConfig.PauseStart", GetType(Boolean))))
        Schalter("/BDA", "/PAUSESTOP")
        Assert.False(CBool(Wert("GVL.productionConfig.PauseStart", GetType(Boolean))))
        Assert.True(CBool(Wert("GVL.productionConfig.PauseStop", GetType(Boolean))))
        Verstecke()
        plc.WriteSymbol("GVL.productionConfig.UserReason.Request", True, False)
        Assert.True(WarteAuf(Function() Offen("frmGetUserReason")), String.Join(", ", Gesehen))
    End Sub

    <Fact>
    Public Sub PlcReCutRequestAddsThePieceToTheReCutList()
        Schalter("/NACHF")
        plc.WriteSymbol("MAIN.stReCut.Value", "AddPieceIfVisible#A1#2", False)
        plc.WriteSymbol("MAIN.stReCut.bReq", True, False)
        ' The program answers the request by resetting bReq, after its result.
        Assert.True(WarteAuf(Function() Not CBool(Wert("MAIN.stReCut.bReq", GetType(Boolean)))))
        Assert.Equal("", CStr(Wert("MAIN.stReCut.errText", GetType(String))))
        Assert.Equal("A1", Zelle(Feld(Of DataGridView)(Formular("frmNachfertigung"), "gridNachf"), "TeileNr", "2", "LosName"))
    End Sub

    ''' <summary>With the main screen open, the PLC's request shows the shipped screen Demo, whose label shows GVL.Status.</summary>
    <Fact>
    Public Sub PlcRequestShowsTheConstructedScreenWithItsPlcLabel()
        Hauptbild()
        plc.WriteSymbol("GVL.Status", "Automatik", False)
        plc.WriteSymbol("GVL.HMIShowForm.Demo.Show", True, False)
        Assert.True(WarteAuf(Function() Formular("Demo") IsNot Nothing))
        Dim lbl = Formular("Demo").Controls.Find("1", True).Single()
        Assert.True(WarteAuf(Function() lbl.Text = "Automatik"), lbl.Text)
        Assert.Contains("Demo Version", Formular("Demo").Text)
        Assert.Equal("Demo", CStr(Wert("GVL.ActiveDynForm", GetType(String))))
        ' The request is answered: Show reset, Visible set.
        Assert.True(WarteAuf(Function() Not CBool(Wert("GVL.HMIShowForm.Demo.Show", GetType(Boolean))) AndAlso CBool(Wert("GVL.HMIShowForm.Demo.Visible", GetType(Boolean)))))
    End Sub

    ''' <summary>
    ''' F3 shows the active stations of SYSTEM\MachineStationConfig.xml; the form's timer polls a station's state from
    ''' the PLC of Maschine.tpy into new columns and tells the station that the panel has control of it.
    ''' </summary>
    <Fact>
    Public Sub StationStatusKeyShowsTheStationsWithTheirPlcState()
        Start()
        plc.WriteSymbol("GVL.P_ABL_Saege.StatusVarFromPLC.Zustand", "Automatik", False)
        Taste("btnF03")
        Dim f = Application.OpenForms.Cast(Of Form).First(Function(o) o.Name = "frmBAZStatus")
        Dim g = Feld(Of DataGridView)(f, "gridStationen")
        Dim spalte = Function(n As String) g.Columns.Cast(Of DataGridViewColumn).FirstOrDefault(Function(c) c.DataPropertyName.ToUpper = n)
        Assert.True(WarteAuf(Function() spalte("ZUSTAND") IsNot Nothing AndAlso CStr(g.Rows(0).Cells(spalte("ZUSTAND").Index).Value) = "Automatik"))
        Assert.Equal({"Saege"}, g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(spalte("BEZEICHNUNG").Index).Value)))
        Assert.Equal(1, g.Columns.Cast(Of DataGridViewColumn).Count(Function(c) c.HeaderText = "#LNo."))
        Assert.True(CBool(Wert("GVL.P_ABL_Saege.StatusVarToPLC.DBStatusVB0", GetType(Boolean))))
        f.Hide()
    End Sub

    ''' <summary>
    ''' F9's recipe list: a master from the PLC's recipe and a new recipe from it, a recipe downloaded into the
    ''' PLC, and the live value the recipe form reads beside a recipe value.
    ''' </summary>
    <Fact>
    Public Sub RecipeKeyMakesRecipesFromThePlcAndDownloadsThem()
        Taste("btnF09")
        Assert.True(WarteAuf(Function() Formular("frmRezeptList") IsNot Nothing))
        Dim liste = Formular("frmRezeptList")
        Dim rezepte = Path.Combine(machine, "Rezepte")
        plc.WriteSymbol("GVL.Rezept.Speed", CShort(5), False)
        ' Generate Master as the list's first menu (no recipe opened yet) writes the master anew from the PLC's recipe.
        Dim master = Path.Combine(rezepte, "Ref", "MasterRezept.xml")
        File.SetLastWriteTimeUtc(master, New Date(2000, 1, 1))
        Feld(Of ToolStripMenuItem)(liste, "mnuGenerateMaster").PerformClick()
        Assert.True(File.GetLastWriteTimeUtc(master).Year > 2000)
        Assert.Contains("<Speed>0</Speed>", File.ReadAllText(master))
        Eingabe = "Neu"
        Feld(Of ToolStripMenuItem)(liste, "mnuNewRezept").PerformClick()
        Assert.True(WarteAuf(Function() File.Exists(Path.Combine(rezepte, "Neu.xml"))))
        Dim g = Feld(Of DataGridView)(liste, "grid1")
        Dim spalte = g.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.DataPropertyName = "Rezept").Index
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(spalte).Value) = "A1").Cells(spalte)
        liste.GetType().GetMethod("download").Invoke(liste, Nothing)
        Assert.Equal(100S, CShort(Wert("GVL.Rezept.Speed", GetType(Short))))
        Assert.Equal(40S, CShort(Wert("GVL.Rezept.Achse.Kraft", GetType(Short))))
        ' The recipe form reads the live value of each row's VarAktuell when it draws the cell.
        Taste("btnF09")
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(spalte).Value) = "A1").Cells(spalte)
        Feld(Of ToolStripMenuItem)(liste, "mnuEdit").PerformClick()
        Assert.True(WarteAuf(Function() Formular("frmRezept") IsNot Nothing))
        Dim tv = Feld(Of TreeView)(Formular("frmRezept"), "TreeView1")
        tv.SelectedNode = tv.Nodes(0)
        plc.WriteSymbol("GVL.RezeptAktuell.Speed", CShort(77), False)
        Dim live As String = ""
        Dim rezept = GetType(projNetRezept.clsNetRezept).Assembly.GetType("projNetRezept.modNetRezept").GetField("cRezept", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Assert.Equal(0L, CType(rezept, projNetRezept.clsNetRezept).cAds.ReadFromPLC(Zelle(Feld(Of DataGridView)(Formular("frmRezept"), "grid1"), "Bezeichnung", "Speed", "VarAktuell"), live, False))
        Assert.Equal("77", live)
    End Sub
End Class
