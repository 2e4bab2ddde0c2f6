''' <summary>
''' Asks whether to edit or delete the named control. Edit, Delete and Cancel each set the public
''' flags and then close the form, so the caller reads edit and delete after the form has closed.
''' Closing the form any other way leaves both flags False, the same result as Cancel.
''' </summary>
Friend Class frmQuestToolTip


    Public edit As Boolean = False
    Public delete As Boolean = False

    Public Sub New(ByVal ctlname As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' For example, a ctlname of "txtName" makes the label read "txtName :".
        Me.lblCtlName.Text = ctlname & " :"


        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.edit = False
        Me.delete = False

    End Sub


    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Try
            Me.edit = True
            Me.Close()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            Me.delete = True
            Me.Close()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Try
            ' Cancel clears both flags, so a Cancel always reports that nothing was chosen.
            Me.delete = False
            Me.edit = False
            Me.Close()

        Catch ex As Exception

        End Try

    End Sub

End Class
