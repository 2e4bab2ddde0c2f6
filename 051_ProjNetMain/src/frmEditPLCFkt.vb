''' <summary>
''' Edit-Formular eine PLCFkt
''' </summary>
Friend Class frmEditPLCFkt
    Public cFormRes As clsFormRes

    Private ret As String
    

    ''' <summary>
    ''' Öffnet das Edit-Formular und zeigt die PLCFkt an. Wird das Formular mit OK geschlossen, wird die neue Typ- bzw.
    ''' PLCFkt zurückgegeben.
    ''' </summary>
    ''' <param name="plcVariable">PLCFkt, die bearbeitet werden soll.</param>
    Public Function edit(ByVal plcVariable As String) As String
        ' The passed name is returned unchanged if anything below throws.
        edit = plcVariable

        Try
            ret = plcVariable
            txtPLC.Text = ret
            Me.ShowDialog()
            ' ret still holds the passed name unless OK replaced it, so Cancel or closing the
            ' window returns the old name.
            edit = ret
        Catch ex As Exception
        End Try
    End Function

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' OK has no DialogResult, so ret must be set here before Close ends ShowDialog.
            ret = txtPLC.Text
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmEditPLCFkt_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' This fails silently if Load did not create cFormRes.
            cFormRes.close()
            cFormRes = Nothing
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmEditPLCFkt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            cFormRes = New clsFormRes(Me, "EditPLCFkt", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmEditPLCFkt_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If Me.WindowState = FormWindowState.Minimized Then
                ' A modal dialog is not left minimized.
                If Me.Modal = True Then
                    Me.WindowState = FormWindowState.Normal
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
