''' <summary>
''' Turns up to three filter rows on FormMain into the text of an SQL-style condition, reading each
''' row's column name from lstFilterN, its search text from lstFilterN_vergleich, its operator from
''' cmbFilterN_vergleich and its on/off state from chkFilterN. Both builders first switch off any
''' row whose column or search text is empty or whose column is missing from the target table,
''' writing that back to the checkbox. They then encode each value by the column type from
''' _ColDataType and join the rows with " and" or " or". Filter_setzen emits "?" placeholders and
''' fills _Values in the same order, while Filter_NC inlines numbers as text.
''' </summary>
Class FilterBuilder
    ' Die Zahlenwerte des letzten Filter_setzen, in der Reihenfolge seiner ?-Parameter.
    Public _Values As New List(Of Object)
    ''' <summary>
    ''' Returns " where ..." or String.Empty when no row stays active; _SenderHersteller only picks
    ''' which table the column names are checked against.
    ''' </summary>
    Public Function Filter_setzen(Optional _SenderHersteller As Boolean = False) As String
        Dim _Header_F1 As String
        Dim _Header_F2 As String
        Dim _Header_F3 As String

        Dim _Value_F1 As String
        Dim _Value_F2 As String
        Dim _Value_F3 As String

        Dim _Filter As String = String.Empty
        ' Cleared first so _Values holds only this call's parameters, even when the method returns
        ' early with no filter.
        _Values.Clear()


        'De/Aktivierung von Filtern bei leerem Suchwert und check suche:
        If FormMain.chkFilter1.Checked = True Then
            ' Unchecking is written back to the form, so a row switched off here stays off for
            ' later calls and for Filter_NC until the user checks it again.
            If FormMain.lstFilter1.Text = String.Empty Then FormMain.chkFilter1.Checked = False
            If FormMain.lstFilter1_vergleich.Text = String.Empty Then FormMain.chkFilter1.Checked = False
            ' With _SenderHersteller the column must exist in tablehersteller, otherwise in
            ' tablemain; a missing column shows a message and disables the row.
            If _SenderHersteller = False Then
                If tablemain.Columns.Contains(FormMain.lstFilter1.Text) = False Then
                    MessageBox.Show("Die Suchspalte Filter 1 existiert nicht!")
                    FormMain.chkFilter1.Checked = False
                End If
            Else
                If tablehersteller.Columns.Contains(FormMain.lstFilter1.Text) = False Then
                    MessageBox.Show("Die Suchspalte Filter 1 existiert nicht!")
                    FormMain.chkFilter1.Checked = False
                End If
            End If
        End If
        If FormMain.chkFilter2.Checked = True Then
            If FormMain.lstFilter2.Text = String.Empty Then FormMain.chkFilter2.Checked = False
            If FormMain.lstFilter2_vergleich.Text = String.Empty Then FormMain.chkFilter2.Checked = False
            If _SenderHersteller = False Then
                If tablemain.Columns.Contains(FormMain.lstFilter2.Text) = False Then
                    MessageBox.Show("Die Suchspalte Filter 2 existiert nicht!")
                    FormMain.chkFilter2.Checked = False
                End If
            Else
                If tablehersteller.Columns.Contains(FormMain.lstFilter2.Text) = False Then
                    MessageBox.Show("Die Suchspalte Filter 2 existiert nicht!")
                    FormMain.chkFilter2.Checked = False
                End If
            End If


        End If
        If FormMain.chkFilter3.Checked = True Then
            If FormMain.lstFilter3.Text = String.Empty Then FormMain.chkFilter3.Checked = False
            If FormMain.lstFilter3_vergleich.Text = String.Empty Then FormMain.chkFilter3.Checked = False
            If _SenderHersteller = False Then
                If tablemain.Columns.Contains(FormMain.lstFilter3.Text) = False Then
                    MessageBox.Show("Die Suchspalte Filter 3 existiert nicht!")
                    FormMain.chkFilter3.Checked = False
                End If
            Else
                If tablehersteller.Columns.Contains(FormMain.lstFilter3.Text) = False Then
                    MessageBox.Show("Die Suchspalte Filter 3 existiert nicht!")
                    FormMain.chkFilter3.Checked = False
                End If
            End If


        End If

        ' Header texts are copied even for disabled rows, but only those of rows still checked are
        ' used below.
        _Header_F1 = FormMain.lstFilter1.Text
        _Header_F2 = FormMain.lstFilter2.Text
        _Header_F3 = FormMain.lstFilter3.Text

        If FormMain.chkFilter1.Checked = True Then
            ' A String column gets a quoted literal with quotes doubled, so O'Neil becomes
            ' 'O''Neil'; any other type becomes "?" and its parsed Double is appended to _Values,
            ' keeping rows 1, 2, 3 in placeholder order.
            If _ColDataType(FormMain.lstFilter1.Text) Is GetType(String) Then _Value_F1 = "'" & Replace(FormMain.lstFilter1_vergleich.Text, "'", "''") & "'" Else _Value_F1 = "?" : _Values.Add(_ColValue(FormMain.lstFilter1_vergleich.Text))
        End If
        If FormMain.chkFilter2.Checked = True Then
            If _ColDataType(FormMain.lstFilter2.Text) Is GetType(String) Then _Value_F2 = "'" & Replace(FormMain.lstFilter2_vergleich.Text, "'", "''") & "'" Else _Value_F2 = "?" : _Values.Add(_ColValue(FormMain.lstFilter2_vergleich.Text))
        End If
        If FormMain.chkFilter3.Checked = True Then
            If _ColDataType(FormMain.lstFilter3.Text) Is GetType(String) Then _Value_F3 = "'" & Replace(FormMain.lstFilter3_vergleich.Text, "'", "''") & "'" Else _Value_F3 = "?" : _Values.Add(_ColValue(FormMain.lstFilter3_vergleich.Text))
        End If

        ' Checked states are read after the validation above, so a row disabled there no longer
        ' counts here.
        If FormMain.chkFilter1.Checked = True Or FormMain.chkFilter2.Checked = True Or FormMain.chkFilter3.Checked = True Then
            _Filter = " where"
        Else
            _Filter = String.Empty
            Return _Filter
        End If


        If FormMain.chkFilter1.Checked = True Then
            ' Row 1 yields e.g. "  [Preis] > ?", giving " where  [Preis] > ?"; the operator text
            ' is inserted exactly as typed.
            _Filter &= "  [" & _Header_F1 & "] " & FormMain.cmbFilter1_vergleich.Text & " " & _Value_F1
            ' The connector after row 1 comes from chkFilter2Or when row 2 is active; if the next
            ' active row is row 3, chkFilter3Or decides instead.
            If FormMain.chkFilter2.Checked = True Then
                If FormMain.chkFilter2Or.Checked = True Then
                    _Filter &= " or"
                Else
                    _Filter &= " and"
                End If
            ElseIf FormMain.chkFilter3.Checked = True Then
                If FormMain.chkFilter3Or.Checked = True Then
                    _Filter &= " or"
                Else
                    _Filter &= " and"
                End If
            Else
                ' Row 1 alone ends the condition, so no trailing connector is left.
                Return _Filter
            End If
        End If
        If FormMain.chkFilter2.Checked = True Then
            ' With rows 1 and 2 active and chkFilter2Or unchecked this gives e.g. " where  [Preis]
            ' > ? and [Name] = 'X'".
            _Filter &= " [" & _Header_F2 & "] " & FormMain.cmbFilter2_vergleich.Text & " " & _Value_F2
            ' chkFilter3Or always governs the connector directly before row 3, whichever row
            ' precedes it.
            If FormMain.chkFilter3.Checked = True Then
                If FormMain.chkFilter3Or.Checked = True Then
                    _Filter &= " or"
                Else
                    _Filter &= " and"
                End If
            Else
                Return _Filter
            End If
        End If
        ' Reached only when row 3 is active or no earlier return happened; each earlier branch has
        ' already added a connector before it.
        If FormMain.chkFilter3.Checked = True Then _Filter &= " [" & _Header_F3 & "] " & FormMain.cmbFilter3_vergleich.Text & " " & _Value_F3

        Return _Filter
    End Function
    ''' <summary>
    ''' Looks up a dgvMain column index by header text; it does not depend on the filter rows.
    ''' </summary>
    Public Function _ColID(_Header As String) As Integer
        Dim Tempint As Integer = 0
        For i = 0 To FormMain.dgvMain.ColumnCount - 1
            ' Later matches overwrite earlier ones, so with duplicate headers the last matching
            ' index is returned.
            If CStr(_Header) = CStr(FormMain.dgvMain.Columns(i).HeaderText) Then Tempint = i
        Next
        ' 0 is returned both when column 0 matches and when no header matches.
        Return Tempint
    End Function
    ' Ein Zahlenwert wie im SQL-Literal: Dezimalpunkt, ohne Tausendertrennzeichen.
    Public Function _ColValue(_Text As String) As Double
        ' NumberStyles.Float allows sign, whitespace, a point and an exponent but no grouping, so
        ' "3.5" gives 3.5, "1e3" gives 1000, and "1,000" or "3,5" throw FormatException.
        Return Double.Parse(_Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture)
    End Function
    Public Function _ColDataType(_Header As String) As System.Type
        ' A column that exists only in tablehersteller takes its type from there; a name present
        ' in both tables always uses tablemain's type.
        If tablemain.Columns.Contains(_Header) = False AndAlso tablehersteller.Columns.Contains(_Header) Then Return tablehersteller.Columns(_Header).DataType
        Return tablemain.Columns(_Header).DataType
    End Function
    ''' <summary>
    ''' Same validation and joining as Filter_setzen, but without the " where" prefix and without
    ''' touching _Values; numeric values are written into the text.
    ''' </summary>
    Public Function Filter_NC(Optional Hersteller As Boolean = False) As String

        Dim _Header_F1 As String
        Dim _Header_F2 As String
        Dim _Header_F3 As String

        Dim _Value_F1 As String
        Dim _Value_F2 As String
        Dim _Value_F3 As String

        Dim _Filter As String = String.Empty


        'De/Aktivierung von Filtern bei leerem Suchwert und check suche:
        If FormMain.chkFilter1.Checked = True Then
            If FormMain.lstFilter1.Text = String.Empty Then FormMain.chkFilter1.Checked = False
            If FormMain.lstFilter1_vergleich.Text = String.Empty Then FormMain.chkFilter1.Checked = False
            ' If(Hersteller, ...) selects the table to check, with one generic message for all
            ' three rows.
            If If(Hersteller, tablehersteller, tablemain).Columns.Contains(FormMain.lstFilter1.Text) = False Then
                MessageBox.Show("Die Suchspalte existiert nicht!")
                FormMain.chkFilter1.Checked = False
            End If
        End If
        If FormMain.chkFilter2.Checked = True Then
            If FormMain.lstFilter2.Text = String.Empty Then FormMain.chkFilter2.Checked = False
            If FormMain.lstFilter2_vergleich.Text = String.Empty Then FormMain.chkFilter2.Checked = False
            If If(Hersteller, tablehersteller, tablemain).Columns.Contains(FormMain.lstFilter2.Text) = False Then
                MessageBox.Show("Die Suchspalte existiert nicht!")
                FormMain.chkFilter2.Checked = False
            End If
        End If
        If FormMain.chkFilter3.Checked = True Then
            If FormMain.lstFilter3.Text = String.Empty Then FormMain.chkFilter3.Checked = False
            If FormMain.lstFilter3_vergleich.Text = String.Empty Then FormMain.chkFilter3.Checked = False
            If If(Hersteller, tablehersteller, tablemain).Columns.Contains(FormMain.lstFilter3.Text) = False Then
                MessageBox.Show("Die Suchspalte existiert nicht!")
                FormMain.chkFilter3.Checked = False
            End If
        End If

        _Header_F1 = FormMain.lstFilter1.Text
        _Header_F2 = FormMain.lstFilter2.Text
        _Header_F3 = FormMain.lstFilter3.Text

        If FormMain.chkFilter1.Checked = True Then
            ' Numbers are parsed and reformatted in the invariant culture, so "3.50" becomes 3.5
            ' in the text and the decimal separator is always a point.
            If _ColDataType(FormMain.lstFilter1.Text) Is GetType(String) Then _Value_F1 = "'" & Replace(FormMain.lstFilter1_vergleich.Text, "'", "''") & "'" Else _Value_F1 = _ColValue(FormMain.lstFilter1_vergleich.Text).ToString(Globalization.CultureInfo.InvariantCulture)
        End If
        If FormMain.chkFilter2.Checked = True Then
            If _ColDataType(FormMain.lstFilter2.Text) Is GetType(String) Then _Value_F2 = "'" & Replace(FormMain.lstFilter2_vergleich.Text, "'", "''") & "'" Else _Value_F2 = _ColValue(FormMain.lstFilter2_vergleich.Text).ToString(Globalization.CultureInfo.InvariantCulture)
        End If
        If FormMain.chkFilter3.Checked = True Then
            If _ColDataType(FormMain.lstFilter3.Text) Is GetType(String) Then _Value_F3 = "'" & Replace(FormMain.lstFilter3_vergleich.Text, "'", "''") & "'" Else _Value_F3 = _ColValue(FormMain.lstFilter3_vergleich.Text).ToString(Globalization.CultureInfo.InvariantCulture)
        End If

        If FormMain.chkFilter1.Checked = True Or FormMain.chkFilter2.Checked = True Or FormMain.chkFilter3.Checked = True Then
            ' Any active row leaves the text empty here; the first row later adds its own two
            ' leading spaces.
            _Filter = ""
        Else
            _Filter = String.Empty
            Return _Filter
        End If


        If FormMain.chkFilter1.Checked = True Then
            ' Row 1 gives e.g. "  [Preis] > 3.5", since the value is already final text rather
            ' than a placeholder.
            _Filter &= "  [" & _Header_F1 & "] " & FormMain.cmbFilter1_vergleich.Text & " " & _Value_F1
            If FormMain.chkFilter2.Checked = True Then
                If FormMain.chkFilter2Or.Checked = True Then
                    _Filter &= " or"
                Else
                    _Filter &= " and"
                End If
            ElseIf FormMain.chkFilter3.Checked = True Then
                If FormMain.chkFilter3Or.Checked = True Then
                    _Filter &= " or"
                Else
                    _Filter &= " and"
                End If
            Else
                Return _Filter
            End If
        End If
        If FormMain.chkFilter2.Checked = True Then
            _Filter &= " [" & _Header_F2 & "] " & FormMain.cmbFilter2_vergleich.Text & " " & _Value_F2
            If FormMain.chkFilter3.Checked = True Then
                If FormMain.chkFilter3Or.Checked = True Then
                    _Filter &= " or"
                Else
                    _Filter &= " and"
                End If
            Else
                Return _Filter
            End If
        End If
        ' Row 3 is appended last, following the connector chosen by chkFilter3Or.
        If FormMain.chkFilter3.Checked = True Then _Filter &= " [" & _Header_F3 & "] " & FormMain.cmbFilter3_vergleich.Text & " " & _Value_F3

        Return _Filter
    End Function
End Class
