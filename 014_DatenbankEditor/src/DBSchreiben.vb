''' <summary>
''' Writes user edits back to Profildatenbank.mdb by building UPDATE statements from shared state:
''' the table, column, new cell content, and the comparison column, operator and value.
''' DBSchreiben_Standard issues one UPDATE that combines the FilterBuilder clause with an optional
''' extra condition. DBSchreiben_NCAbfrage finds the matching rows in the in-memory tablemain and
''' issues one UPDATE per row keyed on ID. That means tablemain must already have been loaded by the
''' NC parameter query. Unless chkNoSQL is checked, the SQL text is shown for confirmation before
''' anything is written.
''' </summary>
Module DBSchreiben
    Sub DBSchreiben_Standard(Optional ByVal _SenderHersteller As Boolean = False)
        Dim ret As DialogResult

        ' Without a target table there is nothing to update.
        If changed_Table = "" Then Exit Sub

        Dim cnText As New OleDb.OleDbConnection
        Dim cmText As New OleDb.OleDbCommand
        Dim Filter As New FilterBuilder
        Dim WhereHelperStringStart As String
        Dim WhereHelperStringEnd As String

        ' The values are concatenated into the SQL text, so a decimal comma becomes a period. For
        ' example, "2,5" turns into "2.5" so that it reads as a number literal.
        changed_cell_content = changed_cell_content.Replace(",", ".")
        changed_column_vergleich = changed_column_vergleich.Replace(",", ".")

        If System.IO.File.Exists(System.IO.Path.Combine(PfadDatenbank, "Profildatenbank.mdb")) Then

            cnText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & System.IO.Path.Combine(PfadDatenbank, "Profildatenbank.mdb")
            cmText.Connection = cnText

            ' Choosing the joining text: with a filter and an extra condition, the condition is
            ' appended with " and (". With no filter but a condition, it becomes " Where (".
            ' Without a condition, nothing is appended. For example, no filter with Breite, ">"
            ' and "10" yields " Where (Breite>10)".
            WhereHelperStringStart = " and ("
            WhereHelperStringEnd = ")"

            If Filter.Filter_setzen(False) = String.Empty Then
                If changed_column_where = String.Empty Then
                    WhereHelperStringStart = ""
                    WhereHelperStringEnd = ""
                Else
                    WhereHelperStringStart = " Where ("
                End If
            Else
                If changed_column_where = String.Empty Then
                    WhereHelperStringStart = ""
                    WhereHelperStringEnd = ""
                End If
            End If

            If changed_column_where_Steel Is String.Empty Then
                cmText.CommandText = "update " & changed_Table & " set " & _
                                        changed_column & " = " & changed_cell_content & _
                                        Filter.Filter_setzen(False) & _
                                        WhereHelperStringStart & _
                                        changed_column_where & changed_column_vergleich_operator & changed_column_vergleich & WhereHelperStringEnd

            Else
                ' This branch adds an equality test on the bracketed steel column and supplies its
                ' own closing " )" in place of WhereHelperStringEnd.
                cmText.CommandText = "update " & changed_Table & " set " & _
                                        changed_column & " = " & changed_cell_content & _
                                        Filter.Filter_setzen(False) & _
                                        WhereHelperStringStart & _
                                        changed_column_where & changed_column_vergleich_operator & changed_column_vergleich & _
                                        " AND [" & changed_column_where_Steel & "] = " & changed_column_where_Value_Steel & " )"


            End If
            ' The values are bound in the order their "?" markers appear in the filter clause.
            For Each _Value In Filter._Values : cmText.Parameters.AddWithValue("?", _Value) : Next
            FormMain.StatusBarText.Text = cmText.CommandText


            If FormMain.chkNoSQL.Checked = False Then
                ret = MessageBox.Show(cmText.CommandText, "Bitte bestätigen", MessageBoxButtons.YesNo)
            Else
                ret = DialogResult.Yes
            End If
            ' Answering No aborts before the connection is opened, so nothing is written.
            If ret = Windows.Forms.DialogResult.No Then Exit Sub

            Try
                cnText.Open()
                cmText.ExecuteNonQuery()
            Finally
                cnText.Close()
            End Try
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' _Sender chooses the new Wert: "If" writes changed_cell_content, "Or" computes a value from a
    ''' reference column, and any other value writes back the row's current Wert.
    ''' </summary>
    Sub DBSchreiben_NCAbfrage(ByVal _Sender As String)
        Dim ret As DialogResult
        Dim Daten_sammel_ret As Boolean = False

        If changed_Table = "" Then Exit Sub

        Dim cnText As New OleDb.OleDbConnection
        Dim cmText As New OleDb.OleDbCommand
        Dim Filter As New FilterBuilder
        Dim _WhereString As String

        changed_cell_content = changed_cell_content.Replace(",", ".")
        changed_column_vergleich = changed_column_vergleich.Replace(",", ".")


        If System.IO.File.Exists(System.IO.Path.Combine(PfadDatenbank, "Profildatenbank.mdb")) Then

            cnText.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & System.IO.Path.Combine(PfadDatenbank, "Profildatenbank.mdb")
            cmText.Connection = cnText

            ' The Filter_NC clause and the comparison are combined into a DataTable.Select
            ' expression. An empty string selects every row of tablemain.
            If Filter.Filter_NC(False) = String.Empty Then
                If changed_column_where = String.Empty Then
                    _WhereString = String.Empty
                Else
                    _WhereString = changed_column_where & changed_column_vergleich_operator & changed_column_vergleich
                End If
            Else
                If changed_column_where = String.Empty Then
                    _WhereString = Filter.Filter_NC(False)
                Else
                    _WhereString = Filter.Filter_NC(False) & " and " & changed_column_where & changed_column_vergleich_operator & changed_column_vergleich
                End If
            End If

            ' The match runs on the loaded tablemain, not on the database. Rows are therefore
            ' those from the last load.
            Dim Data = tablemain.Select(_WhereString)
            For Each row In Data

                If _Sender = "If" Then
                    cmText.CommandText = "UPDATE " & changed_Table & " SET Wert = " & changed_cell_content & " WHERE ID=" & CStr(row.Item("ID"))

                ElseIf _Sender = "Or" Then
                    ' If the operator is none of the four cases, result stays "0". The Double
                    ' results are converted to text in the current culture, so under a German
                    ' culture 2,5 + 1 becomes "3,5", which the next line turns into "3.5".
                    Dim result = "0"
                    Select Case FormMain.cmbOrOperator.Text
                        Case "+"
                            result = Double.Parse(row.Item(FormMain.cmbOrBezugsSpalte.Text).ToString) + Double.Parse(FormMain.txtOrWert.Text)

                        Case "-"
                            result = Double.Parse(row.Item(FormMain.cmbOrBezugsSpalte.Text).ToString) - Double.Parse(FormMain.txtOrWert.Text)
                        Case "*"
                            result = Double.Parse(row.Item(FormMain.cmbOrBezugsSpalte.Text).ToString) * Double.Parse(FormMain.txtOrWert.Text)

                        Case "/"
                            result = Double.Parse(row.Item(FormMain.cmbOrBezugsSpalte.Text).ToString) / Double.Parse(FormMain.txtOrWert.Text)

                    End Select
                    result = result.Replace(",", ".")

                    cmText.CommandText = "UPDATE " & changed_Table & " SET Wert = " & result & " WHERE ID=" & CStr(row.Item("ID"))

                Else
                    ' Writes the row's in-memory Wert back to the database, with its decimal comma
                    ' normalised.
                    Dim _NCAbfrage_Ergebnis As String = CStr(row.Item("Wert"))
                    _NCAbfrage_Ergebnis = _NCAbfrage_Ergebnis.Replace(",", ".")
                    cmText.CommandText = "UPDATE " & changed_Table & " SET Wert = " & _NCAbfrage_Ergebnis & " WHERE ID=" & CStr(row.Item("ID"))
                End If

                FormMain.StatusBarText.Text = cmText.CommandText

                If FormMain.chkNoSQL.Checked = False Then

                    ' The first prompt covers the current statement: No or Cancel ends the whole
                    ' loop, and rows already updated stay changed. Answering Yes to the second
                    ' prompt skips both prompts for the remaining rows. Answering No means the
                    ' next row is asked about again.
                    If Daten_sammel_ret = False Then

                        ret = MessageBox.Show(cmText.CommandText, "Bitte bestätigen", MessageBoxButtons.YesNoCancel)
                        If ret = Windows.Forms.DialogResult.No OrElse ret = Windows.Forms.DialogResult.Cancel Then Exit Sub

                        ret = MessageBox.Show("Sollen alle Datensätze geändert werden?", "???", MessageBoxButtons.YesNo)
                        If ret = Windows.Forms.DialogResult.Yes Then
                            Daten_sammel_ret = True
                        End If
                    End If
                Else

                End If

                ' The connection is opened and closed once per row. A failure stops the loop after
                ' the rows written so far.
                Try
                    cnText.Open()
                    cmText.ExecuteNonQuery()
                Finally
                    cnText.Close()
                End Try

            Next
        Else
            Exit Sub
        End If
    End Sub

End Module
