''' <summary>
''' Loads rows from the Access file Profildatenbank.mdb in the folder PfadDatenbank into DataTables
''' that are shown in the main form's grids. Each reader builds a SELECT, appends the clause
''' returned by FilterBuilder.Filter_setzen, and binds that builder's collected values as "?"
''' parameters. It then loads the reader into a new DataTable, binds it to a grid and sets a ready
''' flag. DBLesenSub fills the manufacturer grid through tablehersteller. DBLesenMain and the NC
''' parameter query fill dgvMain through tablemain and then rebuild the column pickers with
''' Auswahlfelder_füllen. If the database file is missing, nothing is changed.
''' </summary>
Module DBLesen
    Sub DBLesenSub()
        Dim cnText As New OleDb.OleDbConnection
        Dim cmText As New OleDb.OleDbCommand
        Dim drText As OleDb.OleDbDataReader
        Dim Filter As New FilterBuilder

        ' A missing database file ends the procedure silently, so the grid, the table and the
        ' ready flag keep their previous state.
        If System.IO.File.Exists(System.IO.Path.Combine(PfadDatenbank, "Profildatenbank.mdb")) Then

            cnText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & System.IO.Path.Combine(PfadDatenbank, "Profildatenbank.mdb")
            cmText.Connection = cnText
            ' The filter clause is appended directly after the bracketed table name, so the clause
            ' carries its own spacing and WHERE keyword.
            cmText.CommandText = "select * from [" & changed_Table & "]" & Filter.Filter_setzen(False)
            ' OLE DB parameters are matched by position, not by name, so the values must be added
            ' in the same order as the "?" markers that Filter_setzen placed in the text. _Values
            ' is read only after Filter_setzen has run on the same instance.
            For Each _Value In Filter._Values : cmText.Parameters.AddWithValue("?", _Value) : Next

            tablehersteller = New DataTable
            ' Clearing the grid's columns lets it generate new columns from the schema of the new
            ' table when DataSource is set below.
            FormMain.dgvHerstellerListe.Columns.Clear()

            cnText.Open()

            Try
                drText = cmText.ExecuteReader
                tablehersteller.Clear()
                ' Reset drops any columns, so Load builds the schema purely from the reader's
                ' result set.
                tablehersteller.Reset()
                tablehersteller.Load(drText)
                drText.Close()
            Finally
                ' The connection is closed even if the query throws, but the exception still
                ' reaches the caller, so the DataSource and ready-flag lines are skipped.
                cnText.Close()
            End Try

            FormMain.dgvHerstellerListe.DataSource = tablehersteller
            ' The flag is set only after a successful load.
            data_ready_HerstellerListe = True

        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Same flow as DBLesenSub, but for the main grid. Here the table name is not bracketed, so
    ''' changed_Table must be a name that parses without brackets.
    ''' </summary>
    Sub DBLesenMain()

        Dim cnText As New OleDb.OleDbConnection
        Dim cmText As New OleDb.OleDbCommand
        Dim drText As OleDb.OleDbDataReader
        Dim Filter As New FilterBuilder

        If System.IO.File.Exists(System.IO.Path.Combine(PfadDatenbank, "Profildatenbank.mdb")) Then

            cnText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & System.IO.Path.Combine(PfadDatenbank, "Profildatenbank.mdb")
            cmText.Connection = cnText
            cmText.CommandText = "select * from " & changed_Table & " " & Filter.Filter_setzen(False)
            For Each _Value In Filter._Values : cmText.Parameters.AddWithValue("?", _Value) : Next

            ' The status bar shows the SQL with its "?" placeholders, not the bound values.
            FormMain.StatusBarText.Text = cmText.CommandText
            tablemain = New DataTable
            FormMain.dgvMain.Columns.Clear()

            cnText.Open()

            Try
                drText = cmText.ExecuteReader
                tablemain.Clear()
                tablemain.Reset()
                tablemain.Load(drText)
                drText.Close()
            Finally
                cnText.Close()
                cmText.Dispose()
            End Try

            FormMain.dgvMain.DataSource = tablemain
            data_ready_ProfilListe = True

            ' This must run after DataSource is set, because the pickers are filled from the
            ' columns the grid has just generated.
            Auswahlfelder_füllen()

        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Refills every column picker from the header texts of dgvMain. With columns A, B and C, each
    ''' filter list and the If and reference combos get A, B and C. The checklist also gets A, B and
    ''' C, all checked.
    ''' </summary>
    Private Sub Auswahlfelder_füllen()
        Dim List As New List(Of String)

        FormMain.cmbIfSpalte.Items.Clear()
        FormMain.cmbThenZielSpalte.Items.Clear()
        FormMain.cmbOrBezugsSpalte.Items.Clear()
        FormMain.cmbOrZielSpalte.Items.Clear()
        FormMain.chkColumn.Items.Clear()

        FormMain.lstFilter1.Items.Clear()
        FormMain.lstFilter2.Items.Clear()
        FormMain.lstFilter3.Items.Clear()

        For i = 0 To (FormMain.dgvMain.ColumnCount - 1)
            List.Add(FormMain.dgvMain.Columns(i).HeaderText)
            FormMain.cmbIfSpalte.Items.Add(FormMain.dgvMain.Columns(i).HeaderText)
            FormMain.lstFilter1.Items.Add(FormMain.dgvMain.Columns(i).HeaderText)
            FormMain.lstFilter2.Items.Add(FormMain.dgvMain.Columns(i).HeaderText)
            FormMain.lstFilter3.Items.Add(FormMain.dgvMain.Columns(i).HeaderText)

            FormMain.cmbOrBezugsSpalte.Items.Add(FormMain.dgvMain.Columns(i).HeaderText)
            ' In NC mode the two target combos get no column names. After the loop they receive
            ' only "Wert".
            If FormMain.optNCAbfrage.Checked = False Then
                FormMain.cmbOrZielSpalte.Items.Add(FormMain.dgvMain.Columns(i).HeaderText)
                FormMain.cmbThenZielSpalte.Items.Add(FormMain.dgvMain.Columns(i).HeaderText)
            End If
        Next

        ' DropDownList in NC mode prevents typing, so "Wert" is the only possible target.
        ' Otherwise, DropDown lets the user type a target as well as pick a column.
        If FormMain.optNCAbfrage.Checked = True Then
            FormMain.cmbOrZielSpalte.DropDownStyle = ComboBoxStyle.DropDownList
            FormMain.cmbThenZielSpalte.DropDownStyle = ComboBoxStyle.DropDownList
            FormMain.cmbOrZielSpalte.Items.Add("Wert")
            FormMain.cmbThenZielSpalte.Items.Add("Wert")
        Else
            FormMain.cmbOrZielSpalte.DropDownStyle = ComboBoxStyle.DropDown
            FormMain.cmbThenZielSpalte.DropDownStyle = ComboBoxStyle.DropDown
        End If

        ' The checklist is filled from the collected header texts. All entries are then checked,
        ' so every column starts out selected.
        For Each eintrag As String In List
            FormMain.chkColumn.Items.Add(eintrag)
        Next

        For i = 0 To (FormMain.chkColumn.Items.Count - 1)
            FormMain.chkColumn.SetItemCheckState(i, CheckState.Checked)
        Next
    End Sub
    ''' <summary>
    ''' Loads the NC parameter view. Each row of NC-ParameterListe is joined to its parameter name,
    ''' its machining record and that record's profile. Because the joins are inner joins, parameter
    ''' rows without a match in all three tables do not appear.
    ''' </summary>
    Sub DBLesenMain_Abfrage_NCParameter()

        Dim cnText As New OleDb.OleDbConnection
        Dim cmText As New OleDb.OleDbCommand
        Dim drText As OleDb.OleDbDataReader
        Dim Filter As New FilterBuilder

        If System.IO.File.Exists(System.IO.Path.Combine(PfadDatenbank, "Profildatenbank.mdb")) Then

            cnText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & System.IO.Path.Combine(PfadDatenbank, "Profildatenbank.mdb")
            cmText.Connection = cnText
            cmText.CommandText = "  SELECT " &
                                        "[NC-ParameterListe].IDParameterName, " &
                                        "[NC-ParameterNamen].ParameterName, " &
                                        "[NC-ParameterListe].Wert, " &
                                        "[NC-ParameterListe].IDParameter, " &
                                        "[NC-ParameterListe].ID, " &
                                        "Bearbeitungsdaten.BNr, " &
                                        "Bearbeitungsdaten.Wkz, " &
                                        "Bearbeitungsdaten.YPos, " &
                                        "Bearbeitungsdaten.ZPos, " &
                                        "Bearbeitungsdaten.Tiefe," &
                                        "ProfilListe.Profilname, " &
                                        "ProfilListe.ProfilBreite, " &
                                        "ProfilListe.ProfilHoehe, " &
                                        "ProfilListe.Ueberschlag, " &
                                        "Bearbeitungsdaten.Zusatzbemerkung, " &
                                        "Bearbeitungsdaten.IDBearbeitung " &
                                        "FROM ((([NC-ParameterListe] " &
                                        "INNER JOIN [NC-ParameterNamen] ON [NC-ParameterListe].IDParameterName = [NC-ParameterNamen].IDParameterName) " &
                                        "INNER JOIN Bearbeitungsdaten ON [NC-ParameterListe].IDParameter = Bearbeitungsdaten.IDParameter) " &
                                        "INNER JOIN ProfilListe ON Bearbeitungsdaten.IDProfilname = ProfilListe.IDProfilname)" &
                                        Filter.Filter_setzen(False)
            ' The filter values are bound positionally, as in the other readers, after the joined
            ' FROM clause and the filter text.
            For Each _Value In Filter._Values : cmText.Parameters.AddWithValue("?", _Value) : Next

            tablemain = New DataTable
            FormMain.dgvMain.Columns.Clear()

            cnText.Open()

            Try
                drText = cmText.ExecuteReader
                tablemain.Clear()
                tablemain.Reset()
                tablemain.Load(drText)
                drText.Close()
            Finally
                cnText.Close()
            End Try

            FormMain.dgvMain.DataSource = tablemain

            ' The columns are looked up by name from the generated grid columns, which take the
            ' names of the SELECT's result columns. Renaming a field in the query breaks these
            ' lines.
            FormMain.dgvMain.Columns("YPos").DefaultCellStyle.BackColor = Color.SkyBlue
            FormMain.dgvMain.Columns("ZPos").DefaultCellStyle.BackColor = Color.SkyBlue
            FormMain.dgvMain.Columns("BNr").DefaultCellStyle.BackColor = Color.SkyBlue
            FormMain.dgvMain.Columns("Wkz").DefaultCellStyle.BackColor = Color.SkyBlue
            FormMain.dgvMain.Columns("Profilname").DefaultCellStyle.BackColor = Color.SkyBlue
            FormMain.dgvMain.Columns("ParameterName").DefaultCellStyle.BackColor = Color.SkyBlue
            FormMain.dgvMain.Columns("ProfilHoehe").DefaultCellStyle.BackColor = Color.SkyBlue
            FormMain.dgvMain.Columns("ProfilBreite").DefaultCellStyle.BackColor = Color.SkyBlue
            FormMain.dgvMain.Columns("Ueberschlag").DefaultCellStyle.BackColor = Color.SkyBlue
            FormMain.dgvMain.Columns("Tiefe").DefaultCellStyle.BackColor = Color.SkyBlue
            FormMain.dgvMain.Columns("Zusatzbemerkung").DefaultCellStyle.BackColor = Color.SkyBlue
            FormMain.dgvMain.Columns("IDBearbeitung").DefaultCellStyle.BackColor = Color.SkyBlue
            ' The key columns are hidden but stay in tablemain. DBSchreiben_NCAbfrage reads ID
            ' from those rows to address each UPDATE.
            FormMain.dgvMain.Columns("IDParameterName").Visible = False
            FormMain.dgvMain.Columns("ID").Visible = False
            FormMain.dgvMain.Columns("IDParameter").Visible = False
            ' With these read-only settings and the hidden keys, Wert is the only visible column
            ' that can be edited in this view.
            FormMain.dgvMain.Columns("YPos").ReadOnly = True
            FormMain.dgvMain.Columns("ZPos").ReadOnly = True
            FormMain.dgvMain.Columns("BNr").ReadOnly = True
            FormMain.dgvMain.Columns("Wkz").ReadOnly = True
            FormMain.dgvMain.Columns("Profilname").ReadOnly = True
            FormMain.dgvMain.Columns("ParameterName").ReadOnly = True
            FormMain.dgvMain.Columns("ProfilHoehe").ReadOnly = True
            FormMain.dgvMain.Columns("ProfilBreite").ReadOnly = True
            FormMain.dgvMain.Columns("Ueberschlag").ReadOnly = True
            FormMain.dgvMain.Columns("Tiefe").ReadOnly = True
            FormMain.dgvMain.Columns("Zusatzbemerkung").ReadOnly = True
            FormMain.dgvMain.Columns("IDBearbeitung").ReadOnly = True
            data_ready_ProfilListe = True

            ' The pickers are rebuilt from the joined columns. In NC mode the target combos then
            ' offer only "Wert".
            Auswahlfelder_füllen()

        Else
            Exit Sub
        End If
    End Sub
End Module
