''' <summary>
''' The to-do list and the notes of the dataset. Form1 hands over its DataSet1 and the binding
''' sources of the ToDo and Notiz tables before showing the form, so the entries are saved with
''' the dataset. The list can be written to an Excel file from Data\Template.xlsx and read back.
''' </summary>
Public Class FormToDo

    Public DataSet1 As DataSet1
    Public ToDoBindingSource As BindingSource
    Public NotizBindingSource As BindingSource

    Private Sub FormToDo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        dgvToDo.DataSource = ToDoBindingSource
        dgvNotiz.DataSource = NotizBindingSource
    End Sub

    Private Sub FormToDo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        FormToDo_show = False
    End Sub

    Private Sub cmdNeu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNeu.Click
        Dim Eintrag As DataSet1.ToDoRow = DataSet1.ToDo.NewToDoRow()
        Eintrag.TimeAdd = Date.Now
        Eintrag.Erledigt = False
        DataSet1.ToDo.AddToDoRow(Eintrag)
        ToDoBindingSource.MoveLast()
    End Sub

    Private Sub cmdErledigt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdErledigt.Click
        If ToDoBindingSource.Current Is Nothing Then Exit Sub
        Dim Eintrag = DirectCast(DirectCast(ToDoBindingSource.Current, DataRowView).Row, DataSet1.ToDoRow)
        Eintrag.Erledigt = True
        Eintrag.TimeReady = Date.Now
    End Sub

    Private Sub cmdExcelExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExcelExport.Click
        Validate()
        Dim Excel As New XLS
        Excel.CreateExcelWorksheet(Current_DataSet)
    End Sub

    Private Sub cmdExcelImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExcelImport.Click
        Dim Dialog As New OpenFileDialog
        Dialog.Filter = "xlsx|*.xlsx"
        If Dialog.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim Excel As New XLS
        ToDoImportieren(Excel._ReadXML(Dialog.FileName))
    End Sub

    ''' <summary>
    ''' Takes the rows of an exported list (columns NotizID, Kategorie, NotizText, Zuständigkeit,
    ''' TimeAdd, TimeReady, Erledigt as True or 1; the first row is the header). A row whose NotizID is already in
    ''' the list updates that entry; any other row becomes a new entry.
    ''' </summary>
    Public Sub ToDoImportieren(ByVal Tabelle As DataTable)
        For k As Integer = 1 To Tabelle.Rows.Count - 1
            Dim Zeile As DataRow = Tabelle.Rows(k)
            Dim ID As Integer
            Dim Eintrag As DataSet1.ToDoRow = Nothing
            If Integer.TryParse(Zeile(0).ToString(), ID) Then Eintrag = CType(DataSet1.ToDo.Rows.Find(ID), DataSet1.ToDoRow)
            Dim Neu As Boolean = Eintrag Is Nothing
            If Neu Then Eintrag = DataSet1.ToDo.NewToDoRow()
            Eintrag.Kategorie = Zeile(1).ToString()
            Eintrag.NotizText = Zeile(2).ToString()
            Eintrag.Zuständigkeit = Zeile(3).ToString()
            Eintrag("TimeAdd") = _Zeitpunkt(Zeile(4).ToString())
            Eintrag("TimeReady") = _Zeitpunkt(Zeile(5).ToString())
            Dim Erledigt As Boolean
            Eintrag.Erledigt = (Boolean.TryParse(Zeile(6).ToString(), Erledigt) AndAlso Erledigt) OrElse Zeile(6).ToString() = "1"
            If Neu Then DataSet1.ToDo.AddToDoRow(Eintrag)
        Next
    End Sub

    ''' <summary>
    ''' A cell text as a time: a date text, or a number as Excel keeps dates; empty or unreadable text
    ''' leaves the time empty.
    ''' </summary>
    Private Function _Zeitpunkt(ByVal Text As String) As Object
        Dim Zeitpunkt As Date
        Dim Zahl As Double
        If Date.TryParse(Text, Zeitpunkt) Then Return Zeitpunkt
        If Double.TryParse(Text, Zahl) Then Return Date.FromOADate(Zahl)
        Return DBNull.Value
    End Function

End Class
