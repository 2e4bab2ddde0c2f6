Imports System.Data.OleDb
Imports C1.Win.C1TrueDBGrid

''' <summary>
''' Edits the macro list [NC-ProgrammeListe] of the profile database (Bezeichnung, Upr, Visible
''' ...). showMacroEditor shows it modally; the changed rows are written back when it is saved or
''' closed, so the caller reloads its machinings afterwards.
''' </summary>
Friend Class frmMacroEditor
    Private adap As OleDbDataAdapter
    Private dsMacro As DataSet

    Public Sub showMacroEditor(ByVal owner As Form)
        loadMacros()
        Try
            Me.ShowDialog(owner)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub loadMacros()
        Try
            Dim conn As New OleDbConnection(getConnString(profDBConnString))
            adap = New OleDbDataAdapter("SELECT * FROM [NC-ProgrammeListe]", conn)
            Dim cb As New OleDbCommandBuilder(adap)
            adap.InsertCommand = cb.GetInsertCommand()
            adap.UpdateCommand = cb.GetUpdateCommand()
            adap.DeleteCommand = cb.GetDeleteCommand()
            dsMacro = New DataSet("Macro")
            adap.Fill(dsMacro, "Macro")
            grid.DataSource = dsMacro.Tables("Macro").DefaultView
            grid.AllowUpdate = flagEditOnOff
            grid.AllowAddNew = flagEditOnOff
            grid.AllowDelete = flagEditOnOff
            mnuSave.Enabled = flagEditOnOff
            mnuNew.Enabled = flagEditOnOff
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A new macro: frmNewBearb asks for its ID (next free one proposed), Bezeichnung and Upr
    ''' (chosen from the Uprs in use or typed), and insKontur creates it under that ID.
    ''' </summary>
    Private Sub mnuNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuNew.Click
        Try
            saveMacros()
            Dim colUpr As New Collection
            Dim nextId As Integer = 1
            For Each r As DataRow In dsMacro.Tables("Macro").Rows
                If Not IsDBNull(r("Upr")) Then colUpr.Add(r("Upr").ToString)
                If Not IsDBNull(r("IDBearbeitung")) Then nextId = Math.Max(nextId, CInt(r("IDBearbeitung")) + 1)
            Next
            If fNewBearb Is Nothing Then fNewBearb = New frmNewBearb
            fNewBearb.ok = False
            fNewBearb.showNewBearb(Me, colUpr, CStr(nextId), "", "")
            If fNewBearb.ok AndAlso fNewBearb.bez <> "" Then
                Dim id As Integer = CInt(fNewBearb.id)
                If insKontur(fNewBearb.bez, fNewBearb.upr, id) = 0 Then loadMacros()
            End If
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the changed rows; returns False when the database refused them.
    ''' </summary>
    Public Function saveMacros() As Boolean
        Try
            If dsMacro Is Nothing Then Return True
            grid.EndEdit()
            If dsMacro.HasChanges Then
                adap.Update(dsMacro, "Macro")
                dsMacro.AcceptChanges()
            End If
            Return True
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Return False
    End Function

    Private Sub mnuSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSave.Click
        saveMacros()
    End Sub

    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shown as a dialog, closing ends the dialog (which frees its owner) and keeps the form; shown
    ''' otherwise, a user close only hides it.
    ''' </summary>
    Private Sub frmMacroEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing AndAlso Not Me.Modal Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    Private Sub frmMacroEditor_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.VisibleChanged
        If Not Me.Visible Then saveMacros()
    End Sub
End Class
