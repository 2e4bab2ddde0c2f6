' Edits the formula attached to one cell of profile data (identified by bez, wkz, bnr, spalte and
' profil), working on the shared cFormel store. showEditFormel fills the labels and the name list
' from cFormel.dicFormeln and looks up the cell's current assignment. It then blocks in a DoEvents
' loop until the form is hidden, after which the caller reads updateNewVal, insAll and newVal.
' editFormel and neueFormel unlock txtFormel for editing, formelOK evaluates and stores the named
' formula, and btnOK assigns it to the cell or to "all" profiles. initFound lists the stored
' assignments that the two delete buttons remove.
Imports ProjNetMain
Friend Class frmEditFormel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reset on every showEditFormel and set True only by btnOK when calcFormel returns True, so
    ''' the caller knows newVal holds a recalculated value.
    ''' </summary>
    Public updateNewVal As Boolean
    ''' <summary>
    ''' True only when a single-profile cell was assigned to "all" through the ticked checkbox in
    ''' btnOK.
    ''' </summary>
    Public insAll As Boolean
    Private bez As String
    Private wkz As Long
    Private bnr As Long
    Private spalte As String
    Private profil As String
    Private wert As String
    Private formelname As String
    Private formel As String
    ''' <summary>
    ''' Filled by initFound through getFormel; its items 1 and 2 are the entries shown in
    ''' lblFound1/lblFound2 and removed by btnDelete1/btnDelete2.
    ''' </summary>
    Private colProfil As Collection = New Collection
    ''' <summary>
    ''' Result of evaluating the formula text, kept as a string; it is set back to "" whenever
    ''' evaluation fails or yields Nothing.
    ''' </summary>
    Public newVal As String

    ''' <summary>
    ''' Created anew on every showEditFormel and closed on reuse and on FormClosing; its
    ''' refreshFormAfterEdit event hides the dialog.
    ''' </summary>
    Private WithEvents resF As clsFormRes

    Public Sub showEditFormel(owner As Form, bez As String, wkz As Long, BNr As Long, Spalte As String, profil As String, wert As String)
        Try
            ' A still-visible instance from an earlier call is hidden first, and messages are
            ' pumped until the hide has taken effect, so the earlier call's own wait loop ends
            ' before the fields are reused.
            If Visible Then
                Visible = False
                Do While Visible
                    Application.DoEvents()
                Loop
            End If
        Catch ex As Exception

        End Try
        Try
            If resF IsNot Nothing Then
                resF.close()
                resF = Nothing
            End If
        Catch ex As Exception

        End Try
        Try
            resF = New clsFormRes(Me, "EditFormel", "Profildaten", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception

        End Try
        ' Outputs are reset before anything else, so a dialog left through Cancel or Escape
        ' reports no change.
        updateNewVal = False
        insAll = False
        Try
            Me.bez = bez
            Me.bnr = BNr
            Me.wkz = wkz
            Me.spalte = Spalte
            Me.profil = profil
            Me.wert = wert
            Me.newVal = ""
        Catch ex As Exception

        End Try
        Try
            chkAllProfile.Checked = False
            lblBez.Text = bez
            lblWkz.Text = wkz
            lblBnr.Text = BNr
            lblProfil.Text = profil
            lblSpalte.Text = Spalte
            lblErr.Text = ""
            If newVal <> "" Then
                lblErg.Text = wert & "  Neu:" & newVal
            Else
                lblErg.Text = wert
            End If
            txtFormel.Text = ""
            cboFormelname.Text = ""
            btnFormelCancel.Visible = False
            btnFormelOk.Visible = False
        Catch ex As Exception

        End Try
        Try
            cboFormelname.Items.Clear()
            ' The empty first entry lets the user clear the selection; with Sorted set, "" sorts
            ' ahead of every name and stays on top.
            cboFormelname.Items.Add("")
            For Each kvp As KeyValuePair(Of String, String) In cFormel.dicFormeln
                cboFormelname.Items.Add(kvp.Key)
            Next
            cboFormelname.Sorted = True
        Catch ex As Exception

        End Try
        Try
            ' initFound runs before the lookup below because it ticks or unticks chkAllProfile
            ' according to the stored assignments.
            Call initFound()
        Catch ex As Exception

        End Try
        Try
            Dim formel As String = ""
            Dim formelname As String = ""
            Dim colFound As Collection = New Collection
            ' Only the name from this lookup is used; the text shown always comes from dicFormeln,
            ' so a name that is not in the dictionary leaves both fields blank.
            Call cFormel.getFormel(bez, wkz, BNr, Spalte, profil, formelname, formel, colFound)
            If formelname <> "" Then
                If Not cFormel.dicFormeln.ContainsKey(formelname) Then
                    cboFormelname.Enabled = True
                    cboFormelname.Text = ""
                    txtFormel.Enabled = False
                    txtFormel.Text = ""
                Else
                    cboFormelname.Text = formelname
                    cboFormelname.Enabled = True
                    txtFormel.Enabled = False
                    txtFormel.Text = cFormel.dicFormeln(formelname)
                End If
            Else
                cboFormelname.Enabled = True
                txtFormel.Enabled = False
                txtFormel.Text = ""
            End If
        Catch ex As Exception

        End Try
        Try
            ' Every branch above locks txtFormel, so the dialog always opens read-only with the
            ' edit button showing.
            btnEdit.Visible = Not txtFormel.Enabled
            cboFormelname.Focus()
        Catch ex As Exception

        End Try
        Try
            ' The form is shown modeless with an owner, and this loop makes the call behave like a
            ' modal dialog. It returns only after Hide from OK, Cancel, Escape, a user close or
            ' the resF event.
            Me.Show(CType(owner, System.Windows.Forms.IWin32Window))
            Do While Visible
                System.Windows.Forms.Application.DoEvents()
            Loop
        Catch ex As Exception
            ' If showing fails, a plain Show is tried, then resF is released, the form disposed
            ' and the shared fEditFormel reference cleared.
            Try
                Me.Show()
            Catch
            End Try
            Try
                If resF IsNot Nothing Then
                    resF.close()
                    resF = Nothing
                End If
            Catch
            End Try
            Try
                Me.Dispose()
            Catch
            End Try
            Try
                fEditFormel = Nothing
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' resF is released on every close. A close by the user is cancelled and turned into Hide,
    ''' which keeps the instance for the next showEditFormel and ends its wait loop. Other close
    ''' reasons let the form close.
    ''' </summary>
    Private Sub frmEditFormel_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If resF IsNot Nothing Then
                resF.close()
                resF = Nothing
            End If
        Catch
        End Try
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        Else
        End If
    End Sub

    ''' <summary>
    ''' Commits a pending formula edit, then stores the assignment for the cell or for "all" and
    ''' recalculates the value. The dialog hides afterwards even when no formula was given.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' The "all profiles" tick as the user left it: committing the formula below shows the stored
        ' assignments again (initFound), which unticks it for a formula not assigned yet.
        Dim allProfile As Boolean = chkAllProfile.Checked
        Try
            ' formelOK leaves the formula OK button visible when evaluation fails (it exits before
            ' hiding it), so a still-visible button keeps the dialog open for correction.
            If btnFormelOk.Visible Then
                btnFormelOk.PerformClick()
                If btnFormelOk.Visible Then Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            insAll = False
            ' Both a name and a formula text are needed; otherwise only the message is shown, and
            ' the code below still cycles the connection and hides the dialog.
            If cboFormelname.Text <> "" And txtFormel.Text <> "" Then
                ' A cell opened for "all" has no single row to evaluate, so the assignment is
                ' stored under "all" with no recalculation, and updateNewVal stays False.
                If profil = "all" Then
                    chkAllProfile.Checked = True
                    Call cFormel.setFormel(bez, wkz, bnr, spalte, "all", cboFormelname.Text, txtFormel.Text, False, False)
                Else
                    ' The cell's own assignment is deleted before "all" is set, so only the shared
                    ' assignment remains; calcFormel then gets an empty profile argument.
                    If allProfile Then
                        insAll = True
                        Call cFormel.deleteFormel(bez, wkz, bnr, spalte, profil, "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect)
                        Call cFormel.setFormel(bez, wkz, bnr, spalte, "all", cboFormelname.Text, txtFormel.Text, False, False)
                        If cFormel.calcFormel(bez, wkz, bnr, spalte, "", wert, newVal, False) Then
                            updateNewVal = True
                        End If
                    Else
                        Call cFormel.setFormel(bez, wkz, bnr, spalte, profil, cboFormelname.Text, txtFormel.Text, False, False)
                        If cFormel.calcFormel(bez, wkz, bnr, spalte, profil, wert, newVal, False) Then
                            updateNewVal = True
                        End If
                    End If
                End If
            Else
                Call app.msgBoxComm(app.resStr("Keine Formel angegeben!"))
            End If
            Try
                ' Failures while cycling the shared connection are swallowed, so the dialog still
                ' hides after the writes.
                connProf.Close()
                connProf.Open()
            Catch ex As Exception

            End Try
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Call ende()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Copying the selected item into Text raises TextChanged, which loads that formula; with no
    ''' selection the typed text is kept.
    ''' </summary>
    Private Sub cboFormelname_DropDownClosed(sender As Object, e As EventArgs) Handles cboFormelname.DropDownClosed
        Try
            If Not cboFormelname.SelectedIndex < 0 Then
                cboFormelname.Text = cboFormelname.SelectedItem.ToString
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub cboFormelname_KeyUp(sender As Object, e As KeyEventArgs) Handles cboFormelname.KeyUp
        Try
            ' Enter with a name opens that formula for editing; with an empty box it opens the
            ' drop-down list instead.
            If e.KeyCode = Keys.Enter Then
                e.SuppressKeyPress = True
                Dim sText As String = cboFormelname.Text
                If sText <> "" Then
                    Call editFormel()
                Else
                    cboFormelname.DroppedDown = True
                    e.SuppressKeyPress = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Any name change, typed or picked, shows the stored formula for that name read-only (empty
    ''' when unknown) and hides the edit buttons. This discards unsaved text.
    ''' </summary>
    Private Sub cboFormelname_TextChanged(sender As Object, e As EventArgs) Handles cboFormelname.TextChanged
        Try
            Dim formel As String = ""
            If cFormel.dicFormeln.ContainsKey(cboFormelname.Text) Then
                formel = cFormel.dicFormeln(cboFormelname.Text)
            End If
            txtFormel.Enabled = False
            txtFormel.Text = formel
            btnFormelCancel.Visible = False
            btnFormelOk.Visible = False
            btnEdit.Visible = Not txtFormel.Enabled
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Commits the edit. It trims the inputs, evaluates the formula against the current cell, and
    ''' on any error stays in edit mode. On success it stores the formula under the chosen name,
    ''' rebuilds the name list, refreshes the found assignments and calls setSave.
    ''' </summary>
    Private Sub formelOK()
        Try
            Dim sFormel As String
            Try
                lblFound1.Text = ""
                txtFormel.Text = txtFormel.Text.Trim
                ' The handler is detached while the name is trimmed. Otherwise TextChanged would
                ' replace txtFormel with the stored formula and leave edit mode before sFormel is
                ' read.
                RemoveHandler cboFormelname.TextChanged, AddressOf cboFormelname_TextChanged
                cboFormelname.Text = cboFormelname.Text.Trim
                AddHandler cboFormelname.TextChanged, AddressOf cboFormelname_TextChanged
            Catch ex As Exception

            End Try
            sFormel = txtFormel.Text

            lblErr.Text = ""
            newVal = ""
            Try
                ' Only a concrete profile can be evaluated; for "all", or for empty text, old
                ' evaluator errors are cleared so the check further down does not block the
                ' commit.
                If sFormel <> "" And profil <> "all" Then
                    newVal = cFormel.evalFormel(profil, bez, wkz, bnr, sFormel)
                    ' cfE.Errors holds the evaluator's messages; only the first is shown, and the
                    ' same non-empty list stops the commit below.
                    If cFormel.cfE.Errors.Count <> 0 Then
                        newVal = ""
                        lblErr.Text = "Error: " & cFormel.cfE.Errors(0).Message
                        Call app.msgBoxComm(lblErr.Text)
                    End If
                    If newVal Is Nothing Then
                        newVal = ""
                        lblErr.Text = "Error Value is nothing!"
                        Call app.msgBoxComm(lblErr.Text)
                    End If
                Else
                    cFormel.cfE.Errors.Clear()
                End If
            Catch ex As Exception
                ' On an exception the original value is shown again and the exception text is
                ' reported. The early exit keeps the edit buttons visible, so btnOK will not go
                ' on.
                Try
                    lblErr.Text = ""
                    lblErg.Text = wert
                    newVal = ex.ToString
                    If newVal <> "" Then
                        lblErr.Text = "Error: " & newVal
                    Else
                        lblErr.Text = "Error in " & cboFormelname.Text
                    End If
                    Exit Sub
                Catch
                End Try
            End Try
            Try
                If newVal <> "" Then
                    lblErg.Text = wert & "  Neu: " & newVal
                Else
                    lblErg.Text = wert
                End If
            Catch
            End Try
            Try
                ' Remaining evaluator errors end the commit here, with the text still editable and
                ' the edit buttons showing.
                If cFormel.cfE.Errors.Count <> 0 Then
                    Exit Sub
                End If
            Catch
            End Try

            txtFormel.Enabled = False
            cboFormelname.Enabled = True

            Dim fName As String = cboFormelname.Text
            If sFormel <> "" And fName <> "" Then
                ' Remove followed by Add replaces an existing entry, since Add alone throws on a
                ' duplicate key. For example, name "X" with old text ends up holding sFormel.
                ' Nothing is stored if the name or the text is empty, but edit mode still ends.
                If cFormel.dicFormeln.ContainsKey(fName) Then
                    cFormel.dicFormeln.Remove(fName)
                End If
                cFormel.dicFormeln.Add(fName, sFormel)
            End If

            btnFormelCancel.Visible = False
            btnFormelOk.Visible = False
        Catch ex As Exception
        End Try
        Try
            ' The list is rebuilt so a newly added name appears; Sorted, set in showEditFormel,
            ' still orders the items.
            cboFormelname.Items.Clear()
            cboFormelname.Items.Add("")
            For Each kvp As KeyValuePair(Of String, String) In cFormel.dicFormeln
                cboFormelname.Items.Add(kvp.Key)
            Next
        Catch ex As Exception

        End Try
        Try
            btnEdit.Visible = Not txtFormel.Enabled
            btnOK.Focus()
        Catch ex As Exception

        End Try
        Try
            ' Refreshing the found assignments here is what updates the labels after deleteFormel,
            ' which ends by calling formelOK.
            Call initFound()
        Catch ex As Exception

        End Try
        Try
            cFormel.setSave()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the stored assignments for the cell into colProfil and shows at most the first two,
    ''' each with a delete button. It also sets chkAllProfile: ticked when "all" is the only entry
    ''' or when the cell was opened for "all", and unticked when a shown entry belongs to the cell's
    ''' own profile.
    ''' </summary>
    Private Sub initFound()
        Try
            Dim formel As String = ""
            Dim formelname As String = ""
            lblFound1.Text = ""
            lblFound2.Text = ""
            btnDelete1.Visible = False
            btnDelete2.Visible = False
            chkAllProfile.Checked = False
            ' A fresh collection each time keeps entries and keys from the previous lookup out of
            ' the list.
            colProfil = New Collection
            cFormel.getFormel(bez, wkz, bnr, spalte, profil, formelname, formel, colProfil)
            Dim pName As clsProfilFormeln.clsProfilNamen
            ' Collection.Contains checks keys, so this relies on the entries being keyed by
            ' profile name.
            If colProfil.Contains("all") Then
                If colProfil.Count = 1 Then
                    ' Collection indexes start at 1.
                    pName = colProfil(1)
                    lblFound1.Text = "Profil: " & pName.profil & " (" & pName.formelname & ")"
                    btnDelete1.Visible = True
                    chkAllProfile.Checked = True
                    Exit Sub
                End If
            End If
            If profil = "all" Then
                chkAllProfile.Checked = True
                If colProfil.Count = 0 Then
                    Exit Sub
                End If
            End If
            If colProfil.Count < 1 Then
                Exit Sub
            End If
            pName = colProfil(1)
            lblFound1.Text = "Profil: " & pName.profil & " (" & pName.formelname & ")"
            btnDelete1.Visible = True
            ' For a cell opened for "all", an entry whose profile is "all" removes the tick set
            ' above.
            If pName.profil = profil Then
                chkAllProfile.Checked = False
            End If
            If colProfil.Count < 2 Then
                Exit Sub
            End If
            pName = colProfil(2)
            lblFound2.Text = "Profil: " & pName.profil & " (" & pName.formelname & ")"
            btnDelete2.Visible = True
            If pName.profil = profil Then
                chkAllProfile.Checked = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnFormelOk_Click(sender As Object, e As EventArgs) Handles btnFormelOk.Click
        Try
            Call formelOK()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Discards the typed text and clears the name, returning to read-only mode without touching
    ''' dicFormeln.
    ''' </summary>
    Private Sub btnFormelCancel_Click(sender As Object, e As EventArgs) Handles btnFormelCancel.Click
        Try
            cboFormelname.Text = ""
            cboFormelname.Enabled = True
            txtFormel.Enabled = False
            txtFormel.Text = ""
            btnFormelCancel.Visible = False
            btnFormelOk.Visible = False
            btnEdit.Visible = Not txtFormel.Enabled
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuEditFormel_Click(sender As Object, e As EventArgs) Handles mnuEditFormel.Click
        Try
            Call editFormel()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Locks the name box and unlocks the text. An unknown name starts with empty text for a new
    ''' formula, and a known name loads its stored text. An empty name resets to read-only mode.
    ''' </summary>
    Private Sub editFormel()
        Try
            Dim formelname As String = cboFormelname.Text
            If formelname <> "" Then
                If Not cFormel.dicFormeln.ContainsKey(formelname) Then
                    cboFormelname.Enabled = False
                    txtFormel.Enabled = True
                    txtFormel.Text = ""
                    btnFormelCancel.Visible = True
                    btnFormelOk.Visible = True
                    txtFormel.Focus()
                Else
                    cboFormelname.Enabled = False
                    txtFormel.Enabled = True
                    txtFormel.Text = cFormel.dicFormeln(formelname)
                    btnFormelCancel.Visible = True
                    btnFormelOk.Visible = True
                    txtFormel.Focus()
                End If
            Else
                cboFormelname.Text = ""
                cboFormelname.Enabled = True
                txtFormel.Enabled = False
                txtFormel.Text = ""
                btnFormelCancel.Visible = False
                btnFormelOk.Visible = False
            End If
            btnEdit.Visible = Not txtFormel.Enabled
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuNeueFormel_Click(sender As Object, e As EventArgs) Handles mnuNeueFormel.Click
        Try
            Call neueFormel()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub neueFormel()
        Try
            Dim formelname As String = ""
            formelname = cboFormelname.Text
            ' A name that already exists is only shown read-only here; editing it needs
            ' editFormel.
            formelname = myInputBox(Me, app.resStr("Formelname:"), "")
            If formelname <> "" Then
                ' Setting Text raises TextChanged, which resets the controls; the branches below
                ' then set the final state.
                cboFormelname.Text = formelname
                If Not cFormel.dicFormeln.ContainsKey(formelname) Then
                    cboFormelname.Enabled = False
                    txtFormel.Enabled = True
                    txtFormel.Text = ""
                    btnFormelCancel.Visible = True
                    btnFormelOk.Visible = True
                    txtFormel.Focus()
                Else
                    cboFormelname.Enabled = True
                    txtFormel.Enabled = False
                    txtFormel.Text = cFormel.dicFormeln(formelname)
                    btnFormelCancel.Visible = False
                    btnFormelOk.Visible = False
                End If
            Else
                cboFormelname.Text = ""
                cboFormelname.Enabled = True
                txtFormel.Enabled = False
                txtFormel.Text = ""
                btnFormelCancel.Visible = False
                btnFormelOk.Visible = False
            End If
            btnEdit.Visible = Not txtFormel.Enabled
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Keeps btnEdit in step with every change of txtFormel.Enabled, from code or otherwise.
    ''' </summary>
    Private Sub txtFormel_EnabledChanged(sender As Object, e As EventArgs) Handles txtFormel.EnabledChanged
        Try
            btnEdit.Visible = Not txtFormel.Enabled
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtFormel_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFormel.KeyDown
        Try
            ' Unmodified letter keys are re-sent as the character of their key code, which for A–Z
            ' is the upper-case letter (Keys.A is 65, the code of "A"), so formula letters arrive
            ' in capitals.
            If e.KeyCode >= Keys.A And e.KeyCode <= Keys.Z Then
                If e.Shift = False And e.Alt = False And e.Control = False Then
                    SendKeys.Send(ChrW(e.KeyCode))
                    e.SuppressKeyPress = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtFormel_KeyUp(sender As Object, e As KeyEventArgs) Handles txtFormel.KeyUp
        Try
            ' Enter commits the text the same way as the formula OK button.
            If e.KeyCode = Keys.Enter Then
                e.SuppressKeyPress = True
                Call formelOK()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Live preview: every change is evaluated against the current cell and shown as "wert  Neu:
    ''' result". Unlike formelOK, no message box appears, and the stored formulas are not touched.
    ''' </summary>
    Private Sub txtFormel_TextChanged(sender As Object, e As EventArgs) Handles txtFormel.TextChanged
        Try
            Dim sFormel As String
            sFormel = txtFormel.Text

            lblErr.Text = ""
            newVal = ""
            If sFormel <> "" And profil <> "all" Then
                newVal = cFormel.evalFormel(profil, bez, wkz, bnr, sFormel)
                If cFormel.cfE.Errors.Count <> 0 Then
                    newVal = ""
                    lblErr.Text = "Error: " & cFormel.cfE.Errors(0).Message
                End If
                If newVal Is Nothing Then
                    newVal = ""
                    lblErr.Text = "Error Value is Empty!"
                End If
            Else
                cFormel.cfE.Errors.Clear()
            End If
        Catch ex As Exception

        End Try
        Try
            If newVal <> "" Then
                lblErg.Text = wert & "  Neu: " & newVal
            Else
                lblErg.Text = wert
            End If
        Catch
        End Try
    End Sub
    Private Sub frmEditFormel_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                ' Escape closes the dialog only while flagLeaveMenuEsc is above zero.
                If flagLeaveMenuEsc > 0 Then
                    e.SuppressKeyPress = True
                    Call ende()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only hides, which ends the wait loop in showEditFormel and keeps the instance for reuse.
    ''' </summary>
    Private Sub ende()
        Try
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        Try
            Call ende()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Deletes the assignment of the given profile, which can be "all" or the cell's own, and
    ''' clears name and text. It then calls formelOK, where the empty text stores nothing and leaves
    ''' only the original value showing, and whose initFound refreshes the found labels.
    ''' </summary>
    Private Sub deleteFormel(profil As String)
        Dim formelname As String = cboFormelname.Text
        Try

        Catch ex As Exception

        End Try
        Try
            cboFormelname.Text = ""
            txtFormel.Text = ""
            Call cFormel.deleteFormel(bez, wkz, bnr, spalte, profil, "", clsProfilFormeln.enumFormelDelStatus.delFormelDirect)
        Catch ex As Exception

        End Try
        Try
            Call formelOK()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        Try
            Call editFormel()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnDelete1_Click(sender As Object, e As EventArgs) Handles btnDelete1.Click
        Try
            ' The count check guards against a click after the list has shrunk; button 1 always
            ' maps to entry 1 and button 2 to entry 2.
            If colProfil.Count < 1 Then
                Exit Sub
            End If
            Dim pName As clsProfilFormeln.clsProfilNamen = colProfil.Item(1)
            Call deleteFormel(pName.profil)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnDelete2_Click(sender As Object, e As EventArgs) Handles btnDelete2.Click
        Try
            If colProfil.Count < 2 Then
                Exit Sub
            End If
            Dim pName As clsProfilFormeln.clsProfilNamen = colProfil.Item(2)
            Call deleteFormel(pName.profil)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Behaves like Cancel: the dialog hides and nothing is stored.
    ''' </summary>
    Private Sub resF_refreshFormAfterEdit() Handles resF.refreshFormAfterEdit
        Try
            Call ende()
        Catch ex As Exception

        End Try
    End Sub
End Class
