Imports System.Reflection
Imports ProjNetMain

''' <summary>
''' The PLC jobs of the machine screen from 019's start (TwinCAT mode on the PLC stand-in, the areas the start
''' added from machine/): each screen opened from frmMain's menus as the user opens it.
''' </summary>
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
        plc.WriteSymbol("MAIN.nMenge", 5, False)
        Dim f = StartTests.Maschine()
        f.mnuSPSHand.DropDownItems.Cast(Of ToolStripItem)().Last().PerformClick()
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

    ''' <summary>Part tracking: the Teileverfolgung menu shows the ring's positions; a double-click on one shows its parts.</summary>
    <Fact>
    Public Sub TeileverfolgungShowsTheRingAndAPosition()
        For nr As Integer = 1 To 9
            plc.WriteSymbol("GVL.ring[" & nr & "].Caption", "Teil " & nr, False)
        Next
        plc.WriteSymbol("GVL.ring[5].buff", New Integer() {3, 7, 0, 0}, False)
        plc.WriteSymbol("GVL.ring[5].in", 2, False)
        plc.WriteSymbol("GVL.ring[5].out", 0, False)
        Dim main = StartTests.Maschine()
        main.mnuTeileverfolgung.PerformClick()
        Dim f = Offen(Of frmVerfolgung)()
        Assert.True(Bis(Function() Convert.ToString(f.grid(1, 1)).StartsWith("Teil 5")))
        Dim zelle = f.grid.GetCellDisplayRectangle(1, 1, False)
        GetType(frmVerfolgung).GetMethod("grid_MouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f,
            {f.grid, New MouseEventArgs(MouseButtons.Left, 2, zelle.X + 2, zelle.Y + 2, 0)})
        Dim t = Offen(Of frmVerfolgungShowTeile)()
        Assert.True(Bis(Function() t.Text.StartsWith("Teil 5") AndAlso t.Text.EndsWith(":2")), t.Text)
    End Sub

    ''' <summary>Plant status: the Anlagenstatus menu shows the sections of System\Anlagenstatus.xse with the PLC's state; Auto starts them.</summary>
    <Fact>
    Public Sub AnlagenstatusShowsSectionsAndStartsThem()
        plc.WriteSymbol("MAIN.Presse.ZustandText", "Automatik", False)
        plc.WriteSymbol("MAIN.Presse.startAutom", False, False)
        Dim main = StartTests.Maschine()
        main.mnuAnlagenstatus.PerformClick()
        Dim f = Offen(Of frmAnlagenstatus)()
        Assert.True(Bis(Function() f.grid.Rows.Count = 1 AndAlso Convert.ToString(f.grid.Rows(0).Cells("Zustand").Value) = "Automatik"))
        f.btnAuto.PerformClick()
        Assert.True(Bit("MAIN.Presse.startAutom"))
    End Sub
End Class
