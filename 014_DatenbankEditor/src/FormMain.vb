' Runs a grid editor over several database tables. An option button picks the table, and
' TableNamen_Schreiben turns that choice into the table, key-column and layout names kept in the
' shared Variablen fields. The DBLesen and DBSchreiben routines then work from those fields. Every
' write path works the same way: a cell edit, the If/Then button or the Or button first fills
' Variablen's changed_* fields (target column, new value, where column, operator, comparison
' value), then calls a write routine, and in most cases a read routine after it. Column layouts
' are saved for each table before a main read and reapplied after it, so the table switch has to
' happen between those two steps.
Option Explicit On

Imports System.Security.Permissions

Public Class FormMain

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting Checked raises CheckedChanged only when the state actually changes; if it does,
        ' the shared option handler below clears the filter lists.
        optProfilliste.Checked = True
        ' The comparison and operator combos start at their first entry, so the Text read later by
        ' the If/Then and Or handlers is not empty before the user picks one.
        cmbFilter1_vergleich.SelectedIndex = 0
        cmbFilter2_vergleich.SelectedIndex = 0
        cmbFilter3_vergleich.SelectedIndex = 0
        cmbIfOperator.SelectedIndex = 0
        cmbOrOperator.SelectedIndex = 0

        ' The last confirmed path is restored and shown as the window title; both path menus below
        ' write the title and the setting together, and only once a path is accepted.
        Variablen.PfadDatenbank = My.Settings.LastDB
        Me.Text = Variablen.PfadDatenbank
    End Sub

#Region " Menu Series"

    Private Sub mnuTableInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTableInfo.Click
        ' A new FormTableInfo is built on every click, but it is shown only while the flag is
        ' clear; otherwise it is dropped without being shown.
        Dim pThisFormTableInfo As New FormTableInfo
        ' Only one table info window is opened while _FormTableInfoShow is set.
        If (Not Variablen._FormTableInfoShow) Then
            pThisFormTableInfo.Show()
            Variablen._FormTableInfoShow = True
        Else
        End If
    End Sub

    Private Sub ScanDBToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanDBToolStripMenuItem.Click
        Dim pintAnswer As DialogResult
        ' Candidates are the subfolders of this fixed root whose names start with AT; if the root
        ' does not exist, only a message is shown and nothing changes.
        Dim dir As New System.IO.DirectoryInfo("c:\ordnerTC\Solvaren\")
        If dir.Exists = False Then
            MessageBox.Show("Kein Projektpfad vorhanden!", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            For Each instanceDir In dir.GetDirectories("AT*")

                ' Each candidate is written to Variablen.PfadDatenbank before the question is
                ' asked. If every candidate is declined, the variable keeps the last candidate
                ' while the title and the saved setting keep the previous path.
                Variablen.PfadDatenbank = (String.Format("C:\ordnerTC\Solvaren\{0}\Projekt\", instanceDir)) & "Profil"
                pintAnswer = MessageBox.Show(Variablen.PfadDatenbank, "Pfandangabe bestätigen", MessageBoxButtons.YesNo)
                ' The first candidate the user confirms wins; Exit Sub stops the loop, so later
                ' folders are never offered.
                If (pintAnswer = DialogResult.Yes) Then
                    Me.Text = Variablen.PfadDatenbank
                    My.Settings.LastDB = Variablen.PfadDatenbank
                    Exit Sub
                End If
            Next instanceDir
        End If
    End Sub

    Private Sub SelectDBToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectDBToolStripMenuItem.Click
        ' The browse dialog starts at the desktop and cannot create folders; the chosen folder
        ' path is taken as it is, with no Profil suffix added, unlike the scan above.
        Dim dialog As New System.Windows.Forms.FolderBrowserDialog()
        dialog.RootFolder = Environment.SpecialFolder.Desktop
        dialog.ShowNewFolderButton = False
        dialog.Description = "Verzeichnis auswählen"
        If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Variablen.PfadDatenbank = dialog.SelectedPath
            Me.Text = Variablen.PfadDatenbank
            My.Settings.LastDB = Variablen.PfadDatenbank
        Else
            ' On cancel the path, title and setting are all left unchanged.
            MessageBox.Show("Abbruch")
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Handling DataError stops DataGridView from showing its own default error dialog; one fixed
    ''' message is shown for any conversion failure.
    ''' </summary>
    Private Sub dgvProfil_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvMain.DataError
        MessageBox.Show("Der eingetragene Wert entspricht nicht dem erwarteten Datenformat.")
    End Sub

#Region "DGV Lesen"

    Private Sub MainDGVLesen(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdlesenmain.Click

        ' The order matters: the layout is saved under _LastTable while it still names the table
        ' now on screen. If TableNamen_Schreiben ran first, the current grid's layout would be
        ' filed under the newly chosen table.
        _StoreOldColumns()

        TableNamen_Schreiben()

        If optNCAbfrage.Checked Then
            ' NCAbfrage uses its own read routine, although TableNamen_Schreiben points it at the
            ' same database table as NCParameter.
            DBLesen.DBLesenMain_Abfrage_NCParameter()
        Else
            DBLesen.DBLesenMain()
        End If

        ' RecallLastColumns picks its stored layout from the checked option, which matches the
        ' _LastTable just set by TableNamen_Schreiben.
        RecallLastColumns()


    End Sub

    Private Sub SubDGVLesen(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdeinlesensub.Click
        ' _LastTable keeps naming the table shown in the main grid.
        Dim pstrMainTable As String = Variablen._LastTable
        ' This call sets changed_Table and the key fields from the checked option too. Only
        ' _LastTable is restored below, so the other fields keep the sub read's values until the
        ' next TableNamen_Schreiben call, such as the one at the start of a cell edit.
        TableNamen_Schreiben()

        If optNCAbfrage.Checked Then
            ' NCAbfrage is refused for the sub grid, and no read happens in that case.
            MessageBox.Show("NCAbfrage Abfrage im Sub Fenster nicht zulässig!")
        Else
            DBLesen.DBLesenSub()
        End If
        Variablen._LastTable = pstrMainTable
        
    End Sub

#End Region

#Region "Cells changed"

    Private Sub ProfilListeDataGridView_CellContentChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvMain.CellEndEdit
        Dim pblnValueNULL As Boolean
        ' This resets changed_column_where to the plain key column name of the table read into
        ' the grid, whichever option button is checked now.
        ' Column_Index_ermitteln below compares that unbracketed name against the header texts.
        TableNamen_Schreiben(Variablen._LastTable)


        ' Nothing is written unless data_ready_ProfilListe is True; the flag is read here but not
        ' set in this class.
        If Variablen.data_ready_ProfilListe = True Then
            Me.Validate()

            Dim objFilterBuilder As New FilterBuilder

            pblnValueNULL = False
            ' Zeilen - ID ermitteln
            Column_Index_ermitteln()
            ' The key cell of the edited row becomes the comparison value with operator "=", so
            ' the write targets the row whose key matches. For example, a Profilliste row with
            ' IDProfilname 17 gives column IDProfilname, operator =, value 17. If no header
            ' matches, the index left from an earlier call picks the cell.
            Variablen.changed_column_vergleich = dgvMain.Rows(e.RowIndex).Cells(Variablen.changed_column_where_ID).Value

            ' Spaltenname
            Variablen.changed_column = "[" & dgvMain.Columns(e.ColumnIndex).HeaderText & "]"


            ' Operator
            Variablen.changed_column_vergleich_operator = "="

            ' An emptied cell is not written as NULL. String columns get the empty literal '' and
            ' other columns get 0, and pblnValueNULL makes the grid reread after the write.
            If dgvMain.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is DBNull.Value Then
                ' Column types come from FilterBuilder._ColDataType, looked up by the header text
                ' without brackets; String types get quoted literals, all others are written as
                ' bare text.
                If objFilterBuilder._ColDataType(dgvMain.Columns(e.ColumnIndex).HeaderText) Is GetType(String) Then
                    If Variablen._LastTable = "Stahldaten" Then
                        ' Stahldaten rows carry a second key: the row's Stahlname cell, found
                        ' through FilterBuilder._ColID and quoted. For other tables the field is
                        ' emptied, so no value from an earlier Stahldaten edit stays behind.
                        Variablen.changed_column_where_Value_Steel = _SqlString(CStr(dgvMain.Rows(e.RowIndex).Cells(objFilterBuilder._ColID(Variablen.changed_column_where_Steel)).Value.ToString))
                    Else
                        Variablen.changed_column_where_Value_Steel = String.Empty
                    End If


                    Variablen.changed_cell_content = "''"
                    pblnValueNULL = True
                Else
                    If Variablen._LastTable = "Stahldaten" Then
                        Variablen.changed_column_where_Value_Steel = _SqlString(CStr(dgvMain.Rows(e.RowIndex).Cells(objFilterBuilder._ColID(Variablen.changed_column_where_Steel)).Value.ToString))
                    Else
                        Variablen.changed_column_where_Value_Steel = String.Empty
                    End If

                    Variablen.changed_cell_content = "0"
                    pblnValueNULL = True
                End If
            Else
                ' zu setzender Wert
                If objFilterBuilder._ColDataType(dgvMain.Columns(e.ColumnIndex).HeaderText) Is GetType(String) Then
                    If Variablen._LastTable = "Stahldaten" Then
                        Variablen.changed_column_where_Value_Steel = _SqlString(CStr(dgvMain.Rows(e.RowIndex).Cells(objFilterBuilder._ColID(Variablen.changed_column_where_Steel)).Value.ToString))
                    Else
                        Variablen.changed_column_where_Value_Steel = String.Empty
                    End If

                    ' Text values are quoted by _SqlString; for example, O'Neil becomes 'O''Neil'.
                    Variablen.changed_cell_content = _SqlString(dgvMain.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString)
                Else
                    If Variablen._LastTable = "Stahldaten" Then
                        Variablen.changed_column_where_Value_Steel = _SqlString(CStr(dgvMain.Rows(e.RowIndex).Cells(objFilterBuilder._ColID(Variablen.changed_column_where_Steel)).Value.ToString))
                    Else
                        Variablen.changed_column_where_Value_Steel = String.Empty
                    End If
                    ' Non-string values are used unquoted as their ToString text; for numbers that
                    ' text follows the current culture.
                    Variablen.changed_cell_content = dgvMain.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
                End If
            End If

            ' The NCAbfrage write routine gets an empty mode here, while the If/Then and Or
            ' buttons pass "If" and "Or". A reread happens only when an emptied cell was replaced
            ' by '' or 0.
            If Variablen._LastTable = "NCAbfrage" Then
                DBSchreiben.DBSchreiben_NCAbfrage("")
                If pblnValueNULL = True Then
                    DBLesen.DBLesenMain_Abfrage_NCParameter()
                End If
            Else
                DBSchreiben.DBSchreiben_Standard(False)
                If pblnValueNULL = True Then
                    DBLesen.DBLesenMain()
                End If
            End If


        End If
    End Sub


    ''' <summary>
    ''' Wraps a value as an SQL string literal by doubling every single quote and adding outer
    ''' quotes: abc becomes 'abc', it's becomes 'it''s', and an empty string becomes ''. A Nothing
    ''' argument throws NullReferenceException at Replace.
    ''' </summary>
    Private Function _SqlString(ByVal value As String) As String
        Return "'" & value.Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Finds the first column whose header text equals changed_column_where and stores its index in
    ''' changed_column_where_ID. With no match, the previous index is kept.
    ''' </summary>
    Private Sub Column_Index_ermitteln()
        Dim intCount As Integer
        For intCount = 0 To dgvMain.ColumnCount - 1
            If Variablen.changed_column_where = dgvMain.Columns(intCount).HeaderText Then
                Variablen.changed_column_where_ID = intCount
                Exit For
            End If
        Next
    End Sub

#End Region

#Region " Clicked"


    Private Sub cmdIfthen_clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIfThen.Click

        Dim pdblTemp As Double
        Dim pDialogResult As DialogResult

        ' The table comes from the checked option here, unlike the cell edit, which uses the table
        ' last read.
        TableNamen_Schreiben()

        Dim objFilterBuilder As New FilterBuilder

        If chkIf.Checked = True Then
            ' Comparing a string to Nothing in VB treats Nothing as an empty string, so all three
            ' checks are empty-text tests. Missing input ends the handler silently, with no
            ' message.
            If cmbIfSpalte.Text = Nothing Or cmbIfVergleich.Text = String.Empty Or txtThenWert.Text = String.Empty Then
                Exit Sub
            End If
            ' Here the where column is bracketed, while the cell edit path uses the plain key
            ' column name.
            Variablen.changed_column_where = "[" & cmbIfSpalte.Text & "]"
            Variablen.changed_column_vergleich_operator = cmbIfOperator.Text

            If objFilterBuilder._ColDataType(cmbIfSpalte.Text) Is GetType(String) Then
                Variablen.changed_column_vergleich = _SqlString(cmbIfVergleich.Text)
            Else
                ' TryParse only checks the text; the original text, not the parsed number, goes on
                ' as the comparison value.
                If Double.TryParse(cmbIfVergleich.Text, pdblTemp) Then
                    Variablen.changed_column_vergleich = cmbIfVergleich.Text
                Else
                    MessageBox.Show("Der Vergleichswert ist keine Zahl.")
                    Exit Sub
                End If
            End If
        Else
            If chkNoMessage.Checked = False Then
                ' Without a condition, the user must confirm overwriting the whole column, unless
                ' chkNoMessage skips the question.
                pDialogResult = MessageBox.Show("Es werden ALLE Werte in der Spalte " & cmbThenZielSpalte.Text & " mit dem Wert: " & txtThenWert.Text & " überschrieben", "Achtung", MessageBoxButtons.YesNo)
            Else
                pDialogResult = Windows.Forms.DialogResult.Yes
            End If

            If pDialogResult = DialogResult.Yes Then
                ' The three where fields are emptied, so no row condition is left over from an
                ' earlier edit or button.
                Variablen.changed_column_where = ""
                Variablen.changed_column_vergleich_operator = ""
                Variablen.changed_column_vergleich = ""
            Else
                Exit Sub
            End If
        End If

        ' zulesender Spaltenname
        Variablen.changed_column = "[" & cmbThenZielSpalte.Text & "]"

        ' zu setzender Wert
        If objFilterBuilder._ColDataType(cmbThenZielSpalte.Text) Is GetType(String) Then
            ' The target column type decides quoting: text is quoted by _SqlString, and numbers
            ' must pass TryParse and are written as typed.
            Variablen.changed_cell_content = _SqlString(txtThenWert.Text)
        Else
            If Double.TryParse(txtThenWert.Text, pdblTemp) Then
                Variablen.changed_cell_content = txtThenWert.Text
            Else
                MessageBox.Show("Der zu schreibende Wert ist keine Zahl.")
                Exit Sub
            End If
        End If

        ' Unlike the cell edit, both buttons always reread the grid after writing.
        If optNCAbfrage.Checked = True Then
            DBSchreiben.DBSchreiben_NCAbfrage("If")
            DBLesen.DBLesenMain_Abfrage_NCParameter()
        Else
            DBSchreiben.DBSchreiben_Standard(False)
            DBLesen.DBLesenMain()
        End If

    End Sub

    Private Sub cmdOr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOr.Click

        Dim pdblTemp As Double
        Dim pDialogResult As DialogResult

        TableNamen_Schreiben()

        Dim objFilterBuilder As New FilterBuilder

        If chkIf.Checked = True Then
            ' All five inputs are required only when a condition is set. Without one, empty fields
            ' are not checked here.
            If cmbIfSpalte.Text = String.Empty Or cmbIfVergleich.Text = String.Empty Or txtOrWert.Text = String.Empty Or cmbOrBezugsSpalte.Text = String.Empty Or cmbOrZielSpalte.Text = String.Empty Then
                Exit Sub
            End If
            Variablen.changed_column_where = "[" & cmbIfSpalte.Text & "]"
            Variablen.changed_column_vergleich_operator = cmbIfOperator.Text
            If objFilterBuilder._ColDataType(cmbIfSpalte.Text) Is GetType(String) Then
                Variablen.changed_column_vergleich = _SqlString(cmbIfVergleich.Text)
            Else
                If Double.TryParse(cmbIfVergleich.Text, pdblTemp) Then
                    Variablen.changed_column_vergleich = cmbIfVergleich.Text
                Else
                    MessageBox.Show("Der Vergleichswert ist keine Zahl.")
                    Exit Sub
                End If
            End If
        Else
            If chkNoMessage.Checked = False Then
                ' The confirmation shows the formula about to be written, such as target column =
                ' reference column, operator and number.
                pDialogResult = MessageBox.Show("Es werden ALLE Werte in der Spalte " & cmbOrZielSpalte.Text & " mit dem Wert: " & cmbOrBezugsSpalte.Text & " " & cmbOrOperator.Text & " " & txtOrWert.Text & " überschrieben", "Achtung", MessageBoxButtons.YesNo)
            Else
                pDialogResult = Windows.Forms.DialogResult.Yes
            End If

            If pDialogResult = DialogResult.Yes Then
                Variablen.changed_column_where = ""
                Variablen.changed_column_vergleich_operator = ""
                Variablen.changed_column_vergleich = ""
            Else
                Exit Sub
            End If
        End If

        ' zulesender Spaltenname
        Variablen.changed_column = "[" & cmbOrZielSpalte.Text & "]"

        ' zu setzender Wert
        If objFilterBuilder._ColDataType(cmbOrZielSpalte.Text) Is GetType(String) Or objFilterBuilder._ColDataType(cmbOrBezugsSpalte.Text) Is GetType(String) Then
            ' Either column being text stops the handler with this message, and nothing is written
            ' or reread.
            MessageBox.Show("Berechnungen können nur mit Zellen durchgeführt werden, die Zahlenfelder sind.")
        Else
            If Double.TryParse(txtOrWert.Text, pdblTemp) Then
                ' The new value is an expression, not a literal: reference column Laenge, operator
                ' * and number 2 give [Laenge]*2. Each row's own Laenge then feeds its target
                ' cell.
                Variablen.changed_cell_content = "[" & cmbOrBezugsSpalte.Text & "]" & cmbOrOperator.Text & txtOrWert.Text
            Else
                MessageBox.Show("Der zu schreibende Wert ist keine Zahl.")
                Exit Sub
            End If

            If optNCAbfrage.Checked = True Then
                DBSchreiben.DBSchreiben_NCAbfrage("Or")
                DBLesen.DBLesenMain_Abfrage_NCParameter()
            Else
                DBSchreiben.DBSchreiben_Standard(False)
                DBLesen.DBLesenMain()
            End If
        End If
    End Sub

#End Region

#Region "Liste wählen"

    ''' <summary>
    ''' Filter columns and values belong to the previous table, so they are cleared on a switch.
    ''' optNCAbfrage is not among the handled events, so selecting it leaves the filters as they
    ''' are.
    ''' </summary>
    Private Sub optHerstellerliste_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optHerstellerliste.CheckedChanged, _
                                                                                                                    optProfilliste.CheckedChanged, _
                                                                                                                    optBearbeitungsdaten.CheckedChanged, _
                                                                                                                    optNCParameter.CheckedChanged, _
                                                                                                                    optStahldaten.CheckedChanged

        chkFilter1.Checked = False
        chkFilter2.Checked = False
        chkFilter3.Checked = False

        lstFilter1.Items.Clear()
        lstFilter2.Items.Clear()
        lstFilter3.Items.Clear()

        lstFilter1_vergleich.Items.Clear()
        lstFilter2_vergleich.Items.Clear()
        lstFilter3_vergleich.Items.Clear()

        lstFilter1.Text = ""
        lstFilter2.Text = ""
        lstFilter3.Text = ""

        lstFilter1_vergleich.Text = ""
        lstFilter2_vergleich.Text = ""
        lstFilter3_vergleich.Text = ""

    End Sub

    ''' <summary>
    ''' _LastTable is the key for the stored column layouts. changed_Table is the name used in the
    ''' statement, bracketed where it holds a hyphen. NCParameter and NCAbfrage share one database
    ''' table but keep separate layouts. pstrTable names the table; empty takes the checked option.
    ''' </summary>
    Private Sub TableNamen_Schreiben(Optional ByVal pstrTable As String = "")

        ' An explicit name is tested first. With an empty name, the first checked option in this
        ' order wins. A name that matches none, with no option checked, leaves every field
        ' unchanged.
        If pstrTable = "Bearbeitungsdaten" OrElse (pstrTable = "" AndAlso optBearbeitungsdaten.Checked = True) Then
            Variablen._LastTable = "Bearbeitungsdaten"
            Variablen.changed_Table = "Bearbeitungsdaten"
            ' Key column names are stored without brackets, because Column_Index_ermitteln
            ' compares them with grid header texts.
            Variablen.changed_column_where = "IDParameter"
            Variablen.changed_column_where_Steel = String.Empty
        ElseIf pstrTable = "Herstellerliste" OrElse (pstrTable = "" AndAlso optHerstellerliste.Checked = True) Then
            Variablen._LastTable = "Herstellerliste"
            Variablen.changed_Table = "Herstellerliste"
            Variablen.changed_column_where = "IDHersteller"
            Variablen.changed_column_where_Steel = String.Empty
        ElseIf pstrTable = "NCParameter" OrElse (pstrTable = "" AndAlso optNCParameter.Checked = True) Then
            Variablen._LastTable = "NCParameter"
            Variablen.changed_Table = "[NC-ParameterListe]"
            Variablen.changed_column_where = "ID"
            Variablen.changed_column_where_Steel = String.Empty
        ElseIf pstrTable = "Profilliste" OrElse (pstrTable = "" AndAlso optProfilliste.Checked = True) Then
            Variablen._LastTable = "Profilliste"
            Variablen.changed_Table = "ProfilListe"
            Variablen.changed_column_where = "IDProfilname"
            Variablen.changed_column_where_Steel = String.Empty
        ElseIf pstrTable = "NCAbfrage" OrElse (pstrTable = "" AndAlso optNCAbfrage.Checked = True) Then
            Variablen._LastTable = "NCAbfrage"
            Variablen.changed_Table = "[NC-ParameterListe]"
            Variablen.changed_column_where = "ID"
            Variablen.changed_column_where_Steel = String.Empty
        ElseIf pstrTable = "Stahldaten" OrElse (pstrTable = "" AndAlso optStahldaten.Checked = True) Then
            Variablen._LastTable = "Stahldaten"
            Variablen.changed_Table = "Stahldaten"
            Variablen.changed_column_where = "IDProfilname"
            ' Only Stahldaten sets a second key column; the other branches empty it, so the cell
            ' edit makes no Stahlname lookup for them.
            Variablen.changed_column_where_Steel = "Stahlname"
        End If

    End Sub

#End Region

#Region "DataComboBoxes füllen"

    ''' <summary>
    ''' Fills the comparison list with the distinct non-null values of the chosen column in
    ''' Variablen.tablemain, in first-seen order. For example, 5, NULL, 3, 5 gives 5 and 3. The
    ''' first value is preselected.
    ''' </summary>
    Private Sub lstFilter1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFilter1.SelectedIndexChanged
        Dim pList As New List(Of String)
        Dim datarow As DataRow
        lstFilter1_vergleich.Items.Clear()
        Dim obj As Object
        Dim col As String
        Dim objFilterBuilder As FilterBuilder

        For Each obj In Variablen.tablemain.Rows
            datarow = TryCast(obj, DataRow)
            ' DataRow.Item throws if the chosen text is not a column of tablemain.
            If datarow.Item(lstFilter1.Text) IsNot DBNull.Value Then
                If pList.Contains(datarow.Item(lstFilter1.Text)) = False Then
                    pList.Add(datarow.Item(lstFilter1.Text))
                End If
            End If
        Next

        For Each col In pList
            lstFilter1_vergleich.Items.Add(col)
        Next

        If lstFilter1_vergleich.Items.Count > 0 Then lstFilter1_vergleich.SelectedIndex = 0
        objFilterBuilder = New FilterBuilder
    End Sub

    ''' <summary>
    ''' Same as the first filter, for filter column 2 and its comparison list.
    ''' </summary>
    Private Sub lstFilter2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFilter2.SelectedIndexChanged
        Dim pList As New List(Of String)
        Dim datarow As DataRow
        lstFilter2_vergleich.Items.Clear()
        Dim obj As Object
        Dim col As String
        For Each obj In Variablen.tablemain.Rows
            datarow = TryCast(obj, DataRow)
            If datarow.Item(lstFilter2.Text) IsNot DBNull.Value Then
                If pList.Contains(datarow.Item(lstFilter2.Text)) = False Then
                    pList.Add(datarow.Item(lstFilter2.Text))
                End If
            End If
        Next

        For Each col In pList
            lstFilter2_vergleich.Items.Add(col)
        Next

        If lstFilter2_vergleich.Items.Count > 0 Then lstFilter2_vergleich.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Same as the first filter, for filter column 3 and its comparison list.
    ''' </summary>
    Private Sub lstFilter3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFilter3.SelectedIndexChanged
        Dim pList As New List(Of String)
        Dim datarow As DataRow
        lstFilter3_vergleich.Items.Clear()
        Dim obj As Object
        Dim col As String
        For Each obj In Variablen.tablemain.Rows
            datarow = TryCast(obj, DataRow)
            If datarow.Item(lstFilter3.Text) IsNot DBNull.Value Then
                If pList.Contains(datarow.Item(lstFilter3.Text)) = False Then
                    pList.Add(datarow.Item(lstFilter3.Text))
                End If
            End If
        Next

        For Each col In pList
            lstFilter3_vergleich.Items.Add(col)
        Next

        If lstFilter3_vergleich.Items.Count > 0 Then lstFilter3_vergleich.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Offers the values found in the chosen If column; the If/Then and Or handlers later quote the
    ''' picked value or check it with TryParse.
    ''' </summary>
    Private Sub cmbIfSpalte_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIfSpalte.SelectedIndexChanged
        Dim pList As New List(Of String)
        Dim datarow As DataRow
        cmbIfVergleich.Items.Clear()
        Dim obj As Object
        Dim col As String
        For Each obj In Variablen.tablemain.Rows
            datarow = TryCast(obj, DataRow)
            If datarow.Item(cmbIfSpalte.Text) IsNot DBNull.Value Then
                If pList.Contains(datarow.Item(cmbIfSpalte.Text)) = False Then
                    pList.Add(datarow.Item(cmbIfSpalte.Text))
                End If
            End If
        Next

        For Each col In pList
            cmbIfVergleich.Items.Add(col)
        Next

        If cmbIfVergleich.Items.Count > 0 Then cmbIfVergleich.SelectedIndex = 0
    End Sub

#End Region

#Region "Checkboxen"

    Private Sub chkIf_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIf.CheckedChanged
        ' The condition inputs are enabled only while chkIf is checked; both buttons ignore them
        ' otherwise.
        If chkIf.Checked = True Then
            cmbIfSpalte.Enabled = True
            cmbIfVergleich.Enabled = True
        Else
            cmbIfSpalte.Enabled = False
            cmbIfVergleich.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' Toggles every column check. _ColumListCheckstate records the button's last action, not the
    ''' actual checks, so after manual changes one click may appear to do nothing.
    ''' </summary>
    Private Sub cmdAllNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAllNone.Click
        Dim intCount As Integer
        If Variablen._ColumListCheckstate = False Then
            For intCount = 0 To chkColumn.Items.Count - 1
                chkColumn.SetItemChecked(intCount, True)
            Next
            Variablen._ColumListCheckstate = True
        Else
            For intCount = 0 To chkColumn.Items.Count - 1
                chkColumn.SetItemChecked(intCount, False)
            Next
            Variablen._ColumListCheckstate = False
        End If
    End Sub

#End Region

#Region "DGV Rechtsklick Menü"

    Private Sub dgvMain_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvMain.MouseClick

        ' Only a right click on a grid with at least one column and one row can open the context
        ' menu.
        If e.Button <> Windows.Forms.MouseButtons.Right Then
            Exit Sub
        End If

        If dgvMain.ColumnCount <= 0 Then
            Exit Sub
        End If

        If dgvMain.Rows.Count <= 0 Then
            Exit Sub
        End If
        ' Mouseklick abfangen in dgvMain.mouse click einfügen...
        ' vom MouseEventArgs die Coordinaten des MouseKlicks
        ' mittels Property DataGridView.HitTest(Int32, Int32) die physical Parameter des Klickpunktes abrufen
        ' Enthält der MouseEventArgs den Button = Windows.Forms.MouseButton.Right soll eine Eigenschaft "Fixieren" angezeigt werden

        Dim myHitTestColInfo As DataGridView.HitTestInfo
        Dim intColIndex_Fix As Integer

        ' HitTest returns column index -1 for points outside any column, such as the row header or
        ' the empty area.
        myHitTestColInfo = dgvMain.HitTest(e.X, e.Y)
        intColIndex_Fix = myHitTestColInfo.ColumnIndex
        If intColIndex_Fix < 0 Then
            Exit Sub
        End If
        ' Slot 2 of dgvMain_Fix holds the right-clicked column for the menu handlers; slot 0 flags
        ' a frozen column, and slot 1 holds its index.
        Variablen.dgvMain_Fix(2) = intColIndex_Fix

        ' Mouse_Click also handles dgvMain.MouseClick, so the same click runs that handler as
        ' well.
        ContextDGV.Show(dgvMain, e.Location)

    End Sub

    Private Sub mnuFixieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDGVMainFixieren.Click
        ' In DataGridView, freezing a column also freezes every column to its left in display
        ' order.
        dgvMain.Columns(Variablen.dgvMain_Fix(2)).Frozen = True
        Variablen.dgvMain_Fix(1) = Variablen.dgvMain_Fix(2)
        Variablen.dgvMain_Fix(0) = 1

    End Sub

    ''' <summary>
    ''' Every column is unfrozen and the freeze slots are reset, so Move-to-beginning then targets
    ''' display position 0.
    ''' </summary>
    Private Sub mnuDGVMainUnFix_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDGVMainUnFix.Click
        Dim intRow As Integer
        For intRow = 0 To dgvMain.Columns.Count - 1
            dgvMain.Columns(intRow).Frozen = False
        Next
        Variablen.dgvMain_Fix(0) = 0
        Variablen.dgvMain_Fix(1) = 0
    End Sub

    Private Sub mnuDGVMainMoveBeginning_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDGVMainMoveBeginning.Click

        If Variablen.dgvMain_Fix(0) = 1 Then
            ' With a freeze, the column moves right after the frozen one. For example, a frozen
            ' column with index 2 places the clicked column at DisplayIndex 3. Slot 1 holds the
            ' column's Index, which equals its display position only while the order is unchanged.
            dgvMain.Columns(Variablen.dgvMain_Fix(2)).DisplayIndex = Variablen.dgvMain_Fix(1) + 1
        Else
            dgvMain.Columns(Variablen.dgvMain_Fix(2)).DisplayIndex = Variablen.dgvMain_Fix(1)
        End If

    End Sub

#End Region

#Region "CheckedListBox"

    Private Sub chkColumn_MouseOver(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkColumn.MouseHover
        ' The flag keeps repeated hovers from growing the top layout row by more than one
        ' 200-pixel step.
        If Variablen._ColumnListExpanded = True Then Exit Sub
        Me.MainLayout.RowStyles.Item(0).Height += 200
        Variablen._ColumnListExpanded = True

    End Sub

    Private Sub Mouse_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvMain.MouseClick, dgvHerstellerListe.MouseClick
        Dim mousePosition As Point
        If Variablen._ColumnListExpanded = False Then Exit Sub
        ' The cursor position is mapped into the column list's own coordinates, because e.Location
        ' is relative to the grid that was clicked.
        mousePosition = chkColumn.PointToClient(System.Windows.Forms.Cursor.Position)

        If Not _
            chkColumn.ClientRectangle.Contains(mousePosition) _
        Then
            ' Only a click outside the list shrinks the row back, and it shrinks by the same 200
            ' pixels that the hover added.
            Me.MainLayout.RowStyles.Item(0).Height -= 200
            Variablen._ColumnListExpanded = False
        End If
        ' Visibility is reapplied on every grid click while the list was expanded, whether or not
        ' it collapsed.
        _UpdateDGVMain()

    End Sub

    ''' <summary>
    ''' A column stays visible only if a checked item's text equals its Name (not its HeaderText);
    ''' with nothing checked, every column is hidden.
    ''' </summary>
    Private Sub _UpdateDGVMain()
        Dim intCount As Integer

        For intCount = 0 To dgvMain.Columns.Count - 1
            If chkColumn.CheckedItems.Contains(dgvMain.Columns(intCount).Name) Then
                dgvMain.Columns(intCount).Visible = True
            Else
                dgvMain.Columns(intCount).Visible = False
            End If
        Next
    End Sub

#End Region

#Region "Columns"

    Private Sub _StoreOldColumns()

        ' The snapshot goes to the list of the table on screen, identified by _LastTable. Each
        ' case clears its list first, so only the latest layout is kept. An empty or unknown
        ' _LastTable, as before the first read, stores nothing.
        Select Case Variablen._LastTable
            Case "Bearbeitungsdaten"
                Variablen._ColumnBearbeitungsdaten.Clear()
                For intCount = 0 To dgvMain.Columns.Count - 1
                    Dim newColumsCheck As New _ColumnCheck()
                    newColumsCheck._ColumnName = dgvMain.Columns(intCount).Name
                    ' DisplayIndex is saved as the order, and column Name is the key
                    ' RecallLastColumns uses to find each column again.
                    newColumsCheck._Order = dgvMain.Columns(intCount).DisplayIndex
                    newColumsCheck._Frozen = dgvMain.Columns(intCount).Frozen
                    newColumsCheck._Visible = dgvMain.Columns(intCount).Visible
                    newColumsCheck._Sortierung = dgvMain.Columns(intCount).SortMode
                    Variablen._ColumnBearbeitungsdaten.Add(newColumsCheck)
                Next
            Case "Herstellerliste"
                Variablen._ColumnHerstellerliste.Clear()
                For intCount = 0 To dgvMain.Columns.Count - 1
                    Dim newColumsCheck As New _ColumnCheck()
                    newColumsCheck._ColumnName = dgvMain.Columns(intCount).Name
                    newColumsCheck._Order = dgvMain.Columns(intCount).DisplayIndex
                    newColumsCheck._Frozen = dgvMain.Columns(intCount).Frozen
                    newColumsCheck._Visible = dgvMain.Columns(intCount).Visible
                    newColumsCheck._Sortierung = dgvMain.Columns(intCount).SortMode
                    Variablen._ColumnHerstellerliste.Add(newColumsCheck)
                Next
            Case "NCParameter"

                Variablen._ColumnNCParameter.Clear()
                For intCount = 0 To dgvMain.Columns.Count - 1
                    Dim newColumsCheck As New _ColumnCheck()
                    newColumsCheck._ColumnName = dgvMain.Columns(intCount).Name
                    newColumsCheck._Order = dgvMain.Columns(intCount).DisplayIndex
                    newColumsCheck._Frozen = dgvMain.Columns(intCount).Frozen
                    newColumsCheck._Visible = dgvMain.Columns(intCount).Visible
                    newColumsCheck._Sortierung = dgvMain.Columns(intCount).SortMode
                    Variablen._ColumnNCParameter.Add(newColumsCheck)
                Next
            Case "Profilliste"

                Variablen._ColumnProfilliste.Clear()
                For intCount = 0 To dgvMain.Columns.Count - 1
                    Dim newColumsCheck As New _ColumnCheck()
                    newColumsCheck._ColumnName = dgvMain.Columns(intCount).Name
                    newColumsCheck._Order = dgvMain.Columns(intCount).DisplayIndex
                    newColumsCheck._Frozen = dgvMain.Columns(intCount).Frozen
                    newColumsCheck._Visible = dgvMain.Columns(intCount).Visible
                    newColumsCheck._Sortierung = dgvMain.Columns(intCount).SortMode
                    Variablen._ColumnProfilliste.Add(newColumsCheck)
                Next
            Case "NCAbfrage"

                Variablen._ColumnNCAbfrage.Clear()
                For intCount = 0 To dgvMain.Columns.Count - 1
                    Dim newColumsCheck As New _ColumnCheck()
                    newColumsCheck._ColumnName = dgvMain.Columns(intCount).Name
                    newColumsCheck._Order = dgvMain.Columns(intCount).DisplayIndex
                    newColumsCheck._Frozen = dgvMain.Columns(intCount).Frozen
                    newColumsCheck._Visible = dgvMain.Columns(intCount).Visible
                    newColumsCheck._Sortierung = dgvMain.Columns(intCount).SortMode
                    Variablen._ColumnNCAbfrage.Add(newColumsCheck)
                Next

            Case "Stahldaten"

                Variablen._ColumnStahldaten.Clear()
                For intCount = 0 To dgvMain.Columns.Count - 1
                    Dim newColumsCheck As New _ColumnCheck()
                    newColumsCheck._ColumnName = dgvMain.Columns(intCount).Name
                    newColumsCheck._Order = dgvMain.Columns(intCount).DisplayIndex
                    newColumsCheck._Frozen = dgvMain.Columns(intCount).Frozen
                    newColumsCheck._Visible = dgvMain.Columns(intCount).Visible
                    newColumsCheck._Sortierung = dgvMain.Columns(intCount).SortMode
                    Variablen._ColumnStahldaten.Add(newColumsCheck)
                Next

        End Select
    End Sub

    ''' <summary>
    ''' Reapplies the stored order, freeze, visibility and sort mode for the checked table; a table
    ''' with no stored layout keeps the grid as it was read. Every stored name must name a column of
    ''' the newly read grid.
    ''' </summary>
    Private Sub RecallLastColumns()
        Dim xnewColumsCheck As _ColumnCheck
        If optBearbeitungsdaten.Checked = True Then
            For Each xnewColumsCheck In Variablen._ColumnBearbeitungsdaten
                dgvMain.Columns(xnewColumsCheck._ColumnName).DisplayIndex = xnewColumsCheck._Order
                dgvMain.Columns(xnewColumsCheck._ColumnName).Frozen = xnewColumsCheck._Frozen
                dgvMain.Columns(xnewColumsCheck._ColumnName).Visible = xnewColumsCheck._Visible
                dgvMain.Columns(xnewColumsCheck._ColumnName).SortMode = xnewColumsCheck._Sortierung
                ' Hidden columns are unchecked in the column list, and visible ones are not
                ' re-checked here. FindString matches the first item that starts with the name,
                ' ignoring case, and returns -1 when none does.
                If (xnewColumsCheck._Visible = False) Then chkColumn.SetItemCheckState(chkColumn.FindString(xnewColumsCheck._ColumnName), CheckState.Unchecked)
            Next
        ElseIf optHerstellerliste.Checked = True Then
            For Each xnewColumsCheck In Variablen._ColumnHerstellerliste
                dgvMain.Columns(xnewColumsCheck._ColumnName).DisplayIndex = xnewColumsCheck._Order
                dgvMain.Columns(xnewColumsCheck._ColumnName).Frozen = xnewColumsCheck._Frozen
                dgvMain.Columns(xnewColumsCheck._ColumnName).Visible = xnewColumsCheck._Visible
                dgvMain.Columns(xnewColumsCheck._ColumnName).SortMode = xnewColumsCheck._Sortierung
                If (xnewColumsCheck._Visible = False) Then chkColumn.SetItemCheckState(chkColumn.FindString(xnewColumsCheck._ColumnName), CheckState.Unchecked)
            Next
        ElseIf optNCParameter.Checked = True Then
            For Each xnewColumsCheck In Variablen._ColumnNCParameter
                dgvMain.Columns(xnewColumsCheck._ColumnName).DisplayIndex = xnewColumsCheck._Order
                dgvMain.Columns(xnewColumsCheck._ColumnName).Frozen = xnewColumsCheck._Frozen
                dgvMain.Columns(xnewColumsCheck._ColumnName).Visible = xnewColumsCheck._Visible
                dgvMain.Columns(xnewColumsCheck._ColumnName).SortMode = xnewColumsCheck._Sortierung
                If (xnewColumsCheck._Visible = False) Then chkColumn.SetItemCheckState(chkColumn.FindString(xnewColumsCheck._ColumnName), CheckState.Unchecked)
            Next
        ElseIf optProfilliste.Checked = True Then
            For Each xnewColumsCheck In Variablen._ColumnProfilliste
                dgvMain.Columns(xnewColumsCheck._ColumnName).DisplayIndex = xnewColumsCheck._Order
                dgvMain.Columns(xnewColumsCheck._ColumnName).Frozen = xnewColumsCheck._Frozen
                dgvMain.Columns(xnewColumsCheck._ColumnName).Visible = xnewColumsCheck._Visible
                dgvMain.Columns(xnewColumsCheck._ColumnName).SortMode = xnewColumsCheck._Sortierung
                If (xnewColumsCheck._Visible = False) Then chkColumn.SetItemCheckState(chkColumn.FindString(xnewColumsCheck._ColumnName), CheckState.Unchecked)
            Next
        ElseIf optNCAbfrage.Checked = True Then
            For Each xnewColumsCheck In Variablen._ColumnNCAbfrage
                dgvMain.Columns(xnewColumsCheck._ColumnName).DisplayIndex = xnewColumsCheck._Order
                dgvMain.Columns(xnewColumsCheck._ColumnName).Frozen = xnewColumsCheck._Frozen
                dgvMain.Columns(xnewColumsCheck._ColumnName).Visible = xnewColumsCheck._Visible
                dgvMain.Columns(xnewColumsCheck._ColumnName).SortMode = xnewColumsCheck._Sortierung
                If (xnewColumsCheck._Visible = False) Then chkColumn.SetItemCheckState(chkColumn.FindString(xnewColumsCheck._ColumnName), CheckState.Unchecked)
            Next
        ElseIf optStahldaten.Checked = True Then
            For Each xnewColumsCheck In Variablen._ColumnStahldaten
                dgvMain.Columns(xnewColumsCheck._ColumnName).DisplayIndex = xnewColumsCheck._Order
                dgvMain.Columns(xnewColumsCheck._ColumnName).Frozen = xnewColumsCheck._Frozen
                dgvMain.Columns(xnewColumsCheck._ColumnName).Visible = xnewColumsCheck._Visible
                dgvMain.Columns(xnewColumsCheck._ColumnName).SortMode = xnewColumsCheck._Sortierung
                If (xnewColumsCheck._Visible = False) Then chkColumn.SetItemCheckState(chkColumn.FindString(xnewColumsCheck._ColumnName), CheckState.Unchecked)
            Next
        End If
    End Sub

#End Region

End Class
