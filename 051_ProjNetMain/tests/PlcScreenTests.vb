Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports ProjNetMain
Imports Xunit.Abstractions
Imports Xunit.Sdk

' The TPY import builds all areas of the running program again (rescanAllRegion): it runs last.
<Assembly: TestCollectionOrderer("ProjNetMain.Tests.TpyImportLast", "ProjNetMain.Tests")>

''' <summary>ProjNetMain's PLC screens as the running program opens them, in PLC mode on the stand-in.</summary>
<TestCaseOrderer("ProjNetMain.Tests.TpyImportLast", "ProjNetMain.Tests")>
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

    ''' <summary>A key pressed or let go on the form, as the keyboard hands it over.</summary>
    Private Shared Sub Taste(f As Form, k As Keys, up As Boolean)
        Dim name As String = If(up, "OnKeyUp", "OnKeyDown")
        GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {New KeyEventArgs(k)})
        Env.Warte(50)
    End Sub

    Private Shared Function Bit(name As String) As Boolean
        Return CBool(Env.client.ReadSymbol(name, GetType(Boolean), False))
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

    ''' <summary>
    ''' Manual PLC operation: the SPS-Hand file gives the SPS-Hand menu of frmMain, its entry opens the
    ''' SPS-Hand tab with the functions; F5 (setBit) sets a momentary bit while it is held and toggles
    ''' a latching one; an input is read from the controller and written back.
    ''' </summary>
    <Fact>
    Public Sub SpsHandSetsClearsAndTogglesBits()
        Dim f = HandProgramm()
        f.mnuSPSHand.DropDownItems.Cast(Of ToolStripItem)().Last().PerformClick()
        Env.Warte()
        Assert.Same(f.TabPageSPSHand, f.TabMain.SelectedTab)
        Assert.Equal({"MAIN.bPumpe", "MAIN.bLicht", "MAIN.bDosieren"}, Enumerable.Range(0, f.grid1.Rows.Count).Select(Function(r) Convert.ToString(f.grid1(r, "PlcVarName"))))

        f.grid1.Row = 0
        Taste(f, Keys.F5, False)
        Assert.True(Bit("MAIN.bPumpe"))
        Taste(f, Keys.F5, True)
        Assert.False(Bit("MAIN.bPumpe"))

        f.grid1.Row = 1
        Taste(f, Keys.F5, False)
        Taste(f, Keys.F5, True)
        Assert.True(Bit("MAIN.bLicht"))
        Taste(f, Keys.F5, False)
        Taste(f, Keys.F5, True)
        Assert.False(Bit("MAIN.bLicht"))

        ' A click on the input cell of "Dosieren" shows the input's value in frmInput; the value typed
        ' there is written.
        Dim gezeigt As String = Nothing
        Dim antwort As New Timer With {.Interval = 50}
        AddHandler antwort.Tick, Sub()
                                     Dim d = Application.OpenForms.OfType(Of frmInput)().FirstOrDefault(Function(x) x.Visible)
                                     If d Is Nothing Then Return
                                     antwort.Stop()
                                     gezeigt = d.txtInput1.Text
                                     d.txtInput1.Text = "9"
                                     d.btnOK.PerformClick()
                                 End Sub
        antwort.Start()
        Dim spalte = DirectCast(f.grid1, DataGridView).Columns.Cast(Of DataGridViewColumn)().First(Function(c) c.DataPropertyName = "Input").Index
        Dim zelle = f.grid1.GetCellDisplayRectangle(spalte, 2, False)
        GetType(frmMain).GetMethod("grid1_MouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f,
            {f.grid1, New MouseEventArgs(MouseButtons.Left, 1, zelle.X + 2, zelle.Y + 2, 0)})
        antwort.Dispose()
        Assert.Equal("5", gezeigt)
        Assert.Equal(9, CInt(Env.client.ReadSymbol("MAIN.nMenge", GetType(Integer), False)))
    End Sub

    ''' <summary>
    ''' The manual-function tree (frmPlcMan) from the system menu's PLC-Hand entry: the functions stand
    ''' as cells of the tree, and F5 on a cell sets its bit while held.
    ''' </summary>
    <Fact>
    Public Sub PlcManTreeSetsBitsByF5()
        Dim main = HandProgramm()
        SystemMenu(main, "PLC-Hand").PerformClick()
        Dim f = Offen(Of frmPlcMan)()
        Assert.NotNull(f)
        Env.Warte()
        Dim flex = f.flex
        Dim zelle = (From r In Enumerable.Range(0, flex.Rows.Count) From c In Enumerable.Range(0, flex.Cols.Count)
                     Where Convert.ToString(flex(r, c)) = "Pumpe" Select New Integer() {r, c}).First()
        flex.Row = zelle(0)
        flex.Col = zelle(1)
        Taste(f, Keys.F5, False)
        Assert.True(Bit("MAIN.bPumpe"))
        Taste(f, Keys.F5, True)
        Assert.False(Bit("MAIN.bPumpe"))
    End Sub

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

    ''' <summary>A client on the NC (port 500) that sets the values of the NC's parameter groups.</summary>
    Private Shared Function NC() As TwinCAT.Ads.TcAdsClient
        Dim c As New TwinCAT.Ads.TcAdsClient()
        c.Connect(500)
        Return c
    End Function

    ''' <summary>
    ''' Axes: the Achs-Hand menu of frmMain opens frmAchshand, which lists the NC's axes with their
    ''' position; F5 asks target and speed in frmInputModal and sends the start command to the axis.
    ''' </summary>
    <Fact>
    Public Sub AchshandListsAxesAndStartsToTarget()
        Env.Start()
        Dim nc = PlcScreenTests.NC()
        nc.Write(&H1100, 3, New TwinCAT.Ads.AdsStream(BitConverter.GetBytes(1)))
        nc.Write(&H1100, 51, New TwinCAT.Ads.AdsStream(BitConverter.GetBytes(1)))
        nc.Write(&H4001, 2, New TwinCAT.Ads.AdsStream(Text.Encoding.ASCII.GetBytes("X-Achse" & vbNullChar)))
        nc.Write(&H4101, 2, New TwinCAT.Ads.AdsStream(BitConverter.GetBytes(12.5)))
        nc.Write(&H4001, 9, New TwinCAT.Ads.AdsStream(BitConverter.GetBytes(20.0)))
        Env.cBuild.addRegion(clsConnBuilder.enumRegion.AchsHand)
        Dim main = HandProgramm()
        main.mnuAchshand.PerformClick()
        Dim f = Offen(Of frmAchshand)()
        Assert.True(Bis(Function() Convert.ToString(f.grid(0, "Istwert")) = 12.5.ToString("0.00")))
        Assert.Equal("X-Achse", Convert.ToString(f.grid(0, "Achs-Bezeichnung")))

        ' The dialog is answered as the operator would: target 100, the offered speed kept.
        Dim antwort As New Timer With {.Interval = 50}
        Dim angeboten As String = Nothing
        AddHandler antwort.Tick, Sub()
                                     Dim d = Application.OpenForms.OfType(Of frmInputModal)().FirstOrDefault()
                                     If d Is Nothing Then Return
                                     antwort.Stop()
                                     angeboten = d.txtInput2.Text
                                     d.txtInput1.Text = "100"
                                     d.btnOK.PerformClick()
                                 End Sub
        antwort.Start()
        f.grid.Row = 0
        Taste(f, Keys.F5, False)
        Taste(f, Keys.F5, True)
        antwort.Dispose()
        Assert.Equal("20", angeboten)
        Dim st As New TwinCAT.Ads.AdsStream(24)
        nc.Read(&H4201, 32, st)
        Dim r As New TwinCAT.Ads.AdsBinaryReader(st)
        Assert.Equal(1, r.ReadInt32())
        r.ReadInt32()
        Assert.Equal(100.0, r.ReadDouble())
        Assert.Equal(20.0, r.ReadDouble())
        nc.Dispose()
    End Sub

    ''' <summary>
    ''' NC channel: the NCI menu of frmMain opens frmNCIKanal; it lists the NC's interpreter channels,
    ''' and the channel chosen shows its R parameters.
    ''' </summary>
    <Fact>
    Public Sub NciKanalShowsTheRParametersOfTheChannel()
        Env.Start()
        Dim nc = PlcScreenTests.NC()
        nc.Write(&H1100, 1, New TwinCAT.Ads.AdsStream(BitConverter.GetBytes(1)))
        nc.Write(&H1100, 49, New TwinCAT.Ads.AdsStream(BitConverter.GetBytes(3)))
        nc.Write(&H2003, 2, New TwinCAT.Ads.AdsStream(Text.Encoding.ASCII.GetBytes("Fraeser" & vbNullChar)))
        nc.Write(&H2003, 3, New TwinCAT.Ads.AdsStream(BitConverter.GetBytes(2)))
        Dim rpara(999 * 8 - 1) As Byte
        BitConverter.GetBytes(3.5).CopyTo(rpara, 5 * 8)
        nc.Write(&H2303, &H10000000, New TwinCAT.Ads.AdsStream(rpara))
        nc.Dispose()
        Env.cBuild.addRegion(clsConnBuilder.enumRegion.NCIKanal)
        Dim main = HandProgramm()
        main.mnuNCIKanal.PerformClick()
        Dim f = Offen(Of frmNCIKanal)()
        Assert.True(Bis(Function() f.cboKanal1.Items.Count = 2))
        Assert.Equal("Fraeser", f.cboKanal1.Items(1).ToString())
        f.cboKanal1.SelectedIndex = 1
        Assert.True(Bis(Function() CDbl(f.gridRPara1(5, "Wert")) = 3.5))
    End Sub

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
    ''' Part tracking: the Teileverfolgung menu opens frmVerfolgung on ring buffer 1, whose positions
    ''' show the captions of the controller's ring; a double-click on a position opens its parts
    ''' (frmVerfolgungShowTeile) with the caption and the number of parts in its ring buffer.
    ''' </summary>
    <Fact>
    Public Sub TeileverfolgungShowsTheRingAndAPosition()
        Env.Start()
        For nr As Integer = 1 To 9
            Env.client.WriteSymbol("GVL.ring[" & nr & "].Caption", "Teil " & nr, False)
        Next
        ' Position 5 holds two parts: ring buffer of four entries, in 2, out 0.
        Env.client.WriteSymbol("GVL.ring[5].buff", New Integer() {3, 7, 0, 0}, False)
        Env.client.WriteSymbol("GVL.ring[5].in", 2, False)
        Env.client.WriteSymbol("GVL.ring[5].out", 0, False)
        Env.cBuild.addRegion(clsConnBuilder.enumRegion.Teileverfolgung)
        Dim main = HandProgramm()
        main.mnuTeileverfolgung.PerformClick()
        Dim f = Offen(Of frmVerfolgung)()
        Assert.True(Bis(Function() Convert.ToString(f.grid(1, 1)).StartsWith("Teil 5")))

        Dim zelle = f.grid.GetCellDisplayRectangle(1, 1, False)
        GetType(frmVerfolgung).GetMethod("grid_MouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f,
            {f.grid, New MouseEventArgs(MouseButtons.Left, 2, zelle.X + 2, zelle.Y + 2, 0)})
        Dim t = Offen(Of frmVerfolgungShowTeile)()
        Assert.True(Bis(Function() t.Text.StartsWith("Teil 5") AndAlso t.Text.EndsWith(":2")), t.Text)
    End Sub

    ''' <summary>
    ''' Plant status: the Anlagenstatus menu opens frmAnlagenstatus with a row a plant section as the
    ''' sample settings (System\Anlagenstatus.xse) name them, showing the state text the controller gives;
    ''' the Auto button sets the start bit of every section.
    ''' </summary>
    <Fact>
    Public Sub AnlagenstatusShowsSectionsAndStartsThem()
        Env.Start()
        Env.client.WriteSymbol("MAIN.Presse.ZustandText", "Automatik", False)
        Env.client.WriteSymbol("MAIN.Presse.startAutom", False, False)
        Env.cBuild.addRegion(clsConnBuilder.enumRegion.Anlagenstatus)
        Dim main = HandProgramm()
        main.mnuAnlagenstatus.PerformClick()
        Dim f = Offen(Of frmAnlagenstatus)()
        Assert.True(Bis(Function() f.grid.Rows.Count = 1 AndAlso Convert.ToString(f.grid.Rows(0).Cells("Zustand").Value) = "Automatik"))
        Assert.Equal("MAIN.Presse", f.grid.Rows(0).Cells("PLC").Value)
        f.btnAuto.PerformClick()
        Assert.True(Bit("MAIN.Presse.startAutom"))
    End Sub

    ''' <summary>
    ''' TPY import: Scan TPY (what the system menu's entry calls, for an administrator) asks in the
    ''' parser's dialog which lists to make; the machine data list is written from the .tpy's MDATA
    ''' types into Maschdat and the tree of frmMain is built again with it.
    ''' </summary>
    <Fact>
    Public Sub TpyImportWritesTheMachineDataList()
        Dim b = Env.Start()
        Dim main = HandProgramm()
        Dim tpy As String = Path.Combine(Env.Folder(), "Import.tpy")
        File.WriteAllText(tpy, "<PlcProjectInfo><DataTypes><DataType><Name Decoration=""16#0001"">ST_AXIS</Name><BitSize>64</BitSize>" &
            "<SubItem><Name>Speed</Name><Type>REAL</Type><BitSize>32</BitSize><BitOffs>0</BitOffs></SubItem>" &
            "<Properties><Property><Name>DATATYPE</Name><Value>MDATA</Value></Property></Properties></DataType></DataTypes>" &
            "<Symbols><Symbol><Name>MAIN.Axis1</Name><Type Decoration=""16#0001"">ST_AXIS</Type><IGroup>16448</IGroup><IOffset>0</IOffset><BitSize>64</BitSize></Symbol></Symbols>" &
            "<Programs><Program><Name>MAIN</Name></Program></Programs></PlcProjectInfo>")
        b.getSettings("ProjectSettings").item("PLC-TpyFile") = "Import.tpy"
        modUserList.cUser.addUser("inbetrieb", "", "1", clsConnBuilder.enumLanguageID.LG_Neutral, 0, 0)
        Assert.True(modUserList.cUser.login("inbetrieb", ""))

        Dim antwort As New Timer With {.Interval = 50}
        AddHandler antwort.Tick, Sub()
                                     Dim d = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Name = "frmParser" AndAlso x.Visible)
                                     If d Is Nothing Then Return
                                     antwort.Stop()
                                     For Each c In {"chkCdata", "chkMan", "chkMsg", "chkWatch", "chkLoc"}
                                         CType(d.Controls.Find(c, True)(0), CheckBox).Checked = False
                                     Next
                                     CType(d.Controls.Find("btnScan", True)(0), Button).PerformClick()
                                 End Sub
        antwort.Start()
        Try
            SystemMenu(main, "Scan TPY").PerformClick()
        Finally
            antwort.Dispose()
            Assert.True(modUserList.cUser.autoLogin)
        End Try
        Dim doc As New Xml.XmlDocument
        doc.Load(Path.Combine(Env.Folder(), "Maschdat", "MDATA.xml"))
        Assert.NotNull(doc.SelectSingleNode("/dataentry/MAIN/Axis1/Speed"))
        Env.Warte()
        Assert.Contains("\MAIN", From r In Enumerable.Range(0, main.flex.Rows.Count) From c In Enumerable.Range(0, main.flex.Cols.Count) Select Convert.ToString(main.flex(r, c)))
    End Sub
End Class

''' <summary>Orders the screen tests so the TPY import (which rebuilds the program's areas) comes last.</summary>
Public Class TpyImportLast
    Implements ITestCollectionOrderer, ITestCaseOrderer

    Public Function OrderTestCollections(collections As IEnumerable(Of ITestCollection)) As IEnumerable(Of ITestCollection) Implements ITestCollectionOrderer.OrderTestCollections
        Return collections.OrderBy(Function(c) c.DisplayName.Contains("PlcScreenTests")).ThenBy(Function(c) c.UniqueID.GetHashCode())
    End Function

    Public Function OrderTestCases(Of T As ITestCase)(cases As IEnumerable(Of T)) As IEnumerable(Of T) Implements ITestCaseOrderer.OrderTestCases
        Return cases.OrderBy(Function(c) c.TestMethod.Method.Name = "TpyImportWritesTheMachineDataList").ThenBy(Function(c) c.UniqueID)
    End Function
End Class
