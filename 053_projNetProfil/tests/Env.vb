''' <summary>
''' The profile editor as 019 starts it: a copy of the sample machine folder, the connection builder
''' over it and clsNetProfil, whose forms the tests drive. Message boxes are answered (and kept) by the
''' timer of the shared Env (023's, without its Start), the text of the next input box is given in Eingabe.
''' </summary>
Partial Friend Module Env
    Friend cProf As projNetProfil.clsNetProfil
    Friend Eingabe As String = Nothing
    ''' <summary>Run once on the next shown form of that name (a dialog of the program), then cleared.</summary>
    Friend BeiDialogName As String = Nothing
    Friend BeiDialog As Action(Of Form)
    ''' <summary>The file that the next open/save file dialog takes, then cleared.</summary>
    Friend Datei As String = Nothing

    Friend Function Start() As projNetProfil.clsNetProfil
        ZeitgeberHier()
        If cProf Is Nothing Then
            Kopie()
            ' The editor's menus are for supervisors: the automatic login of the test folder gets that right.
            Dim users As String = Path.Combine(appPath, "System", "UserList.xml")
            File.WriteAllText(users, File.ReadAllText(users).Replace("<Member>8</Member>", "<Member>9</Member>"))
            cBuild = New ProjNetMain.clsConnBuilder(appPath, "")
            cProf = New projNetProfil.clsNetProfil
        End If
        Return cProf
    End Function

    ''' <summary>Runs a query on the profile database of the test folder.</summary>
    Friend Function Abfrage(text As String) As Data.DataTable
        Return Sql(Path.Combine(appPath, "Profil", "Profildatenbank.mdb"), text)
    End Function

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

    ''' <summary>Answers the file dialogs with Datei, runs BeiDialog, answers the program's message window and fills its input boxes with Eingabe.</summary>
    Private Sub Formular(f As Form)
        If Datei IsNot Nothing AndAlso f.GetType().Name = "DialogForm" AndAlso f.Visible Then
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
    End Sub
End Module
