''' <summary>
''' Organises the formulas of cFormel: lists every formula name with its text and the number of
''' fields that use it, and renames or deletes formulas and removes broken links and unused
''' formulas. updateNewVal tells the caller that something changed.
''' </summary>
Friend Class frmOrgFormel
    ''' <summary>
    ''' showOrgFormel sets this to False; it turns True only when a cFormel call reports a change.
    ''' The caller reads it after the modal dialog returns.
    ''' </summary>
    Public updateNewVal As Boolean
    ''' <summary>
    ''' Rebuilt from scratch by each fillGrid, so the grid matches cFormel after every action.
    ''' </summary>
    Private tabFormel As DataTable

    Public Sub showOrgFormel(ByVal owner As Form)
        updateNewVal = False
        Try
            ' If fillGrid throws, the error is shown, the menu lines below are skipped and the
            ' dialog still opens.
            fillGrid()
            ' The four changing actions follow flagEditOnOff; Exit stays available.
            mnuRename.Enabled = flagEditOnOff
            mnuDelete.Enabled = flagEditOnOff
            mnuDeleteEmptyRefs.Enabled = flagEditOnOff
            mnuDeleteEmptyFormula.Enabled = flagEditOnOff
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Try
            Me.ShowDialog(owner)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' One row per formula name: its text and how many profile fields use it.
    ''' </summary>
    Private Sub fillGrid()
        tabFormel = New DataTable("Formeln")
        tabFormel.Columns.Add("FormelName", GetType(String))
        tabFormel.Columns.Add("Formel", GetType(String))
        tabFormel.Columns.Add("Verwendungen", GetType(Integer))
        ' For each formula, every value of every dicProfile in dicFormelNamen is compared with its
        ' name. If two such values are "TiefeSieben", its row shows 2.
        For Each kvp As KeyValuePair(Of String, String) In cFormel.dicFormeln
            Dim n As Integer = 0
            For Each d As KeyValuePair(Of String, clsProfilFormeln.clsData) In cFormel.dicFormelNamen
                For Each p As KeyValuePair(Of String, String) In d.Value.dicProfile
                    If p.Value = kvp.Key Then n += 1
                Next
            Next
            tabFormel.Rows.Add(kvp.Key, kvp.Value, n)
        Next
        ' grid.Row indexes this sorted view, which is why selFormelName reads the name through the
        ' grid.
        tabFormel.DefaultView.Sort = "FormelName"
        grid.DataSource = tabFormel.DefaultView
    End Sub

    Private Function selFormelName() As String
        Try
            Return grid.Item(grid.Row, "FormelName").ToString
        Catch ex As Exception
            ' No current row, or a failed read, gives "", which every caller takes as nothing
            ' selected.
            Return ""
        End Try
    End Function

    Private Sub mnuRename_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRename.Click
        Dim oldName As String = selFormelName()
        If oldName = "" Then Exit Sub
        Dim newName As String = InputBox(app.resStr("Neuer Formelname"), oldName, oldName)
        ' Cancelling InputBox returns "", so cancel and an unchanged name both end here.
        If newName = "" Or newName = oldName Then Exit Sub
        ' An existing name is refused before renameFormelName is called, so a rename never lands
        ' on another formula.
        If cFormel.dicFormeln.ContainsKey(newName) Then
            app.msgBoxComm(app.resStr("Formelname existiert bereits !") & " " & newName)
            Exit Sub
        End If
        If cFormel.renameFormelName(oldName, newName) Then updateNewVal = True
        fillGrid()
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDelete.Click
        Dim name As String = selFormelName()
        If name = "" Then Exit Sub
        ' delFormelName reports nothing here; a change is seen by the count, for example 5 before
        ' and 4 after.
        Dim n As Integer = cFormel.dicFormeln.Count
        cFormel.delFormelName(name)
        If cFormel.dicFormeln.Count <> n Then updateNewVal = True
        fillGrid()
    End Sub

    Private Sub mnuDeleteEmptyRefs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDeleteEmptyRefs.Click
        If cFormel.deleteEmptyRefs() Then updateNewVal = True
        fillGrid()
    End Sub

    Private Sub mnuDeleteEmptyFormula_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDeleteEmptyFormula.Click
        If cFormel.deleteEmptyFormula() Then updateNewVal = True
        fillGrid()
    End Sub

    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuExit.Click
        ' Hiding ends ShowDialog but keeps the instance for the next call.
        Me.Hide()
    End Sub

    Private Sub frmOrgFormel_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a user close becomes a hide; other close reasons close the form normally.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub
End Class
