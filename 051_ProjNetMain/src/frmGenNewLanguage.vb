' A dialog that lists language names taken from clsConnBuilder.enumLanguageID and passes the
' chosen one to res. Load fills ComboBox1 first and then creates cFormRes, which FormClosing
' closes and releases. Escape, Cancel and a generate that res accepts all close the form.
Imports ProjClassBase
Friend Class frmGenNewLanguage
    Public cFormRes As clsFormRes
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub frmGenNewLanguage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' If cFormRes is Nothing because its creation failed, the exception is swallowed so
            ' the form still closes.
            cFormRes.close()
            cFormRes = Nothing
        Catch ex As Exception
        End Try

    End Sub

    Private Sub frmGenNewLanguage_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                Me.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmGenNewLanguage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim cLanguage As String
            For Each cLanguage In [Enum].GetNames(GetType(clsConnBuilder.enumLanguageID))
                ' Each enum name loses its "LG_" prefix before display.
                cLanguage = cLanguage.Replace("LG_", "")
                ' Neutral and German are blanked so the empty-string test below leaves them out of
                ' the list.
                If cLanguage = "Neutral" Then cLanguage = ""
                If cLanguage = "German" Then cLanguage = ""
                If cLanguage <> "" Then ComboBox1.Items.Add(cLanguage)
            Next
        Catch ex As Exception
        End Try

        Try
            cFormRes = New clsFormRes(Me, "GenNewLanguage", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnGenerate.Click
        Try
            Dim cLanguage As String
            cLanguage = ComboBox1.Text
            ' The prefix is stripped here too, so text holding it still matches the listed form.
            cLanguage = cLanguage.Replace("LG_", "")
            If cLanguage <> "" Then
                res.addLangColumn(cLanguage)
                ' The dialog stays open when res.langImplemeted returns False for the name.
                If res.langImplemeted(cLanguage) Then Me.Close()
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Sub

    Private Sub frmGenNewLanguage_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Try
            ' A modal dialog that is minimized is set back to Normal.
            If Me.WindowState = FormWindowState.Minimized Then
                If Me.Modal Then
                    Me.WindowState = FormWindowState.Normal
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
