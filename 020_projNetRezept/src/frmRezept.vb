Imports ProjNetMain

''' <summary>
''' The recipe form: the tree and grid of one recipe file (clsRezeptAnzeige), with the live values of
''' cRezept.plcAktuell beside the recipe values.
''' </summary>
Class frmRezept
    Private fRes As clsFormRes
    Private cAnzeige As clsRezeptAnzeige

    Sub loadRezept(ByVal path As String)
        If cAnzeige Is Nothing Then
            fRes = New clsFormRes(Me, Me.Name, "Rezept", Nothing)
            cAnzeige = New clsRezeptAnzeige(TreeView1, grid1, fRes, Me, mnuEditOnOff)
        End If
        cAnzeige.loadRezept(path, cRezept.plcAktuell)
        Me.Show()
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Edits go into the loaded XML as they are made; Save writes it back to its file.
    ''' </summary>
    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        Try
            cAnzeige.write()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Visible = False
    End Sub

    Private Sub frmRezept_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' A user close only hides the form, as with the recipe list.
        If e.CloseReason = CloseReason.UserClosing Then
            Me.Visible = False
            e.Cancel = True
            Exit Sub
        End If
        Try
            fRezept = Nothing
            cAnzeige.close()
            fRes.close()
        Catch ex As Exception
        End Try
    End Sub
End Class
