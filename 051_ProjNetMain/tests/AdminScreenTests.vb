Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports ProjNetMain

''' <summary>
''' ProjNetMain's administrative screens as a user reaches them in the running program: the builder
''' shows frmMain, its system menu (right mouse button) opens the screen.
''' </summary>
Public Class AdminScreenTests

    ''' <summary>frmMain of the running program, shown as the host shows it, the administrator logged in.</summary>
    Private Shared Function Main() As frmMain
        Env.Start()
        Admin()
        Env.cBuild.showMachine()
        Return Shown(Of frmMain)()
    End Function

    ''' <summary>The shown form of type T, once it is there.</summary>
    Friend Shared Function Shown(Of T As Form)() As T
        Dim ende As Date = Now.AddSeconds(20)
        Dim f As T = Nothing
        Do
            Env.Warte(50)
            f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
        Loop While f Is Nothing AndAlso Now < ende
        Assert.True(f IsNot Nothing, GetType(T).Name & " did not open")
        Return f
    End Function

    ''' <summary>Logs the sample administrator in (System\UserList.xml of machine/).</summary>
    Private Shared Sub Admin()
        modUserList.cUser.login("Admin", "admin")
    End Sub

    ''' <summary>Opens the form's system menu (its rights are applied then) and clicks the entry of that command.</summary>
    Private Shared Sub Menu(f As Form, id As clsMenuTag.SystemMenuID)
        Dim item As ToolStripItem = Nothing
        Dim all = Function(items As ToolStripItemCollection) items.Cast(Of ToolStripItem).Concat(items.OfType(Of ToolStripMenuItem).SelectMany(Function(i) i.DropDownItems.Cast(Of ToolStripItem)))
        Dim ende As Date = Now.AddSeconds(10)
        Do
            Dim cm As ContextMenuStrip = f.ContextMenuStrip
            If cm IsNot Nothing Then
                cm.Show(f, New Drawing.Point(10, 10))
                item = all(cm.Items).FirstOrDefault(Function(i) TypeOf i.Tag Is clsMenuTag AndAlso CType(i.Tag, clsMenuTag).menuId = id)
                cm.Close()
            End If
            If item Is Nothing Then Env.Warte(100)
        Loop While item Is Nothing AndAlso Now < ende
        Assert.True(item IsNot Nothing, id.ToString & " is not in the system menu of " & f.Name)
        Assert.True(item.Enabled, id.ToString & " is locked")
        item.PerformClick()
    End Sub

    ''' <summary>
    ''' Runs open, which shows a form of type T (mostly modal), lets act work on it once it is shown and
    ''' closes it when act left it open. Fails when no such form came up.
    ''' </summary>
    Friend Shared Sub Dialog(Of T As Form)(open As Action, act As Action(Of T))
        DialogNamed(GetType(T).Name, open, Sub(x) act(CType(x, T)))
    End Sub

    ''' <summary>As Dialog, for a form found by its type name (the file dialogs of Mono).</summary>
    Friend Shared Sub DialogNamed(typeName As String, open As Action, act As Action(Of Form))
        Dim seen As Boolean = False
        Dim err As Exception = Nothing
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick,
            Sub()
                Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso x.GetType().Name = typeName)
                ' A message box over the dialog (Mono's "No printers are installed." from a print preview's first paint)
                ' is answered by Env's timer first: a dialog closed under it keeps its modal loop running.
                If f Is Nothing OrElse Application.OpenForms.Cast(Of Form)().Any(Function(x) x.GetType().Name.Contains("MessageBox")) Then Return
                tm.Stop()
                seen = True
                Try
                    act(f)
                Catch ex As Exception
                    err = ex
                End Try
                If Not f.IsDisposed AndAlso f.Visible Then f.Close()
            End Sub
        tm.Start()
        open()
        Dim ende As Date = Now.AddSeconds(20)
        While Not seen AndAlso Now < ende
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        tm.Dispose()
        If err IsNot Nothing Then Throw New Exception(typeName & ": " & err.Message, err)
        Assert.True(seen, typeName & " did not open")
    End Sub

    ''' <summary>
    ''' Login from the system menu: the user picked in the login form with his password is logged in
    ''' with his rights; the user list is then open to him.
    ''' </summary>
    <Fact>
    Public Sub LoginFromTheMenu()
        Dim f = Main()
        Dialog(Of frmLogin)(Sub() Menu(f, clsMenuTag.SystemMenuID.Login),
            Sub(l)
                Assert.Contains("Admin", l.cboUser.Items.Cast(Of String))
                l.cboUser.Text = "Admin"
                l.txtPassword.Text = "admin"
                l.btnOK.PerformClick()
            End Sub)
        Assert.Equal("Admin", modUserList.cUser.currentUser)
        Assert.True(modUserList.cUser.isAdmin)
    End Sub

    ''' <summary>
    ''' User list: a new user is entered in frmEditUser (rights ticked there) and kept in
    ''' System\UserList.xml on Save.
    ''' </summary>
    <Fact>
    Public Sub UserListAddsAUser()
        Dim f = Main()
        Dialog(Of frmUserList)(Sub() Menu(f, clsMenuTag.SystemMenuID.UserList),
            Sub(l)
                Dialog(Of frmEditUser)(Sub() l.mnuNewUser.PerformClick(),
                    Sub(u)
                        u.UsernameTextBox.Text = "schulz"
                        u.PasswordTextBox.Text = "x1"
                        u.PasswordTextboxReplay.Text = "x1"
                        u.MemberTextBox.Text = "2"
                        u.btnOK.PerformClick()
                    End Sub)
                l.mnuSave.PerformClick()
            End Sub)
        Dim saved As New DataSet
        saved.ReadXml(Path.Combine(Env.appPath, "System", "UserList.xml"))
        Dim r = saved.Tables("Users").Select("UserName = 'schulz'").Single()
        Assert.Equal("x1", r("Password"))
        Assert.Equal("2", r("Member"))
    End Sub

    ''' <summary>Language: a flag button of frmLanguage switches the program's language.</summary>
    <Fact>
    Public Sub LanguageSwitchesFromTheMenu()
        Dim f = Main()
        Try
            Dialog(Of frmLanguage)(Sub() Menu(f, clsMenuTag.SystemMenuID.Language),
                Sub(l)
                    Dim b As Button = l.Panel1.Controls.OfType(Of Button)().Single(Function(x) x.Text = "English")
                    b.PerformClick()
                End Sub)
            Assert.Equal("English", modLanguage.aktLanguageStr)
        Finally
            modLanguage.changeLanguage("German")
        End Try
    End Sub

    ''' <summary>The log file screen opens from the menu with its columns (the Windows event log stays empty here).</summary>
    <Fact>
    Public Sub LogFileOpensFromTheMenu()
        Dim f = Main()
        Dialog(Of frmLogdatei)(Sub() Menu(f, clsMenuTag.SystemMenuID.Logdatei),
            Sub(l)
                Assert.Contains("Logdatei", l.Text)
                Assert.True(l.gridLogdatei.Columns.Count > 0)
            End Sub)
    End Sub

    ''' <summary>About names the user logged in.</summary>
    <Fact>
    Public Sub AboutShowsTheUser()
        Dim f = Main()
        Dialog(Of frmAbout)(Sub() Menu(f, clsMenuTag.SystemMenuID.About), Sub(a) Assert.Contains(modUserList.cUser.currentUser, a.lblUser.Text))
    End Sub

    ''' <summary>
    ''' Start-up list: frmStartup shows System\Startup.xml (the compress flag of machine/); a program
    ''' entered in frmStartupParameter is listed and saved with the list switched off.
    ''' </summary>
    <Fact>
    Public Sub StartupListFromTheMenu()
        Dim f = Main()
        ' The menu's handler.
        Dialog(Of frmStartup)(Sub() Env.cBuild.showStartUp(),
            Sub(s)
                Dialog(Of frmStartupParameter)(Sub() s.mnuAddStartup.PerformClick(),
                    Sub(p)
                        p.txtFile.Text = Path.Combine(Env.appPath, "Tool.exe")
                        p.txtPara.Text = "-x"
                        p.btnSave.PerformClick()
                    End Sub)
                Assert.Equal(1, s.lstStartup.Items.Count)
                s.chkActive.Checked = False
                s.mnuSave.PerformClick()
            End Sub)
        Dim xml As String = File.ReadAllText(Path.Combine(Env.appPath, "System", "Startup.xml"))
        Assert.Contains("Active=""0""", xml)
        Assert.Contains("File=""#Tool.exe"" Parameter=""-x""", xml)
    End Sub

    ''' <summary>The form resource editor of frmMain, opened from its system menu.</summary>
    Private Shared Function FormResources(f As frmMain) As frmEditFrmRes
        Admin()
        Menu(f, clsMenuTag.SystemMenuID.EditFormResource)
        Return Shown(Of frmEditFrmRes)()
    End Function

    ''' <summary>A click on the button of a grid cell (the grid's own event path).</summary>
    Friend Shared Sub CellButton(grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, row As Integer, col As String)
        grid.Row = row
        Dim c As Integer = grid.Columns.IndexOf(col)
        GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {New DataGridViewCellEventArgs(c, row)})
    End Sub

    ''' <summary>The grid row whose column col holds val.</summary>
    Friend Shared Function RowOf(grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, col As String, val As String) As Integer
        Return Enumerable.Range(0, grid.Rows.Count).First(Function(r) Convert.ToString(grid(r, col)) = val)
    End Function

    ''' <summary>
    ''' Form resources: frmEditFrmRes lists frmMain's controls; a menu text changed in frmEditUserText
    ''' (the Text column's button) and saved shows on frmMain and is kept in the language texts.
    ''' </summary>
    <Fact>
    Public Sub FormResourceEditorChangesAText()
        Dim f = Main()
        Dim e = FormResources(f)
        Assert.StartsWith("Form Resource = ", e.Text)
        Dialog(Of frmEditUserText)(Sub() CellButton(e.grid, RowOf(e.grid, "Name", "mnuExit"), "Text"),
            Sub(t)
                Assert.Equal("Ende", t.txtUserText.Text)
                t.txtUserText.Text = "Beenden"
                t.btnOK.PerformClick()
            End Sub)
        e.mnuSave.PerformClick()
        Env.Warte(100)
        Assert.False(e.Visible)
        Assert.Equal("Beenden", Sql("SELECT German FROM Resources WHERE ResourceKey LIKE '~mnu.txt.frmMain~mnuExit%'").Single())
        ' frmMain, activated again (what the window manager does, which Xvfb lacks), loads its texts anew.
        GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
        Assert.Equal("Beenden", f.mnuExit.Text)
    End Sub

    ''' <summary>
    ''' Languages: from the form resource editor the language texts (frmEditResource) open; a new
    ''' language made in frmGenNewLanguage becomes a column of System\LanguageStrings.mdb, and
    ''' frmDeleteLanguage removes it again.
    ''' </summary>
    <Fact>
    Public Sub NewAndDeletedLanguage()
        Dim f = Main()
        Dim e = FormResources(f)
        Try
            Dialog(Of frmEditResource)(Sub() e.mnuLanguageResource.PerformClick(),
                Sub(r)
                    Dialog(Of frmGenNewLanguage)(Sub() r.mnuGenerateNewLanguage.PerformClick(),
                        Sub(g)
                            g.ComboBox1.Text = "French"
                            g.btnGenerate.PerformClick()
                        End Sub)
                    Assert.True(modResource.res.langImplemeted("French"))
                    Assert.Contains("French", LanguageColumns())
                    Dialog(Of frmDeleteLanguage)(Sub() r.mnuDeleteLanguage.PerformClick(),
                        Sub(d)
                            Assert.Contains("French", d.ComboBox1.Items.Cast(Of String))
                            d.ComboBox1.Text = "French"
                            d.btnDelete.PerformClick()
                        End Sub)
                    Assert.DoesNotContain("French", LanguageColumns())
                End Sub)
        Finally
            e.ende()
        End Try
    End Sub

    ''' <summary>A built-in language typed into frmDeleteLanguage (not in its list) stays.</summary>
    <Fact>
    Public Sub BuiltInLanguageIsNotDeleted()
        Dim e = FormResources(Main())
        Try
            Dialog(Of frmEditResource)(Sub() e.mnuLanguageResource.PerformClick(),
                Sub(r) Dialog(Of frmDeleteLanguage)(Sub() r.mnuDeleteLanguage.PerformClick(),
                    Sub(d)
                        d.ComboBox1.Text = "English"
                        d.btnDelete.PerformClick()
                    End Sub))
            Assert.Contains("English", LanguageColumns())
        Finally
            e.ende()
        End Try
    End Sub

    Private Shared Function LanguageColumns() As List(Of String)
        Return Sql("SELECT name FROM pragma_table_info('Resources')")
    End Function

    ''' <summary>The first column of a query on System\LanguageStrings.mdb.</summary>
    Private Shared Function Sql(query As String) As List(Of String)
        Dim vals As New List(Of String)
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(Env.appPath, "System", "LanguageStrings.mdb"))
            conn.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand(query, conn)
                Using rd = cmd.ExecuteReader()
                    While rd.Read()
                        vals.Add(Convert.ToString(rd.GetValue(0)))
                    End While
                End Using
            End Using
        End Using
        Return vals
    End Function

    ''' <summary>Answers Mono's file dialog (open or save) with a file name.</summary>
    Friend Shared Sub FileDialog(open As Action, fileName As String)
        DialogNamed("DialogForm", open,
            Sub(d)
                d.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).OrderBy(Function(c) c.Top).First().Text = fileName
                d.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
            End Sub)
    End Sub

    ''' <summary>
    ''' Settings: the Settings menu of the form resource editor opens frmEditSettings on
    ''' System\ProjectSettings.xse; a changed value is saved to the file.
    ''' </summary>
    <Fact>
    Public Sub SettingsAreEditedAndSaved()
        Dim f = Main()
        Dim e = FormResources(f)
        Try
            e.mnuSettings.DropDownItems.Find("ProjectSettings", True).First().PerformClick()
            Dim s = Shown(Of frmEditSettings)()
            Dim r As Integer = RowOf(s.grid, "Setting", "EarlyInit3Class")
            s.grid(r, "Value") = "NordaRa.clsNordaRa2"
            s.mnuSave.PerformClick()
            Assert.Contains("<Value>NordaRa.clsNordaRa2</Value>", File.ReadAllText(Path.Combine(Env.appPath, "System", "ProjectSettings.xse")))
        Finally
            e.ende()
        End Try
    End Sub

    ''' <summary>
    ''' User rights: the UserRights button of a row opens frmEditUserRights; the groups ticked there
    ''' are the control's rights (1 = Supervisor).
    ''' </summary>
    <Fact>
    Public Sub UserRightsOfAControl()
        Dim f = Main()
        Dim e = FormResources(f)
        Try
            Dim r As Integer = RowOf(e.grid, "Name", "mnuCNC")
            Dialog(Of frmEditUserRights)(Sub() CellButton(e.grid, r, "UserRights"),
                Sub(u)
                    Assert.Equal("Supervisor", u.clbRights.Items(1))
                    u.clbRights.SetItemChecked(1, True)
                    u.btnOK.PerformClick()
                End Sub)
            Assert.Equal("1", Convert.ToString(e.grid(r, "UserRights")))
        Finally
            e.ende()
        End Try
    End Sub

    ''' <summary>
    ''' Grid resources: the form resource editor of the settings screen offers its grid;
    ''' frmEditGridRes changes a column caption (frmEditUserText), which the settings grid shows
    ''' after saving.
    ''' </summary>
    <Fact>
    Public Sub GridResourceChangesAColumnCaption()
        Dim f = Main()
        Dim e = FormResources(f)
        Try
            e.mnuSettings.DropDownItems.Find("ProjectSettings", True).First().PerformClick()
            Dim s = Shown(Of frmEditSettings)()
            Try
                Menu(s, clsMenuTag.SystemMenuID.EditFormResource)
                Env.Warte(100)
                Assert.Equal("Form Resource = EditUserSettings", e.Text)
                Assert.True(e.mnuGrid.Visible)
                e.mnuGrid.DropDownItems(0).PerformClick()
                Dim g = Shown(Of frmEditGridRes)()
                Dialog(Of frmEditUserText)(Sub() CellButton(g.grid, RowOf(g.grid, "DataField", "Value"), "Caption"),
                    Sub(t)
                        t.txtUserText.Text = "Wert"
                        t.btnOK.PerformClick()
                    End Sub)
                g.mnuSave.PerformClick()
                Env.Warte(100)
                Assert.Equal("Wert", s.grid.Columns("Value").Caption)
            Finally
                s.Close()
            End Try
        Finally
            e.ende()
        End Try
    End Sub

    ''' <summary>
    ''' Resource export and import: all texts go to an Excel file (frmResourceExport, file dialog);
    ''' a language database picked in the import (frmResourceImport) fills the English text of its
    ''' German text.
    ''' </summary>
    <Fact>
    Public Sub ResourceExportAndImport()
        Dim f = Main()
        Dim e = FormResources(f)
        Dim xls As String = Path.Combine(Env.appPath, "Export", "Texte.xls")
        Dim mdb As String = Path.Combine(Env.appPath, "Export", "Uebersetzung.mdb")
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & mdb)
            conn.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand("CREATE TABLE Resources (ID INTEGER PRIMARY KEY, ResourceKey TEXT, German MEMO, English MEMO); INSERT INTO Resources (ResourceKey, German, English) VALUES ('1', 'Logdatei', 'Log file');", conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Try
            Dialog(Of frmEditResource)(Sub() e.mnuLanguageResource.PerformClick(),
                Sub(r)
                    Dialog(Of frmResourceExport)(Sub() r.mnuAllResourcesToExcelxls.PerformClick(),
                        Sub(x)
                            Assert.Contains("English", x.chkl.Items.Cast(Of String))
                            x.chkl.SetItemChecked(x.chkl.Items.IndexOf("English"), True)
                            FileDialog(Sub() x.btnExport.PerformClick(), xls)
                        End Sub)
                    Assert.True(File.Exists(xls))

                    Dialog(Of frmResourceImport)(Sub() FileDialog(Sub() r.ImportFromMDB.PerformClick(), mdb),
                        Sub(i)
                            Assert.Equal({"English"}, i.chkl.Items.Cast(Of String))
                            i.btnImport.PerformClick()
                        End Sub)
                End Sub)
            Assert.Equal("Log file", Sql("SELECT English FROM Resources WHERE ResourceKey LIKE '~mnu.txt.frmMain~Logdatei%'").Single())
        Finally
            e.ende()
        End Try
    End Sub

    ''' <summary>Gives a function button of frmMain its user function in the form resource editor (frmEditUserFkt) and saves.</summary>
    Private Shared Sub SetButtonFunction(f As frmMain, button As String, fkt As String, subFkt As String, path As String)
        Dim e = FormResources(f)
        Dialog(Of frmEditUserFkt)(Sub() CellButton(e.grid, RowOf(e.grid, "Name", button), "UserFkt"),
            Sub(u)
                u.cboFkt.Text = fkt
                u.cboSubFkt.Text = subFkt
                u.txtPath.Text = path
                u.txtParameter.Text = ""
                u.btnOK.PerformClick()
            End Sub)
        Assert.Equal(fkt & "~" & subFkt & "~" & path, Convert.ToString(e.grid(RowOf(e.grid, "Name", button), "UserFkt")))
        e.mnuSave.PerformClick()
        ' frmMain, activated again, builds its buttons anew.
        GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
    End Sub

    ''' <summary>A click (press and release of the left mouse button) on a function button.</summary>
    Private Shared Sub Press(f As Form, button As String)
        Dim b As Control = f.Controls.Find(button, True).First()
        Dim a As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(b, {a})
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(b, {a})
    End Sub

    ''' <summary>
    ''' Function buttons and user functions: a button given Shell~ShowCOMObject~ProgId runs the
    ''' object's show method when pressed; the object is made once and kept.
    ''' </summary>
    <Fact>
    Public Sub FunctionButtonShowsACOMObject()
        Dim f = Main()
        SetButtonFunction(f, "btnF01", "Shell", "ShowCOMObject", "AdminTests.Probe")
        Probe.Shown = 0
        Press(f, "btnF01")
        Assert.Equal(1, Probe.Shown)
        Press(f, "btnF01")
        Assert.Equal(2, Probe.Shown)
        Assert.Equal(1, Probe.Made)
    End Sub

    ''' <summary>The Access user function (Shell~EditMDB~file) shows the tables of a database in frmAccessData.</summary>
    <Fact>
    Public Sub FunctionButtonOpensADatabase()
        Dim f = Main()
        SetButtonFunction(f, "btnF02", "Shell", "EditMDB", "System\Storage.mdb")
        Press(f, "btnF02")
        Dim a = Shown(Of frmAccessData)()
        Try
            Assert.True(a.gridList.Rows.Count > 0)
        Finally
            a.Close()
        End Try
    End Sub

    ''' <summary>
    ''' A cell edit that frmAccessData can't write (a number of System\Konvert.mdb cleared: Ctrl+0, as Mono's
    ''' grid takes no empty text for a number, then the edit ends) is reported, not left looking saved.
    ''' </summary>
    <Fact>
    Public Sub FunctionButtonDatabaseEditNotWrittenIsReported()
        Dim f = Main()
        Env.cBuild.showPlcErrList()
        SetButtonFunction(f, "btnF02", "Shell", "EditMDB", "System\Konvert.mdb")
        Press(f, "btnF02")
        Dim a = Shown(Of frmAccessData)()
        Dim nonPublic = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Try
            Dim r = a.gridList.GetCellDisplayRectangle(0, RowOf(a.gridList, "Name", "Konvert"), True)
            GetType(Control).GetMethod("OnMouseUp", nonPublic).Invoke(a.gridList, {New MouseEventArgs(MouseButtons.Left, 1, r.X + 5, r.Y + 5, 0)})
            a.grid.CurrentCell = a.grid.Rows(0).Cells("WerkzNr")
            GetType(DataGridView).GetMethod("ProcessDataGridViewKey", nonPublic).Invoke(a.grid, {New KeyEventArgs(Keys.Control Or Keys.D0)})
            GetType(DataGridView).GetMethod("OnCellEndEdit", nonPublic).Invoke(a.grid, {New DataGridViewCellEventArgs(a.grid.CurrentCell.ColumnIndex, 0)})
            Assert.True(PlcScreenTests.Bis(Function() modADS.cErrorList.errTblHist.Rows.Cast(Of DataRow).Any(Function(m) Convert.ToString(m("Meldetext")).StartsWith("Invalid value"))))
        Finally
            a.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Print menu: PrintForm keeps a picture of the screen (Bilder\ScreenCapture, printed by the
    ''' shell's print verb where there is one); PrintGrid1 shows the print preview of the first grid.
    ''' </summary>
    <Fact>
    Public Sub PrintMenuEntries()
        Dim f = Main()
        ' The picture is saved by libgdiplus, which takes the code's backslashes literally (no
        ' MONO_IOMAP there): one file of that name beside the machine folder.
        Dim png As String = Env.appPath.Substring(Env.appPath.LastIndexOf("/"c) + 1) & "\Bilder\ScreenCapture\frmMain.Png"
        Dim pictures = Function() Directory.GetFiles(Path.GetDirectoryName(Env.appPath)).Select(Function(x) x.Substring(x.LastIndexOf("/"c) + 1)).ToList()
        Assert.DoesNotContain(png, pictures())
        Menu(f, clsMenuTag.SystemMenuID.PrintForm)
        Assert.Contains(png, pictures())
        Dialog(Of frmLogdatei)(Sub() Menu(f, clsMenuTag.SystemMenuID.Logdatei),
            Sub(l) Dialog(Of PrintPreviewDialog)(Sub() Menu(l, clsMenuTag.SystemMenuID.PrintGrid1), Sub(p) Assert.NotNull(p.Document)))
    End Sub

    ''' <summary>
    ''' The extern fault list: a function button with Extern~ShowError1~folder shows the fault list
    ''' and history another station writes to folder\XML (CurrendErrList.xml, CurrendErrListHist.xml).
    ''' </summary>
    <Fact>
    Public Sub ExternFaultListFromAStation()
        Dim station As String = Path.Combine(Env.Folder(), "Station2")
        Directory.CreateDirectory(Path.Combine(station, "XML"))
        File.WriteAllText(Path.Combine(station, "XML", "CurrendErrList.xml"), "<errDataSet><errTable><ID>7</ID><Lfd-Nr>1</Lfd-Nr><Prior>1</Prior><Bereich>Presse</Bereich><Meldetext>Schutztuer offen</Meldetext><Date>2026-12-14 08:00:00</Date></errTable></errDataSet>")
        File.WriteAllText(Path.Combine(station, "XML", "CurrendErrListHist.xml"), "<errDataSet><errTable><ID>5</ID><Lfd-Nr>1</Lfd-Nr><Meldetext>Luftdruck fehlt</Meldetext><Date>2026-12-14 07:00:00</Date></errTable><errTable><ID>7</ID><Lfd-Nr>2</Lfd-Nr><Meldetext>Schutztuer offen</Meldetext><Date>2026-12-14 08:00:00</Date></errTable></errDataSet>")
        Dim f = Main()
        SetButtonFunction(f, "btnF03", "Extern", "ShowError1", station)
        Press(f, "btnF03")
        Dim x = Shown(Of frmExternErrorList)()
        Try
            Dim t0 As Date = Now
            While x.gridHist.Rows.Count < 2 AndAlso Now < t0.AddSeconds(15)
                Env.Warte(100)
            End While
            Assert.Equal("Schutztuer offen", Convert.ToString(x.grid(0, "Meldetext")))
            Assert.Equal(2, x.gridHist.Rows.Count)
        Finally
            x.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The extern fault list rereads the station's fault file when it is back after a while away,
    ''' also with its old write time (a copy that keeps its time).
    ''' </summary>
    <Fact>
    Public Sub ExternFaultListRereadsAFileThatIsBack()
        Env.Start()
        Dim station As String = Path.Combine(Env.Folder(), "Station3")
        Dim errFile As String = Path.Combine(station, "XML", "CurrendErrList.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(errFile))
        Dim xml As String = "<errDataSet><errTable><ID>7</ID><Lfd-Nr>1</Lfd-Nr><Meldetext>Schutztuer offen</Meldetext><Date>2026-12-14 08:00:00</Date></errTable></errDataSet>"
        File.WriteAllText(errFile, xml)
        Dim written As Date = File.GetLastWriteTime(errFile)
        Dim x As New frmExternErrorList With {.errorPath = station}
        x.showErrorList()
        Dim shows = Function(text As String) Env.WarteAuf(Function() x.grid.Rows.Count = 1 AndAlso Convert.ToString(x.grid(0, "Meldetext")) = text)
        Try
            Assert.True(shows("Schutztuer offen"))
            File.Delete(errFile)
            Assert.True(shows("No Error comunication active!"))
            File.WriteAllText(errFile, xml)
            File.SetLastWriteTime(errFile, written)
            Assert.True(shows("Schutztuer offen"))
        Finally
            x.Close()
        End Try
    End Sub

    ''' <summary>
    ''' PLC fault history: messages the program logs with history (a login) appear in the history grid
    ''' of frmErrorList, Delete History empties it.
    ''' </summary>
    <Fact>
    Public Sub FaultHistory()
        Main()
        Env.cBuild.showPlcErrList()
        Dim l = Shown(Of frmErrorList)()
        Admin()
        Dim hist = Function() Enumerable.Range(0, l.gridHist.Rows.Count).Select(Function(r) Convert.ToString(l.gridHist(r, "Meldetext"))).ToList()
        Dim t0 As Date = Now
        While Not hist().Any(Function(m) m.StartsWith("Login: Admin")) AndAlso Now < t0.AddSeconds(10)
            Env.Warte(100)
        End While
        Assert.Contains(hist(), Function(m) m.StartsWith("Login: Admin"))
        l.mnuDeleteHistory.PerformClick()
        Env.Warte(100)
        Assert.Empty(hist())
    End Sub

    ''' <summary>
    ''' PLC faults: the fault file of machine\SPS-Fehler gives the fault table; a message number the
    ''' PLC puts in its message array shows in frmErrorList with its text. The fault editor (Edit)
    ''' lists the fault tables; a text edited there is the one the fault list shows next.
    ''' </summary>
    <Fact>
    Public Sub PlcFaultAndTheFaultEditor()
        Main()
        Env.cBuild.showPlcErrList()
        Dim l = Shown(Of frmErrorList)()
        Dim faults = Function() Enumerable.Range(0, l.grid.Rows.Count).Select(Function(r) Convert.ToString(l.grid(r, "Meldetext"))).ToList()
        Dim raise = Sub(id As UInteger) Env.client.WriteSymbol("GVL.collect_msg_current_array", New UInteger() {id, 0, 0, 0, 0, 0, 0, 0, 0, 0}, False)
        Try
            raise(2)
            Assert.True(PlcScreenTests.Bis(Function() faults().SequenceEqual({"Luftdruck fehlt"})))
            Dialog(Of frmEditPlcError)(Sub() l.mnuEdit.PerformClick(),
                Sub(e)
                    Dim table = e.mnuEdit.DropDownItems.Cast(Of ToolStripItem).Single()
                    Assert.Equal("MAIN", table.Text)
                    table.PerformClick()
                    e.grid.CurrentCell = e.grid.Rows(1).Cells("Meldetext")
                    Assert.Equal("Not-Aus betaetigt", e.grid.CurrentCell.Value)
                    Assert.True(e.grid.BeginEdit(True))
                    e.grid.EditingControl.Text = "Not-Aus gedrueckt"
                    e.grid.EndEdit()
                End Sub)
            raise(1)
            Assert.True(PlcScreenTests.Bis(Function() faults().SequenceEqual({"Not-Aus gedrueckt"})))
        Finally
            raise(0)
        End Try
    End Sub

    ''' <summary>
    ''' The fault list reads the PLC's message array and nothing past it: with the array full, a fault
    ''' number in the variable behind it (MAIN.Speed) is no message.
    ''' </summary>
    <Fact>
    Public Sub PlcFaultListReadsOnlyTheMessageArray()
        Main()
        Env.cBuild.showPlcErrList()
        Dim l = Shown(Of frmErrorList)()
        Dim faults = Function() Enumerable.Range(0, l.grid.Rows.Count).Select(Function(r) Convert.ToString(l.grid(r, "Meldetext"))).ToList()
        Dim speed = Env.client.ReadSymbol("MAIN.Speed", GetType(Integer), False)
        Try
            Env.client.WriteSymbol("MAIN.Speed", 1, False)
            Env.client.WriteSymbol("GVL.collect_msg_current_array", New UInteger() {2, 3, 4, 5, 6, 7, 8, 9, 10, 11}, False)
            Assert.True(PlcScreenTests.Bis(Function() faults().Count >= 10))
            Assert.DoesNotContain(faults(), Function(m) m.StartsWith("Not-Aus"))
        Finally
            Env.client.WriteSymbol("GVL.collect_msg_current_array", New UInteger(9) {}, False)
            Env.client.WriteSymbol("MAIN.Speed", speed, False)
        End Try
    End Sub

    ''' <summary>
    ''' The Help user function (Help~Show~file under appPath) opens the help file; a missing file is
    ''' reported. Mono has no program for a .chm: the start fails and the code logs it.
    ''' </summary>
    <Fact>
    Public Sub FunctionButtonOpensHelp()
        Dim f = Main()
        Env.cBuild.showPlcErrList()
        Dim hist = Function() modADS.cErrorList.errTblHist.Rows.Cast(Of DataRow).Select(Function(r) Convert.ToString(r("Meldetext"))).ToList()
        Dim chm As String = Env.appPath & "\Help\Handbuch.chm"
        SetButtonFunction(f, "btnF04", "Help", "Show", "Help\Handbuch.chm")
        Press(f, "btnF04")
        Assert.True(PlcScreenTests.Bis(Function() hist().Any(Function(m) m.StartsWith("File not found") AndAlso m.EndsWith(chm))))
        File.WriteAllText(Path.Combine(Env.appPath, "Help", "Handbuch.chm"), "")
        Press(f, "btnF04")
        Assert.True(PlcScreenTests.Bis(Function() hist().Contains("Error start Process: " & chm & " Parameter: ")))
    End Sub

    ''' <summary>
    ''' Rights after a login: a screen whose system menu was built for the operator (the autostart user,
    ''' without the administration right) gives the administrator who logs in from it his entries
    ''' (the user list) enabled.
    ''' </summary>
    <Fact>
    Public Sub AdminLoginFromAnOperatorsScreen()
        Dim f = Main()
        modUserList.cUser.autoLogin()
        Dialog(Of frmLogdatei)(Sub() Menu(f, clsMenuTag.SystemMenuID.Logdatei),
            Sub(l)
                Dialog(Of frmLogin)(Sub() Menu(l, clsMenuTag.SystemMenuID.Login),
                    Sub(x)
                        x.cboUser.Text = "Admin"
                        x.txtPassword.Text = "admin"
                        x.btnOK.PerformClick()
                    End Sub)
                Dialog(Of frmUserList)(Sub() Menu(l, clsMenuTag.SystemMenuID.UserList), Sub(u) Assert.True(u.Visible))
            End Sub)
    End Sub

    ''' <summary>
    ''' The editors behind the buttons of the form resource grid: the PLC function (frmEditPLCFkt)
    ''' and the confirmation text (frmEditUserMsg) are written to the row; the colour and image
    ''' editors (frmEditColor, frmEditImage) open and are left with Cancel.
    ''' </summary>
    <Fact>
    Public Sub FormResourceCellEditors()
        Dim f = Main()
        Dim e = FormResources(f)
        Try
            Dim r As Integer = RowOf(e.grid, "Name", "mnuCNC")
            Dialog(Of frmEditPLCFkt)(Sub() CellButton(e.grid, r, "PLCFkt"),
                Sub(p)
                    p.txtPLC.Text = ".CNCRequest"
                    p.btnOK.PerformClick()
                End Sub)
            Assert.Equal(".CNCRequest", Convert.ToString(e.grid(r, "PLCFkt")))
            Dialog(Of frmEditUserMsg)(Sub() CellButton(e.grid, r, "Msg"),
                Sub(m)
                    m.txtUserMsg.Text = "CNC starten?"
                    m.btnOK.PerformClick()
                End Sub)
            Assert.Equal("CNC starten?", Convert.ToString(e.grid(r, "Msg")))
            Dialog(Of frmEditColor)(Sub() CellButton(e.grid, r, "BackColor"), Sub(c) c.btnCancel.PerformClick())
            Dialog(Of frmEditImage)(Sub() CellButton(e.grid, r, "Image"), Sub(i) i.btnCancel.PerformClick())
        Finally
            e.ende()
        End Try
    End Sub

    ''' <summary>
    ''' The drop-down list editor (frmEditDropDown) behind the DropDownTable button of a column in
    ''' the grid resource.
    ''' </summary>
    <Fact>
    Public Sub GridResourceCellEditors()
        Dim f = Main()
        Dim e = FormResources(f)
        Try
            e.mnuSettings.DropDownItems.Find("ProjectSettings", True).First().PerformClick()
            Dim s = Shown(Of frmEditSettings)()
            Try
                Menu(s, clsMenuTag.SystemMenuID.EditFormResource)
                e.mnuGrid.DropDownItems(0).PerformClick()
                Dim g = Shown(Of frmEditGridRes)()
                Try
                    Dialog(Of frmEditDropDown)(Sub() CellButton(g.grid, RowOf(g.grid, "DataField", "Value"), "DropDownTable"), Sub(d) d.btnCancel.PerformClick())
                Finally
                    g.ende()
                End Try
            Finally
                s.Close()
            End Try
        Finally
            e.ende()
        End Try
    End Sub

    ''' <summary>
    ''' The grid style of a grid resource (Grid Style menu of frmEditGridRes): the DataView button
    ''' opens frmEditDataView, whose choice is saved with the grid resource.
    ''' </summary>
    <Fact>
    Public Sub GridStyleDataView()
        GridStyle(Sub(g)
                      Dialog(Of frmEditDataView)(Sub() CellButton(g.grid, 0, "DataView"),
                          Sub(d)
                              d.cboDataView.SelectedIndex = 2
                              d.btnOK.PerformClick()
                          End Sub)
                  End Sub)
        Assert.Equal("2", Convert.ToString(SavedGrid()("DataView")))
    End Sub

    ''' <summary>The Font button of the grid style opens frmEditGridFont; its sizes are saved with the grid resource.</summary>
    <Fact>
    Public Sub GridStyleFont()
        GridStyle(Sub(g)
                      Dialog(Of frmEditGridFont)(Sub() CellButton(g.grid, 0, "Font"),
                          Sub(d)
                              d.txtFontSize.Text = "14"
                              d.txtCapFontSize.Text = "16"
                              d.txtCapFont.Text = "2"
                              d.btnOK.PerformClick()
                          End Sub)
                  End Sub)
        Assert.Equal("14#16#2", Convert.ToString(SavedGrid()("Font")))
    End Sub

    ''' <summary>Opens the grid resource of the settings screen in grid style, lets act edit it and saves.</summary>
    Private Shared Sub GridStyle(act As Action(Of frmEditGridRes))
        Dim f = Main()
        Dim e = FormResources(f)
        Try
            e.mnuSettings.DropDownItems.Find("ProjectSettings", True).First().PerformClick()
            Dim s = Shown(Of frmEditSettings)()
            Try
                Menu(s, clsMenuTag.SystemMenuID.EditFormResource)
                e.mnuGrid.DropDownItems(0).PerformClick()
                Dim g = Shown(Of frmEditGridRes)()
                g.mnuGridStyle.PerformClick()
                act(g)
                g.mnuSave.PerformClick()
            Finally
                s.Close()
            End Try
        Finally
            e.ende()
        End Try
    End Sub

    ''' <summary>The Grid row of the settings screen's grid resource as saved.</summary>
    Private Shared Function SavedGrid() As DataRow
        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(Env.appPath, "LangRes", "Grid", "SystemRes", "EditSettings.xgrd"))
        Return ds.Tables("Grid").Rows(0)
    End Function

    ''' <summary>
    ''' Gives the settings grid's Value column the job names as its drop-down table (frmEditDropDown, saved)
    ''' and opens that drop-down's resource from the Grid menu of the form resource editor.
    ''' </summary>
    Private Shared Function JobNameDropDown(e As frmEditFrmRes, s As frmEditSettings) As frmEditGridDropDownRes
        Menu(s, clsMenuTag.SystemMenuID.EditFormResource)
        e.mnuGrid.DropDownItems(0).PerformClick()
        Dim g = Shown(Of frmEditGridRes)()
        Dialog(Of frmEditDropDown)(Sub() CellButton(g.grid, RowOf(g.grid, "DataField", "Value"), "DropDownTable"),
            Sub(d)
                d.txtDatabase.Text = Path.Combine(Env.appPath, "System", "Storage.mdb")
                d.cboTable.Text = "JoData"
                d.cboField.Text = "JobName"
                d.btnOK.PerformClick()
            End Sub)
        g.mnuSave.PerformClick()
        Menu(s, clsMenuTag.SystemMenuID.EditFormResource)
        Dim item As ToolStripItem = e.mnuGrid.DropDownItems.Cast(Of ToolStripItem).FirstOrDefault(Function(i) TypeOf i.Tag Is clsGridDropDownRes)
        Assert.True(item IsNot Nothing, "no drop-down in the Grid menu")
        item.PerformClick()
        Return Shown(Of frmEditGridDropDownRes)()
    End Function

    ''' <summary>
    ''' Drop-down lists: a column given a table in frmEditDropDown (DropDownTable button of the grid
    ''' resource) gets its drop-down on saving; the Grid menu of the form resource editor lists it
    ''' and opens frmEditGridDropDownRes, where a changed column caption reaches the drop-down.
    ''' </summary>
    <Fact>
    Public Sub GridDropDownResource()
        Dim f = Main()
        Dim e = FormResources(f)
        Try
            e.mnuSettings.DropDownItems.Find("ProjectSettings", True).First().PerformClick()
            Dim s = Shown(Of frmEditSettings)()
            Try
                Dim dd = JobNameDropDown(e, s)
                Dialog(Of frmEditUserText)(Sub() CellButton(dd.grid, RowOf(dd.grid, "DataField", "JobName"), "Caption"),
                    Sub(t)
                        t.txtUserText.Text = "Auftrag"
                        t.btnOK.PerformClick()
                    End Sub)
                dd.mnuSave.PerformClick()
                Assert.Equal("Auftrag", s.grid.Columns("Value").DropDown.Columns("JobName").Caption)
                ' Saved as the drop-down's own resource (the picked path's folders become part of its name).
                Assert.Single(Directory.GetFiles(Path.Combine(Env.appPath, "LangRes", "Grid"), "System#Storage#JoData.xgrd", SearchOption.AllDirectories))
            Finally
                s.Close()
            End Try
        Finally
            e.ende()
        End Try
    End Sub

    ''' <summary>
    ''' PLC link of a table (frmEditPLCComm's PLCVar cell, frmGetPLCConn): OK on a link list keeps
    ''' its XML file.
    ''' </summary>
    <Fact>
    Public Sub PlcLinkListKeepsItsXmlFile()
        Env.Start()
        Dim t As New DataTable
        For Each c In {"Region", "File", "Table", "Path"}
            t.Columns.Add(c)
        Next
        Dim link As String = "<PLCVar Name=""A~B"" Field=""F1~F2"" XMLFile=""Achsen.xml""/>"
        Dim ret As String = Nothing
        Dialog(Of frmGetPLCConn)(Sub() ret = New frmGetPLCConn().edit(link, t.Rows.Add("Maschdat", "MData.xml", "Achsen", "")), Sub(g) g.btnOK.PerformClick())
        Assert.Equal(link, ret)
    End Sub

    ''' <summary>
    ''' A user control function (Shell~ShowUserCtrl~path) given in frmEditUserFkt with its early start-up box
    ''' left unticked is not put in the early start-up settings (EarlyInit1..3UserCtrl).
    ''' </summary>
    <Fact>
    Public Sub UserCtrlFunctionWithoutEarlyStart()
        Dim f = Main()
        Dim e = FormResources(f)
        Try
            Dialog(Of frmEditUserFkt)(Sub() CellButton(e.grid, RowOf(e.grid, "Name", "mnuCNC"), "UserFkt"),
                Sub(u)
                    u.cboFkt.Text = "Shell"
                    u.cboSubFkt.Text = "ShowUserCtrl"
                    u.txtPath.Text = "AdminTests.Ctrl"
                    Assert.False(u.chkEarlyInit.Checked)
                    u.btnOK.PerformClick()
                End Sub)
            Assert.DoesNotContain("AdminTests.Ctrl", {1, 2, 3}.Select(Function(i) modConnBuilder.projSettings.item("EarlyInit" & i & "UserCtrl")))
        Finally
            e.ende()
        End Try
    End Sub

    ''' <summary>
    ''' The grid style of a drop-down (frmEditGridDropDownRes, Grid Style): the button of a caption colour
    ''' (CaptionBackColor) opens the colour editor, not the text editor of the captions.
    ''' </summary>
    <Fact>
    Public Sub GridDropDownCaptionColour()
        Dim f = Main()
        Dim e = FormResources(f)
        Try
            e.mnuSettings.DropDownItems.Find("ProjectSettings", True).First().PerformClick()
            Dim s = Shown(Of frmEditSettings)()
            Try
                Dim dd = JobNameDropDown(e, s)
                Try
                    dd.mnuGridStyle.PerformClick()
                    ' Each dialog that opens is noted and closed.
                    Dim opened As New List(Of String)
                    Dim note As Action(Of Form) = Nothing
                    note = Sub(x)
                               opened.Add(x.GetType().Name)
                               x.Close()
                               Env.DialogAction = note
                           End Sub
                    Env.DialogAction = note
                    CellButton(dd.grid, 0, "CaptionBackColor")
                    Env.DialogAction = Nothing
                    Assert.Equal({"frmEditColor"}, opened)
                Finally
                    dd.ende()
                End Try
            Finally
                s.Close()
            End Try
        Finally
            e.ende()
        End Try
    End Sub
End Class

''' <summary>A COM object of a user function, made by its ProgId.</summary>
<Runtime.InteropServices.ComVisible(True), Runtime.InteropServices.ProgId("AdminTests.Probe")>
Public Class Probe
    Public Shared Shown As Integer
    Public Shared Made As Integer

    Public Sub New()
        Made += 1
    End Sub

    Public Sub show()
        Shown += 1
    End Sub
End Class
