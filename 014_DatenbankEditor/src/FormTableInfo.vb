''' <summary>
''' Lists the columns of the table in the main grid with their data type and the number of rows
''' read. Only one window is open at a time (Variablen._FormTableInfoShow).
''' </summary>
Public Class FormTableInfo

    Private Sub FormTableInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Info As New DataTable
        Info.Columns.Add("Spalte", GetType(String))
        Info.Columns.Add("Datentyp", GetType(String))
        For Each Spalte As DataColumn In Variablen.tablemain.Columns
            Info.Rows.Add(Spalte.ColumnName, Spalte.DataType.Name)
        Next
        dgvInfo.DataSource = Info
        Me.Text = "Tabelleninfo: " & Variablen._LastTable & " (" & Variablen.tablemain.Rows.Count & " Zeilen)"
    End Sub

    Private Sub FormTableInfo_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Variablen._FormTableInfoShow = False
    End Sub

End Class
