''' <summary>
''' Dialog that collects a part entry in txtTeil and two angles, txtAn and txtAb, which are either
''' typed or picked from the checked lists chkAn and chkAb. Each list pairs with its text box:
''' checking an item writes its angle into the box, typing in the box clears every check, and
''' changing the selection unchecks the other items. Load creates a clsFormRes helper for the form,
''' and FormClosing closes it. The outcome leaves the dialog through the Friend field ok.
''' </summary>
Friend Class frmInsertTeil
    Private WithEvents resF As ProjNetMain.clsFormRes

    ''' <summary>
    ''' True only after OK was pressed with a non-empty txtTeil; Escape, Cancel and a plain close
    ''' leave it False.
    ''' </summary>
    Friend ok As Boolean
    Private Sub frmInsertTeil_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Any error from the helper is swallowed so that closing the form is never blocked.
            Call resF.close()

        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmInsertTeil_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Escape is handled like Cancel: the result stays False and the form closes.
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                ok = False
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmInsertTeil_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Reset on every load so that a reused form instance does not keep an earlier True.
            ok = False           'key

            '*** clear form
            If Not resF Is Nothing Then
                Call resF.close()
                resF = Nothing
            End If

            '*** formRes
            resF = New ProjNetMain.clsFormRes(Me, "InsertTeil", "Proddaten", Nothing, Nothing, False, Nothing, "", True, 0)

        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ok = True
            ' An empty part text turns OK into a cancel, but the form still closes.
            If txtTeil.Text = "" Then
                ok = False
            End If
            Me.Close()

        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ok = False
            Me.Close()

        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtAn_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAn.TextChanged
        'löschen der checkBox
        Dim i As Integer
        Try

            ' A typed angle no longer matches a preset, so every checked item is cleared.
            For i = 0 To chkAn.Items.Count - 1
                If chkAn.GetItemChecked(i) = True Then
                    chkAn.SetItemChecked(i, False)
                End If
            Next i

        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtAb_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAb.TextChanged
        'löschen der checkBox
        Dim i As Integer
        Try

            For i = 0 To chkAb.Items.Count - 1
                If chkAb.GetItemChecked(i) = True Then
                    chkAb.SetItemChecked(i, False)
                End If
            Next i

        Catch ex As Exception
        End Try
    End Sub
    Private Sub chkAn_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chkAn.ItemCheck
        Try

            ' ItemCheck fires before the new state is applied. Checking index 1 sets the text to
            ' "90", and the resulting TextChanged clears the other checks. The new check is
            ' committed afterwards, so index 1 stays checked.
            If e.NewValue = CheckState.Checked Then
                Select Case e.Index
                    Case 0
                        txtAn.Text = 45
                    Case 1
                        txtAn.Text = 90
                    Case Else
                        txtAn.Text = 135
                End Select
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub chkAn_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAn.SelectedIndexChanged
        Dim i As Integer
        Try

            ' Unchecks every item except the selected one, so the list acts like a set of radio
            ' buttons.
            For i = 0 To chkAn.Items.Count - 1
                If i <> chkAn.SelectedIndex Then
                    If chkAn.GetItemChecked(i) = True Then
                        chkAn.SetItemChecked(i, False)
                    End If
                End If
            Next i

        Catch ex As Exception

        End Try
    End Sub
    Private Sub chkAb_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chkAb.ItemCheck
        Try
            ' Same index-to-angle mapping as chkAn: 0 gives 45, 1 gives 90, any other index gives
            ' 135.
            If e.NewValue = CheckState.Checked Then
                Select Case e.Index
                    Case 0
                        txtAb.Text = 45
                    Case 1
                        txtAb.Text = 90
                    Case Else
                        txtAb.Text = 135
                End Select
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub chkAb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAb.SelectedIndexChanged
        Dim i As Integer
        Try

            ' Keeps only the selected chkAb item checked, as chkAn does.
            For i = 0 To chkAb.Items.Count - 1
                If i <> chkAb.SelectedIndex Then
                    If chkAb.GetItemChecked(i) = True Then
                        chkAb.SetItemChecked(i, False)
                    End If
                End If
            Next i

        Catch ex As Exception

        End Try
    End Sub

End Class
