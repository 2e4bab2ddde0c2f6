' Runs a small dialog that asks for a color value and a description and hands them back through
' public fields. showNewColor clears the fields, shows the form with an owner, then pumps Windows
' messages until the form is hidden, so the call blocks like a modal dialog. Insert, Insert-all,
' Cancel, Escape and the user closing the window all hide the form, which ends that loop. The
' caller reads color, bez and insAll after showNewColor returns, and the same instance can be
' shown again.
Option Strict Off
Option Explicit On
Imports ProjNetCommon.Windows.Forms
Imports ProjNetCommon.DataObjects
Imports ProjNetSystemWindow.Windows.Forms
Imports System.Math
Imports ADODB
Friend Class frmNewColor
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Cleared to "" at each show, so it stays empty after Cancel, Escape or a user close; only the
    ''' two insert buttons copy txtColor into it.
    ''' </summary>
    Public color As String
    Public insAll As Boolean
    Public bez As String
    ''' <summary>
    ''' When True, txtColor is disabled so only the description can be typed.
    ''' </summary>
    Public editbez As Boolean = False

    Private Sub btnInsert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInsert.Click
        Try
            insAll = False
            color = txtColor.Text
            bez = txtBez.Text
            Me.Hide()
        Catch excep As Exception

        End Try
    End Sub
    Private Sub btnInsAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInsAll.Click
        Try
            ' Same as btnInsert, except the caller sees insAll as True.
            insAll = True
            color = txtColor.Text
            bez = txtBez.Text
            Me.Hide()
        Catch excep As Exception

        End Try
    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Try
            insAll = False
            color = ""
            bez = ""
            Me.Hide()
        Catch excep As Exception

        End Try
    End Sub

    Private Sub frmNewColor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' A user close becomes a Hide, so the instance survives for reuse and the wait loop in
        ' showNewColor ends; closes for other reasons go ahead.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

    Private Sub frmNewColor_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
        Try
            If e.KeyCode = Keys.Escape Then
                ' Escape cancels only while flagLeaveMenuEsc is positive.
                If flagLeaveMenuEsc > 0 Then
                    Try
                        e.Handled = True
                        insAll = False
                        color = ""
                        bez = ""
                        Me.Hide()
                    Catch excep As Exception

                    End Try
                End If
            End If
        Catch excep As Exception

        End Try
    End Sub

    Private Sub frmNewColor_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            insAll = False
            color = ""
            bez = ""
            If editbez = True Then
                txtColor.Enabled = False
            End If
        Catch excep As Exception

        End Try
    End Sub

    Public Sub showNewColor(ByVal owner As Windows.Forms.Form)
        Try
            ' An already visible form is hidden first, pumping messages until the hide has taken
            ' effect.
            If Me.Visible = True Then
                Me.Visible = False
                While Me.Visible
                    Application.DoEvents()
                End While
            End If
        Catch excep As Exception

        End Try


        Try
            insAll = False
            color = ""
            bez = ""
            If editbez = True Then
                txtColor.Enabled = False
            End If
        Catch excep As Exception

        End Try
        Try
            Me.Show(owner)
            ' Blocks here until a button, Escape or a user close hides the form.
            While Me.Visible
                Application.DoEvents()
            End While

        Catch excep As Exception
            ' If showing fails, the error is reported, then the form is shown without an owner and
            ' closed.
            app.msgBoxComm(excep, "Error showNewColor Owner :" & owner.Name, False, False)
            MyBase.Show()
            Me.Close()
        End Try

    End Sub
End Class
