' Keeps one shared status window in fStatus for the whole program and drives it through three
' stages of the same call. A call with first set creates the window if needed, fills in the
' message and returns at once. Later calls only change the shown text. A call with an empty
' message closes the window and gives focus back to the grid of the calling form. Each stage
' swallows its own exceptions, so a call made while no window exists simply does nothing visible.
Imports ProjNetMain.modCompile

Module modStatus
    Friend fStatus As frmStatus = Nothing
    Sub showStatus(owner As Form, msg As String, Optional first As Boolean = False)
        Static act As Integer = 0
        Try
            If first Then
                act = 1
                If fStatus Is Nothing Then
                    If owner Is Nothing Then
                        ' With no owner the window is shown unowned; otherwise Show(owner) keeps
                        ' it above and tied to that form.
                        fStatus = New frmStatus(owner)
                        fStatus.Show()
                    Else
                        fStatus = New frmStatus(owner)
                        fStatus.Show(owner)
                    End If
                    fStatus.TopLevel = True
                    fStatus.TopMost = True
                End If
                fStatus.Text = msg
                fStatus.showStatus(msg)
                fStatus.Refresh()
                fStatus.Update()
                ' Returning here keeps the first call from reaching the close stage below, so a
                ' first call with an empty message still leaves the window open.
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            ' If no window was created, the error is ignored and control still reaches the close
            ' stage.
            fStatus.showStatus(msg)
        Catch ex As Exception

        End Try
        Try
            If msg = "" Then
                If Not fStatus Is Nothing Then
                    fStatus.Close()
                    fStatus = Nothing
                End If
                If Not owner Is Nothing Then
                    ' The form name is upper-cased first, so the match ignores case; a name not
                    ' listed leaves focus where it is.
                    Select Case owner.Name.ToUpper
                        Case "FRMPROFILLISTE" : fProfListe.grid.Focus()
                        Case "FRMBEARBEITUNGEN" : fBearbeitungen.grid.Focus()
                        Case "FRMKOPFDATEN" : fKopfdaten.grid.Focus()
                        Case "FRMMACROEDITOR" : fMacroEditor.grid.Focus()
                        Case "FRMORGFORMEL" : fOrgFormel.grid.Focus()
                    End Select
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
End Module
