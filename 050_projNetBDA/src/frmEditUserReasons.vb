Imports ProjNetMain
''' <summary>
''' Edits the stop reasons (table UserReasons of BDA-UserTexte.mdb) that frmGetUserReason offers the
''' operator. The table is read through initDBUR and written back through adapUR. Closing only hides
''' the form, so the same instance is shown again.
''' </summary>
Friend Class frmEditUserReasons
    Private WithEvents fRes As clsFormRes

    Private Sub frmEditUserReasons_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Try
            fRes = New clsFormRes(Me, Me.Name, "BDA", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Reloads the reasons and shows the form.</summary>
    Friend Sub showUserReasons()
        Try
            initDBUR()
            addUpdateCommand(connUR, adapUR, "UserReasons")
            grid.DataSource = dsUR
            grid.DataMember = "UserReasons"
            Me.Show()
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            gridUpdate(grid, adapUR, dsUR, "UserReasons")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Hide()
    End Sub

    Private Sub frmEditUserReasons_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                Me.Hide()
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            If Not fRes Is Nothing Then
                fRes.close()
                fRes = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
