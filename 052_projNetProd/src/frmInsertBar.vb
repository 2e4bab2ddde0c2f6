' Dialog that gathers the input for inserting a bar. On load it fills the profile and colour combo
' boxes from connProf. The user then edits the controls, and after closing the caller reads the
' Friend field ok to learn whether the input was accepted. Each of the two angle inputs pairs a
' text box with a checked list of presets (45, 90 and 135), and the handlers keep a single preset
' ticked. Every handler swallows its exceptions, so a failure leaves lists empty or values
' unchanged instead of raising.
Imports ProjNetMain
Imports System.Data.OleDb
Friend Class frmInsertBar

    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Read by the caller after closing. It is True only when OK was pressed with cboProf and
    ''' txtTeil filled, and False after Escape, Cancel or closing the window, because Load resets
    ''' it.
    ''' </summary>
    Friend ok As Boolean
    Private WithEvents resF As clsFormRes

    ''' <summary>
    ''' Runs however the form closes, so resF is closed on every exit path.
    ''' </summary>
    Private Sub frmInsertBar_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            resF.close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmInsertBar_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            If eventArgs.KeyCode = System.Windows.Forms.Keys.Escape Then
                eventArgs.Handled = True
                ok = False
                Me.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmInsertBar_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ' Reset on each load so a reused form instance does not report an earlier OK.
            ok = False
            ' Closes any clsFormRes left from a previous load, so only one is held per form
            ' instance.
            If IsNothing(resF) = False Then
                resF.close()
                resF = Nothing
            End If
            resF = New clsFormRes(Me, "InsertBar", "Proddaten", Nothing, Nothing, False, Nothing, "", True, 0)
        Catch ex As Exception
        End Try

        Try
            'Profiltabelle an bind. listefüllen
            If Not connProf.State = ConnectionState.Open Then connProf.Open()
            Dim comProf As OleDb.OleDbCommand
            Dim rstProf As OleDbDataReader

            ' Each list has its own Try, so a failing profile query still lets the colour list
            ' load; a query that fails after Clear leaves its list empty.
            Try
                cboProf.Items.Clear()

                ' GROUP BY yields each profile name once, even when ProfilListe holds several rows
                ' per name.
                comProf = New OleDb.OleDbCommand("Select Profilname from ProfilListe GROUP BY ProfilName", connProf)
                rstProf = comProf.ExecuteReader
                While rstProf.Read
                    cboProf.Items.Add(rstProf("Profilname").ToString)
                End While
                rstProf.Close()
            Catch ex As Exception
            End Try

            Try
                cboFarbe.Items.Clear()
                comProf = New OleDbCommand("Select Farbe from ProfilFarbKorrektur GROUP BY Farbe", connProf)
                rstProf = comProf.ExecuteReader
                While rstProf.Read
                    ' A row whose Farbe cannot be read is skipped, and the remaining colours still
                    ' load.
                    Try
                        Dim tmpString As String = rstProf("Farbe").ToString
                        cboFarbe.Items.Add(tmpString)
                    Catch ex As Exception

                    End Try

                End While
                rstProf.Close()
            Catch ex As Exception

            End Try
        Catch ex As Exception
        End Try

    End Sub


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ok = True

            ' These checks run after ok is set, so either empty field turns the result back to
            ' False. The form closes either way, so the caller must test ok.
            If cboProf.Text = "" Then ok = False
            If txtTeil.Text = "" Then ok = False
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

    ''' <summary>
    ''' Any change to txtAn, typed or written by chkAn_ItemCheck, clears every tick in chkAn.
    ''' </summary>
    Private Sub txtAn_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAn.TextChanged
        Try
            For i As Integer = 0 To chkAn.Items.Count - 1
                If chkAn.GetItemChecked(i) = True Then chkAn.SetItemChecked(i, False)
            Next i
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtAb_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAb.TextChanged
        Try
            For i As Integer = 0 To chkAb.Items.Count - 1
                If chkAb.GetItemChecked(i) = True Then chkAb.SetItemChecked(i, False)
            Next i
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the new state is stored. Writing txtAn here triggers
    ''' txtAn_TextChanged, which clears the old ticks, and then the clicked item becomes ticked.
    ''' Example: ticking index 1 while index 0 is ticked writes 90 and leaves only index 1 ticked.
    ''' Any index from 2 up gives 135.
    ''' </summary>
    Private Sub chkAn_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chkAn.ItemCheck
        Try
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

    ''' <summary>
    ''' Also enforces a single tick by clearing every item except the selected one.
    ''' </summary>
    Private Sub chkAn_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAn.SelectedIndexChanged
        Try
            For i As Integer = 0 To chkAn.Items.Count - 1
                If i <> chkAn.SelectedIndex Then
                    If chkAn.GetItemChecked(i) Then chkAn.SetItemChecked(i, False)
                End If
            Next i
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same preset mapping as chkAn_ItemCheck, applied to txtAb and chkAb.
    ''' </summary>
    Private Sub chkAb_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chkAb.ItemCheck
        Try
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

    ''' <summary>
    ''' Mirrors chkAn_SelectedIndexChanged for chkAb.
    ''' </summary>
    Private Sub chkAb_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAb.SelectedIndexChanged
        Try
            For i As Integer = 0 To chkAb.Items.Count - 1
                If i <> chkAb.SelectedIndex Then
                    If chkAb.GetItemChecked(i) Then chkAb.SetItemChecked(i, False)
                End If
            Next i
        Catch ex As Exception
        End Try
    End Sub
End Class
