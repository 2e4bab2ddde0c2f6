''' <summary>
''' Collects a user's name, password, rights mask, language and display options into public fields
''' that the caller sets before showing the form and reads back after it closes, with ret telling
''' which button closed it. On load it fills the language and user lists and copies the incoming
''' values onto controls. getAutostart switches the layout between a free-text name with password
''' panels and a user combo box without them. The rights check list and MemberTextBox are two views
''' of one bit mask: bits 1, 2, 4 and 8 map to items 1 to 4, and item 0 stands for a mask of zero.
''' OK validates the input and copies the control values back into the fields before closing.
''' </summary>
Friend Class frmEditUser
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created in Load and released in FormClosing.
    ''' </summary>
    Public cFormRes As clsFormRes
    ''' <summary>
    ''' Ok from the OK button and Cancel from the Cancel button; any other way of leaving keeps its
    ''' earlier value.
    ''' </summary>
    Public ret As MsgBoxResult
    Public userName As String
    Public edit As Boolean
    Public member As String
    Public password As String
    ''' <summary>
    ''' Filled from the language combo on OK; Load first sets it from LanguageTextBox, or LG_Neutral
    ''' when that box is empty or not numeric.
    ''' </summary>
    Public language As clsConnBuilder.enumLanguageID
    ''' <summary>
    ''' hideSystem and lockResize hold 0 or 1 after OK, and Load treats any nonzero value as
    ''' checked.
    ''' </summary>
    Public hideSystem As Integer
    Public lockResize As Integer
    ''' <summary>
    ''' Holds the CheckState as an integer, so 0, 1 or 2 (Indeterminate).
    ''' </summary>
    Public autostart As Integer
    ''' <summary>
    ''' Chooses the layout and where the name is read from, so it must be set before Load runs.
    ''' </summary>
    Public getAutostart As Boolean

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim n As Integer

        ' The retyped password is compared only when a password was entered. On a mismatch both
        ' boxes are cleared and the dialog stays open.
        If PasswordTextBox.Text.Length > 0 Then
            If PasswordTextBox.Text <> PasswordTextboxReplay.Text Then
                PasswordTextBox.Text = ""
                PasswordTextboxReplay.Text = ""
                cLog.msgBoxComm("Retry Password !", clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Information, 1, True, True)
                Exit Sub
            End If
        End If

        ' The name comes from the combo box in autostart mode and from the text box otherwise. An
        ' empty name keeps the dialog open.
        If getAutostart = True Then
            userName = cboUser.Text
            If userName = "" Then
                cLog.msgBoxComm("Please enter Username !", clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Information, 1, True, True)
                Exit Sub
            End If

        Else
            userName = UsernameTextBox.Text
            If userName = "" Then
                cLog.msgBoxComm("Please enter Username !", clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Information, 1, True, True)
                Exit Sub
            End If
        End If

        ' An empty password is accepted here.
        password = PasswordTextBox.Text
        member = MemberTextBox.Text
        language = getLangID(cboLanguage.Text)
        Try
            If chkLockResize.Checked Then
                lockResize = 1
            Else
                lockResize = 0
            End If
        Catch ex As Exception

        End Try
        Try
            If chkHideSys.Checked Then
                hideSystem = 1
            Else
                hideSystem = 0
            End If
        Catch ex As Exception

        End Try
        Try
            ' CheckState converts to Unchecked 0, Checked 1 or Indeterminate 2; Load turns the
            ' number back into a CheckState.
            autostart = CInt(chkAutoStart.CheckState)
        Catch ex As Exception

        End Try

        ' Member text that is not numeric makes CInt throw, and the error is caught, so the dialog
        ' still closes with Ok.
        Try
            n = CInt(member)
            If (n And 1) > 0 Then
                If (password = "") Then
                End If
            End If
        Catch ex As Exception

        End Try
        ret = MsgBoxResult.Ok
        Me.Close()

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ret = MsgBoxResult.Cancel
        Me.Close()

    End Sub


    ''' <summary>
    ''' Any error here is swallowed, for example when Load failed to create cFormRes and it is still
    ''' Nothing.
    ''' </summary>
    Private Sub frmEditUser_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            cFormRes.close()
            cFormRes = Nothing

        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmEditUser_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Escape hides the form instead of closing it, so ret is not assigned on this path.
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                Me.Hide()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies the mask text to the list. For example, "5" (binary 0101) checks items 1 and 3,
    ''' unchecks items 2 and 4, and unchecks item 0. Bits above 8 are ignored, so "16" leaves every
    ''' item unchecked. Text that isn't numeric is cleared and item 0 is checked.
    ''' </summary>
    Private Sub MemberTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MemberTextBox.TextChanged
        Dim member As Integer

        Try
            member = CInt(MemberTextBox.Text)
            If (member = 0) Then
                clbRights.SetItemChecked(0, True)
                clbRights.SetItemChecked(1, False)
                clbRights.SetItemChecked(1, False)
                clbRights.SetItemChecked(2, False)
                clbRights.SetItemChecked(3, False)
                clbRights.SetItemChecked(4, False)
            Else
                clbRights.SetItemChecked(0, False)

            End If

            If (member And 1) > 0 Then
                clbRights.SetItemChecked(1, True)
            Else
                clbRights.SetItemChecked(1, False)
            End If

            If (member And 2) > 0 Then
                clbRights.SetItemChecked(2, True)
            Else
                clbRights.SetItemChecked(2, False)
            End If

            If (member And 4) > 0 Then
                clbRights.SetItemChecked(3, True)
            Else
                clbRights.SetItemChecked(3, False)
            End If

            If (member And 8) > 0 Then
                clbRights.SetItemChecked(4, True)
            Else
                clbRights.SetItemChecked(4, False)
            End If
        Catch ex As Exception
            MemberTextBox.Text = ""
            clbRights.SetItemChecked(0, True)
            clbRights.SetItemChecked(1, False)
            clbRights.SetItemChecked(2, False)
            clbRights.SetItemChecked(3, False)
            clbRights.SetItemChecked(4, False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the mask from items 1 to 4. Selecting item 0 while it is checked clears the others,
    ''' and selecting any other item unchecks item 0. For example, items 1 and 3 checked give 1 Or 4
    ''' = 5. Writing the text raises TextChanged, which applies the mask back to the list, and a
    ''' result of 0 checks item 0 again.
    ''' </summary>
    Private Sub clbRights_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clbRights.SelectedValueChanged
        Dim member As Integer

        Try
            member = 0
            If clbRights.SelectedIndex = 0 Then
                If clbRights.GetItemChecked(0) Then
                    clbRights.SetItemChecked(1, False)
                    clbRights.SetItemChecked(2, False)
                    clbRights.SetItemChecked(3, False)
                    clbRights.SetItemChecked(4, False)
                End If
            Else
                clbRights.SetItemChecked(0, False)
            End If

            If clbRights.GetItemChecked(1) Then
                member = member Or 1
            End If

            If clbRights.GetItemChecked(2) Then
                member = member Or 2
            End If

            If clbRights.GetItemChecked(3) Then
                member = member Or 4
            End If

            If clbRights.GetItemChecked(4) Then
                member = member Or 8
            End If
            MemberTextBox.Text = CStr(member)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmEditUser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim languages As Collection
        Dim langStr As String

        Try
            ' The language list is rebuilt on every load.
            languages = res.getImplemetedLaguages
            cboLanguage.Items.Clear()
            For Each langStr In languages
                cboLanguage.Items.Add(langStr)
            Next langStr

            cUser.fillCBOUserList(cboUser)
            i = 0
            ' These defaults stay in place when LanguageTextBox is empty or its number can't be
            ' mapped.
            langStr = "German"
            language = clsConnBuilder.enumLanguageID.LG_Neutral
            Try
                If LanguageTextBox.Text <> "" Then
                    i = CInt(LanguageTextBox.Text)
                    langStr = getLangStr(CType(i, clsConnBuilder.enumLanguageID), False)
                    language = getLangID(langStr)
                End If

            Catch ex As Exception
                i = 0
                langStr = "German"
                language = clsConnBuilder.enumLanguageID.LG_Neutral
            End Try
            ' Selects the language only when its name is in the list.
            If (cboLanguage.Items.Contains(langStr)) Then
                cboLanguage.SelectedText = langStr
            End If

            If lockResize Then
                chkLockResize.Checked = True
            Else
                chkLockResize.Checked = False
            End If

            If hideSystem Then
                chkHideSys.Checked = True
            Else
                chkHideSys.Checked = False
            End If

        Catch ex As Exception

        End Try
        Try
            ' Mirrors the CheckState-to-integer conversion done on OK.
            chkAutoStart.CheckState = CType(autostart, CheckState)
        Catch ex As Exception

        End Try
        Try

            cFormRes = New clsFormRes(Me, "EditUser", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
            ' In edit mode the existing name can't be changed.
            UsernameTextBox.Enabled = Not edit
            UsernameTextBox.ReadOnly = edit

        Catch ex As Exception

        End Try

        Try
            chkAutoStart.Visible = getAutostart
            chkHideSys.BackColor = Color.Transparent
            chkLockResize.BackColor = Color.Transparent

            If getAutostart = False Then
                panPassword.Visible = True
                panPasswordReplay.Visible = True
                UsernameTextBox.Visible = True
                cboUser.Visible = False
                ' Both name controls get the same text, so the incoming name shows in either
                ' layout.
                cboUser.Text = UsernameTextBox.Text
            Else
                panPassword.Visible = False
                panPasswordReplay.Visible = False
                cboUser.Visible = True
                UsernameTextBox.Visible = False
                cboUser.Text = UsernameTextBox.Text
                ' With the password panels hidden, panGroup2 moves up to where panPassword was and
                ' the form shrinks to fit. For example, p.Y of 120, a group height of 200 and a
                ' key layout height of 40 give a height of 120 + 200 + 80 = 400.
                Dim p As Point
                p = New Point
                p = panPassword.Location
                panGroup2.Location = p
                Dim size As Size
                size = New Size
                size = Me.Size
                size.Height = p.Y + panGroup2.Height + 2 * panKeyLayout.Height
                Me.Size = size

            End If


        Catch ex As Exception

        End Try

    End Sub

    Private Sub frmEditUser_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' A modal dialog is put back to Normal as soon as it is minimized.
            If Me.WindowState = FormWindowState.Minimized Then
                If Me.Modal Then
                    Me.WindowState = FormWindowState.Normal
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
