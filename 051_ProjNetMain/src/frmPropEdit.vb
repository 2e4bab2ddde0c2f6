''' <summary>
''' Shows any object in a property grid as a modal dialog whose title is the object's ToString text.
''' Load creates the clsFormRes helper and FormClosing closes and releases it. Pressing Escape hides
''' the form. Errors raised by either edit overload are reported through cLog.msgBoxComm, and errors
''' in the event handlers are ignored.
''' </summary>
Friend Class frmPropEdit


    ''' <summary>
    ''' Set in Load and cleared in FormClosing, so it holds a value only while the form is open.
    ''' </summary>
    Public cFormRes As clsFormRes


    ''' <summary>
    ''' The cls argument is not read; the title is taken from the grid's selected object once it has
    ''' been assigned.
    ''' </summary>
    Public Overridable Sub edit(ByVal obj As Object, ByVal cls As clsConn)

        Try


            Me.PropertyGrid1.SelectedObject = obj
            Me.Text = Me.PropertyGrid1.SelectedObject.ToString
            ' ShowDialog blocks, so the code after it runs only when the dialog ends.
            Me.ShowDialog()
            If obj.GetType.ToString = "C1.Win.C1TrueDBGrid.C1TrueDBGrid" Then
                Dim grd = CType(obj, C1.Win.C1TrueDBGrid.C1TrueDBGrid)

            End If

        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try


    End Sub

    Public Overridable Sub edit(ByVal obj As Object)

        Try

            ' A null obj throws here, before the grid changes, and the catch reports it.
            Me.Text = obj.ToString
            Me.PropertyGrid1.SelectedObject = obj
            Me.PropertyGrid1.UseCompatibleTextRendering = True
            Me.ShowDialog()


        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' If Load failed to create the helper, the close call throws and the error is ignored.
    ''' </summary>
    Private Sub frmPropEdit_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Me.cFormRes.close()
            Me.cFormRes = Nothing
        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmPropEdit_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Only Escape is acted on; every other key passes through unchanged.
            If e.KeyCode = Keys.Escape Then
                e.Handled = True
                Me.Hide()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmPropEdit_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Try

            ' Any failure here is ignored and leaves cFormRes Nothing.
            Me.cFormRes = New clsFormRes(Me, "PropEdit", "SystemRes", Nothing, Nothing, False, Nothing, "", True, 0)

        Catch ex As Exception

        End Try
    End Sub
End Class
