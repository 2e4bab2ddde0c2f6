' Drives the recipe editor end to end through its ProgId and its forms, and checks the recipe
' files, the min/max settings and PLC symbols read over ADS. Start does one-time setup on its
' first call: a working folder, TwinCAT detection, the ADS client and the dialog timer. On every
' call it restores the shipped recipes and shows the recipe list. The helpers reach private module
' fields, form controls and methods through reflection, and Warte pumps the message loop so form
' events run between steps. Because the editor object, its forms and the timer are shared, the
' tests must run one at a time, which the assembly attribute enforces.
Imports System.Reflection
Imports System.Xml

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The recipe editor as ProjNetMain's user function "Shell~ShowCOMObject~projNetRezept.clsNetRezept"
''' opens it: by its ProgId, show(); on a copy of machine/ (recipes in Rezepte\) with the PLC stand-in
''' on the shipped Maschine.tpy (the recipe GVL.Rezept and the production values GVL.RezeptAktuell).
''' </summary>
Public Class NetRezeptTests
    Private Shared appPath As String
    Private Shared maschine As String
    Private Shared client As TwinCAT.Ads.TcAdsClient
    ''' <summary>
    ''' Created by ProgId once and kept across tests, so module state such as the open forms and
    ''' minMaxSettings carries over from one test to the next.
    ''' </summary>
    Private Shared rezept As Object
    ''' <summary>
    ''' Set before the click that opens an input box; the timer types it in.
    ''' </summary>
    Private Shared eingabe As String
    Private Shared WithEvents Zeitgeber As Timer

    ' Message boxes are answered with OK; an input box gets the text of eingabe.
    Private Shared Sub Zeitgeber_Tick(sender As Object, e As EventArgs) Handles Zeitgeber.Tick
        ' ToList takes a copy, because setting DialogResult closes the form and so changes
        ' Application.OpenForms during the loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name.Contains("MessageBox") Then
                ' msgbox_text is a non-public field read by reflection; where the type has no such
                ' field, the caption is logged instead.
                Dim t = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Console.WriteLine("MessageBox: " & If(t Is Nothing, f.Text, CStr(t.GetValue(f))))
                f.DialogResult = DialogResult.OK
            ElseIf f.Modal AndAlso f.Controls.OfType(Of TextBox).Any() Then
                ' Any modal form with a text box counts as an input box, and only its first text
                ' box is filled.
                f.Controls.OfType(Of TextBox).First().Text = eingabe
                f.DialogResult = DialogResult.OK
            End If
        Next
    End Sub

    Private Shared Function Start() As Form
        ' appPath doubles as the flag that the one-time setup has already run.
        If appPath Is Nothing Then
            Dim m As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            ' Walks up from the test binaries to the first ancestor folder that holds machine.
            While Not Directory.Exists(Path.Combine(m.FullName, "machine"))
                m = m.Parent
            End While
            maschine = Path.Combine(m.FullName, "machine")
            ' A new GUID folder under the temp path keeps each run's files apart from the others.
            appPath = Path.Combine(Path.GetTempPath(), "projNetRezeptTests", Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(appPath)
            Process.Start("cp", "-r " & Path.Combine(maschine, "System") & " " & Path.Combine(maschine, "Maschine.tpy") & " " & appPath).WaitForExit()
            ' The link lets a lowercase "system" resolve to the copied System folder on a
            ' case-sensitive file system.
            Process.Start("ln", "-s System " & Path.Combine(appPath, "system")).WaitForExit()
            ' Relative paths used from here on resolve inside appPath.
            Directory.SetCurrentDirectory(appPath)
            ' TwinCAT 3 as the builder detects it (registry key, folder c:\twincat, the shipped setting); otherwise it
            ' runs as the office version without the XML data server.
            Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Beckhoff\TwinCAT3").Close()
            Directory.CreateDirectory("c:\twincat")
            ' The runtime on port 851 is put into Run before the client connects, so symbols can
            ' be read and written.
            TwinCAT.Ads.PlcRuntime.SetState("", 851, TwinCAT.Ads.AdsState.Run)
            client = New TwinCAT.Ads.TcAdsClient()
            client.Connect(851)
            Zeitgeber = New Timer With {.Interval = 50}
            Zeitgeber.Start()
            Dim cBuild As New ProjNetMain.clsConnBuilder(appPath, "")
        End If
        ' each test starts on the shipped recipes
        If Directory.Exists(Path.Combine(appPath, "Rezepte")) Then Directory.Delete(Path.Combine(appPath, "Rezepte"), True)
        ' Each test starts from the shipped recipes: the folder is deleted and copied again.
        Process.Start("cp", "-r " & Path.Combine(maschine, "Rezepte") & " " & appPath).WaitForExit()
        ' rezept is typed Object, so the call to show goes through CallByName.
        If rezept Is Nothing Then rezept = CreateObject("projNetRezept.clsNetRezept")
        CallByName(rezept, "show", CallType.Method)
        Dim liste As Form = Modul("fRezeptList")
        ' Refresh reloads the list from the folder that was just restored.
        Click(liste, "mnuRefresh")
        Warte(Function() liste.Visible)
        Return liste
    End Function

    Private Shared Sub Warte(bis As Func(Of Boolean), Optional ms As Integer = 10000)
        Dim ende As Date = Now.AddMilliseconds(ms)
        ' Polls every 10 ms while pumping events, for at most ms (10 s by default). A timeout
        ' returns silently, so the caller's assertion is what fails.
        While Now < ende AndAlso Not bis()
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        ' One more pass handles the events raised by the last step.
        Application.DoEvents()
    End Sub

    Private Shared Function Modul(name As String) As Object
        ' The module is Friend, so its fields are read as non-public statics.
        Return GetType(projNetRezept.clsNetRezept).Assembly.GetType("projNetRezept.modNetRezept").GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
    End Function

    Private Shared Function Feld(o As Object, name As String) As Object
        ' WithEvents controls are exposed as properties, so properties are tried first and fields
        ' second.
        Dim p = o.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(o)
    End Function

    Private Shared Sub Click(f As Object, name As String)
        ' PerformClick raises only the item's Click, which is enough for the handlers these tests
        ' reach.
        CType(Feld(f, name), ToolStripMenuItem).PerformClick()
        Application.DoEvents()
    End Sub

    Private Shared Sub Rufe(f As Object, name As String)
        ' Calls a parameterless method by name, public or not.
        f.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(f, Nothing)
    End Sub

    Private Shared Function Grid(f As Object) As DataGridView
        Return CType(Feld(f, "grid1"), DataGridView)
    End Function

    Private Shared Function Spalte(g As DataGridView, feldName As String) As Integer
        ' Columns are found by their bound field, not by their header; First throws if no column
        ' matches.
        Return g.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.DataPropertyName = feldName).Index
    End Function

    ''' <summary>The row whose column feldName shows text.</summary>
    Private Shared Function Zeile(g As DataGridView, feldName As String, text As String) As Integer
        Dim c As Integer = Spalte(g, feldName)
        For r As Integer = 0 To g.Rows.Count - 1
            If CStr(g(c, r).Value) = text Then Return r
        Next
        ' -1 means no row shows the text.
        Return -1
    End Function

    ''' <summary>The current row moves to the recipe of that name, as a click on it does.</summary>
    Private Shared Sub Waehle(liste As Form, name As String)
        Dim g = Grid(liste)
        g.CurrentCell = g(Spalte(g, "Rezept"), Zeile(g, "Rezept", name))
    End Sub

    ''' <summary>A user's edit of one cell: type the text, leave the cell.</summary>
    Private Shared Sub Tippe(g As DataGridView, row As Integer, feldName As String, text As String)
        g.CurrentCell = g(Spalte(g, feldName), row)
        ' BeginEdit(True) selects the cell's whole text; a read-only cell returns False.
        Assert.True(g.BeginEdit(True), "cell " & feldName & " can be edited")
        g.EditingControl.Text = text
        ' Marking the cell dirty makes EndEdit commit the typed text to the bound row.
        g.NotifyCurrentCellDirty(True)
        g.EndEdit()
        Application.DoEvents()
    End Sub

    Private Shared Function Wert(datei As String, xPath As String) As String
        Dim d As New XmlDocument
        d.Load(Path.Combine(appPath, "Rezepte", datei))
        Dim n = d.SelectSingleNode(xPath)
        ' Nothing when the path matches no node, so a missing element is told apart from an empty
        ' one.
        Return If(n Is Nothing, Nothing, n.InnerText)
    End Function

    ''' <summary>Opens a recipe of the list in the recipe form (Edit, F1), its first table shown.</summary>
    Private Shared Function Bearbeite(liste As Form, name As String) As Form
        Waehle(liste, name)
        Click(liste, "mnuEdit")
        Dim f As Form = Modul("fRezept")
        Warte(Function() f.Visible)
        Dim tv As TreeView = Feld(f, "TreeView1")
        ' Selecting the first node fills the grid with that node's table.
        tv.SelectedNode = tv.Nodes(0)
        Application.DoEvents()
        Return f
    End Function

    <Fact>
    Public Sub ListShowsTheRecipesOfTheFolder()
        Dim g = Grid(Start())
        ' Sorted, so the assertion does not depend on the list's order.
        Dim namen = Enumerable.Range(0, g.Rows.Count).Select(Function(r) CStr(g(Spalte(g, "Rezept"), r).Value)).OrderBy(Function(s) s).ToList()
        Assert.Equal({"A1", "A2"}, namen)
    End Sub

    <Fact>
    Public Sub CopyStartsFromTheSelectedRecipe()
        Dim liste = Start()
        Waehle(liste, "A1")
        eingabe = "Kopie"
        Click(liste, "mnuCopyRezept")
        ' The copy must match A1.xml character for character.
        Assert.Equal(File.ReadAllText(Path.Combine(appPath, "Rezepte", "A1.xml")), File.ReadAllText(Path.Combine(appPath, "Rezepte", "Kopie.xml")))
        Assert.True(Zeile(Grid(liste), "Rezept", "Kopie") >= 0, "the copy is listed")
    End Sub

    <Fact>
    Public Sub CopyIsTheSelectedRowAfterwards()
        Dim liste = Start()
        Waehle(liste, "A1")
        eingabe = "Kopie"
        Click(liste, "mnuCopyRezept")
        Dim g = Grid(liste)
        ' The current cell's row, not any listed row, must be the copy.
        Assert.Equal("Kopie", CStr(g(Spalte(g, "Rezept"), g.CurrentCell.RowIndex).Value))
    End Sub

    <Fact>
    Public Sub RefreshFromTheMasterBringsAllRecipesIntoLine()
        Dim liste = Start()
        ' A2 lacks Achse.Kraft of the master: it gets it as 0 and keeps its own values
        Click(liste, "mnuRefreshAllFromMaster")
        Assert.Equal("0", Wert("A2.xml", "//Rezept/Achse/Kraft"))
        Assert.Equal("200", Wert("A2.xml", "//Rezept/Speed"))
        Assert.Equal("Fein", Wert("A2.xml", "//Rezept/Name"))
    End Sub

    <Fact>
    Public Sub EditedValueIsSavedToTheRecipeFile()
        Dim f = Bearbeite(Start(), "A1")
        Dim g = Grid(f)
        Tippe(g, Zeile(g, "Bezeichnung", "Speed"), "Wert", "150")
        Click(f, "mnuSave")
        ' Name is checked as well, to show that saving one value leaves the others alone.
        Assert.Equal("150", Wert("A1.xml", "//Rezept/Speed"))
        Assert.Equal("Standard", Wert("A1.xml", "//Rezept/Name"))
    End Sub

    <Fact>
    Public Sub LoadProductionWritesTheRecipeToTheValuesInProduction()
        Dim liste = Start()
        Waehle(liste, "A2")
        Rufe(liste, "loadProd")
        ' Speed is read back as a Short, so the expected value carries the S suffix.
        Assert.Equal(200S, CShort(client.ReadSymbol("GVL.RezeptAktuell.Speed", GetType(Short), False)))
        Assert.Equal("Fein", CStr(client.ReadSymbol("GVL.RezeptAktuell.Name", GetType(String), False)))
        ' After loadProd the list is no longer visible.
        Assert.False(liste.Visible)
    End Sub

    <Fact>
    Public Sub RecipeFormKeepsMinMax()
        Dim f = Bearbeite(Start(), "A1")
        Dim g = Grid(f)
        Dim r As Integer = Zeile(g, "Bezeichnung", "Speed")
        ' Min and Max are editable after Edit On/Off; an edit is kept in the settings RezeptMinMax.
        Dim c1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid = Feld(f, "grid1")
        ' Min stays locked until edit mode is switched on.
        Assert.True(c1.Splits(0).DisplayColumns("Min").Locked)
        Click(f, "mnuEditOnOff")
        Assert.False(c1.Splits(0).DisplayColumns("Min").Locked)
        For Each m In {({"Min", "10"}), ({"Max", "300"})}
            Tippe(g, r, m(0), m(1))
        Next
        Dim mm As ProjNetMain.clsMySettings = Modul("minMaxSettings")
        ' The key is built as rezept.Min plus the variable's sub-name, here A1.Speed, which gives
        ' "rezept.Min.A1.Speed".
        Assert.Equal("10", mm("rezept.Min.A1.Speed"))
        Assert.Equal("300", mm("rezept.Max.A1.Speed"))
    End Sub
End Class
