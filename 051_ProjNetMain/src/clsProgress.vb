' Wraps a frmProgress window with a label and a progress bar that advances one step each time text
' is assigned. The constructor creates and shows the form centred over the owner, with a bar range
' of 0 to 800 until MaxValue changes it.
Imports System.Windows.Forms

Public Class clsProgress
    Private str As String = ""
    Private frm As frmProgress
    Property text() As String
        Get
            Return str
        End Get
        Set(ByVal value As String)
            ' The form is repainted only when the text changes, but the bar advances on every
            ' assignment, even of the same text.
            If str <> value Then
                str = value
                frm.Text = value
                frm.lblText.Text = str
                frm.Refresh()
            End If
            ' At Maximum the bar wraps to 0, e.g. with MaxValue 3 the values run 1, 2, 3, 0, 1.
            If frm.prg.Value < frm.prg.Maximum Then
                frm.prg.Value = frm.prg.Value + 1
            Else
                frm.prg.Value = 0
            End If
        End Set
    End Property
    Property MaxValue() As Integer
        Get
            Return frm.prg.Maximum
        End Get
        Set(ByVal value As Integer)
            ' Zero or negative values are ignored; otherwise the bar restarts from its minimum
            ' under the new maximum.
            If value <= 0 Then
                Exit Property
            Else
                Try
                    frm.prg.Value = frm.prg.Minimum
                    frm.prg.Maximum = value
                Catch ex As Exception

                End Try
            End If
        End Set
    End Property
    Sub close()
        Try
            frm.Close()
        Catch ex As Exception

        End Try
    End Sub
    Sub New(owner As Form)
        Try
            str = ""
            frm = New frmProgress


            Try
                frm.prg.Minimum = 0
                frm.prg.Value = 0
                frm.prg.Maximum = 800
            Catch ex As Exception

            End Try

            frm.lblText.Text = ""
        Catch ex As Exception

        End Try
        Try
            frm.Enabled = True
            frm.StartPosition = FormStartPosition.CenterParent
            frm.Text = "Running"
            If owner Is Nothing Then
                frm.Show()

            Else
                frm.Show(owner)
            End If

            ' With owner Nothing this throws and the error is caught, leaving the form where Show
            ' placed it.
            frm.Left = owner.Left + (owner.Width / 2) - (frm.Width / 2)
            frm.Top = owner.Top + (owner.Height / 2) - (frm.Height / 2)
        Catch ex As Exception

        End Try
    End Sub
End Class
