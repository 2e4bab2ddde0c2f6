' Runs frmXMLEditor's menu handlers on a shown form and checks the files they write, the tree and
' grid they show, and the values written to and read from the runtime at port 801. Each test
' instance has its own temp folder with params.xml and a fresh form. The 200 ms timer closer runs
' CloseDialogs while a handler blocks in a modal window. It answers the PropertyDialog, file
' dialogs and folder dialogs from dialogFile and dialogFolder, and closes any other window after
' storing its text in messages. Private members are reached by reflection through Member. Open
' sets fname and clicks Reload, as the Open menu would.
Imports System.Reflection
Imports XML_Editor

''' <summary>
''' The editor's jobs through its own menu handlers: the form is shown under Xvfb, the file it works
''' on is set where its Open dialog would put it, and message boxes it opens are closed and kept.
''' </summary>
Public Class XMLEditorTests
    Implements IDisposable

    ''' <summary>
    ''' A GUID per instance keeps the folders of different tests apart.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "xmled_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly file As String
    Private ReadOnly frm As frmXMLEditor
    ''' <summary>
    ''' A forms timer ticks only while messages are pumped: during DoEvents, or inside a modal
    ''' dialog's loop.
    ''' </summary>
    Private ReadOnly closer As New Timer With {.Interval = 200}
    Private ReadOnly messages As New List(Of String)
    ' What the file dialogs answer: the file to open, the folder to choose.
    Private dialogFile As String
    ''' <summary>
    ''' Both must be set before the menu click that opens the dialogs.
    ''' </summary>
    Private dialogFolder As String

    Public Sub New()
        Directory.CreateDirectory(dir)
        file = Path.Combine(dir, "params.xml")
        System.IO.File.WriteAllText(file,
            "<?xml version=""1.0""?><dataentry><Achse><Speed>100</Speed><Limit>5.5</Limit></Achse><Name>Saege</Name></dataentry>")
        frm = New frmXMLEditor()
        AddHandler closer.Tick, AddressOf CloseDialogs
        ' The timer starts before the form is shown, so any window shown during load is already
        ' handled.
        closer.Start()
        frm.Show()
        ' Lets the form process its load and show messages before a test touches it.
        Application.DoEvents()
    End Sub

    ' Closes any other window (a message box the code opened), keeping its text.
    Private Sub CloseDialogs(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            ' Skips the editor form and hidden forms, so only a window that is actually open is
            ' answered.
            If f Is frm OrElse Not f.Visible Then Continue For
            If TypeOf f Is PropertyDialog Then
                ' choose the "MSG" data type and press OK
                Dim list = CType(GetType(PropertyDialog).GetProperty("ListBox1", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), ListBox)
                list.SelectedItem = "MSG"
                CType(GetType(PropertyDialog).GetProperty("OK_Button", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), Button).PerformClick()
                Continue For
            End If
            ' A window with a private field named owner is taken as the form of a common dialog,
            ' and owner is the dialog component.
            Dim ownerField = f.GetType().GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic)
            If ownerField IsNot Nothing Then
                ' a common dialog: answer it as a user would
                Dim owner = ownerField.GetValue(f)
                If TypeOf owner Is OpenFileDialog Then
                    Dim ff = BindingFlags.Instance Or BindingFlags.NonPublic
                    CType(GetType(FileDialog).GetField("fileNameComboBox", ff).GetValue(owner), ComboBox).Text = dialogFile
                    ' Typing the name and pressing the Open button lets the dialog close itself as
                    ' it would for a user.
                    CType(GetType(FileDialog).GetField("openSaveButton", ff).GetValue(owner), Button).PerformClick()
                    Continue For
                End If
                ' A folder dialog gets its path set; then setting DialogResult closes any such
                ' dialog with OK.
                If TypeOf owner Is FolderBrowserDialog Then CType(owner, FolderBrowserDialog).SelectedPath = dialogFolder
                f.DialogResult = DialogResult.OK
                Continue For
            End If
            ' No public accessor gives the box text, so every private string field of the form is
            ' joined instead.
            Dim texts = f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(f)))
            messages.Add(f.Text & ": " & String.Join(" ", texts))
            f.Close()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the timer first keeps CloseDialogs from running against a closed form.
        closer.Stop()
        frm.Close()
        frm.Dispose()
        Try
            ' A failed delete is swallowed, so cleanup cannot fail a test.
            Directory.Delete(dir, True)
        Catch
        End Try
    End Sub

    Private Function Member(Of T)(name As String) As T
        Dim flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim p = GetType(frmXMLEditor).GetProperty(name, flags)
        ' A property is tried first because WithEvents controls are properties; if neither a
        ' property nor a field exists, GetValue fails on Nothing.
        If p IsNot Nothing Then Return CType(p.GetValue(frm), T)
        Return CType(GetType(frmXMLEditor).GetField(name, flags).GetValue(frm), T)
    End Function

    Private Sub Click(item As String)
        Member(Of ToolStripMenuItem)(item).PerformClick()
        ' Lets the work queued by the click run before the test checks the result.
        Application.DoEvents()
    End Sub

    ' Loads the file as the Open menu does (fname is what Open sets), through Reload.
    Private Sub Open()
        ' fname is the private field that the Open menu would fill from its dialog.
        GetType(frmXMLEditor).GetField("fname", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frm, file)
        Click("ReloadToolStripMenuItem")
    End Sub

    Private ReadOnly Property Tree As TreeView
        Get
            Return Member(Of TreeView)("TreeView1")
        End Get
    End Property

    Private ReadOnly Property Grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Get
            Return Member(Of C1.Win.C1TrueDBGrid.C1TrueDBGrid)("DataGrid1")
        End Get
    End Property

    Private Function FindNode(nodes As TreeNodeCollection, text As String) As TreeNode
        For Each n As TreeNode In nodes
            ' Depth-first search that returns the first node in pre-order with the text.
            If n.Text = text Then Return n
            Dim c = FindNode(n.Nodes, text)
            If c IsNot Nothing Then Return c
        Next
        Return Nothing
    End Function

    ''' <summary>Pumps the form's events until the condition holds, at most half a minute.</summary>
    Private Function WaitFor(condition As Func(Of Boolean)) As Boolean
        ' 30 s deadline with 50 ms sleeps between pumps.
        Dim ende As Date = Now.AddSeconds(30)
        While Not condition() AndAlso Now < ende
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Return condition()
    End Function

    Private Sub SelectNode(text As String)
        ' Setting SelectedNode raises the selection handler that fills the grid; DoEvents lets it
        ' finish.
        Tree.SelectedNode = FindNode(Tree.Nodes, text)
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub OpenShowsTheFileAsTreeAndTheSelectedNodeInTheGrid()
        Open()
        ' The root node shows the file name without its extension.
        Assert.Equal("params", Tree.Nodes(0).Text)
        Assert.NotNull(FindNode(Tree.Nodes, "Achse"))
        SelectNode("Achse")
        ' Achse has two child values, Speed and Limit, so the grid has two rows.
        Assert.Equal(2, Grid.Rows.Count)
        Assert.Equal("Speed", Grid(0, 0))
        Assert.Equal("100", Grid(0, 1))
        Assert.Equal("Limit", Grid(1, 0))
    End Sub

    <Fact>
    Public Sub EditingACellWritesTheFileAndReloadShowsIt()
        Open()
        SelectNode("Achse")
        Grid.Focus()
        Grid.CurrentCell = Grid.Rows(0).Cells(1)
        ' The edit follows a user's steps: current cell, BeginEdit, editor text, mark dirty, then
        ' EndEdit to commit.
        Assert.True(Grid.BeginEdit(True))
        Grid.EditingControl.Text = "250"
        Grid.NotifyCurrentCellDirty(True)
        Assert.True(Grid.EndEdit())
        Application.DoEvents()

        Dim doc As New XmlDocument()
        doc.Load(file)
        ' The file already holds the edit without a Save, so committing a cell writes the file.
        Assert.Equal("250", doc.SelectSingleNode("/dataentry/Achse/Speed").InnerText)

        Click("ReloadToolStripMenuItem")
        ' Reload rebuilds the tree, so Achse must be selected again before the grid is read.
        SelectNode("Achse")
        Assert.Equal("250", Grid(0, 1))
    End Sub

    ' A file of records with an index column (as the data server writes arrays) is shown as plain
    ' tables, so the DataSet holds just the file's data and goes to the PLC as it is.
    <Fact>
    Public Sub WriteToPlcAndReadBackRestoresTheValues()
        ' The PLC (port 801) holds the program Achse that the file's first element names.
        System.IO.File.WriteAllText(Path.Combine(dir, "achse.tpy"), "<PlcProjectInfo><Symbols>" &
            "<Symbol><Name>Achse.index</Name><Type>DINT</Type><IGroup>16448</IGroup><IOffset>1000</IOffset><BitSize>32</BitSize></Symbol>" &
            "<Symbol><Name>Achse.Speed</Name><Type>DINT</Type><IGroup>16448</IGroup><IOffset>1004</IOffset><BitSize>32</BitSize></Symbol></Symbols></PlcProjectInfo>")
        ' The runtime at port 801 now holds Achse.index and Achse.Speed at the offsets the file's
        ' elements map to.
        TwinCAT.Ads.PlcRuntime.LoadTpy(Path.Combine(dir, "achse.tpy"), "", 801)
        System.IO.File.WriteAllText(file,
            "<?xml version=""1.0""?><dataentry><Achse><index>0</index><Speed>100</Speed></Achse></dataentry>")
        Open()
        ' For a file with an index column, the root shows the program name Achse instead of the
        ' file name.
        Assert.Equal("Achse", Tree.Nodes(0).Text)
        Click("WriteXMLToPLCToolStripMenuItem")
        ' change the file, then read the PLC's values back into it
        System.IO.File.WriteAllText(file,
            "<?xml version=""1.0""?><dataentry><Achse><index>0</index><Speed>1</Speed></Achse></dataentry>")
        ' The file was changed to Speed 1, so the 100 read back proves the value came from the
        ' PLC.
        Click("ReadValuesFromPLCToolStripMenuItem")
        ' No message box may open during the write or the read-back.
        Assert.Empty(messages)
        Dim doc As New XmlDocument()
        doc.Load(file)
        Assert.Equal("100", doc.SelectSingleNode("/dataentry/Achse/Speed").InnerText)
        Assert.Equal("Achse", Tree.Nodes(0).Text)
        Assert.Equal("100", Grid(0, 1).ToString())
    End Sub

    <Fact>
    Public Sub SaveWritesTheEditedTableBackToTheFile()
        System.IO.File.WriteAllText(file,
            "<?xml version=""1.0""?><dataentry><Achse><index>0</index><Speed>100</Speed></Achse></dataentry>")
        Open()
        Grid.Focus()
        Grid.CurrentCell = Grid.Rows(0).Cells(1)
        Assert.True(Grid.BeginEdit(True))
        Grid.EditingControl.Text = "300"
        Grid.NotifyCurrentCellDirty(True)
        Assert.True(Grid.EndEdit())
        ' Save runs with no tree node selected, so it writes the table shown at the root.
        Click("SaveToolStripMenuItem")
        Dim doc As New XmlDocument()
        doc.Load(file)
        Assert.Equal("300", doc.SelectSingleNode("/dataentry/Achse/Speed").InnerText)
    End Sub

    ' After a grid edit in the tree view, Save and the write to the PLC take the edited document.
    <Fact>
    Public Sub SaveAndWriteToPlcAfterTreeViewTakeTheEditedValues()
        ' This PLC holds only Achse.Speed, since the file here has no index element.
        System.IO.File.WriteAllText(Path.Combine(dir, "achse.tpy"), "<PlcProjectInfo><Symbols>" &
            "<Symbol><Name>Achse.Speed</Name><Type>DINT</Type><IGroup>16448</IGroup><IOffset>1004</IOffset><BitSize>32</BitSize></Symbol></Symbols></PlcProjectInfo>")
        TwinCAT.Ads.PlcRuntime.LoadTpy(Path.Combine(dir, "achse.tpy"), "", 801)
        System.IO.File.WriteAllText(file, "<?xml version=""1.0""?><dataentry><Achse><Speed>100</Speed></Achse></dataentry>")
        Open()
        SelectNode("Achse")
        Grid.Focus()
        Grid.CurrentCell = Grid.Rows(0).Cells(1)
        Assert.True(Grid.BeginEdit(True))
        Grid.EditingControl.Text = "250"
        Grid.NotifyCurrentCellDirty(True)
        Assert.True(Grid.EndEdit())
        Click("SaveToolStripMenuItem")
        Dim doc As New XmlDocument()
        doc.Load(file)
        ' Comparing the whole OuterXml also proves that Save added no elements or attributes.
        Assert.Equal("<dataentry><Achse><Speed>250</Speed></Achse></dataentry>", doc.DocumentElement.OuterXml)
        Click("WriteXMLToPLCToolStripMenuItem")
        Assert.Empty(messages)
        Dim plc As New TwinCAT.Ads.TcAdsClient()
        plc.Connect(801)
        ' A second client on the same port reads the DINT back as Integer.
        Assert.Equal(250, CInt(plc.ReadSymbol("Achse.Speed", GetType(Integer), False)))
    End Sub
    <Fact>
    Public Sub ParsingATpyWritesTheXmlDataAndTheMessageTask()
        ' The Open dialog gets this tpy, the folder dialog gets app, and CloseDialogs picks MSG in
        ' the PropertyDialog.
        dialogFile = Path.Combine(dir, "plc.tpy")
        System.IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plc.tpy"), dialogFile)
        dialogFolder = Path.Combine(dir, "app")
        Directory.CreateDirectory(dialogFolder)
        Click("ParsePLCPropertyToolStripMenuItem")
        ' Exactly one box may show, and it must report success.
        Assert.Single(messages)
        Assert.Contains("Job successful finished", messages(0))
        Dim msg As New XmlDocument()
        ' The parse writes its list under the chosen folder in MSG\MSG.xml.
        msg.Load(Path.Combine(dialogFolder, "MSG", "MSG.xml"))
        Assert.NotNull(msg.SelectSingleNode("/dataentry/MAIN/bAlarm"))
        ' The task file plc.tpe is written beside the parsed tpy.
        Assert.True(System.IO.File.Exists(Path.Combine(dir, "plc.tpe")))
    End Sub
End Class
