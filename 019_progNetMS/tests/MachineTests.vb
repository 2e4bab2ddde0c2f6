Imports System.Reflection
Imports ProjNetMain
Imports Xunit.Abstractions
Imports Xunit.Sdk

' The imports build all areas of the running program again (rescanAllRegion): they run last.
<Assembly: TestCollectionOrderer("progNetMS.Tests.TpyImportLast", "progNetMS.Tests")>

''' <summary>
''' The PLC jobs of the machine screen from 019's start (TwinCAT mode on the PLC stand-in, the areas the start
''' added from machine/): each screen opened from frmMain's menus as the user opens it.
''' </summary>
<TestCaseOrderer("progNetMS.Tests.TpyImportLast", "progNetMS.Tests")>
Public Class MachineTests

    Private Shared Function Offen(Of T As Form)() As T
        WarteAuf(Function() Application.OpenForms.OfType(Of T)().Any(Function(x) x.Visible))
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
    End Function

    ''' <summary>A key pressed or let go on the form, as the keyboard hands it over.</summary>
    Private Shared Sub Taste(f As Form, k As Keys, up As Boolean)
        GetType(Control).GetMethod(If(up, "OnKeyUp", "OnKeyDown"), BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {New KeyEventArgs(k)})
        Warte(50)
    End Sub

    Private Shared Function Bit(name As String) As Boolean
        Return CBool(plc.ReadSymbol(name, GetType(Boolean), False))
    End Function

    ''' <summary>Waits until the condition holds without failing on the way (the screens read the PLC on their timers).</summary>
    Private Shared Function Bis(bedingung As Func(Of Boolean)) As Boolean
        Return WarteAuf(Function()
                            Try
                                Return bedingung()
                            Catch
                                Return False
                            End Try
                        End Function)
    End Function

    ''' <summary>Answers the next modal form of type T with act (the Env's timer leaves it open).</summary>
    Private Shared Sub Beantworte(Of T As Form)(act As Action(Of T))
        Antwort = Function(d)
                      If TypeOf d IsNot T Then Return False
                      Antwort = Nothing
                      act(CType(d, T))
                      Return True
                  End Function
    End Sub

    ''' <summary>A client on the NC (port 500) of the PLC stand-in.</summary>
    Private Shared Function NC() As TwinCAT.Ads.TcAdsClient
        Dim c As New TwinCAT.Ads.TcAdsClient()
        c.Connect(500)
        Return c
    End Function

    ''' <summary>
    ''' SPS-Hand: the SPS-Hand menu opens the tab with the functions of SPS-Hand\Hand.xml; F5 sets a momentary bit
    ''' while held and toggles a latching one; an input is read from the PLC and the value typed is written.
    ''' </summary>
    <Fact>
    Public Sub SpsHandSetsClearsTogglesAndInputs()
        Start()
        plc.WriteSymbol("MAIN.nMenge", 5, False)
        Dim f = StartTests.Maschine()
        f.TabMain.SelectedTab = f.TabPageSPSHand
        Assert.True(Bis(Function() f.TabMain.SelectedTab Is f.TabPageSPSHand AndAlso Convert.ToString(f.grid1(0, "PlcVarName")) = "MAIN.bPumpe"))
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

        Dim gezeigt As String = Nothing
        Beantworte(Of frmInput)(Sub(d)
                                    gezeigt = d.txtInput1.Text
                                    d.txtInput1.Text = "9"
                                    d.btnOK.PerformClick()
                                End Sub)
        Dim spalte = DirectCast(f.grid1, DataGridView).Columns.Cast(Of DataGridViewColumn)().First(Function(c) c.DataPropertyName = "Input").Index
        Dim zelle = f.grid1.GetCellDisplayRectangle(spalte, 2, False)
        GetType(frmMain).GetMethod("grid1_MouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f,
            {f.grid1, New MouseEventArgs(MouseButtons.Left, 1, zelle.X + 2, zelle.Y + 2, 0)})
        Antwort = Nothing
        Assert.Equal("5", gezeigt)
        Assert.Equal(9, CInt(plc.ReadSymbol("MAIN.nMenge", GetType(Integer), False)))
    End Sub

    ''' <summary>frmPlcMan from the system menu's PLC-Hand entry: the manual functions stand in its tree, F5 on one sets its bit.</summary>
    <Fact>
    Public Sub PlcManTreeHoldsTheManualFunctions()
        Dim main = StartTests.Maschine()
        StartTests.SystemMenu(main, "PLC-Hand").PerformClick()
        Dim f = Offen(Of frmPlcMan)()
        Dim zelle As Integer() = Nothing
        Assert.True(Bis(Function()
                            zelle = (From r In Enumerable.Range(0, f.flex.Rows.Count) From c In Enumerable.Range(0, f.flex.Cols.Count)
                                     Where Convert.ToString(f.flex(r, c)) = "Pumpe" Select New Integer() {r, c}).FirstOrDefault()
                            Return zelle IsNot Nothing
                        End Function))
        f.flex.Row = zelle(0)
        f.flex.Col = zelle(1)
        Taste(f, Keys.F5, False)
        Assert.True(Bit("MAIN.bPumpe"))
        Taste(f, Keys.F5, True)
        Assert.False(Bit("MAIN.bPumpe"))
    End Sub

    ''' <summary>Axes: the Achs-Hand menu lists the NC's axes; F5 asks target and speed in frmInputModal and starts the axis.</summary>
    <Fact>
    Public Sub AchshandStartsAnAxisToTheTargetAsked()
        Dim nc = MachineTests.NC()
        nc.Write(&H1100, 3, New TwinCAT.Ads.AdsStream(BitConverter.GetBytes(1)))
        nc.Write(&H1100, 51, New TwinCAT.Ads.AdsStream(BitConverter.GetBytes(1)))
        nc.Write(&H4001, 2, New TwinCAT.Ads.AdsStream(Text.Encoding.ASCII.GetBytes("X-Achse" & vbNullChar)))
        nc.Write(&H4101, 2, New TwinCAT.Ads.AdsStream(BitConverter.GetBytes(12.5)))
        nc.Write(&H4001, 9, New TwinCAT.Ads.AdsStream(BitConverter.GetBytes(20.0)))
        Dim main = StartTests.Maschine()
        main.mnuAchshand.PerformClick()
        Dim f = Offen(Of frmAchshand)()
        Assert.True(Bis(Function() Convert.ToString(f.grid(0, "Istwert")) = 12.5.ToString("0.00")))
        Dim angeboten As String = Nothing
        Beantworte(Of frmInputModal)(Sub(d)
                                         angeboten = d.txtInput2.Text
                                         d.txtInput1.Text = "100"
                                         d.btnOK.PerformClick()
                                     End Sub)
        f.grid.Row = 0
        Taste(f, Keys.F5, False)
        Taste(f, Keys.F5, True)
        Antwort = Nothing
        Assert.Equal("20", angeboten)
        Dim st As New TwinCAT.Ads.AdsStream(24)
        nc.Read(&H4201, 32, st)
        Dim r As New TwinCAT.Ads.AdsBinaryReader(st)
        Assert.Equal(1, r.ReadInt32())
        r.ReadInt32()
        Assert.Equal(100.0, r.ReadDouble())
        nc.Dispose()
    End Sub

    ''' <summary>NC channel (NCI-OnOff 1): the NCI menu lists the NC's interpreter channels and shows the R parameters of the one chosen.</summary>
    <Fact>
    Public Sub NciShowsTheRParametersOfTheChannel()
        Dim nc = MachineTests.NC()
        nc.Write(&H1100, 1, New TwinCAT.Ads.AdsStream(BitConverter.GetBytes(1)))
        nc.Write(&H1100, 49, New TwinCAT.Ads.AdsStream(BitConverter.GetBytes(3)))
        nc.Write(&H2003, 2, New TwinCAT.Ads.AdsStream(Text.Encoding.ASCII.GetBytes("Fraeser" & vbNullChar)))
        nc.Write(&H2003, 3, New TwinCAT.Ads.AdsStream(BitConverter.GetBytes(2)))
        Dim rpara(999 * 8 - 1) As Byte
        BitConverter.GetBytes(3.5).CopyTo(rpara, 5 * 8)
        nc.Write(&H2303, &H10000000, New TwinCAT.Ads.AdsStream(rpara))
        nc.Dispose()
        Dim main = StartTests.Maschine()
        main.mnuNCIKanal.PerformClick()
        Dim f = Offen(Of frmNCIKanal)()
        Assert.True(Bis(Function() f.cboKanal1.Items.Count = 2))
        f.cboKanal1.SelectedIndex = 1
        Assert.True(Bis(Function() CDbl(f.gridRPara1(5, "Wert")) = 3.5))
    End Sub

    ''' <summary>Part tracking on Maschine.tpy: the Teileverfolgung menu shows the ring's positions; a double-click on one shows its parts, whose production view is filtered to the part.</summary>
    <Fact>
    Public Sub TeileverfolgungShowsTheRingAndAPosition()
        Start()
        For nr As Integer = 1 To 9
            plc.WriteSymbol("GVL.ring[" & nr & "].Caption", "Teil " & nr, False)
        Next
        plc.WriteSymbol("GVL.ring[5].buff", New Integer() {3, 7}, False)
        plc.WriteSymbol("GVL.ring[5].in", 2, False)
        plc.WriteSymbol("GVL.ring[5].out", 0, False)
        plc.WriteSymbol("GVL.teiledaten[3].proddat.LosName", "A1", False)
        plc.WriteSymbol("GVL.teiledaten[3].proddat.TeileNr", 2, False)
        Dim main = StartTests.Maschine()
        main.mnuTeileverfolgung.PerformClick()
        Dim f = Offen(Of frmVerfolgung)()
        ' Each of the nine positions shows its caption from the PLC.
        Assert.True(Bis(Function() Enumerable.Range(1, 9).All(Function(nr) Convert.ToString(f.grid((nr - 1) \ 3, (nr - 1) Mod 3)).StartsWith("Teil "))))
        Dim zelle = f.grid.GetCellDisplayRectangle(1, 1, False)
        GetType(frmVerfolgung).GetMethod("grid_MouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f,
            {f.grid, New MouseEventArgs(MouseButtons.Left, 2, zelle.X + 2, zelle.Y + 2, 0)})
        Dim t = Offen(Of frmVerfolgungShowTeile)()
        Assert.True(Bis(Function() t.Text.StartsWith("Teil 5") AndAlso t.Text.EndsWith(":2")), t.Text)
        ' The first part's data from the PLC; with its row current, the production view shows that piece alone.
        Assert.True(Bis(Function() Convert.ToString(t.flex(3, 0)) = "LosName" AndAlso Convert.ToString(t.flex(3, 1)) = "A1"))
        t.flex.Row = 3
        Verstecke()
        t.mnuProduktionsdatenanzeige.PerformClick()
        Assert.True(WarteAuf(Function() Env.Offen("frmFlexProdanzeige")), String.Join(", ", Gesehen) & " / " & String.Join(" // ", Meldungen))
        Dim p = Application.OpenForms.Cast(Of Form).First(Function(o) o.Name = "frmFlexProdanzeige")
        Assert.Equal("LosName='A1' and TeileNr=2", CStr(p.GetType().GetField("whereClause", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(p)))
        ' Back from the production view, the part's row goes on showing the PLC's value.
        p.Close()
        t.Show()
        Warte(500)
        Assert.Equal("A1", Convert.ToString(t.flex(3, 1)))
        ' A right-click on the part's row opens the grid's pop-up menu; the pointer leaves the grid for "Lösche Teil", whose question OK answers.
        Dim teil = t.flex.GetCellRect(3, 1)
        Cursor.Position = t.flex.PointToScreen(New Drawing.Point(teil.X + 5, teil.Y + 5))
        Warte(300)
        t.mnuPopUpVerf.Show(Cursor.Position)
        Cursor.Position = t.mnuPopUpVerf.PointToScreen(New Drawing.Point(t.mnuLoescheTeil.Bounds.X + 5, t.mnuLoescheTeil.Bounds.Y + 5))
        Warte(300)
        Dim frage As String = Nothing
        Antwort = Function(d)
                      If Not d.GetType.Name.Contains("MessageBox") Then Return False
                      frage = CStr(d.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d))
                      d.DialogResult = DialogResult.OK
                      Return True
                  End Function
        t.mnuLoescheTeil.PerformClick()
        Antwort = Nothing
        Assert.True(frage IsNot Nothing AndAlso frage.Contains(" 3 ") AndAlso frage.EndsWith("Position:5"), frage & " / " & String.Join(" // ", Meldungen))
        Assert.Equal(3, CInt(plc.ReadSymbol("ringservice.aktTeileIndex", GetType(Integer), False)))
        Assert.Equal(5, CInt(plc.ReadSymbol("ringservice.aktTeilePosition", GetType(Integer), False)))
        Assert.True(Bit("ringservice.deleteteil"))
    End Sub

    ''' <summary>Plant status: the Anlagenstatus menu shows the sections of System\Anlagenstatus.xse with the PLC's state; Auto starts them.</summary>
    <Fact>
    Public Sub AnlagenstatusShowsSectionsAndStartsThem()
        Start()
        plc.WriteSymbol("MAIN.Presse.ZustandText", "Automatik", False)
        plc.WriteSymbol("MAIN.Presse.startAutom", False, False)
        Dim main = StartTests.Maschine()
        main.mnuAnlagenstatus.PerformClick()
        Dim f = Offen(Of frmAnlagenstatus)()
        Assert.True(Bis(Function() f.grid.Rows.Count = 1 AndAlso Convert.ToString(f.grid.Rows(0).Cells("Zustand").Value) = "Automatik"))
        f.btnAuto.PerformClick()
        Assert.True(Bit("MAIN.Presse.startAutom"))
    End Sub
    ''' <summary>
    ''' Machine data: the tree holds the area of Maschdat\MData.xml with its constants (Maschkonst\CData.xml); a
    ''' click shows its values; with edit on, a value typed in the grid goes to the PLC.
    ''' </summary>
    <Fact>
    Public Sub MachineDataEditGoesToThePlc()
        Dim f = StartTests.Maschine()
        Assert.True(Bis(Function() Convert.ToString(f.grid1(0, "Wert")) = "100"))
        If Not f.mnuEditOnOff.Checked Then f.mnuEditOnOff.PerformClick()
        Dim g = DirectCast(f.grid1, DataGridView)
        g.CurrentCell = g.Rows(0).Cells(g.Columns.Cast(Of DataGridViewColumn)().First(Function(c) c.DataPropertyName = "Wert").Index)
        Assert.True(g.BeginEdit(True))
        g.EditingControl.Text = "150"
        g.EndEdit()
        Assert.True(Bis(Function() CInt(plc.ReadSymbol("MAIN.Speed", GetType(Integer), False)) = 150))
        ' The constants of the same area on their tab.
        f.TabMain.SelectedTab = f.TabPageMaschkonst
        Assert.True(Bis(Function() Convert.ToString(f.grid1(0, "Bezeichnung")) = "MaxSpeed" AndAlso Convert.ToString(f.grid1(0, "Wert")) = "200"))
    End Sub
    ''' <summary>
    ''' Edit on/off locks and frees the grid's value column; visible on/off (Admin only) keeps editing on while it is
    ''' checked, and edit off locks the values again once it is off.
    ''' </summary>
    <Fact>
    Public Sub EditAndVisibleOnOffSwitchTheValueColumn()
        Dim f = StartTests.Maschine()
        Assert.True(Bis(Function() Convert.ToString(f.grid1(1, "Wert")) = "5"))
        Dim gesperrt = Function() f.grid1.Splits(0).DisplayColumns("Wert").Locked
        If f.mnuEditOnOff.Checked Then f.mnuEditOnOff.PerformClick()
        Assert.True(gesperrt())
        f.mnuEditOnOff.PerformClick()
        Assert.False(gesperrt())
        Assert.False(f.mnuVisibleOnOff.Visible)
        ProjNetMain.modUserList.cUser.login("Admin", "admin")
        Try
            f.mnuEditOnOff.PerformClick()
            Assert.True(f.mnuVisibleOnOff.Visible)
            f.mnuVisibleOnOff.PerformClick()
            Assert.True(Bis(Function() f.mnuVisibleOnOff.Checked AndAlso Convert.ToString(f.grid1(1, "Wert")) = "5"))
            f.mnuEditOnOff.PerformClick()
            Assert.True(f.mnuEditOnOff.Checked)
            Assert.False(gesperrt())
            f.mnuVisibleOnOff.PerformClick()
            Assert.True(Bis(Function() Not f.mnuVisibleOnOff.Checked AndAlso Convert.ToString(f.grid1(1, "Wert")) = "5"))
            If f.mnuEditOnOff.Checked Then f.mnuEditOnOff.PerformClick()
            Assert.True(gesperrt())
        Finally
            ProjNetMain.modUserList.cUser.autoLogin()
        End Try
    End Sub
    ''' <summary>
    ''' TPY import: the system menu's Scan TPY (as Admin) writes the machine-data list from the MDATA types of the
    ''' .tpy that PLC-TpyFile names, and the tree is built again with it.
    ''' </summary>
    <Fact>
    Public Sub TpyImportRebuildsTheTree()
        Dim f = StartTests.Maschine()
        File.WriteAllText(Path.Combine(machine, "Import.tpy"), "<PlcProjectInfo><DataTypes><DataType><Name Decoration=""16#0001"">ST_AXIS</Name><BitSize>64</BitSize>" &
            "<SubItem><Name>Ramp</Name><Type>REAL</Type><BitSize>32</BitSize><BitOffs>0</BitOffs></SubItem>" &
            "<Properties><Property><Name>DATATYPE</Name><Value>MDATA</Value></Property></Properties></DataType></DataTypes>" &
            "<Symbols><Symbol><Name>ACHSEN.Axis1</Name><Type Decoration=""16#0001"">ST_AXIS</Type><IGroup>16448</IGroup><IOffset>8200</IOffset><BitSize>64</BitSize></Symbol></Symbols>" &
            "<Programs><Program><Name>ACHSEN</Name></Program></Programs></PlcProjectInfo>")
        cBuild.getSettings("ProjectSettings").item("PLC-TpyFile") = "Import.tpy"
        ProjNetMain.modUserList.cUser.login("Admin", "admin")
        ' The parser's dialog: machine data only.
        Antwort = Function(d)
                      If d.Name <> "frmParser" Then Return False
                      Antwort = Nothing
                      For Each c In {"chkCdata", "chkMan", "chkMsg", "chkWatch", "chkLoc"}
                          CType(d.Controls.Find(c, True)(0), CheckBox).Checked = False
                      Next
                      CType(d.Controls.Find("btnScan", True)(0), Button).PerformClick()
                      Return True
                  End Function
        Try
            StartTests.SystemMenu(f, "Scan TPY").PerformClick()
        Finally
            Antwort = Nothing
            ProjNetMain.modUserList.cUser.autoLogin()
        End Try
        Assert.NotNull(XDocument.Load(Path.Combine(machine, "Maschdat", "MDATA.xml")).Root.Element("ACHSEN").Element("Axis1").Element("Ramp"))
        Dim baum = Function() From r In Enumerable.Range(0, f.flex.Rows.Count) From c In Enumerable.Range(0, f.flex.Cols.Count) Select Convert.ToString(f.flex(r, c))
        Assert.True(Bis(Function() baum().Any(Function(t) t.EndsWith("Axis1"))), String.Join(", ", baum()))
    End Sub
    ''' <summary>Export selected data: the tree's context entry writes the area's values so that the import from media reads them back.</summary>
    <Fact>
    Public Sub ExportedSelectionImportsAgain()
        Dim f = StartTests.Maschine()
        Assert.True(Bis(Function() Convert.ToString(f.grid1(1, "Wert")) = "5"))
        Dim datei = Path.Combine(machine, "Export", "Auswahl.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(datei))
        For Each knopf In {"Save", "Open"}
            Dim k = knopf
            Antwort = Function(d)
                          If d.GetType.Name <> "DialogForm" Then Return False
                          Antwort = Nothing
                          d.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).OrderBy(Function(c) c.Top).First().Text = datei
                          d.Controls.OfType(Of Button)().First(Function(b) b.Text = k).PerformClick()
                          Return True
                      End Function
            Try
                If k = "Save" Then
                    f.mnuContextExportSelection.PerformClick()
                    Dim liste = Path.Combine(machine, "Maschdat", "MData.xml")
                    File.WriteAllText(liste, File.ReadAllText(liste).Replace("<Accel>5</Accel>", "<Accel>7</Accel>"))
                Else
                    f.mnuContextImportDataFromMedia.PerformClick()
                End If
            Finally
                Antwort = Nothing
            End Try
        Next
        Assert.Equal("5", XDocument.Load(Path.Combine(machine, "Maschdat", "MData.xml")).Root.Element("MAIN").Element("Accel").Value)
    End Sub
    ''' <summary>
    ''' Import from media: the tree's context entry merges the values of a chosen list into the machine-data
    ''' list, and the areas are built again with them.
    ''' </summary>
    <Fact>
    Public Sub ImportFromMediaMergesIntoTheMachineData()
        Dim f = StartTests.Maschine()
        Dim datei = Path.Combine(machine, "Export", "Werte.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(datei))
        File.WriteAllText(datei, "<dataentry><MAIN><Accel>9</Accel></MAIN></dataentry>")
        ' Mono's file dialog, answered with the file.
        Antwort = Function(d)
                      If d.GetType.Name <> "DialogForm" Then Return False
                      Antwort = Nothing
                      d.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).OrderBy(Function(c) c.Top).First().Text = datei
                      d.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                      Return True
                  End Function
        Try
            f.mnuContextImportDataFromMedia.PerformClick()
        Finally
            Antwort = Nothing
        End Try
        Assert.True(XDocument.Load(Path.Combine(machine, "Maschdat", "MData.xml")).Root.Element("MAIN").Element("Accel").Value = "9", String.Join(" // ", Meldungen) & " / " & String.Join(", ", Gesehen))
        f = StartTests.Maschine()
        Assert.True(Bis(Function() Convert.ToString(f.grid1(1, "Wert")) = "9"), String.Join(" // ", Meldungen))
    End Sub
    ''' <summary>The PLC's read request: the values of the PLC are taken into the machine-data list, and the PLC gets its answer.</summary>
    <Fact>
    Public Sub ReadRequestTakesThePlcValuesIntoTheList()
        StartTests.Maschine()
        ' The first answer can still be the one to the earlier import's write, whose request then follows it; the second is this one's.
        For Each anfrage In {1, 2}
            plc.WriteSymbol("GVL.GlobalDataRequest", False, False)
            Assert.True(Bis(Function() Bit("GVL.GlobalDataRequest")))
        Next
        ' an earlier import's write of the list's value to the PLC lands first
        Dim liste As String = XDocument.Load(Path.Combine(machine, "Maschdat", "MData.xml")).Root.Element("MAIN").Element("Accel").Value
        Bis(Function() CStr(plc.ReadSymbol("MAIN.Accel", GetType(Integer), False)) = liste)
        plc.WriteSymbol("MAIN.Accel", 42, False)
        plc.WriteSymbol("GVL.GlobalDataReadRequest", True, False)
        Assert.True(Bis(Function() Bit("GVL.GlobalDataReadResponse") AndAlso Not Bit("GVL.GlobalDataReadRequest")))
        Assert.Equal("42", XDocument.Load(Path.Combine(machine, "Maschdat", "MData.xml")).Root.Element("MAIN").Element("Accel").Value)
    End Sub
End Class

''' <summary>Orders the tests so the imports (which rebuild the program's areas) come last.</summary>
Public Class TpyImportLast
    Implements ITestCollectionOrderer, ITestCaseOrderer

    Public Function OrderTestCollections(collections As IEnumerable(Of ITestCollection)) As IEnumerable(Of ITestCollection) Implements ITestCollectionOrderer.OrderTestCollections
        Return collections.OrderBy(Function(c) c.DisplayName.Contains("MachineTests")).ThenBy(Function(c) c.UniqueID.GetHashCode())
    End Function

    Public Function OrderTestCases(Of T As ITestCase)(cases As IEnumerable(Of T)) As IEnumerable(Of T) Implements ITestCaseOrderer.OrderTestCases
        Return cases.OrderBy(Function(c) {"ExportedSelectionImportsAgain", "ImportFromMediaMergesIntoTheMachineData", "ReadRequestTakesThePlcValuesIntoTheList", "TpyImportRebuildsTheTree"}.ToList.IndexOf(c.TestMethod.Method.Name)).ThenBy(Function(c) c.UniqueID)
    End Function
End Class
