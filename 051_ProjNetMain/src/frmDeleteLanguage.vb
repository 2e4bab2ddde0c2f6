''' <summary>
''' Dialog to select a language to be deleted
''' </summary>
Friend Class frmDeleteLanguage

    Public cFormRes As clsFormRes

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmDeleteLanguage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' If Load failed, cFormRes is Nothing and the exception is swallowed.
            cFormRes.close()
            cFormRes = Nothing
        Catch ex As Exception
        End Try

    End Sub
    Private Sub frmDeleteLanguage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                ' KeyPreview is on, so the form sees Escape first.
                e.Handled = True
                Me.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmDeleteLanguage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim s As String
        Try
            For Each s In modResource.colLangStr
                s = s.Replace("LG_", "") 'remove the LG_ prefix
                ' Built-in languages become empty so the check below skips them.
                If s = "Neutral" Then s = ""
                If s = "German" Then s = ""
                If s = "English" Then s = ""
                If s <> "" Then
                    ComboBox1.Items.Add(s)
                End If
            Next
        Catch ex As Exception

        End Try

        Try
            Me.cFormRes = New clsFormRes(Me, "DeleteLanguage", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0) 'This instance sets all the texts for the Form !
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        'Löschen einer Spalte
        Try
            ' The box accepts typed text; empty text deletes nothing.
            Dim s As String = ComboBox1.Text
            s = s.Replace("LG_", "") 'remove the LG_ prefix
            ' Built-in languages become empty so nothing is deleted.
            If s = "Neutral" Or s = "German" Or s = "English" Then s = ""
            If s <> "" Then
                ' The language in use is never deleted, only reported.
                If s = aktLanguageStr Then
                    cLog.msgBoxComm("Current Language " & aktLanguageStr & " can't be deleted!")
                Else
                    res.deleteLangColumn(s)
                    ' Closes only once the language is gone from the resources; otherwise the
                    ' dialog stays open.
                    If Not res.langImplemeted(s) Then
                        Me.Close()
                    End If
                End If
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex.Message)
        End Try
    End Sub
End Class
