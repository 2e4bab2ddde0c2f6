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
End Class
