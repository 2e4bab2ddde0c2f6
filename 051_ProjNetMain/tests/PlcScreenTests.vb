Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports ProjNetMain
Imports Xunit.Abstractions

' The PLC screens load the manual functions into the running program's areas: they run last.
<Assembly: TestCollectionOrderer("ProjNetMain.Tests.PlcScreensLast", "ProjNetMain.Tests")>

''' <summary>ProjNetMain's PLC screens as the running program opens them, in PLC mode on the stand-in.</summary>
Public Class PlcScreenTests

    Private Shared Function Offen(Of T As Form)() As T
        Dim ende As Date = Now.AddSeconds(10)
        Do
            Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
            If f IsNot Nothing Then Return f
            Env.Warte(50)
        Loop While Now < ende
        Return Nothing
    End Function

    Private Shared handGeladen As Boolean

    ''' <summary>The program with the manual functions of machine\SPS-Hand\Hand.xml loaded (Pumpe momentary, Licht latching, Dosieren with an input).</summary>
    Private Shared Function HandProgramm() As frmMain
        If Not handGeladen Then
            Env.Start()
            Env.client.WriteSymbol("MAIN.bPumpe", False, False)
            Env.client.WriteSymbol("MAIN.bLicht", False, False)
            Env.client.WriteSymbol("MAIN.bDosieren", False, False)
            Env.client.WriteSymbol("MAIN.nMenge", 5, False)
            Env.cBuild.addRegion(clsConnBuilder.enumRegion.SPSHand)
            handGeladen = True
        End If
        Env.cBuild.showMachine()
        Return Offen(Of frmMain)()
    End Function

    ''' <summary>An entry of a form's system menu (the context menu clsFormRes adds), by its name.</summary>
    Private Shared Function SystemMenu(f As Form, name As String) As ToolStripItem
        Dim fr = CType(f.GetType().GetField("_cFormRes", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), clsFormRes)
        Return fr.getSysMenu.Items.Find(name, True).First()
    End Function

    ''' <summary>Waits until the condition holds (the screens read the controller on their timers).</summary>
    Friend Shared Function Bis(bedingung As Func(Of Boolean)) As Boolean
        Dim ende As Date = Now.AddSeconds(10)
        Do
            Try
                If bedingung() Then Return True
            Catch
            End Try
            Env.Warte(50)
        Loop While Now < ende
        Return False
    End Function

    ''' <summary>
    ''' Watch list: the Watch menu opens frmWatchTree with the variables of Watch\*.xml in a tree by
    ''' area; the branch chosen shows their values from the controller, and a value typed in is written.
    ''' </summary>
    <Fact>
    Public Sub WatchTreeReadsAndWritesVariables()
        Env.Start()
        Env.client.WriteSymbol("MAIN.nSpeed", 42, False)
        Env.client.WriteSymbol("MAIN.bFreigabe", False, False)
        Dim main = HandProgramm()
        main.mnuWatch.PerformClick()
        Dim f = Offen(Of frmWatchTree)()
        Dim alle = f.Controls.Cast(Of Control)().SelectMany(Function(c) Nachfahren(c)).ToList()
        Dim tree = alle.OfType(Of TreeView)().First()
        Dim grid = alle.OfType(Of DataGridView)().First()
        Dim knoten = tree.Nodes("MAIN").Nodes("nSpeed")
        tree.SelectedNode = knoten
        Assert.True(Bis(Function() Convert.ToString(grid.Rows(0).Cells("Value").Value) = "42"))
        Assert.Equal("MAIN.nSpeed", grid.Rows(0).Cells("PlcVar").Value)

        grid.CurrentCell = grid.Rows(0).Cells("Value")
        Assert.True(grid.BeginEdit(True))
        grid.EditingControl.Text = "7"
        grid.EndEdit()
        Assert.True(Bis(Function() CInt(Env.client.ReadSymbol("MAIN.nSpeed", GetType(Integer), False)) = 7))
    End Sub

    Private Shared Function Nachfahren(c As Control) As IEnumerable(Of Control)
        Return {c}.Concat(c.Controls.Cast(Of Control)().SelectMany(Function(x) Nachfahren(x)))
    End Function

    ''' <summary>
    ''' Favourites: a setting marked as favourite is listed by the system menu's Favorites entry
    ''' (frmFavoriteSettings); a value changed there goes into the settings file.
    ''' </summary>
    <Fact>
    Public Sub FavoritesListAndSaveMarkedSettings()
        Dim b = Env.Start()
        b.getSettings("ProjectSettings").item("ManualDataFontSize", "Schrift im SPS-Hand", "1") = "8"
        Dim main = HandProgramm()
        SystemMenu(main, "Favorites").PerformClick()
        Dim f = Offen(Of frmFavoriteSettings)()
        Dim grid = Nachfahren(f).OfType(Of DataGridView)().First()
        Dim zeile = grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells("Setting").Value) = "ManualDataFontSize")
        Assert.Equal("8", zeile.Cells("Value").Value)
        zeile.Cells("Value").Value = "10"
        Assert.Equal("10", b.getSettings("ProjectSettings").item("ManualDataFontSize"))
        Assert.Contains("<Value>10</Value>", File.ReadAllText(Path.Combine(Env.Folder(), "System", "ProjectSettings.xse")))
    End Sub

    ''' <summary>
    ''' Part tracking shown mirrored (PositionsanzeigenSpiegeln): "Init position" from the pop-up menu of a
    ''' cell sends the position that cell shows, as its double-click does (row 0, column 1: 2, mirrored 8).
    ''' </summary>
    <Fact>
    Public Sub TeileverfolgungMirroredInitsTheShownPosition()
        Env.Start()
        Env.cBuild.showTeileverfolgung(1)
        Dim f = Offen(Of frmVerfolgung)()
        f.cVerf.spiegeln = True
        Dim zelle = f.grid.GetCellDisplayRectangle(1, 0, False)
        GetType(frmVerfolgung).GetMethod("grid_MouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f,
            {f.grid, New MouseEventArgs(MouseButtons.Right, 1, zelle.X + 2, zelle.Y + 2, 0)})
        f.mnuInitPos.PerformClick()
        Assert.Equal(8, CInt(Env.client.ReadSymbol("ringservice.aktTeilePosition", GetType(Integer), False)))
        Assert.True(CBool(Env.client.ReadSymbol("ringservice.initposition", GetType(Boolean), False)))
    End Sub

End Class

''' <summary>Orders the test classes so the PLC screens (which add the SPS-Hand area) come last.</summary>
Public Class PlcScreensLast
    Implements ITestCollectionOrderer

    Public Function OrderTestCollections(collections As IEnumerable(Of ITestCollection)) As IEnumerable(Of ITestCollection) Implements ITestCollectionOrderer.OrderTestCollections
        Return collections.OrderBy(Function(c) c.DisplayName.Contains("PlcScreenTests")).ThenBy(Function(c) c.UniqueID.GetHashCode())
    End Function
End Class
