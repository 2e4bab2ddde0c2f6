Imports System.Data
Imports Mono.Data.Sqlite

' The part keeps its state in modules (appPath, the forms, the formulas), so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The profile editor as 019 starts it: a copy of the sample machine folder, the connection builder
''' over it and clsNetProfil, whose forms the tests drive. Message boxes are answered (and kept) by a
''' timer, the text of the next input box is given in Eingabe.
''' </summary>
Friend Module Env
    Friend cBuild As ProjNetMain.clsConnBuilder
    Friend cProf As projNetProfil.clsNetProfil
    Friend appPath As String
    Friend ReadOnly Meldungen As New List(Of String)
    Friend Eingabe As String = Nothing
    ''' <summary>Run once on the next shown form of that name (a dialog of the program), then cleared.</summary>
    Friend BeiDialogName As String = Nothing
    Friend BeiDialog As Action(Of Form)
    ''' <summary>The file that the next open/save file dialog takes, then cleared.</summary>
    Friend Datei As String = Nothing
    Private WithEvents Zeitgeber As Timer

    Friend Function Start() As projNetProfil.clsNetProfil
        If cProf Is Nothing Then
            appPath = Path.Combine(Path.GetTempPath(), "projNetProfilTests", Guid.NewGuid.ToString("N"))
            copyDir(machineDir(), appPath)
            ' The editor's menus are for supervisors: the automatic login of the test folder gets that right.
            Dim users As String = Path.Combine(appPath, "System", "UserList.xml")
            File.WriteAllText(users, File.ReadAllText(users).Replace("<Member>8</Member>", "<Member>9</Member>"))
            Directory.SetCurrentDirectory(appPath)
            Zeitgeber = New Timer With {.Interval = 50}
            Zeitgeber.Start()
            cBuild = New ProjNetMain.clsConnBuilder(appPath, "")
            cProf = New projNetProfil.clsNetProfil
        End If
        Return cProf
    End Function

    ''' <summary>Runs a query on the profile database of the test folder.</summary>
    Friend Function Abfrage(sql As String) As DataTable
        Dim t As New DataTable
        Using c As New SqliteConnection("Data Source=" & Path.Combine(appPath, "Profil", "Profildatenbank.mdb"))
            c.Open()
            Using a As New SqliteDataAdapter(sql, c)
                a.Fill(t)
            End Using
        End Using
        Return t
    End Function

    Friend Sub Warte(Optional ms As Integer = 300)
        Dim ende As Date = Now.AddMilliseconds(ms)
        While Now < ende
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Waits, at most half a minute, until the condition holds; a condition that can't be read yet
    ''' (a row not there yet) doesn't hold.
    ''' </summary>
    Friend Function WarteAuf(bedingung As Func(Of Boolean)) As Boolean
        Dim ende As Date = Now.AddSeconds(30)
        While Not Gilt(bedingung) AndAlso Now < ende
            Warte(50)
        End While
        Return Gilt(bedingung)
    End Function

    Private Function Gilt(bedingung As Func(Of Boolean)) As Boolean
        Try
            Return bedingung()
        Catch
            Return False
        End Try
    End Function

    Friend Function machineDir() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing AndAlso Not Directory.Exists(Path.Combine(d.FullName, "machine"))
            d = d.Parent
        End While
        Return Path.Combine(d.FullName, "machine")
    End Function

    ''' <summary>Copies the folder as it is, its links kept as links (cp -a), without the schema scripts.</summary>
    Private Sub copyDir(src As String, trg As String)
        Directory.CreateDirectory(trg)
        Process.Start("cp", "-a """ & src & "/."" """ & trg & """").WaitForExit()
        Directory.Delete(Path.Combine(trg, "schema"), True)
    End Sub

    Private Function Alle(c As Control) As List(Of Control)
        Dim l As New List(Of Control)
        For Each k As Control In c.Controls
            l.Add(k)
            l.AddRange(Alle(k))
        Next
        Return l
    End Function

    ''' <summary>A user's click on a cell of a program grid (mouse down and up in its middle).</summary>
    Friend Sub Klick(g As C1.Win.C1TrueDBGrid.C1TrueDBGrid, row As Integer, col As String)
        Dim c As Integer = g.Columns.IndexOf(col)
        g.CurrentCell = g.Rows(row).Cells(c)
        Dim r = g.GetCellDisplayRectangle(c, row, False)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
        For Each m In {"OnMouseDown", "OnMouseUp"}
            GetType(DataGridView).GetMethod(m, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {e})
        Next
    End Sub

    ''' <summary>Answers open message boxes with OK and fills the program's input boxes with Eingabe.</summary>
    Private Sub Zeitgeber_Tick(sender As Object, e As EventArgs) Handles Zeitgeber.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name.Contains("MessageBox") Then
                Dim t = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Meldungen.Add(If(t Is Nothing, f.Text, CStr(t.GetValue(f))))
                f.DialogResult = DialogResult.OK
            ElseIf Datei IsNot Nothing AndAlso f.GetType().Name = "DialogForm" AndAlso f.Visible Then
                ' Mono's file dialog: the name goes into its editable combo box, then Open/Save.
                Dim ctl = Alle(f)
                ctl.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = Datei
                Datei = Nothing
                ctl.OfType(Of Button)().First(Function(b) b.Text.Contains("Save") OrElse b.Text.Contains("Open")).PerformClick()
            ElseIf BeiDialogName IsNot Nothing AndAlso f.Name = BeiDialogName AndAlso f.Visible Then
                Dim a = BeiDialog
                BeiDialogName = Nothing
                ' Run after this tick: the timer does not tick again inside its own handler, so a
                ' message box that the dialog's action opens would stay unanswered.
                f.BeginInvoke(New Action(Sub() a(f)))
            ElseIf f.Name = "frmMsgBox" AndAlso f.Visible Then
                ' The program's own message window (ProjNetMain's msgBoxComm).
                Dim m = f.Controls.Find("lblMsg", True)
                Meldungen.Add(If(m.Length > 0, m(0).Text, f.Text))
                Dim ok = f.Controls.Find("btnOK", True)
                If ok.Length > 0 Then DirectCast(ok(0), Button).PerformClick() Else f.Hide()
            ElseIf TypeOf f Is projNetProfil.frmInputBox Then
                Dim box = DirectCast(f, projNetProfil.frmInputBox)
                If Eingabe Is Nothing Then
                    box.btnCancel.PerformClick()
                Else
                    box.txtInput.Text = Eingabe
                    Eingabe = Nothing
                    box.btnOK.PerformClick()
                End If
            End If
        Next
    End Sub
End Module
