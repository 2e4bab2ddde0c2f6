''' <summary>
''' The favourite settings (clsMySettings rows with a Favorite entry) of all loaded settings in one
''' list. A changed value is written to its settings and saved at once.
''' </summary>
Friend Class frmFavoriteSettings
    Inherits System.Windows.Forms.Form

    Private WithEvents grid As New DataGridView
    ''' <summary>
    ''' Set only while ShowMenue fills the grid, so the rows it adds do not reach
    ''' grid_CellValueChanged and get written back and saved.
    ''' </summary>
    Private filling As Boolean

    Public Sub New()
        Text = "Favorite Settings"
        Size = New Size(700, 450)
        StartPosition = FormStartPosition.CenterScreen
        grid.Dock = DockStyle.Fill
        grid.AllowUserToAddRows = False
        grid.AllowUserToDeleteRows = False
        grid.RowHeadersVisible = False
        grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' grid_CellValueChanged reads the cells back by these column names; "Settings" holds the
        ' dicSetRes key that finds the settings object again.
        grid.Columns.Add("Settings", "Settings")
        grid.Columns.Add("Setting", "Setting")
        grid.Columns.Add("Value", "Value")
        grid.Columns.Add("Help", "Help")
        ' Only the Value column stays editable, so it is the only column whose edits are written
        ' back.
        grid.Columns("Settings").ReadOnly = True
        grid.Columns("Setting").ReadOnly = True
        grid.Columns("Help").ReadOnly = True
        Controls.Add(grid)
    End Sub

    ''' <summary>
    ''' Fills the list from every registered settings object and shows it (owned by owner if given).
    ''' </summary>
    Public Sub ShowMenue(ByVal owner As Form)
        filling = True
        grid.Rows.Clear()
        Try
            If dicSetRes IsNot Nothing Then
                For Each itm As KeyValuePair(Of String, clsMySettings) In dicSetRes
                    Dim t As DataTable = itm.Value.DataSource.Tables(itm.Value.DataMember)
                    For Each r As DataRow In t.Rows
                        ' Rows whose Favorite is empty are skipped; a DBNull Favorite also gives
                        ' "" here and is skipped.
                        If r.Item("Favorite").ToString <> "" Then
                            grid.Rows.Add(itm.Key, r.Item("Setting").ToString, r.Item("Value").ToString, r.Item("Help").ToString)
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, "FavoriteSettings", True)
        End Try
        ' Cleared after the Try, so a failed fill still leaves later edits saved.
        filling = False
        If owner Is Nothing Then Show() Else Show(owner)
        BringToFront()
    End Sub

    Private Sub grid_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grid.CellValueChanged
        If filling OrElse e.RowIndex < 0 Then Exit Sub
        Try
            Dim r As DataGridViewRow = grid.Rows(e.RowIndex)
            ' A key no longer in dicSetRes throws here; the Catch logs it and nothing is written.
            Dim cSet As clsMySettings = dicSetRes(r.Cells("Settings").Value.ToString)
            cSet.item(r.Cells("Setting").Value.ToString) = CStr(r.Cells("Value").Value)
            ' Each edited cell saves its settings at once, one save per change.
            cSet.Save(True)
        Catch ex As Exception
            cLog.msgBoxComm(ex, "FavoriteSettings", True)
        End Try
    End Sub

End Class
