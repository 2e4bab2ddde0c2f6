Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports ProjNetMain

''' <summary>ProjNetMain's screens as the running program opens them, on a copy of machine/.</summary>
Public Class ScreenTests

    Private Shared Function Flex(f As frmMain) As List(Of String)
        Dim txt As New List(Of String)
        For r As Integer = 0 To f.flex.Rows.Count - 1
            For c As Integer = 0 To f.flex.Cols.Count - 1
                txt.Add(Convert.ToString(f.flex(r, c)))
            Next
        Next
        Return txt
    End Function

    ''' <summary>
    ''' Machine data: the Maschdat connection file becomes the tree of frmMain, a click on its table shows
    ''' its values in the grid, edit switches on, and the download writes the file to the PLC.
    ''' </summary>
    <Fact>
    Public Sub MachineDataTreeGridEditAndDownload()
        Directory.CreateDirectory(Path.Combine(Env.Folder(), "Maschdat"))
        File.WriteAllText(Path.Combine(Env.Folder(), "Maschdat", "MData.xml"),
            "<dataentry><MAIN><Speed>100</Speed><Accel>5</Accel></MAIN></dataentry>")
        Dim b = Env.Start()
        b.addRegion(clsConnBuilder.enumRegion.Maschdat)
        b.showMachine()
        Env.Warte()
        Dim f = Application.OpenForms.OfType(Of frmMain)().First()
        Assert.Contains("MAIN", Flex(f))

        f.flex.Row = Enumerable.Range(0, f.flex.Rows.Count).First(Function(r) Convert.ToString(f.flex(r, f.flex.Cols.Count - 1)) = "\MAIN")
        GetType(frmMain).GetMethod("flex_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.flex, EventArgs.Empty})
        Env.Warte()
        Assert.Equal({"Speed", "Accel"}, Enumerable.Range(0, f.grid1.Rows.Count).Select(Function(r) Convert.ToString(f.grid1(r, "Bezeichnung"))))
        Assert.Equal("100", Convert.ToString(f.grid1(0, "Wert")))

        Dim edit As Boolean = f.mnuEditOnOff.Checked
        f.mnuEditOnOff.PerformClick()
        Assert.NotEqual(edit, f.mnuEditOnOff.Checked)

        b.writeMaschdat()
        Env.Warte(1000)
        Assert.Equal(100, Env.client.ReadSymbol("MAIN.Speed", GetType(Integer), False))
        Assert.Equal(5, Env.client.ReadSymbol("MAIN.Accel", GetType(Integer), False))
    End Sub

    ''' <summary>
    ''' PLC faults: the menu's handler loads the fault area and shows the fault list.
    ''' </summary>
    <Fact>
    Public Sub FaultListOpensFromTheMenu()
        Dim b = Env.Start()
        b.showPlcErrList()
        Env.Warte()
        Dim f = Application.OpenForms.OfType(Of frmErrorList)().FirstOrDefault()
        Assert.NotNull(f)
        Assert.True(f.Visible)
        Assert.NotNull(modADS.cErrorList)
    End Sub

    ''' <summary>
    ''' A dynamic form's own ADS setting "#1" (runtime 1) reaches the PLC of runtime 1, on port 851 under
    ''' TwinCAT 3.
    ''' </summary>
    <Fact>
    Public Sub DynamicFormRuntimeReachesItsPlc()
        Env.Start()
        Env.client.WriteSymbol("MAIN.MaxSpeed", 300, False)
        Dim props As New clsADSPropertys
        props.add("7", "#1", "")
        Dim ctrl As New clsAdsCtrl("Dyn")
        Try
            Dim wert As Integer = 0
            Assert.True(PlcScreenTests.Bis(Function() ctrl(props, 7).ReadFromPLC("MAIN.MaxSpeed", wert, True) = 0))
            Assert.Equal(300, wert)
        Finally
            ctrl.close()
        End Try
    End Sub

    ''' <summary>
    ''' A DXF background: the builder draws the drawing's JPEG, which the CAD viewer writes beside it as "&lt;name&gt;~.jpg";
    ''' the picture is the drawing's dark lines on white.
    ''' </summary>
    <Fact>
    Public Sub DxfBackgroundShowsTheDrawing()
        Dim b = Env.Start()
        Dim dxf As String = Path.Combine(Env.appPath, "Bilder", "Profile", "P70.dxf")
        Using bild As New Drawing.Bitmap(400, 300), g As Drawing.Graphics = Drawing.Graphics.FromImage(bild)
            b.paintImage(dxf, 0, g, New Drawing.Rectangle(0, 0, 400, 300), Drawing.Color.White)
            Assert.True(Hell(bild) > 0.9, "the background stays light")
        End Using
        Using jpg As New Drawing.Bitmap(Path.Combine(Env.appPath, "Bilder", "Profile", "P70~.jpg"))
            Dim anteil As Double = Hell(jpg)
            Assert.True(anteil > 0.9 AndAlso anteil < 1, "light with the lines dark: " & anteil)
        End Using
    End Sub

    ''' <summary>The share of light pixels of a picture.</summary>
    Private Shared Function Hell(bild As Drawing.Bitmap) As Double
        Dim n As Integer = 0
        For x As Integer = 0 To bild.Width - 1
            For y As Integer = 0 To bild.Height - 1
                If bild.GetPixel(x, y).GetBrightness() > 0.5 Then n += 1
            Next
        Next
        Return n / (bild.Width * bild.Height)
    End Function
End Class
