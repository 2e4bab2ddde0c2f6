Module Variablen

    ''' <summary>
    ''' Folder that holds Profildatenbank.mdb.
    ''' </summary>
    Public PfadDatenbank As String
    Public tablemain As New DataTable
    Public tablehersteller As New DataTable
    Public data_ready_ProfilListe As Boolean = False
    Public data_ready_HerstellerListe As Boolean = False

    ''' <summary>
    ''' Parts of the UPDATE statement that DBSchreiben builds: table, column, new value and the
    ''' WHERE condition (column, operator, value; Stahldaten also by Stahlname).
    ''' </summary>
    Public changed_Table As String = ""
    Public changed_column As String = ""
    Public changed_cell_content As String = ""
    Public changed_column_where As String = ""
    Public changed_column_where_ID As Integer
    Public changed_column_vergleich As String = ""
    Public changed_column_vergleich_operator As String = ""
    Public changed_column_where_Steel As String = String.Empty
    Public changed_column_where_Value_Steel As String = String.Empty

    Public _LastTable As String = ""
    Public _FormTableInfoShow As Boolean = False
    ''' <summary>
    ''' (0) 1 while a column is frozen, (1) the frozen column, (2) the last right-clicked column.
    ''' </summary>
    Public dgvMain_Fix(2) As Integer
    Public _ColumListCheckstate As Boolean = False
    Public _ColumnListExpanded As Boolean = False

    ''' <summary>
    ''' Column layouts of the tables, kept while the program runs.
    ''' </summary>
    Public _ColumnProfilliste As New List(Of _ColumnCheck)
    Public _ColumnHerstellerliste As New List(Of _ColumnCheck)
    Public _ColumnBearbeitungsdaten As New List(Of _ColumnCheck)
    Public _ColumnNCParameter As New List(Of _ColumnCheck)
    Public _ColumnNCAbfrage As New List(Of _ColumnCheck)
    Public _ColumnStahldaten As New List(Of _ColumnCheck)
End Module

''' <summary>
''' Layout of one grid column: display position, frozen, visible and sort mode.
''' </summary>
Public Class _ColumnCheck
    Public _ColumnName As String
    Public _Order As Integer
    Public _Frozen As Boolean
    Public _Visible As Boolean
    Public _Sortierung As DataGridViewColumnSortMode
End Class
