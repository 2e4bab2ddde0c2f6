''' <summary>
''' Edits the NC subprogram (Upr) of a catalogue machining: the file appPath\NCDaten\&lt;Upr&gt;.nc
''' that frmBearbeitungen's editUpr opens with the shell. showEditUpr shows it modally; Save writes
''' the text back (a missing file is made).
''' </summary>
Friend Class frmEditUpr
    Private uprFile As String = ""

    Public Sub showEditUpr(ByVal owner As Form, ByVal bez As String, ByVal ubez As String, ByVal idBearb As Integer)
        Try
            uprFile = ""
            txtUpr.Text = ""
            If ubez = "" Then
                app.msgBoxComm(app.resStr("Kein Unterprogramm angegeben !") & " " & bez)
                Exit Sub
            End If
            uprFile = app.appPath() & "\NCDaten\" & ubez & ".nc"
            If System.IO.File.Exists(uprFile) Then
                txtUpr.Text = System.IO.File.ReadAllText(uprFile, System.Text.Encoding.Default)
            End If
            Me.Text = bez & " : " & ubez
            txtUpr.Modified = False
            txtUpr.ReadOnly = Not flagEditOnOff
            mnuSave.Enabled = flagEditOnOff
        Catch ex As Exception
            app.msgBoxComm(ex)
            Exit Sub
        End Try
        Try
            Me.ShowDialog(owner)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the text into the Upr file; returns False when it can't be written.
    ''' </summary>
    Public Function saveUpr() As Boolean
        Try
            If uprFile = "" Then Return False
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(uprFile))
            System.IO.File.WriteAllText(uprFile, txtUpr.Text, System.Text.Encoding.Default)
            txtUpr.Modified = False
            Return True
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
        Return False
    End Function

    Private Sub mnuSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSave.Click
        saveUpr()
    End Sub

    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuExit.Click
        Me.Hide()
    End Sub

    Private Sub frmEditUpr_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub
End Class
