' Shows the Stahldaten table of Form1's DataSet1 in a grid and lets the user narrow it by StabID
' with a checked list box. On load the grid is bound to the view, and the list box is filled with
' each distinct StabID from the still unfiltered view. Changing the selection builds one condition
' per checked item and passes the list to clsFilterString.Filter_DataView, whose result becomes
' the view's RowFilter. Closing the form clears the shared Form2_show flag.
Imports System.ComponentModel

Public Class Form2
    ''' <summary>
    ''' Every RowFilter set below applies to this view, so the grid bound to it shows only the
    ''' matching rows.
    ''' </summary>
    Public dataview_form2 As New DataView(Form1.DataSet1.Stahldaten)

    'Schließen click
    Private Sub cmdschließen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdschließen.Click
        Me.Close()
        Form2_show = False
    End Sub

    Private Sub Form2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Form2_show = False
    End Sub

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        dgvstahldaten.DataSource = dataview_form2
        update_Listbox()
    End Sub

    'Checklisbox fokus an erhöhen
    Private Sub CheckedListBox1_MouseFokus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox1.MouseHover
        ' The list box grows to 150 while hovered and goes back to 34 on MouseLeave.
        CheckedListBox1.Height = 150
    End Sub

    'Checklisbox fokus an zurücknehmen
    Private Sub CheckedListBox1_MouseFokusLost(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox1.MouseLeave
        CheckedListBox1.Height = 34
    End Sub

    'Checklistbox filtern
    Private Sub CheckedListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox1.SelectedIndexChanged
        Dim Filterung As New clsFilterString
        Dim tempstring As String
        Dim tempFilterliste As New List(Of String)

        ' -1 means no item is selected, so the current filter stays as it is.
        If CheckedListBox1.SelectedIndex = -1 Then
            Exit Sub
        End If

        If CheckedListBox1.CheckedItems.Count = -1 Then

        Else
            For Each t As Object In CheckedListBox1.CheckedItems
                tempstring = DirectCast(t, String)
                ' Each checked ID becomes a condition such as "StabID = 7", with the value
                ' inserted unquoted.
                tempFilterliste.Add("StabID = " & tempstring)
            Next
            dataview_form2.RowFilter = (Filterung.Filter_DataView(tempFilterliste, "StabID"))
        End If
    End Sub

    Private Sub update_Listbox()
        Dim tempFilterliste As New BindingList(Of String)

        For Each R As DataRowView In Me.dataview_form2
            ' The Contains check keeps each StabID once in first-seen order, so rows with 7, 7, 9
            ' give 7, 9.
            If tempFilterliste.Contains(R.Item("StabID")) Then

            Else
                tempFilterliste.Add(R.Item("StabID"))
            End If
        Next
        CheckedListBox1.DataSource = tempFilterliste
    End Sub
End Class
