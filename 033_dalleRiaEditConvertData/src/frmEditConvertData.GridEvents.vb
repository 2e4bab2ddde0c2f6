' Event handlers and helpers for the conversion-data form's grids. Column filter text becomes a
' row filter on the matching table of dsConvertData. Edits in the conversion, formula and macro
' grids are written back through data adapters, and the formula and macro tables are then
' reloaded. Row changes and clicks in the profile and AV grids refresh the dependent grids and
' record the active grid in aktEditGrid. Static cOnUpdate flags and the loaded flags keep
' write-backs from re-entering or running during the initial fill. Lookup functions check whether
' a name, colour or AV number already exists, either in the loaded tables or in the Konvert table
' through aktConn.
Imports valroLix
Imports valroLix.modABTools
Imports ProjNetMain

Partial Friend Class frmEditConvertData
    Inherits Form


    '************************************************************************************************************************************
    'Aktualisieren der Grid-Anzeige beim Verändern des Filters inkls. fehlerhafte Filter
    Private Sub grid_FilterChange(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles gridFormeln.FilterChange, gridAVBearb.FilterChange, gridProfile.FilterChange, gridConvertData.FilterChange, gridMacroName.FilterChange
        ' The outer Try swallows any error while the columns are read; only a row filter rejected
        ' by the view is reported.
        Try
            ' Only columns with non-blank filter text and a String, Int16, Int32 or Double type
            ' add a condition, and the conditions are joined with AND; columns of other types are
            ' ignored.
            Dim filterStr As New System.Text.StringBuilder
            Dim myGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = sender
            Dim cCol As C1.Win.C1TrueDBGrid.C1DataColumn
            For Each cCol In myGrid.Columns
                If cCol.FilterText.Trim.Length > 0 AndAlso (cCol.DataType Is GetType(String) OrElse cCol.DataType Is GetType(Int16) _
                    OrElse cCol.DataType Is GetType(Int32) OrElse cCol.DataType Is GetType(Double)) Then
                    If filterStr.Length > 0 Then filterStr.Append(" AND ")
                    If cCol.DataType Is GetType(String) Then
                        ' Strings match anywhere in the value: filter ab on field Name gives Name
                        ' LIKE '%ab%', and a quote is doubled so O'Neil becomes 'O''Neil'.
                        filterStr.Append(cCol.DataField & " LIKE '%" & cCol.FilterText.Replace("'", "''") & "%'")
                    ElseIf cCol.DataType Is GetType(Int16) Then
                        ' Numbers are converted to text and matched as a prefix: filter 12 on
                        ' field Qty gives Convert(Qty, 'System.String') LIKE '12*', which matches
                        ' 12, 120 and 1234; the Int32 and Double branches build the same text.
                        filterStr.Append("Convert(" & cCol.DataField & ", 'System.String') LIKE '" & cCol.FilterText & "*'")
                    ElseIf cCol.DataType Is GetType(Int32) Then
                        filterStr.Append("Convert(" & cCol.DataField & ", 'System.String') LIKE '" & cCol.FilterText & "*'")
                    ElseIf cCol.DataType Is GetType(Double) Then
                        filterStr.Append("Convert(" & cCol.DataField & ", 'System.String') LIKE '" & cCol.FilterText & "*'")
                    End If
                End If
            Next
            Try
                ' The grid's DataMember names its table in dsConvertData, so the filter narrows
                ' that table's default view; an empty builder sets an empty filter and shows all
                ' rows again.
                dsConvertData.Tables(myGrid.DataMember).DefaultView.RowFilter = filterStr.ToString
            Catch ex As Exception
                cBase.msgBoxComm(ex, "Wrong select filter: " & filterStr.ToString & " <CONV:80>")
            End Try
        Catch ex As Exception
        End Try
    End Sub


    '**************************************************************************************************************************************
    'Für die Synchronisation der abhängigen Grids verwenden und nach Aufzeichnungswechsel die adaptierenden Fremdspalten-Einträge abrufen
    Private Sub gridConvertData_AfterColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles gridConvertData.AfterColEdit
        ' A static local keeps its value between calls, so a second AfterColEdit raised while
        ' updateDBFromGrid runs returns at once instead of writing again.
        Static cOnUpdate As Boolean = False
        If cOnUpdate Then Exit Sub
        'Synchronisation Grid-DB
        If flagConvDataLoaded Then
            cOnUpdate = True
            updateDBFromGrid(e.ColIndex)
            cOnUpdate = False
        End If
    End Sub


    '***********************************************************************************************************************
    'Neue ID setzen in Grid für Formelname oder Macro
    Private Sub gridMacroFormeln_ColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles gridFormeln.ColEdit, gridMacroName.ColEdit
        Try
            ' Edits in column 0 are skipped, because column 0 is the name field that this handler
            ' fills in.
            If e.ColIndex >= 1 Then
                Dim myGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = sender
                ' An empty first column marks a new row, which gets the localized formula or macro
                ' label, a hyphen and the text of Now as its name.
                If myGrid.Item(myGrid.Row, 0).ToString.Length = 0 Then
                    ' The DataMember decides the label; any grid that is not the formula grid gets
                    ' the macro label.
                    If myGrid.DataMember = dsConvertFormelTabName Then
                        myGrid.Item(myGrid.Row, 0) = getResText(LOCAL_TEXTID.TXT_FORMEL, "") & "-" & Now
                    Else
                        myGrid.Item(myGrid.Row, 0) = getResText(LOCAL_TEXTID.TXT_MAKRO, "") & "-" & Now
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Does the same naming when the row is committed, so a row committed with an empty name column
    ''' still gets a name before it reaches the table.
    ''' </summary>
    Private Sub gridMacroFormeln_BeforeUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles gridFormeln.BeforeUpdate, gridMacroName.BeforeUpdate
        Try
            Dim myGrid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = sender
            If myGrid.Item(myGrid.Row, 0).ToString.Length = 0 Then
                If myGrid.DataMember = dsConvertFormelTabName Then
                    myGrid.Item(myGrid.Row, 0) = getResText(LOCAL_TEXTID.TXT_FORMEL, "") & "-" & Now
                Else
                    myGrid.Item(myGrid.Row, 0) = getResText(LOCAL_TEXTID.TXT_MAKRO, "") & "-" & Now
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub


    '***********************************************************************************************************************
    'Ab Feldinhalt ändern aktion ausführen und neu anzeigen, wenn New Row schreiben
    Private Sub gridFormeln_AfterColEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles gridFormeln.AfterColEdit
        Static cOnUpdate As Boolean = False
        ' A separate static guard for this grid: UpdateData and the reload below can raise grid
        ' events again while the save runs.
        If cOnUpdate Then Exit Sub
        'Synchronisation Grid-DB
        If flagFormelnLoaded Then
            cOnUpdate = True
            Try
                ' Proceeds when the edit was past column 0, or when column 1 of the current row
                ' already holds text.
                If e.ColIndex >= 1 OrElse gridFormeln.Item(gridFormeln.Row, 1).ToString.Length > 0 Then
                    ' A row is saved only once Formelname is non-empty, which the ColEdit and
                    ' BeforeUpdate handlers above normally provide.
                    If gridFormeln.Item(gridFormeln.Row, "Formelname").ToString.Length > 0 Then
                        Try
                            ' UpdateData moves the pending cell edit into the DataTable first;
                            ' otherwise the adapter would not see the last edit.
                            gridFormeln.UpdateData()
                            adapFormelnData.Update(dsConvertData.Tables(dsConvertFormelTabName))
                            ' After the save, the table is cleared and filled again, so the grid
                            ' shows the rows as read back from the database.
                            dsConvertData.Tables(dsConvertFormelTabName).Clear()
                            adapFormelnData.Fill(dsConvertData.Tables(dsConvertFormelTabName))
                        Catch ex As Exception
                            ' If Update fails, Clear and Fill are skipped because they follow it
                            ' in the same Try, and the unsaved rows stay in the table.
                            cBase.msgBoxComm(ex, "Formula data could not be saved")
                        End Try
                    End If
                End If
            Catch ex As Exception
            End Try
            cOnUpdate = False
        End If
    End Sub

    Private Sub gridMacroName_AfterColEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles gridMacroName.AfterColEdit
        ' Same guard and save sequence as the formula grid, using the macro table and its adapter.
        Static cOnUpdate As Boolean = False
        If cOnUpdate Then Exit Sub
        'Synchronisation Grid-DB
        If flagMacroNameLoaded Then
            cOnUpdate = True
            Try
                If e.ColIndex >= 1 OrElse gridMacroName.Item(gridMacroName.Row, 1).ToString.Length > 0 Then
                    ' Requires a non-empty Macro value before anything is written.
                    If gridMacroName.Item(gridMacroName.Row, "Macro").ToString.Length > 0 Then
                        Try
                            ' The pending edit must reach the table before
                            ' adapMacroNameData.Update runs.
                            gridMacroName.UpdateData()
                            adapMacroNameData.Update(dsConvertData.Tables(dsConvertMacroNameTabName))
                            dsConvertData.Tables(dsConvertMacroNameTabName).Clear()
                            adapMacroNameData.Fill(dsConvertData.Tables(dsConvertMacroNameTabName))
                        Catch ex As Exception
                            cBase.msgBoxComm(ex, "Macro name data could not be saved")
                        End Try
                    End If
                End If
            Catch ex As Exception
            End Try
            cOnUpdate = False
        End If
    End Sub


    '***********************************************************************************************************************
    'Aktualisiert den selektierten Profilnamen für die Anzeige des selektierten AV-Bearbeitungen eines Profils
    ' Die Routine wird vor allem bei neuen Profilen wichtig, da wirkt der Autosave nicht!
    Private Sub gridProfile_RowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles gridProfile.RowColChange
        Try
            ' Passes the new current profile row, so the AV grid shows the entries for that
            ' profile.
            showAVBearb(gridProfile.Row)
        Catch ex As Exception
        End Try
    End Sub


    '***********************************************************************************************************************
    'Aktualisiert den selektierten Profilnamen für die Anzeige des selektierten AV-Bearbeitungen eines Profils
    ' Die Routine wird vor allem bei neuen Profilen wichtig, da wirkt der Autosave nicht!
    Private Sub gridAVBearb_RowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles gridAVBearb.RowColChange
        Try
            ' Passes both the profile row and the AV row, because the machine entries depend on
            ' the pair.
            showMaschinenBearb(gridProfile.Row, gridAVBearb.Row)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Fills the whole image with clrColor; a Nothing image is left alone, and the Graphics object
    ''' is released by the Using block.
    ''' </summary>
    Private Sub clearBitmap(ByRef image As Image, ByVal clrColor As Drawing.Color)
        Try
            If Not image Is Nothing Then
                Using grDest As Drawing.Graphics = Drawing.Graphics.FromImage(image)
                    grDest.Clear(clrColor)
                    grDest.Dispose()
                End Using
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' One handler for both linked grids: it refreshes the grid that depends on the clicked one,
    ''' then marks the clicked grid as active.
    ''' </summary>
    Private Sub gridProfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridProfile.Click, gridAVBearb.Click
        Try
            Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = sender
            Select Case grid.DataMember
                Case dsConvertProfilTabName
                    showAVBearb(gridProfile.Row)
                Case dsConvertAVBearbTabName
                    showMaschinenBearb(gridProfile.Row, gridAVBearb.Row)
            End Select
            ' Sets aktEditGrid and the highlight for the clicked grid without moving the focus.
            gridShowSelect(grid, False)
        Catch ex As Exception
        End Try
    End Sub


    Private Sub gridConvertData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridConvertData.Click
        Try
            Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = sender
            ' The conversion grid has no dependent grid, so a click only marks it as active.
            gridShowSelect(grid, False)
        Catch ex As Exception
        End Try
    End Sub


    '-------------------------------------------------------------------------------------------------------------
    'anwählen des gerade aktiven Conversion-Datensatzes, bei Bedarf ohne Profilfarbe
    Private Sub gridSetSelection(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal selStr1 As String, Optional ByVal selStr2 As String = "", Optional ByVal selStr3 As String = "")
        ' recCnt is declared outside the loops, so its value after the loop is kept: when no row
        ' matches, the loop ends with recCnt equal to RowCount and no row is selected.
        Dim recCnt As Integer
        Try
            Select Case grid.DataMember
                Case dsConvertProfilTabName
                    For recCnt = 0 To grid.RowCount - 1
                        ' Profile rows are read from gridProfile and matched on ProfilName; a
                        ' non-empty selStr2 also requires Farbe, so P1/red skips a row P1/blue.
                        If gridProfile.Item(recCnt, "ProfilName").ToString = selStr1 Then
                            If selStr2.Length > 0 Then
                                If gridProfile.Item(recCnt, "Farbe").ToString = selStr2 Then Exit For
                            Else
                                Exit For
                            End If
                        End If
                    Next
                Case dsConvertAVBearbTabName
                    ' AV rows match on AVBearbNr alone, and selStr3 is not used. For any other
                    ' table no search runs, recCnt stays 0, and the first row is selected when the
                    ' grid has rows.
                    For recCnt = 0 To grid.RowCount - 1
                        If grid.Item(recCnt, "AVBearbNr").ToString = selStr1 Then
                            Exit For
                        End If
                    Next
            End Select
            If recCnt < grid.RowCount Then
                ' Moves the grid's current row to the found record by its bookmark.
                grid.Bookmark = grid.RowBookmark(recCnt)
            End If
        Catch ex As Exception
        End Try
    End Sub

    'anwählen des gerade aktiven Conversion-Datensatzes im selektierten Grid, bei Bedarf ohne Profilfarbe
    Private Function gridGetSelectionFromDisplayedLists(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal selStr1 As String, Optional ByVal selStr2 As String = "", _
        Optional ByVal selStr3 As String = "", Optional ByVal withMsg As Boolean = True) As Boolean
        ' Reports whether a row already exists in the loaded tables, and with withMsg shows a hint
        ' that the name exists.
        Dim selectFound As Boolean = False
        Try
            Dim selRows() As DataRow

            Select Case grid.DataMember
                Case dsConvertProfilTabName
                    ' An empty selStr2 means no colour, so the query matches Farbe that is empty
                    ' or null.
                    If selStr2.Length > 0 Then
                        selRows = dsConvertData.Tables(dsConvertProfilTabName).Select("ProfilName='" & selStr1.Replace("'", "''") & "' AND Farbe='" & selStr2.Replace("'", "''") & "'")
                    Else 'ProfilFarbe ist null
                        selRows = dsConvertData.Tables(dsConvertProfilTabName).Select("ProfilName='" & selStr1.Replace("'", "''") & "' AND (Farbe='' OR Farbe IS Null)")
                    End If
                    If selRows.Count > 0 Then
                        selectFound = True
                        If selStr2.Length > 0 Then
                            ' The hint replaces %s in the localized text with name/colour, for
                            ' example P1/red.
                            If withMsg Then ShowHintMsgBox(getResText(LOCAL_TEXTID.TXT_PRF, "") & getResText(LOCAL_TEXTID.HINT_NAMEEXIST, Nothing).Replace("%s", selStr1 & "/" & selStr2), Nothing, Text, Me, "$1000$", 20)
                        Else
                            If withMsg Then ShowHintMsgBox(getResText(LOCAL_TEXTID.TXT_PRF, "") & getResText(LOCAL_TEXTID.HINT_NAMEEXIST, Nothing).Replace("%s", selStr1), Nothing, Text, Me, "$1000$", 20)
                        End If
                    End If
                Case dsConvertAVBearbTabName
                    selRows = dsConvertData.Tables(dsConvertAVBearbTabName).Select("AVBearbNr='" & selStr1 & "'")
                    If selRows.Count > 0 Then
                        If withMsg Then ShowHintMsgBox(getResText(LOCAL_TEXTID.TXT_AVBAB, "") & getResText(LOCAL_TEXTID.HINT_NAMEEXIST, Nothing).Replace("%s", selStr1), Nothing, Text, Me, "$1000$", 20)
                        selectFound = True
                    End If
                ' Conversion table check: the profile name must exist; with a colour, name plus
                ' colour must exist (this shows the hint), and then selStr3 decides through a
                ' ProfilName and AVBearbNr query on the conversion table.
                Case dsConvertDataTabName
                    selRows = dsConvertData.Tables(dsConvertProfilTabName).Select("ProfilName='" & selStr1 & "'")
                    If selRows.Count > 0 Then
                        If selStr2.Length > 0 Then
                            selRows = dsConvertData.Tables(dsConvertProfilTabName).Select("ProfilName='" & selStr1 & "' AND Farbe='" & selStr2 & "'")
                            If selRows.Count > 0 Then
                                If withMsg Then ShowHintMsgBox(getResText(LOCAL_TEXTID.TXT_PRF, "") & getResText(LOCAL_TEXTID.HINT_NAMEEXIST, Nothing).Replace("%s", selStr1 & "/" & selStr2), Nothing, Text, Me, "$1000$", 20)
                                selectFound = True
                            End If
                            If selectFound AndAlso selStr3.Length > 0 Then
                                selRows = dsConvertData.Tables(dsConvertDataTabName).Select("ProfilName='" & selStr1 & "' AND AVBearbNr='" & selStr3 & "'")
                                ' The result is overwritten here, so P1/red existing without a
                                ' conversion row for AV A7 returns False even though the hint was
                                ' already shown.
                                selectFound = selRows.Count > 0
                            End If
                        Else
                            ' Without a colour only the conversion row is checked and no hint is
                            ' shown; without selStr3 as well, the result stays False.
                            If selStr3.Length > 0 Then
                                selRows = dsConvertData.Tables(dsConvertDataTabName).Select("ProfilName='" & selStr1 & "' AND AVBearbNr='" & selStr3 & "'")
                                If selRows.Count > 0 Then selectFound = True
                            End If
                        End If
                    End If
                Case dsConvertFormelTabName
                    selRows = dsConvertData.Tables(dsConvertFormelTabName).Select("Formelname='" & selStr1 & "'")
                    If selRows.Count > 0 Then
                        ' Formula and macro hints use the fixed caption Hint and no owner, where
                        ' profile hints use the form's Text and Me.
                        If withMsg Then ShowHintMsgBox(getResText(LOCAL_TEXTID.TXT_FORMEL, "") & getResText(LOCAL_TEXTID.HINT_NAMEEXIST, Nothing).Replace("%s", selStr1), Nothing, "Hint", Nothing, "$1000$", 20)
                        selectFound = True
                    End If
                Case dsConvertMacroNameTabName
                    selRows = dsConvertData.Tables(dsConvertMacroNameTabName).Select("Macro='" & selStr1 & "'")
                    If selRows.Count > 0 Then
                        If withMsg Then ShowHintMsgBox(getResText(LOCAL_TEXTID.TXT_MAKRO, "") & getResText(LOCAL_TEXTID.HINT_NAMEEXIST, Nothing).Replace("%s", selStr1), Nothing, "Hint", Nothing, "$1000$", 20)
                        selectFound = True
                    End If
            End Select
        Catch ex As Exception
        End Try
        ' Exceptions are swallowed, and whatever value selectFound held at that point is returned.
        Return selectFound
    End Function

    'anwählen des gerade aktiven Conversion-Datensatzes in der DB mit select-Abfrage
    Private Function gridGetSelectionFromDatabase(ByVal selStr1 As String, Optional ByVal selStr2 As String = "", Optional ByVal selStr3 As String = "") As Boolean
        ' Checks the Konvert table in the database instead of the loaded tables; an empty selStr1
        ' returns False without a query.
        Dim selectFound As Boolean = False
        Try
            If selStr1.Length > 0 Then
                ' OleDb binds ? placeholders by position, and a placeholder and its parameter are
                ' added only for non-empty values, so they stay in the same order. Example: P1,
                ' "", A7 gives ProfilName=? AND (Farbe IS Null Or Farbe='') AND AVBearbNr=? with
                ' parameters P1, A7.
                Dim sqlStr As String = "SELECT ProfilName, Farbe, AVBearbNr FROM Konvert WHERE ProfilName=?"
                If selStr2.Length > 0 Then
                    sqlStr = sqlStr & " AND Farbe=?"
                Else
                    sqlStr = sqlStr & " AND (Farbe IS Null Or Farbe='')"
                End If
                If selStr3.Length > 0 Then
                    sqlStr = sqlStr & " AND AVBearbNr=?"
                Else
                    sqlStr = sqlStr & " AND (AVBearbNr IS Null Or AVBearbNr='')"
                End If
                Dim adap As New OleDb.OleDbDataAdapter(sqlStr, aktConn)
                ' The SelectCommand is replaced by a new command with the same text, and the
                ' parameters are added to that command.
                adap.SelectCommand = New OleDb.OleDbCommand(sqlStr, aktConn)
                adap.SelectCommand.Parameters.AddWithValue("ProfilName", selStr1)
                If selStr2.Length > 0 Then adap.SelectCommand.Parameters.AddWithValue("Farbe", selStr2)
                If selStr3.Length > 0 Then adap.SelectCommand.Parameters.AddWithValue("AVBearbNr", selStr3)
                Try
                    ' Removes the previous temp table so Fill builds a new one and rows from an
                    ' earlier lookup do not add up; the error when the table does not exist is
                    ' ignored.
                    dsConvertData.Tables.Remove(dsConvertTempTab)
                Catch ex As Exception
                End Try
                ' Fill creates dsConvertTempTab in the dataset, and it stays there after the
                ' function returns.
                adap.Fill(dsConvertData, dsConvertTempTab)
                If dsConvertData.Tables(dsConvertTempTab).Rows.Count > 0 Then
                    selectFound = True
                End If
                adap.Dispose()
            End If
        Catch ex As Exception
        End Try
        Return selectFound
    End Function

    '-------------------------------------------------------------------------------------------------------------
    'Veränderbarkeit der Spalten im conversion-Grid einstellen/abfragen
    Private Sub gridSetColumsLocked(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, Optional ByVal stateVarEdit As Boolean = False, Optional ByVal clearCellStyle As Boolean = True, Optional ByVal setAutoSize As Boolean = True)
        ' Sets Locked for each display column of the first split from stateVarEdit.
        Dim cCol As C1.Win.C1TrueDBGrid.C1DisplayColumn
        Try
            With grid
                ' By default all cell styles are cleared before the locks are set.
                If clearCellStyle Then .ClearCellStyle(C1.Win.C1TrueDBGrid.CellStyleFlag.AllCells) 'Grid komplett rücksetzen
                For Each cCol In .Splits(0).DisplayColumns
                    Select Case cCol.DataColumn.DataField
                        ' ID and Formelname are always read-only; Macro is read-only only in the
                        ' macro name grid and elsewhere follows stateVarEdit.
                        Case "ID", "Formelname"
                            cCol.Locked = True
                        Case "Macro"
                            If grid.DataMember = dsConvertMacroNameTabName Then
                                cCol.Locked = True
                            Else
                                cCol.Locked = Not stateVarEdit
                            End If
                        Case Else
                            cCol.Locked = Not stateVarEdit
                            ' AutoSize applies only to the columns in this branch; ID, Formelname
                            ' and Macro keep their widths.
                            If setAutoSize Then cCol.AutoSize()
                    End Select
                Next
            End With
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' For the three linked grids, only the chosen one is highlighted and gets txtEditor. The
    ''' formula and macro grids get the editor without any highlight change, and an unknown table
    ''' clears aktEditGrid.
    ''' </summary>
    Private Sub gridShowSelect(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, Optional ByVal setFocus As Boolean = False)
        Try
            Select Case grid.DataMember
                Case dsConvertProfilTabName
                    Grid_SetSelected(gridProfile, colorSchemaData, True)
                    Grid_SetSelected(gridAVBearb, colorSchemaData, False)
                    Grid_SetSelected(gridConvertData, colorSchemaData, False)
                    Grid_SetInternalEditor(gridProfile, txtEditor, Nothing)
                    aktEditGrid = grid.DataMember
                Case dsConvertAVBearbTabName
                    Grid_SetSelected(gridProfile, colorSchemaData, False)
                    Grid_SetSelected(gridAVBearb, colorSchemaData, True)
                    Grid_SetSelected(gridConvertData, colorSchemaData, False)
                    Grid_SetInternalEditor(gridAVBearb, txtEditor, Nothing)
                    aktEditGrid = grid.DataMember
                Case dsConvertDataTabName
                    Grid_SetSelected(gridProfile, colorSchemaData, False)
                    Grid_SetSelected(gridAVBearb, colorSchemaData, False)
                    Grid_SetSelected(gridConvertData, colorSchemaData, True)
                    Grid_SetInternalEditor(gridConvertData, txtEditor, Nothing)
                    aktEditGrid = grid.DataMember
                Case dsConvertFormelTabName, dsConvertMacroNameTabName
                    aktEditGrid = grid.DataMember
                    Grid_SetInternalEditor(grid, txtEditor, Nothing)
                Case Else
                    aktEditGrid = ""
            End Select
            If setFocus Then grid.Focus()
        Catch ex As Exception
        End Try
    End Sub


    '***********************************************************************************************************************
    Public Sub gridReload(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        ' Reloads only the profile, AV and conversion tables from their adapters; formula and
        ' macro grids are left as they are.
        Try
            'Muss das Grid refreshed werden ?
            Select Case grid.DataMember
                Case dsConvertProfilTabName, dsConvertAVBearbTabName, dsConvertDataTabName
                    ' If the table is not in dsConvertData, Clear throws and the Fill is skipped
                    ' silently.
                    Try 'Wenn Fehler dann hat dsConvertData Tab keine Tabelle oder OK
                        dsConvertData.Tables(grid.DataMember).Clear()
                        Select Case grid.DataMember
                            Case dsConvertProfilTabName
                                adapProfilData.Fill(dsConvertData, grid.DataMember)
                            Case dsConvertAVBearbTabName
                                adapAVBearbData.Fill(dsConvertData, grid.DataMember)
                            Case dsConvertDataTabName
                                adapConvertData.Fill(dsConvertData, grid.DataMember)
                        End Select
                    Catch ex As Exception
                    End Try
                Case Else 'Grid wird nur initial gefüllt
            End Select
        Catch ex As Exception
        End Try
    End Sub
End Class
