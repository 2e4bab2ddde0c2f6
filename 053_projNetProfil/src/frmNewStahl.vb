' Collects a steel name and a description through a form that is reused rather than recreated.
' showNewStahl shows it over an owner and pumps messages until the form is hidden. Every button,
' Escape and a user close end by hiding it. Afterwards the caller reads stahlname, bez and insAll,
' where an empty stahlname means the entry was cancelled.
Option Strict Off
Option Explicit On

Public Class frmNewStahl
    Public stahlname As String
    Public insAll As Boolean
    Public bez As String
    ''' <summary>
    ''' When set before showing, the steel name box is disabled so only the description can change;
    ''' nothing here resets it.
    ''' </summary>
    Public editbez As Boolean = False

    Private Sub btnInsert_Click(sender As Object, e As EventArgs) Handles btnInsert.Click
        Try
            insAll = False
            stahlname = Me.txtStahlname.Text
            bez = Me.txtBez.Text
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnInsAll_Click(sender As Object, e As EventArgs) Handles btnInsAll.Click
        Try
            ' insAll is the only difference from btnInsert, and tells the caller which insert
            ' action was chosen.
            insAll = True
            stahlname = Me.txtStahlname.Text
            bez = Me.txtBez.Text
            Me.Hide()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            insAll = False
            stahlname = ""
            bez = ""
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A user close becomes a hide, so the instance survives for reuse and the wait loop in
    ''' showNewStahl ends.
    ''' </summary>
    Private Sub frmNewStahl_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If (e.CloseReason = CloseReason.UserClosing) Then
            e.Cancel = True
            Me.Hide()
        Else
        End If

    End Sub

    Private Sub frmNewStahl_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        Try
            If e.KeyCode = Keys.Escape Then
                ' Escape acts as cancel only while flagLeaveMenuEsc is above zero.
                If flagLeaveMenuEsc > 0 Then
                    Try
                        e.Handled = True
                        insAll = False
                        stahlname = ""
                        bez = ""

                        Me.Hide()
                    Catch ex As Exception

                    End Try
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmNewStahl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' KeyPreview lets Escape reach this form's KeyUp even while a text box has focus.
            Me.KeyPreview = True
            insAll = False
            stahlname = ""
            bez = ""
            If editbez = True Then
                Me.txtStahlname.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub showNewStahl(owner As Form)
        Try
            If Me.Visible = True Then
                Me.Visible = False
                Do While Me.Visible = True
                    Application.DoEvents()
                Loop
            End If
        Catch ex As Exception

        End Try
        Try
            insAll = False
            stahlname = ""
            bez = ""
            ' The result fields are cleared before every showing, so values from an earlier use
            ' never leak through.
            If editbez = True Then
                Me.txtStahlname.Enabled = False
            End If
        Catch ex As Exception

        End Try

        Try
            Me.Show(owner)
            ' The loop blocks the caller until a handler hides the form, while DoEvents keeps the
            ' UI responsive.
            Do While Me.Visible = True
                Application.DoEvents()
            Loop
        Catch ex As Exception
            app.msgBoxComm(ex, "Error showNewStahl Owner :" & owner.Name, False, False)

            Me.Show()
            Me.Close()
        End Try

    End Sub
End Class
