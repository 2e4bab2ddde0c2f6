Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Xunit
Imports valroLix

Public Class LabelAndPlcTests
    ''' <summary>
    ''' F2 opens the label format editor on the shipped format (System\LABELFORMAT, which the code spells
    ''' SYSTEM) and loads it; the Ident field of its tool strip is drawn; a style chosen is saved also after a refresh;
    ''' a new format saved with F11 under the name the save dialog is given holds the ident and text entered and joins
    ''' the list as its current row; a format file imported from elsewhere joins the folder under the prefix, shows in
    ''' the editor and keeps its text on a save, also one whose DisplayText comes before its Text.
    ''' </summary>
    <Fact>
    Public Sub LabelFormatIsSavedWithF11AndListed()
        Dim p As String = Env.Start()
        ShowComObject("valroLix.clsLabelFunc", "ShowLabelFormatMnu", "frmPrintformat")
        Dim f As Form = Env.OpenForm("frmPrintformat")
        Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Ctl(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid)(f, "gridFormatFiles")
        Assert.Equal(1, grid.RowCount)

        Dim ident As ToolStripTextBox = Ctl(Of ToolStripTextBox)(f, "txtFormatIdent")
        Env.WarteAuf(Function() ident.Text = "1")
        Assert.Equal("1", ident.Text)
        Assert.True(ident.TextBox.Width > 0)
        Dim art As ToolStripComboBox = Ctl(Of ToolStripComboBox)(f, "cmbFormatArt")
        art.SelectedIndex = 2
        Click(f, "mnuRefresh")
        Click(f, "mnuSave")
        Assert.Equal("2", XDocument.Load(Path.Combine(p, "System", "LABELFORMAT", "#FMT_Sample.xml")).Root.Element("LabelFormat").Element("Style").Value)

        Click(f, "mnuNew")
        ident.Text = "5"
        Ctl(Of TextBox)(f, "txtFormat").Text = "^XA^FDNeu^FS^XZ"
        ' The file dialog is given a name and confirmed.
        Dim dateiWahl = Function(name As String) New Action(Of Form)(
            Sub(d)
                Dim ff = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                Dim dlg As Object = d.GetType().GetField("owner", ff).GetValue(d)
                CType(GetType(FileDialog).GetField("fileNameComboBox", ff).GetValue(dlg), ComboBox).Text = name
                CType(GetType(FileDialog).GetField("openSaveButton", ff).GetValue(dlg), Button).PerformClick()
            End Sub)
        Env.DialogAction = dateiWahl("#FMT_Neu.xml")
        FormTaste(f, "btnF11")
        Env.WarteAuf(Function() grid.RowCount = 2)
        Assert.Equal(2, grid.RowCount)
        Assert.Equal("#FMT_Neu.xml", grid.Columns("Datei").CellText(grid.Row))
        Dim doc As XDocument = XDocument.Load(Path.Combine(p, "System", "LABELFORMAT", "#FMT_Neu.xml"))
        Assert.Equal("5", doc.Root.Element("LabelFormat").Element("Ident").Value)
        Assert.Equal("^XA^FDNeu^FS^XZ", doc.Root.Element("LabelFormat").Element("DisplayText").Value)

        File.Copy(Path.Combine(p, "System", "LABELFORMAT", "#FMT_Sample.xml"), Path.Combine(p, "Etikett.xml"))
        Env.DialogAction = dateiWahl(Path.Combine(p, "Etikett.xml"))
        Click(f, "mnuImportFormat")
        Assert.Contains("^FDProfil^FS", Ctl(Of TextBox)(f, "txtFormat").Text)
        Click(f, "mnuSave")
        doc = XDocument.Load(Path.Combine(p, "System", "LABELFORMAT", "#FMT_Etikett.xml"))
        Assert.Contains("^FDProfil^FS", doc.Root.Element("LabelFormat").Element("DisplayText").Value)

        File.WriteAllText(Path.Combine(p, "Anzeige.xml"), "<dataentry><LabelFormat><Ident>3</Ident><DisplayText>^XA^FDA^FS^XZ</DisplayText><Text>^XA^FDT^FS^XZ</Text></LabelFormat></dataentry>")
        Env.DialogAction = dateiWahl(Path.Combine(p, "Anzeige.xml"))
        Click(f, "mnuImportFormat")
        Assert.Equal("^XA^FDA^FS^XZ", Ctl(Of TextBox)(f, "txtFormat").Text)
    End Sub

    ''' <summary>A save with a non-numeric ident keeps the listed format file as it was.</summary>
    <Fact>
    Public Sub SaveWithNonNumericIdentKeepsTheFormatFile()
        Dim p As String = Env.Start()
        ShowComObject("valroLix.clsLabelFunc", "ShowLabelFormatMnu", "frmPrintformat")
        Dim f As Form = Env.OpenForm("frmPrintformat")
        Dim ident As ToolStripTextBox = Ctl(Of ToolStripTextBox)(f, "txtFormatIdent")
        Env.WarteAuf(Function() ident.Text <> "")
        Dim datei As String = Path.Combine(p, "System", "LABELFORMAT", Ctl(Of String)(f, "aktFilename"))
        Dim vorher As String = File.ReadAllText(datei)
        Dim alt As String = ident.Text
        ident.Text = "x"
        Click(f, "mnuSave")
        Assert.Equal(vorher, File.ReadAllText(datei))
        ident.Text = alt
        Click(f, "mnuSave")
    End Sub

    ''' <summary>
    ''' A value goes to a PLC structure with the request handshake; a name the PLC lacks is refused.
    ''' </summary>
    <Fact>
    Public Sub WritesValueWithRequestAndRefusesUnknownName()
        Env.Start()
        Dim plc As New clsCommWithPLC(Env.appPath)
        Assert.True(plc.WriteVarToPLC(".LoadCount", 42, True))
        Dim v As Object = 0
        Assert.True(plc.ReadVarFromPLC(".LoadCount.value", v))
        Assert.Equal(42, CInt(v))
        Dim r As Object = False
        Assert.True(plc.ReadVarFromPLC(".LoadCount.bReq", r))
        Assert.True(CBool(r))
        Assert.False(plc.WriteVarToPLC(".NoSuchVar", 1, True))
    End Sub
End Class
