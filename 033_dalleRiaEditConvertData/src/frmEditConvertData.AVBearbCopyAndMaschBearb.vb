' Copies, inserts and deletes rows of the Konvert table for the current profile/colour and
' AVBearb, using the three grids gridProfile, gridAVBearb and gridConvertData. Dialog handlers
' gather input through a MyDataInputBox or a yes/no question and pass it to worker routines. The
' workers either add rows to the shared dsConvertData table and write them through
' updateDBFromGrid or adapConvertData, or read matching rows into the scratch table
' dsConvertTempTab and re-insert each one with one key column replaced through an
' OleDbCommandBuilder insert command. The workers read the source of a copy from the current rows
' of gridProfile and gridAVBearb, so those grids must still point at the source while the workers
' run. Reloading, reselection and the status line through infoText and setInfoText come
' afterwards. Each routine catches its own errors and shows them via cBase.msgBoxComm with its own
' tag.
Imports System.Data.OleDb

Partial Friend Class frmEditConvertData
    Inherits System.Windows.Forms.Form

    '##### Fields ##############################################################################################################################

    '##### Methods #############################################################################################################################

    Private Sub copy_AVBearb(ByVal txtAVBearbNr As String)
        ' Duplicates every Konvert row of the current profile/colour and current AVBearb under the
        ' new number txtAVBearbNr. The matching rows are read into the scratch table and each is
        ' re-inserted with only AVBearbNr replaced; then the AVBearb grid is reloaded with the new
        ' number selected. An empty number does nothing.
        Dim cmdSelect As String
        Try

            If txtAVBearbNr.Length > 0 Then

                'grid contains selected values
                If gridGetSelectionFromDisplayedLists(gridAVBearb, txtAVBearbNr, "", "", True) Then
                    ' When the lookup reports the new number as already present in the AVBearb
                    ' list, nothing is copied.
                    Exit Sub
                End If

                Dim adapConvert As OleDbDataAdapter
                ' This parameterless builder is replaced further down by one bound to the adapter;
                ' only the bound builder can generate the insert command.
                Dim cbConvert As New OleDbCommandBuilder()
                cmdSelect = "SELECT * FROM Konvert WHERE "
                Dim selectWhere As String
                Dim selectValues As New List(Of String)
                With gridProfile
                    ' An empty colour cell selects rows whose Farbe is either an empty string or
                    ' NULL, so the query then has two parameters instead of three; e.g. profile
                    ' "P1" with no colour and AVBearb "A7" gives the values {"P1","A7"}.
                    If gridProfile.Item(gridProfile.Row, "Farbe").ToString.Length = 0 Then
                        selectWhere = "ProfilName=? AND (Farbe='' OR Farbe Is Null) AND AVBearbNr=?;"
                        selectValues.Add(gridProfile.Item(.Row, "ProfilName").ToString)
                    Else
                        selectWhere = "ProfilName=? AND Farbe=? AND AVBearbNr=?;"
                        selectValues.Add(gridProfile.Item(.Row, "ProfilName").ToString)
                        selectValues.Add(gridProfile.Item(.Row, "Farbe").ToString)
                    End If
                    selectValues.Add(gridAVBearb.Item(gridAVBearb.Row, "AVBearbNr").ToString)
                End With

                adapConvert = New OleDbDataAdapter(cmdSelect & selectWhere, aktConn)
                ' The adapter gets a fresh select command so parameters can be added to it; OleDb
                ' binds the ? markers by position, so selectValues must follow the order of the
                ' markers in selectWhere.
                adapConvert.SelectCommand = New OleDbCommand(cmdSelect & selectWhere, aktConn)
                For Each selectValue As String In selectValues
                    adapConvert.SelectCommand.Parameters.AddWithValue("?", selectValue)
                Next
                cbConvert = New OleDbCommandBuilder(adapConvert)
                ' The builder derives the INSERT from the select's table and columns; it is
                ' fetched once and reused for every copied row.
                adapConvert.InsertCommand = cbConvert.GetInsertCommand()

                Try
                    ' Drops the scratch table left by an earlier copy so that Fill creates it anew
                    ' with this query's columns and rows; the exception raised when the table does
                    ' not exist yet is ignored.
                    dsConvertData.Tables.Remove(dsConvertTempTab)
                Catch ex As Exception
                End Try

                ' Fill creates dsConvertTempTab with every source row; with zero rows nothing is
                ' inserted, but the grid is still reloaded and the message is shown.
                adapConvert.Fill(dsConvertData, dsConvertTempTab)
                Dim cmdC As OleDbCommand = adapConvert.InsertCommand

                For Each rowConvert As DataRow In dsConvertData.Tables(dsConvertTempTab).Rows
                    ' Parameters are rebuilt for each row because the same command object is
                    ' reused and its Char sizes follow the current row's values.
                    cmdC.Parameters.Clear()

                    'copy current row to convert
                    For Each column As System.Data.DataColumn In dsConvertData.Tables(dsConvertTempTab).Columns

                        Dim fieldName As String = column.ColumnName
                        ' typ is the runtime type of the stored value, not the column's declared
                        ' type, so a NULL field reports DBNull and is sent as a Char parameter.
                        Dim typ As Type = rowConvert(fieldName).GetType
                        Dim par As OleDbParameter

                        ' Only AVBearbNr is changed: the new number is written into the scratch
                        ' row and then passed to the parameter below, while every other field
                        ' keeps its source value.
                        If fieldName = "AVBearbNr" Then
                            par = cmdC.Parameters.Add(fieldName, OleDbType.Char)
                            rowConvert(fieldName) = txtAVBearbNr
                        Else

                            If typ Is GetType(Boolean) Then
                                par = cmdC.Parameters.Add(fieldName, OleDbType.Boolean)
                            Else
                                ' Non-Boolean values go as Char sized by their text form, e.g. a
                                ' value "12.5" gets size 4 and a NULL gets size 0.
                                par = cmdC.Parameters.Add(fieldName, OleDbType.Char, rowConvert(fieldName).ToString().Length)
                            End If
                        End If

                        'put value to parameter
                        If rowConvert(fieldName) Is Nothing Then
                            par.Value = DBNull.Value
                        Else
                            par.Value = rowConvert(fieldName)
                        End If
                    Next

                    'write data
                    cmdC.ExecuteNonQuery()
                Next

                cmdC = Nothing

                'reload tab
                reloadAVBearbTab()
                ' The old selection is cleared so that it does not stay next to the new entry that
                ' gridSetSelection marks.
                gridAVBearb.SelectedRows.Clear()

                adapConvert.Dispose()
                gridSetSelection(gridAVBearb, txtAVBearbNr, "", "")

                ' The status line reads as the AVBearb label, the new number and then the insert
                ' hint, e.g. "<label> A8 <hint>".
                infoText = getResText(LOCAL_TEXTID.TXT_AVBAB, Nothing)
                infoText += " " & txtAVBearbNr & " "
                infoText += getResText(LOCAL_TEXTID.HINT_INSERT, Nothing)
                setInfoText()

            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:202>")
        End Try
    End Sub

    ''' <summary>
    ''' Copies AVBearb entries into the target profile txtProfil/txtFarbe: every selected AVBearb
    ''' row when there is a selection, otherwise only the current row. Each entry goes through
    ''' cpy_To_Profil; afterwards the profile grid is reloaded and the target is selected.
    ''' </summary>
    Private Sub copy_AVBearbToProfil(ByVal txtProfil As String, ByVal txtFarbe As String)
        Try
            If txtProfil.Length > 0 Then
                With gridAVBearb
                    Dim cnt As Integer
                    Dim codeEmptyColor As String = ""
                    If txtFarbe.Length = 0 Then
                        ' For a target without colour the empty-colour code is looked up once and
                        ' passed to each copy; cpy_To_Profil stores Farbe as NULL when this code
                        ' is Nothing.
                        codeEmptyColor = gridGetEmptyColorCode(txtProfil)
                    End If
                    If .SelectedRows.Count > 0 Then

                        For cnt = 0 To .SelectedRows.Count - 1

                            ' No rows are removed from gridAVBearb here, so walking the selection
                            ' from the first entry upward does not shift the remaining entries.
                            cpy_To_Profil(gridAVBearb.Item(.SelectedRows(cnt), "AVBearbNr"), txtProfil, txtFarbe, codeEmptyColor)

                        Next

                        ' The selection is cleared only after the loop, because the loop reads it.
                        .SelectedRows.Clear()

                    Else

                        cpy_To_Profil(gridAVBearb.Item(.Row, "AVBearbNr"), txtProfil, txtFarbe, codeEmptyColor)

                    End If

                End With

                ' The reload runs only after all copies, because cpy_To_Profil reads its source
                ' from the current gridProfile row and the reselection moves that row to the
                ' target.
                reloadProfilTab()
                gridSetSelection(gridProfile, txtProfil, txtFarbe, "")

                ' Unlike copy_AVBearb, the message names no number, since several entries may have
                ' been copied.
                infoText = getResText(LOCAL_TEXTID.TXT_AVBAB, Nothing)
                infoText += " "
                infoText += getResText(LOCAL_TEXTID.HINT_INSERT, Nothing)
                setInfoText()

            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:202-2>")
        End Try
    End Sub

    ''' <summary>
    ''' Works like copy_AVBearbToProfil but always copies only the current AVBearb row; any
    ''' multi-row selection is ignored and left in place.
    ''' </summary>
    Private Sub copy_AVBearbToProfils(ByVal txtProfil As String, ByVal txtFarbe As String)
        Try

            If txtProfil.Length > 0 Then

                Dim codeEmptyColor As String = ""
                If txtFarbe.Length = 0 Then
                    codeEmptyColor = gridGetEmptyColorCode(txtProfil)
                End If
                cpy_To_Profil(gridAVBearb.Item(gridAVBearb.Row, "AVBearbNr"), txtProfil, txtFarbe, codeEmptyColor)

                reloadProfilTab()
                gridSetSelection(gridProfile, txtProfil, txtFarbe, "")

                infoText = getResText(LOCAL_TEXTID.TXT_AVBAB, Nothing)
                infoText += " "
                infoText += getResText(LOCAL_TEXTID.HINT_INSERT, Nothing)
                setInfoText()

            End If
        Catch ex As Exception
            ' Shares the "202-2" tag with copy_AVBearbToProfil, so the message alone does not tell
            ' the two apart.
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:202-2>")
        End Try
    End Sub

    ''' <summary>
    ''' Copies every Konvert row of the current gridProfile row with AVBearb number txtAVBearb to
    ''' profile txtProfil and colour txtFarbe, replacing any existing entry. The source profile is
    ''' whatever row gridProfile points at when this runs. An empty txtAVBearb does nothing.
    ''' </summary>
    Private Sub cpy_To_Profil(ByVal txtAVBearb As String, ByVal txtProfil As String, ByVal txtFarbe As String, Optional ByVal codeEmptyColor As String = "")
        Dim cmdSelect As String
        Try
            Dim adapConvert As OleDbDataAdapter
            Dim cbConvert As New OleDbCommandBuilder()

            If txtAVBearb.Length > 0 Then
                'remove from selection
                If gridGetSelectionFromDatabase(txtProfil, txtFarbe, txtAVBearb) Then
                    ' If the target already holds this AVBearb in the database, its rows are
                    ' deleted first, so the copy replaces them instead of duplicating them.
                    delete_AVBearb(txtProfil, txtFarbe, txtAVBearb)
                End If

                cmdSelect = "SELECT * FROM Konvert WHERE "
                Dim selectWhere As String
                Dim selectValues As New List(Of String)
                With gridProfile
                    ' Uses the same source filter as copy_AVBearb, except that the AVBearb number
                    ' comes from the argument instead of the grid.
                    If gridProfile.Item(gridProfile.Row, "Farbe").ToString.Length = 0 Then
                        selectWhere = "ProfilName=? AND (Farbe='' OR Farbe Is Null) AND AVBearbNr=?;"
                        selectValues.Add(gridProfile.Item(.Row, "ProfilName").ToString)
                    Else
                        selectWhere = "ProfilName=? AND Farbe=? AND AVBearbNr=?;"
                        selectValues.Add(gridProfile.Item(.Row, "ProfilName").ToString)
                        selectValues.Add(gridProfile.Item(.Row, "Farbe").ToString)
                    End If
                    selectValues.Add(txtAVBearb)
                End With

                adapConvert = New OleDbDataAdapter(cmdSelect & selectWhere, aktConn)
                adapConvert.SelectCommand = New OleDbCommand(cmdSelect & selectWhere, aktConn)
                For Each selectValue As String In selectValues
                    adapConvert.SelectCommand.Parameters.AddWithValue("?", selectValue)
                Next
                cbConvert = New OleDbCommandBuilder(adapConvert)
                adapConvert.InsertCommand = cbConvert.GetInsertCommand()

                Try
                    ' As in copy_AVBearb, the exception for a missing scratch table is ignored.
                    dsConvertData.Tables.Remove(dsConvertTempTab)
                Catch ex As Exception
                End Try

                adapConvert.Fill(dsConvertData, dsConvertTempTab)
                Dim cmdC As OleDbCommand = adapConvert.InsertCommand

                For Each rowConvert As DataRow In dsConvertData.Tables(dsConvertTempTab).Rows
                    cmdC.Parameters.Clear()

                    'copy current row to convert
                    For Each column As System.Data.DataColumn In dsConvertData.Tables(dsConvertTempTab).Columns

                        Dim fieldName As String = column.ColumnName
                        Dim typ As Type = rowConvert(fieldName).GetType
                        Dim par As OleDbParameter

                        If fieldName = "ProfilName" Then

                            ' The target ProfilName is written into the scratch row and sent as a
                            ' Char parameter.
                            par = cmdC.Parameters.Add(fieldName, OleDbType.Char)
                            rowConvert(fieldName) = txtProfil

                        ElseIf fieldName = "Farbe" Then

                            par = cmdC.Parameters.Add(fieldName, OleDbType.Char)
                            rowConvert(fieldName) = txtFarbe

                            ' codeEmptyColor is "" by default and for any coloured target, so
                            ' txtFarbe is sent as text. Only when the caller passes Nothing (the
                            ' empty-colour lookup returned Nothing) is Farbe sent as DBNull. For
                            ' example, txtFarbe "" with the code Nothing gives NULL, while
                            ' txtFarbe "W1" gives "W1".
                            If codeEmptyColor Is Nothing Then
                                typ = GetType(DBNull)
                            Else
                                typ = rowConvert(fieldName).GetType
                            End If

                        Else

                            ' Other columns keep their source value and are typed by their runtime
                            ' type; a NULL value has the type DBNull, falls to the Char branch and
                            ' is sent as DBNull below.
                            If typ Is GetType(Boolean) Then
                                par = cmdC.Parameters.Add(fieldName, OleDbType.Boolean)
                            ElseIf typ Is GetType(Integer) Then
                                ' Integer columns keep their source value; only the ID column is
                                ' set to -1.
                                par = cmdC.Parameters.Add(fieldName, OleDbType.Integer, rowConvert(fieldName).ToString().Length)
                                'default value '-1' for this column
                                If fieldName = "ID" Then
                                    rowConvert(fieldName) = -1
                                End If

                            Else
                                par = cmdC.Parameters.Add(fieldName, OleDbType.Char, rowConvert(fieldName).ToString().Length)
                            End If

                        End If

                        If fieldName = "ID" Then
                            '0120: autoincrement - not need to change value
                        Else
                            'put value to parameter
                            If typ Is GetType(DBNull) Then
                                ' This branch catches every field that was NULL in the source, and
                                ' Farbe under the rule above.
                                par.Value = DBNull.Value
                            Else
                                par.Value = rowConvert(fieldName)
                            End If
                        End If
                    Next

                    'write data
                    cmdC.ExecuteNonQuery()
                Next

                cmdC = Nothing
            End If

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:202-4>")
        End Try
    End Sub

    ''' <summary>
    ''' Asks a yes/no question, then deletes the current Konvert row, or every selected row, from
    ''' the grid and the database. An empty ID cell, or a negative ID, leaves everything untouched
    ''' without asking.
    ''' </summary>
    Private Sub deleteSelectMaschBearb()
        Dim sconfirm As String

        Try
            ' sconfirm starts as the plain label; with more than one selected row, the label is
            ' all the question shows.
            sconfirm = getResText(LOCAL_TEXTID.TXT_QUAMEVEX, Nothing)
            'grid is empty
            If gridConvertData.Item(gridConvertData.Row, "ID").ToString.Length > 0 Then
                ' A negative ID marks a row added with ID -1 that has not yet received its
                ' database number, so the table holds nothing to delete.
                If System.Convert.ToInt32(gridConvertData.Item(gridConvertData.Row, "ID")) < 0 Then
                    'record not inserted overwrite again
                Else
                    'only one element is selected
                    If gridConvertData.SelectedRows.Count <= 1 Then
                        ' With zero or one selected row the question names the current row, e.g.
                        ' "<label>: 120 / ID:45".
                        sconfirm = getResText(LOCAL_TEXTID.TXT_QUAMEVEX, ":")
                        sconfirm += " " & gridConvertData.Item(gridConvertData.Row, "BearbNr").ToString
                        sconfirm += " / ID:" & gridConvertData.Item(gridConvertData.Row, "ID").ToString
                    End If
                    ' The %s placeholder in the question text receives sconfirm.
                    Dim answer As DialogResult = valroLix.modABTools.questionAndAnswer(cBase, getResText(LOCAL_TEXTID.QUEST_DEL, Nothing).Replace("%s", sconfirm), Nothing, Me.Text, Nothing, Nothing)
                    If answer = Windows.Forms.DialogResult.Yes Then

                        Dim cnt As Integer
                        ' The ID is appended to this statement as literal text for each row.
                        Dim cmdDel As String = "DELETE * FROM Konvert WHERE ID="
                        With gridConvertData
                            If .SelectedRows.Count > 0 Then

                                'from last to first
                                infoText = .SelectedRows.Count & " "
                                ' Going from the last selected entry to the first keeps the
                                ' positions of the rows still to be handled unchanged while
                                ' earlier ones are removed, provided the selection lists rows in
                                ' ascending order.
                                For cnt = .SelectedRows.Count - 1 To 0 Step -1

                                    ' Setting Bookmark makes the selected row current, so
                                    ' Item(.Row, ...) and Delete act on it.
                                    .Bookmark = .SelectedRows(cnt)

                                    ' The delete text carries the current row's ID, so Update must
                                    ' run before the next pass overwrites the text; otherwise
                                    ' several deleted rows would all be sent with the last ID.
                                    adapConvertData.DeleteCommand.CommandText = cmdDel & gridConvertData.Item(gridConvertData.Row, "ID").ToString & ";"
                                    .Delete()
                                    ' UpdateData pushes the grid's deletion into the bound table,
                                    ' and adapConvertData.Update then writes it.
                                    .UpdateData()
                                    adapConvertData.Update(dsConvertData.Tables(dsConvertDataTabName))
                                Next
                                ' For example, three selected rows give "3 <label> <deleted hint>"
                                ' once HINT_DELETED is appended.
                                infoText += getResText(LOCAL_TEXTID.TXT_QUAMEVEX, Nothing)

                                'geÃ¤ndert am 01.02.2016
                                'nach dem LÃ¶schen vom Gridinhalt muss man auch die selektion lÃ¶schen
                                'sont kann man auch Modifikationen an dem gesamten gridinhalt mit dem gleichen Wert
                                '(aus gelÃ¶schtem inhalt) vornehmen
                                'und dies fÃ¼hrt zÃ¶r exception
                                .SelectedRows.Clear()

                            Else
                                infoText = getResText(LOCAL_TEXTID.TXT_QUAMEVEX, Nothing)
                                infoText += " " & gridConvertData.Item(gridConvertData.Row, "BearbNr").ToString & " "

                                ' In the single-row path, only one deletion is pending; the Update
                                ' after the If writes it.
                                adapConvertData.DeleteCommand.CommandText = cmdDel & gridConvertData.Item(gridConvertData.Row, "ID").ToString & ";"
                                .Delete()
                                .UpdateData()

                            End If

                            ' This writes any remaining grid deletions to the database. Selected
                            ' rows were already written one by one inside the loop.
                            adapConvertData.Update(dsConvertData.Tables(dsConvertDataTabName))

                            infoText += getResText(LOCAL_TEXTID.HINT_DELETED, Nothing)
                            setInfoText()
                        End With
                    Else
                        'no reaction
                    End If
                End If
            End If

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:303>")
        End Try


    End Sub

    ''' <summary>
    ''' Opens an input dialog for a new machine operation under the current profile and AVBearb and
    ''' inserts it. Nothing happens unless both grids have rows, edit mode is on and the profile
    ''' grid is visible.
    ''' </summary>
    Private Sub addNewMaschBearb()
        Try
            If gridProfile.RowCount > 0 Then

                If gridAVBearb.RowCount > 0 Then    '0111:

                    If mnuEditOnOff.Checked AndAlso gridProfile.Visible Then

                        Using editEntryBox As valroLix.MyDataInputBox = New valroLix.MyDataInputBox

                            Dim label() As String = {"", "", "", ""}

                            '0111:
                            label(0) = gridConvertData.Splits(0).DisplayColumns("Bezeichnung").Name & ": "
                            ' The labels use the grid's display column names, so the dialog fields
                            ' carry the same captions as the grid.
                            label(1) = gridConvertData.Splits(0).DisplayColumns("BearbNr").Name & ": "
                            label(2) = gridConvertData.Splits(0).DisplayColumns("XOffset").Name & ": "
                            Try
                                ' A grid without a Macro column throws here and the fourth label
                                ' stays empty; insert_MaschBearb likewise swallows the error when
                                ' it cannot set Macro.
                                label(3) = gridConvertData.Splits(0).DisplayColumns("Macro").Name & ": "
                            Catch ex As Exception
                                label(3) = ""
                            End Try

                            '0111:
                            With editEntryBox
                                ' No preset values are passed, so all four fields start empty.
                                preSetMyInputBox(editEntryBox, getResText(LOCAL_TEXTID.LBL_NEWBAB, Nothing), label, Nothing, False)

                                .ShowDialog()

                                ' cmbLabel0 to cmbLabel3 map, in order, to Bezeichnung, BearbNr,
                                ' XOffset and Macro.
                                If .DialogResult = Windows.Forms.DialogResult.OK Then
                                    'with values from dialog
                                    insert_MaschBearb(.cmbLabel0.Text, .cmbLabel1.Text, .cmbLabel2.Text, .cmbLabel3.Text)
                                End If
                            End With
                        End Using
                    End If
                End If
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:304>")
        End Try

    End Sub

    ''' <summary>
    ''' Copies machine operations within the current profile and AVBearb. With no selection it asks
    ''' for a new BearbNr and XOffset for a copy of the current row; with a selection it asks once
    ''' and then duplicates all selected rows. The current row must have a non-empty BearbNr.
    ''' </summary>
    Private Sub copySelectMaschBearb()
        Try
            If gridConvertData.Item(gridConvertData.Row, "BearbNr").ToString.Length > 0 Then

                'einzelne Maschinenbearbeitung aus Grid kopieren
                If gridConvertData.SelectedRows.Count = 0 Then
                    'ask for new values (at one row only) - Muss immer gefragt werden, sonst kann keine neue Kombination von Werten eingetragen werden
                    Using copyEntryBox As valroLix.MyDataInputBox = New valroLix.MyDataInputBox

                        Dim label() As String = {"", ""}
                        Dim values() As String = {"", ""}

                        label(0) = gridConvertData.Splits(0).DisplayColumns("BearbNr").Name & ": "
                        label(1) = gridConvertData.Splits(0).DisplayColumns("XOffset").Name & ": "

                        ' The dialog is prefilled with the current row's values, so only the parts
                        ' to change need editing.
                        values(0) = gridConvertData.Item(gridConvertData.Row, "BearbNr").ToString
                        values(1) = gridConvertData.Item(gridConvertData.Row, "XOffset").ToString

                        With copyEntryBox
                            preSetMyInputBox(copyEntryBox, getResText(LOCAL_TEXTID.LBL_CPYBAB, Nothing).Replace("%s", gridConvertData.Item(gridConvertData.Row, "BearbNr").ToString), label, values, False)

                            .ShowDialog()

                            If .DialogResult = Windows.Forms.DialogResult.OK Then
                                'copy multiple selected rows
                                If gridConvertData.SelectedRows.Count > 0 Then
                                    ' The selection is checked again after the modal dialog; if
                                    ' rows are selected by then, they are copied unchanged and the
                                    ' dialog values are not used.
                                    copy_MaschBearb()
                                Else
                                    'with values from dialog
                                    copy_MaschBearb(.cmbLabel0.Text, .cmbLabel1.Text)
                                End If
                            End If
                        End With
                    End Using


                Else
                    'ask for copy the selection
                    Dim answer As DialogResult = valroLix.modABTools.questionAndAnswer(cBase, getResText(LOCAL_TEXTID.LBL_DBLBAB, Nothing).Replace("%s", gridConvertData.SelectedRows.Count.ToString), Nothing, Me.Text, Nothing, Nothing)

                    ' The question shows the number of selected rows in place of %s.
                    If answer = Windows.Forms.DialogResult.Yes Then
                        copy_MaschBearb()
                    End If
                End If



            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:302>")
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a target AVBearb number and copies the current machine operation, or all selected
    ''' ones, under it via copy_MaschBearbToAVBearb.
    ''' </summary>
    Private Sub copyMaschBearbToAVBearb()
        Try

            If gridConvertData.Item(gridConvertData.Row, "BearbNr").ToString.Length > 0 Then
                Using copyEntryBox As valroLix.MyDataInputBox = New valroLix.MyDataInputBox

                    Dim label() As String = {""}
                    Dim values() As String = {""}

                    label(0) = gridAVBearb.Splits(0).DisplayColumns("AVBearbNr").Name & ": "

                    With copyEntryBox
                        ' With no selection the caption names the current BearbNr; with a
                        ' selection the placeholder is emptied and a single empty preset value is
                        ' passed.
                        If gridConvertData.SelectedRows.Count = 0 Then
                            preSetMyInputBox(copyEntryBox, getResText(LOCAL_TEXTID.LBL_CPYBAB, Nothing).Replace("%s", gridConvertData.Item(gridConvertData.Row, "BearbNr").ToString), label, Nothing, False)
                        Else
                            preSetMyInputBox(copyEntryBox, getResText(LOCAL_TEXTID.LBL_CPYBAB, Nothing).Replace("%s", "").ToString, label, values, False)
                        End If

                        .ShowDialog()

                        If .DialogResult = Windows.Forms.DialogResult.OK Then
                            'with value(s) from dialog
                            copy_MaschBearbToAVBearb(.cmbLabel0.Text)
                        End If
                    End With
                End Using


            End If

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:302-2>")
        End Try
    End Sub

    ''' <summary>
    ''' Adds one new Konvert row built from the dialog values under the current profile, colour and
    ''' AVBearb, and writes it at once; an empty BearbNr does nothing.
    ''' </summary>
    Private Sub insert_MaschBearb(ByVal txtBezeichnung As String, ByVal txtBearbNr As String, ByVal txtXOffset As String, ByVal txtMacro As String)
        Try
            If txtBearbNr.Length > 0 Then
                Dim row As DataRow = dsConvertData.Tables(dsConvertDataTabName).NewRow()

                ' The new row belongs to whatever rows gridProfile and gridAVBearb point at when
                ' this runs.
                row.Item("ProfilName") = gridProfile.Item(gridProfile.Row, "ProfilName").ToString
                row.Item("Farbe") = gridProfile.Item(gridProfile.Row, "Farbe").ToString
                row.Item("AVBearbNr") = gridAVBearb.Item(gridAVBearb.Row, "AVBearbNr").ToString

                '0111:
                row.Item("Bezeichnung") = txtBezeichnung
                row.Item("BearbNr") = txtBearbNr

                If txtXOffset.Length > 0 Then
                    ' A given XOffset passes through checkValueText; an empty one becomes the text
                    ' "XPos".
                    row.Item("XOffset") = checkValueText(txtXOffset)
                    '0110:
                Else
                    row.Item("XOffset") = "XPos"
                End If

                ' WerkzNr always starts at 0 for a new entry.
                row.Item("WerkzNr") = 0

                If txtMacro.Length > 0 Then
                    Try
                        ' A macro is stored in upper case and forces BearbNr to "0", e.g. "abc"
                        ' gives Macro "ABC" and BearbNr "0". If the table has no Macro column, the
                        ' assignment throws before BearbNr is changed, and the error is swallowed.
                        row.Item("Macro") = txtMacro.ToUpper()
                        row.Item("BearbNr") = "0"      'wenn es einem Macro ist
                    Catch ex As Exception
                    End Try
                End If

                ' New entries are active and carry ID -1 until the database assigns one.
                row.Item("Aktiv") = True
                row.Item("ID") = -1
                dsConvertData.Tables(dsConvertDataTabName).Rows.Add(row)


                'write to database
                updateDBFromGrid(-1)

                ' Rebind refreshes the grid after updateDBFromGrid has written the row.
                gridConvertData.Rebind(True)

                infoText = getResText(LOCAL_TEXTID.TXT_QUAMEVEX, Nothing)
                ' The message shows the BearbNr as typed, not the "0" stored for a macro.
                infoText += " " & txtBearbNr & " "
                infoText += getResText(LOCAL_TEXTID.HINT_INSERT, Nothing)
                setInfoText()
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:304>")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a copy of the current gridConvertData row with a new BearbNr and a checked XOffset.
    ''' Every other column is copied as text, and ID is set to -1 for the database to replace. An
    ''' empty BearbNr does nothing.
    ''' </summary>
    Private Sub copy_MaschBearb(ByVal txtBearbNr As String, ByVal txtXOffset As String)
        Try
            If txtBearbNr.Length > 0 Then

                With gridConvertData
                    Dim row As DataRow = dsConvertData.Tables(dsConvertDataTabName).NewRow()

                    For Each column As System.Data.DataColumn In dsConvertData.Tables(dsConvertDataTabName).Columns

                        Dim fieldName As String = column.ColumnName

                        ' The data table's columns drive the copy, and each value is read from the
                        ' grid's current row by column name, so every table column must also exist
                        ' in the grid.
                        If fieldName = "BearbNr" Then
                            '0111:
                            row(fieldName) = txtBearbNr
                        ElseIf fieldName = "XOffset" Then
                            '0110:
                            row(fieldName) = checkValueText(txtXOffset)

                        ElseIf fieldName = "ID" Then
                            'new value for autoincrement
                            row(fieldName) = -1
                        Else
                            'copy from selected row of grid
                            row(fieldName) = gridConvertData.Item(gridConvertData.Row, fieldName).ToString
                        End If

                    Next

                    ' The row must be in the bound table before updateDBFromGrid writes to the
                    ' database.
                    dsConvertData.Tables(dsConvertDataTabName).Rows.Add(row)

                End With


                'write to database
                updateDBFromGrid(-1)

                gridConvertData.Rebind(True)

                infoText = getResText(LOCAL_TEXTID.TXT_QUAMEVEX, Nothing)
                infoText += " " & txtBearbNr & " "
                infoText += getResText(LOCAL_TEXTID.HINT_INSERT, Nothing)
                setInfoText()
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:303>")
        End Try
    End Sub

    ''' <summary>
    ''' Duplicates each selected gridConvertData row, writing after each one, then reloads the whole
    ''' table from the database. Every Boolean column becomes True and ID becomes -1. With no
    ''' selection nothing is copied, but the table is still reloaded.
    ''' </summary>
    Private Sub copy_MaschBearb()
        Try

            With gridConvertData
                Dim cntAktRow As Integer       'zaehler fuer Profile Grid
                Dim fieldName As String        'Feldexpr.

                If .SelectedRows.Count > 0 Then
                    For cntAktRow = 0 To .SelectedRows.Count - 1

                        ' Setting Bookmark makes the selected row current, so Item(.Row, ...)
                        ' reads from it.
                        .Bookmark = .SelectedRows(cntAktRow)      'naechste Zeile

                        Dim row As DataRow = dsConvertData.Tables(dsConvertDataTabName).NewRow()

                        For Each column As System.Data.DataColumn In dsConvertData.Tables(dsConvertDataTabName).Columns

                            fieldName = column.ColumnName

                            ' The test uses the runtime type of the grid value, so Boolean columns
                            ' are set to True whatever the source held; a copied inactive row, for
                            ' example, comes back active.
                            If gridConvertData.Item(gridConvertData.Row, fieldName).GetType = GetType(Boolean) Then
                                row(fieldName) = True
                            ElseIf fieldName.ToUpper = "ID" Then
                                ' The ID check ignores case.
                                row(fieldName) = -1
                            Else
                                row(fieldName) = gridConvertData.Item(gridConvertData.Row, fieldName).ToString
                            End If

                        Next

                        ' Each copy is written right after it is added, so an error stops the loop
                        ' with the earlier copies already saved.
                        dsConvertData.Tables(dsConvertDataTabName).Rows.Add(row)

                        'write to database
                        adapConvertData.Update(dsConvertData.Tables(dsConvertDataTabName))

                    Next

                    '0100:
                    .SelectedRows.Clear()
                End If
            End With

            'reload from database
            dsConvertData.Tables(dsConvertDataTabName).Clear()
            ' Clearing and refilling replaces the -1 IDs of the new rows with the numbers the
            ' database gave them.
            adapConvertData.Fill(dsConvertData.Tables(dsConvertDataTabName))

            ' The message names no number, since several rows may have been copied.
            infoText = getResText(LOCAL_TEXTID.TXT_QUAMEVEX, Nothing)
            infoText += " "
            infoText += getResText(LOCAL_TEXTID.HINT_INSERT, Nothing)
            setInfoText()

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:303-1>")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the current machine operation, or each selected one, to AVBearb number txtAVBearbNr
    ''' through cpy_To_AVBearb, then reloads the AVBearb grid with the target selected. An empty
    ''' number, or one already listed in the AVBearb grid, stops it.
    ''' </summary>
    Private Sub copy_MaschBearbToAVBearb(ByVal txtAVBearbNr As String)
        Try
            If txtAVBearbNr.Length > 0 Then

                'grid contains selected values
                If gridGetSelectionFromDisplayedLists(gridAVBearb, txtAVBearbNr, "", "", True) Then
                    Exit Sub
                End If

                With gridConvertData

                    If .SelectedRows.Count > 0 Then

                        'Mehrere AVBearbungen kopieren
                        Dim cntAktRow As Integer
                        For cntAktRow = .SelectedRows.Count - 1 To 0 Step -1
                            ' Each selected row is made current in turn because cpy_To_AVBearb
                            ' reads the current row; the loop runs from the last selected entry to
                            ' the first.
                            .Bookmark = .SelectedRows(cntAktRow)
                            cpy_To_AVBearb(txtAVBearbNr)
                        Next

                        'Selektion zurücksetzen
                        .SelectedRows.Clear()

                    Else

                        'Einzelne AVBearbung kopieren
                        cpy_To_AVBearb(txtAVBearbNr)

                    End If

                End With

                'reload tab
                reloadAVBearbTab()
                ' After the reload, the target number is selected in gridAVBearb.
                gridSetSelection(gridAVBearb, txtAVBearbNr, "", "")

            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:303-2>")
        End Try
    End Sub

End Class
