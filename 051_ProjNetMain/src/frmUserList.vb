''' <summary>
''' Lists users in a locked grid bound to cUser's data source, and the menu adds, edits, deletes and
''' saves them through the frmEditUser dialog and cUser rather than by editing grid cells. Load
''' binds the grid and creates the clsGridRes and clsFormRes helpers, which FormClosing later
''' closes. Load also marks the Password and Language columns owner-drawn, so grid_OwnerDrawCell
''' passes them to drawCell. drawCell paints a flag image for the language, and the form icon in
''' place of a non-empty password. Other menu items edit the autostart record returned by cUser and
''' set or clear StartupPath.
''' </summary>
Friend Class frmUserList
    Public cFormRes As clsFormRes
    Private cGridRes As clsGridRes

    Private Sub frmUserList_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Each helper is closed in its own Try, so a failure while closing the grid helper
            ' still lets the form helper be closed.
            cGridRes.close()
            cGridRes = Nothing
        Catch ex As Exception

        End Try
        Try
            cFormRes.close()
            cFormRes = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmUserList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                ' Escape hides the form instead of closing it, so the FormClosing cleanup does not
                ' run and the same instance can be shown again.
                e.Handled = True
                Me.Hide()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmUserList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Binding and Rebind come first so the columns exist before clsGridRes is built and before
        ' DisplayColumns is indexed by name below.
        grid.DataSource = cUser.DataSource
        grid.DataMember = cUser.DataMember
        grid.Rebind(False)
        ' Closing any earlier grid helper keeps a repeated Load from leaving two helpers attached
        ' to the same grid.
        If Not cGridRes Is Nothing Then
            cGridRes.close()
            cGridRes = Nothing
        End If
        ' A height of 70 leaves room for images up to the 64-pixel cap used in drawCell.
        grid.RowHeight = 70
        ' cFormRes is only assigned further down, so this receives whatever the public field holds
        ' at this point.
        cGridRes = New clsGridRes(Me.cFormRes, Me, Me.grid, "UserList", "SystemRes", True, True)
        ' Owner drawing sends these two columns through grid_OwnerDrawCell to drawCell.
        Me.grid.Splits(0).DisplayColumns("Password").OwnerDraw = True
        Me.grid.Splits(0).DisplayColumns("Language").OwnerDraw = True

        Dim c As C1.Win.C1TrueDBGrid.C1DisplayColumn
        For Each c In Me.grid.Splits(0).DisplayColumns
            ' Every column is locked, so users change data only through the dialogs.
            c.Locked = True
            c.Visible = True
            c.MinWidth = 20
        Next
        ' This step runs after the loop because the loop makes every column visible.
        Me.grid.Splits(0).DisplayColumns("index").Visible = False

        Try
            cFormRes = New clsFormRes(Me, "UserList", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            ende()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ende()
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub NewUserToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewUser.Click
        Try
            Dim fEdit As New frmEditUser

            fEdit.ShowDialog()
            If fEdit.ret = MsgBoxResult.Ok Then
                ' A new user starts with 0 for both hideSystem and lockResize.
                cUser.addUser(fEdit.userName, fEdit.password, fEdit.member, fEdit.language, 0, 0)
            End If
        Catch ex As Exception

        End Try
        ' Rebind sits outside the Try, so the grid refreshes even if the dialog or addUser throws.
        grid.Rebind(True)
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        Try
            ' Save runs before closing; if it throws, the Catch skips ende and the form stays
            ' open.
            cUser.Save()
            ende()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub EditUserToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditUser.Click
        Try
            Dim fEdit As New frmEditUser
            fEdit.edit = True
            ' The dialog fields are filled from the grid's current row.
            fEdit.UsernameTextBox.Text = grid.Columns("UserName").Text
            fEdit.PasswordTextBox.Text = grid.Columns("Password").Text
            ' The stored password goes into both boxes so the confirmation field matches from the
            ' start.
            fEdit.PasswordTextboxReplay.Text = grid.Columns("Password").Text
            fEdit.MemberTextBox.Text = grid.Columns("Member").Text
            ' Each numeric field has its own Try, so empty or non-numeric text leaves the dialog's
            ' own value for that field and the remaining fields still load.
            Try
                fEdit.lockResize = CInt(grid.Columns("LockResize").Text)
            Catch ex As Exception

            End Try
            Try
                fEdit.hideSystem = CInt(grid.Columns("HideSystem").Text)
            Catch ex As Exception

            End Try

            Dim s As String = grid.Columns("Language").Text
            fEdit.LanguageTextBox.Text = s
            fEdit.ShowDialog()
            If fEdit.ret = MsgBoxResult.Ok Then
                ' Edits go through the same addUser call as new users, but they carry the dialog's
                ' hideSystem and lockResize values.
                cUser.addUser(fEdit.userName, fEdit.password, fEdit.member, fEdit.language, fEdit.hideSystem, fEdit.lockResize)

            End If
        Catch ex As Exception

        End Try
        grid.Rebind(True)
    End Sub

    Private Sub DeleteUserToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteUser.Click
        Dim ret As MsgBoxResult = MsgBox("Delete " & grid.Columns("UserName").Text & " ?", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
        If ret = MsgBoxResult.Ok Then
            ' grid.Delete removes the current row and Save persists the change at once, while add
            ' and edit in this form do not call Save themselves.
            grid.Delete()
            grid.Rebind(True)
            cUser.Save()
        End If
    End Sub

    Private Sub C1TrueDBGrid1_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles grid.FetchCellStyle
        On Error Resume Next
    End Sub

    Public Sub drawCell(ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs)
        Dim sf As New System.Drawing.StringFormat
        Dim s As String = ""
        Dim gradientColor As Drawing.Color
        Dim t As String = ""
        Dim strSize As SizeF
        Dim c As Image = Nothing
        Dim infoFont As Font
        Dim ownBitmap As Boolean = False
        Try
            ' For a Language cell, the stored number is cast to the language enum, turned into a
            ' name and upper-cased into an image key; a name such as en would give Flags_EN.
            If e.Column.DataColumn.DataField = "Language" Then
                s = grid(e.Row, e.Col).ToString
                If s <> "" Then
                    ' A non-numeric value makes CInt throw, and the Catch leaves the cell with
                    ' neither text nor image.
                    Dim enumLang As clsConnBuilder.enumLanguageID = CInt(s)
                    t = getLangStr(enumLang, False)
                    c = cBuild.getImageDef("Flags_" & t.ToUpper, -1)
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            If e.Column.DataColumn.DataField = "Password" Then
                s = grid(e.Row, e.Col).ToString
                If s <> "" Then
                    ' The icon bitmap is created fresh for this cell, so ownBitmap marks it for
                    ' disposal at the end.
                    c = Icon.ToBitmap
                    ownBitmap = True
                Else
                    ' An empty password shows the "..." marker as text instead of an image.
                    t = "..."
                End If
            End If
        Catch ex As Exception

        End Try

        ' Clearing s means the cell value read above is not drawn as centred text; only t and c
        ' reach the drawing steps.
        s = ""

        Dim gColumn As C1.Win.C1TrueDBGrid.C1DisplayColumn = grid.Splits(0).DisplayColumns(e.Col)

        Try

            ' The gradient runs vertically from the cell's top edge to its bottom edge and ends in
            ' white.
            Dim p1 As Point = New Point(0, e.CellRect.Y)
            Dim p2 As Point = New Point(0, e.CellRect.Bottom)
            Dim lg As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(p1, p2, gradientColor, Color.White)
            Dim cr As RectangleF = New RectangleF(e.CellRect.X, e.CellRect.Y, e.CellRect.Width, e.CellRect.Height)
            '---------------------------------------------------------------------------
            '-   draw the content
            e.Graphics.FillRectangle(lg, e.CellRect)
            lg.Dispose()
            '---------------------------------------------------------------------------
            '-   draw the content runText
            If t <> "" Then
                infoFont = New System.Drawing.Font(gColumn.Style.Font.FontFamily.Name, 7.8, FontStyle.Bold)
                ' The height of a single character sets the text band, and one pixel is added for
                ' spacing.
                strSize = e.Graphics.MeasureString("1", infoFont)

                strSize.Height = strSize.Height + 1
                cr = New RectangleF(e.CellRect.X + 3, _
                                      e.CellRect.Y + 3, _
                                     e.CellRect.Width - 6, _
                                     strSize.Height)

                sf.Alignment = StringAlignment.Near


                sf.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip

                Dim sb As New SolidBrush(Color.DarkBlue)

                e.Graphics.DrawString(t, infoFont, sb, cr, sf)
                sb.Dispose()
                infoFont.Dispose()
                ' Four more pixels separate the text band from the image drawn below it.
                strSize.Height = strSize.Height + 4
            End If
            If s <> "" Then
                infoFont = Nothing
                cr = New RectangleF(e.CellRect.X, _
                                     e.CellRect.Y + strSize.Height, _
                                     e.CellRect.Width, _
                                     e.CellRect.Height - strSize.Height)

                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center


                sf.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip

                Dim s1 As New SizeF(cr.Width, cr.Height)

                Dim sb As New SolidBrush(ContrastColor(gradientColor))

                If infoFont Is Nothing Then
                    e.Graphics.DrawString(s, e.Style.Font, sb, cr, sf)
                Else
                    e.Graphics.DrawString(s, infoFont, sb, cr, sf)
                End If
                sb.Dispose()
            End If
            If Not c Is Nothing Then
                ' The image area is what remains below the text band, capped at 64, squared to the
                ' smaller side and centred. A 100x70 cell with no text gives 64x64 at X+18, Y+3. A
                ' 12-pixel text measure reserves 17 pixels, which leaves 53, so the image is
                ' 53x53.
                Dim gHeight As Single = e.CellRect.Height - strSize.Height
                Dim gWidth As Single = e.CellRect.Width
                Dim hx As Single = e.CellRect.X + e.CellRect.Width / 2
                Dim hy As Single = e.CellRect.Y + strSize.Height + (e.CellRect.Height - strSize.Height) / 2
                If gHeight > 64 Then gHeight = 64
                If gWidth > 64 Then gWidth = 64
                If gHeight < gWidth Then gWidth = gHeight
                If gWidth < gHeight Then gHeight = gWidth
                hx = hx - gWidth / 2
                hy = hy - gHeight / 2
                cr = New RectangleF(hx, hy, gWidth, gHeight)

                e.Graphics.DrawImage(c, cr)
            End If
        Catch ex As Exception

        End Try
        ' Only the bitmap created from the form icon is disposed here; the flag image from
        ' getImageDef is left as it is.
        If ownBitmap AndAlso Not c Is Nothing Then
            c.Dispose()
        End If

        ' Marking the event handled makes the grid skip its own painting of the cell.
        e.Handled = True
    End Sub

    Private Sub mnuSetAutostart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetAutostart.Click
        Try
            Dim fEdit As New frmEditUser

            Dim s As String = ""
            Dim r As DataRow = Nothing
            Try
                ' If there is no autostart record, the handler returns without showing the dialog.
                r = cUser.getAutostartRecord
            Catch ex As Exception

            End Try
            If r Is Nothing Then
                Exit Sub
            End If
            fEdit.edit = True
            fEdit.getAutostart = True
            ' Each column read has its own Try, so a missing column or an unparsable value skips
            ' only that field.
            Try
                fEdit.UsernameTextBox.Text = r.Item("Name").ToString
            Catch ex As Exception

            End Try
            Try
                fEdit.MemberTextBox.Text = r.Item("Member").ToString
            Catch ex As Exception

            End Try

            Try
                fEdit.autostart = CInt(r.Item("OnOff").ToString)
            Catch ex As Exception

            End Try
            Try
                fEdit.lockResize = CInt(r.Item("LockResize").ToString)
            Catch ex As Exception

            End Try
            Try
                fEdit.hideSystem = CInt(r.Item("HideSystem").ToString)
            Catch ex As Exception

            End Try
            Try
                s = r.Item("Language").ToString
            Catch ex As Exception

            End Try
            fEdit.LanguageTextBox.Text = s
            fEdit.ShowDialog()
            If fEdit.ret = MsgBoxResult.Ok Then
                Try
                    ' A user is added, with an empty password, only when the name is not already
                    ' known; existing users are left unchanged.
                    If Not cUser.UserExist(fEdit.userName) Then
                        cUser.addUser(fEdit.userName, "", fEdit.member, fEdit.language, fEdit.hideSystem, fEdit.lockResize)
                    End If

                Catch ex As Exception

                End Try
                Try
                    ' The dialog's values are written back into the autostart row itself, each in
                    ' its own Try so one failing column does not stop the others.
                    r.Item("OnOff") = fEdit.autostart
                Catch ex As Exception

                End Try
                Try
                    r.Item("Member") = fEdit.MemberTextBox.Text
                Catch ex As Exception

                End Try
                Try
                    r.Item("Language") = CInt(fEdit.language)
                Catch ex As Exception

                End Try
                Try
                    r.Item("HideSystem") = fEdit.hideSystem
                Catch ex As Exception

                End Try
                Try
                    r.Item("LockResize") = fEdit.lockResize
                Catch ex As Exception

                End Try
                Try
                    r.Item("Name") = fEdit.userName
                Catch ex As Exception

                End Try

                ' One Save persists both any newly added user and the changed autostart row.
                cUser.Save()


            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub grid_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.OwnerDrawCellEventArgs) Handles grid.OwnerDrawCell
        Try
            ' Any exception from drawCell is caught here, so painting errors do not propagate into
            ' the grid's event.
            drawCell(e)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuStartUpPathSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStartUpPathSet.Click
        Try
            Dim su As String = StartupPath
            Dim myVista As New System.Windows.Forms.FolderBrowserDialog
            Dim dres As DialogResult
            Dim diaStr As String
            Dim suNew As String
            myVista.Reset()
            myVista.RootFolder = System.Environment.SpecialFolder.Desktop
            ' The dialog opens at the application's own folder, and the previous StartupPath is
            ' kept in su for comparison.
            myVista.SelectedPath = Application.StartupPath
            myVista.ShowNewFolderButton = True
            myVista.Description = "Please select StartUpPath:"
            dres = myVista.ShowDialog(Me)
            If dres = System.Windows.Forms.DialogResult.OK Then
                diaStr = myVista.SelectedPath
                suNew = diaStr
                StartupPath = suNew
                ' A restart is requested only when the chosen folder differs from the old value.
                If su <> suNew Then
                    MsgBox("Please restart!", MsgBoxStyle.SystemModal)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuStartUpPathDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStartUpPathDelete.Click
        Try
            Dim su As String = StartupPath
            ' StartupPath is cleared, and the restart prompt appears only if a path had been set
            ' before.
            StartupPath = ""
            If su <> "" Then
                MsgBox("Please restart!", MsgBoxStyle.SystemModal)
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
