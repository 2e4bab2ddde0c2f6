' Copies and deletes conversion profiles and adds, renames, deletes and copies the AVBearb entries
' under them, all as rows of the Konvert table keyed by ProfilName, Farbe and AVBearbNr.
' Menu-level routines open a MyDataInputBox, and on OK they pass the entered values to a worker
' routine that changes Konvert and then reloads the affected grid. The workers share state:
' dsConvertData and its temp table dsConvertTempTab (used by both copy_Profil and rename_AVBearb),
' and adapConvertData.DeleteCommand, whose CommandText each delete routine overwrites before
' running it. An empty colour is matched as both '' and Null in every Konvert query here. Each
' worker reports its result by filling infoText and then calling setInfoText.
Imports projStyleIcons
Imports valroLix.modABTools
Imports ProjNetMain.clsConnBuilder

Partial Friend Class frmEditConvertData
    Inherits System.Windows.Forms.Form

    'Variable für Info _ Fehlertext

#Region " Profil - Funktionen "
    ''' <summary>
    ''' Copies the profile in the current gridProfile row under the new name and colour: it loads
    ''' all of that profile's Konvert rows into the temp table, rewrites name and colour in memory,
    ''' and sends one INSERT per row through the builder-made command.
    ''' </summary>
    Private Sub copy_Profil(ByVal txtProfilName As String, ByVal txtFarbe As String)
        Try
            If txtProfilName.Length > 0 Then


                ' The copy runs only when gridGetSelectionFromDisplayedLists returns False for the
                ' target name and colour.
                If gridGetSelectionFromDisplayedLists(gridProfile, txtProfilName, txtFarbe, "", True) = False Then
                    Dim daTemp As OleDb.OleDbDataAdapter
                    Dim commTemp As New OleDb.OleDbCommandBuilder
                    Dim sqlString As String
                    Dim sqlCommand As String
                    sqlString = "SELECT * FROM Konvert WHERE "
                    With gridProfile
                        ' The source is the current grid row, not the new name; e.g. current
                        ' profile "P1" with empty colour gives ProfilName='P1' AND (Farbe='' OR
                        ' Farbe Is Null), and single quotes in a name are doubled so the literal
                        ' stays closed.
                        If gridProfile(gridProfile.Row, "Farbe").ToString.Length = 0 Then
                            sqlCommand = "ProfilName='" & gridProfile(.Row, "ProfilName").ToString.Replace("'", "''") & "' AND (Farbe='' OR Farbe Is Null);"
                        Else
                            sqlCommand = "ProfilName='" & gridProfile(.Row, "ProfilName").ToString.Replace("'", "''") & "' AND Farbe='" & gridProfile(.Row, "Farbe").ToString.Replace("'", "''") & "';"
                        End If
                    End With

                    daTemp = New OleDb.OleDbDataAdapter(sqlString & sqlCommand, aktConn)
                    daTemp.SelectCommand = New OleDb.OleDbCommand(sqlString & sqlCommand, aktConn)
                    ' The command builder derives its INSERT from the SELECT on the adapter; only
                    ' InsertCommand is taken, because no Update is called and each row is inserted
                    ' by hand below.
                    commTemp = New OleDb.OleDbCommandBuilder(daTemp)
                    daTemp.InsertCommand = commTemp.GetInsertCommand

                    'die alte TempTable dsConvertTempTab aus dsConvertData entfernen - wenn vorhanden
                    Try
                        ' Remove throws when the table is absent, which is the normal case on
                        ' first use, so the empty catch just skips it; without the removal, Fill
                        ' would add rows to a table left over from an earlier copy or rename.
                        dsConvertData.Tables.Remove(dsConvertTempTab)
                    Catch ex As Exception

                    End Try

                    'neue TempTable daTemp dsConvertTempTab in dsConvertData erzeugen
                    daTemp.Fill(dsConvertData, dsConvertTempTab)

                    ' One command object is reused for every row, so its parameter list must be
                    ' rebuilt per row.
                    Dim comm1 As OleDb.OleDbCommand = daTemp.InsertCommand
                    'durchlaufen aller Zeilen der dsConvertTempTab Tabelle im dsConvertData dataset 
                    'alle TempTab Zeilen mit allen Spalteninhalten mit dem INSERT Kommando ausschreiben

                    For Each row1 As DataRow In dsConvertData.Tables(dsConvertTempTab).Rows
                        Dim col As OleDb.OleDbParameter
                        Dim colName As String, colType As Type

                        ' OleDb binds parameters by position, not by name, so the order in which
                        ' this loop adds them is the order in which they are bound.
                        comm1.Parameters.Clear()


                        For Each column As DataColumn In dsConvertData.Tables(dsConvertTempTab).Columns
                            colName = column.ColumnName
                            ' The type is taken from the stored value, so a DBNull cell is not
                            ' Boolean and falls to the Char branch with size 0.
                            colType = row1(colName).GetType()
                            Select Case colName
                                Case "ProfilName"
                                    'Values() sind: @0, @1, usw.
                                    col = comm1.Parameters.Add(colName, OleDb.OleDbType.Char)
                                    ' The row is changed before its value is copied into the
                                    ' parameter below, which is how the new name, not the source
                                    ' name, ends up in the INSERT.
                                    row1(colName) = txtProfilName
                                Case "Farbe"
                                    'Values() sind: @0, @1, usw.
                                    col = comm1.Parameters.Add(colName, OleDb.OleDbType.Char)
                                    ' A missing colour is stored as an empty string, so the copy
                                    ' always gets '' rather than Null in Farbe.
                                    If txtFarbe Is Nothing Then
                                        row1(colName) = ""
                                    Else
                                        row1(colName) = txtFarbe
                                    End If
                                Case Else
                                    If colType Is GetType(System.Boolean) Then
                                        col = comm1.Parameters.Add(colName, OleDb.OleDbType.Boolean)
                                    Else
                                        ' The Char size is the length of the current text, e.g.
                                        ' "XPos" gives size 4, so each parameter is sized for
                                        ' exactly the value it carries.
                                        col = comm1.Parameters.Add(colName, OleDb.OleDbType.Char, row1(colName).ToString.Length)
                                    End If
                            End Select

                            If row1(colName) Is Nothing Then
                                col.Value = System.DBNull.Value
                            Else
                                col.Value = row1(colName)
                            End If
                        Next
                        ' Each source row becomes one new row; a profile with 3 Konvert rows
                        ' yields 3 INSERTs and a copy of 3 rows.
                        comm1.ExecuteNonQuery()

                    Next
                    comm1 = Nothing

                    ' The profile grid is reloaded before the selection is set, so
                    ' gridSetSelection can find the newly inserted profile.
                    reloadProfilTab()

                    gridProfile.SelectedRows.Clear()

                    daTemp.Dispose()

                    gridSetSelection(gridProfile, txtProfilName, txtFarbe, "")

                    ' The message is assembled as resource text, then "name/colour", then the
                    ' insert hint, e.g. "… P2/Rot …".
                    infoText = getResText(LOCAL_TEXTID.TXT_PRF, Nothing) 'kopiert:
                    infoText &= " " & txtProfilName & "/" & txtFarbe & " "
                    infoText &= getResText(LOCAL_TEXTID.HINT_INSERT, Nothing) 'geändert
                    setInfoText()

                End If
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:102>")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every Konvert row, not only the shown ones, whenever gridConvertData has at least
    ''' one row.
    ''' </summary>
    Private Sub delete_ProfilList()
        Try
            If gridConvertData.RowCount > 0 Then
                ' Replacing the shared DeleteCommand text with an unconditional DELETE is what
                ' widens it to the whole table; the next delete routine sets its own text before
                ' running.
                adapConvertData.DeleteCommand.CommandText = "DELETE FROM Konvert"
                ' The affected-row count from the database is what the info text reports.
                Dim recsAff As Integer = adapConvertData.DeleteCommand.ExecuteNonQuery()
                gridConvertData.Delete()
                gridConvertData.UpdateData()
                reloadProfilTab()

                'Infotext
                infoText = recsAff.ToString & " " & getResText(LOCAL_TEXTID.TXT_QUAMEVEX, Nothing) 'gelöscht! 
                infoText &= " "
                infoText &= getResText(LOCAL_TEXTID.HINT_DELETED, Nothing) 'gelöscht
                setInfoText()

                ' The same text goes to the application log as an information entry before the
                ' restart hint is shown.
                cBase.msgBoxComm(infoText, enumLogEntry.ApplicationLog, EventLogEntryType.Information, False)
                ShowHintMsgBox(getResText(LOCAL_TEXTID.HINT_PLEASERESTART, Nothing), Nothing, Me.Text, Nothing, "$1000$", 20)
            End If

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:104>")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the Konvert rows of each selected profile, or of the current row when nothing is
    ''' selected, with one DELETE per profile.
    ''' </summary>
    Private Sub delete_Profil()
        Try
            If gridProfile.RowCount > 0 Then
                With gridProfile
                    Dim a1 As String = "DELETE FROM Konvert WHERE "
                    Dim a2 As String
                    Dim i As Integer
                    Dim profileName As String
                    Dim profileFarbe As String

                    If .SelectedRows.Count > 0 Then
                        ' Walking the selection backwards visits each selected row once; each pass
                        ' builds and runs its own DELETE.
                        For i = .SelectedRows.Count - 1 To 0 Step -1

                            profileName = gridProfile(.SelectedRows(i), "ProfilName").ToString
                            profileFarbe = gridProfile(.SelectedRows(i), "Farbe").ToString
                            If profileName.Length <> 0 Then

                                If profileFarbe.Length = 0 Then
                                    a2 = "ProfilName='" & profileName.Replace("'", "''") & "' AND (Farbe='' OR Farbe Is Null); "
                                Else
                                    a2 = "ProfilName='" & profileName.Replace("'", "''") & "' AND Farbe='" & profileFarbe.Replace("'", "''") & "';"
                                End If

                            Else

                                ' An empty profile name is matched only as Null, whereas an empty
                                ' colour is matched as both '' and Null.
                                If profileFarbe.Length = 0 Then
                                    a2 = "ProfilName Is Null;"
                                Else
                                    a2 = "ProfilName Is Null AND Farbe='" & profileFarbe.Replace("'", "''") & "';"
                                End If

                            End If

                            ' CommandText of the shared adapter DeleteCommand is overwritten for
                            ' each profile and left set to the last one afterwards.
                            adapConvertData.DeleteCommand.CommandText = a1 & a2
                            Dim recsAff As Integer
                            recsAff = adapConvertData.DeleteCommand.ExecuteNonQuery()
                        Next
                        .SelectedRows.Clear()
                    Else
                        ' With no multi-selection, the current row is used with the same name and
                        ' colour rules as the loop above.
                        profileName = gridProfile(.Row, "ProfilName").ToString
                        profileFarbe = gridProfile(.Row, "Farbe").ToString
                        If profileName.Length <> 0 Then

                            If profileFarbe.Length = 0 Then
                                a2 = "ProfilName='" & profileName.Replace("'", "''") & "' AND (Farbe='' OR Farbe Is Null); "
                            Else
                                a2 = "ProfilName='" & profileName.Replace("'", "''") & "' AND Farbe='" & profileFarbe.Replace("'", "''") & "';"
                            End If

                        Else

                            If profileFarbe.Length = 0 Then
                                a2 = "ProfilName Is Null;"
                            Else
                                a2 = "ProfilName Is Null AND Farbe='" & profileFarbe.Replace("'", "''") & "';"
                            End If

                        End If

                        adapConvertData.DeleteCommand.CommandText = a1 & a2
                        Dim recsAff As Integer
                        recsAff = adapConvertData.DeleteCommand.ExecuteNonQuery()

                    End If
                    reloadProfilTab()

                    infoText = getResText(LOCAL_TEXTID.TXT_PRF, Nothing) '!$12$! gelöscht:
                    infoText &= " "
                    infoText &= getResText(LOCAL_TEXTID.HINT_DELETED, Nothing) '!$7$! gelöscht
                    setInfoText()
                End With
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:103>")
        End Try
    End Sub

    ''' <summary>
    ''' Tells how an empty colour of a profile is stored in the loaded profile table: returns ""
    ''' when a row with Farbe='' exists or no row matches at all, and returns Nothing only when the
    ''' profile has rows with Null but none with ''; any exception leaves "".
    ''' </summary>
    Private Function gridGetEmptyColorCode(ByVal txtProfilName As String) As String
        Dim cde As String = ""
        Try
            Dim sqlFind As String
            Dim afindRows As DataRow()

            sqlFind = "ProfilName='" & txtProfilName.Replace("'", "''") & "'AND Farbe=''"
            afindRows = dsConvertData.Tables(dsConvertProfilTabName).Select(sqlFind)
            ' The Null form is checked only after the '' form was not found, so a profile with
            ' both forms yields "".
            If afindRows.Count <= 0 Then
                sqlFind = "ProfilName='" & txtProfilName.Replace("'", "''") & "'AND Farbe Is Null"
                afindRows = dsConvertData.Tables(dsConvertProfilTabName).Select(sqlFind)
                If afindRows.Count > 0 Then
                    ' Nothing is the signal that insert_AVBearb turns into DBNull, e.g. profile
                    ' "P1" stored only with Null colour gives Nothing and a new row gets Null in
                    ' Farbe.
                    cde = Nothing
                End If
            End If
        Catch ex As Exception

        End Try

        Return cde
    End Function

#End Region

#Region " AVBearb - Funktionen "
    ''' <summary>
    ''' Reloads gridAVBearb; when it is empty, gridConvertData is also reloaded and both captions
    ''' are reset to their plain resource headings.
    ''' </summary>
    Private Sub reloadAVBearbTab()
        Try
            gridReload(gridAVBearb)

            If gridAVBearb.RowCount = 0 Then 'keine AVBearb - alles leer - zurück

                gridReload(gridConvertData)
                gridConvertData.Caption = getResText(LOCAL_TEXTID.TXT_HEADER_QUAMEVEX, Nothing) 'Konvertierdaten
                gridAVBearb.Caption = getResText(LOCAL_TEXTID.TXT_HEADER_AVBAB, Nothing) 'AVBearb:

            End If

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Asks for AVBearbNr, Bezeichnung and BearbNr of a new entry and hands them to insert_AVBearb
    ''' for the current profile.
    ''' </summary>
    Private Sub addNewAVBearb()
        Try
            ' Needs at least one profile row and one AVBearb row, the edit menu switched on and
            ' the profile grid visible; otherwise nothing happens.
            If gridProfile.RowCount > 0 AndAlso _
               gridAVBearb.RowCount > 0 Then
                If mnuEditOnOff.Checked AndAlso gridProfile.Visible Then

                    Using inpbox As New valroLix.MyDataInputBox
                        Dim items() As String = {"", "", ""}
                        ' Field labels are taken from the gridConvertData column names, so they
                        ' follow any renamed column captions.
                        items(0) = gridConvertData.Splits(0).DisplayColumns("AVBearbNr").Name & ":"
                        items(1) = gridConvertData.Splits(0).DisplayColumns("Bezeichnung").Name & ": "
                        items(2) = gridConvertData.Splits(0).DisplayColumns("BearbNr").Name & ": "

                        preSetMyInputBox(inpbox, getResText(LOCAL_TEXTID.LBL_NEWAVBAB, Nothing), items, Nothing, False)
                        getAVBearbNrDropDownList(inpbox.cmbLabel0)
                        inpbox.ShowDialog()
                        If inpbox.DialogResult = Windows.Forms.DialogResult.OK Then
                            ' The three input fields are passed in the order number, description,
                            ' BearbNr.
                            insert_AVBearb(inpbox.cmbLabel0.Text, inpbox.cmbLabel1.Text, inpbox.cmbLabel2.Text)
                        End If
                    End Using

                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' After a Yes to the delete question, deletes the selected AVBearb entries of the current
    ''' profile, or the current entry when none is selected.
    ''' </summary>
    Private Sub deleteSelectAVBearb()
        Try
            If gridProfile.RowCount > 0 Then
                Dim i As Integer
                Dim mb1 As System.Windows.Forms.DialogResult
                Dim msgText As String = getResText(LOCAL_TEXTID.TXT_AVBAB, Nothing) 'AVBearbeitung
                ' With zero or one selected row, the question names the current AVBearbNr; with
                ' several it shows only the generic text.
                If gridAVBearb.SelectedRows.Count <= 1 Then
                    msgText = getResText(LOCAL_TEXTID.TXT_AVBAB, ":")
                    msgText &= " " & gridAVBearb(gridAVBearb.Row, "AVBearbNr").ToString
                End If

                mb1 = questionAndAnswer(cBase, getResText(LOCAL_TEXTID.QUEST_DEL, Nothing).Replace("%s", msgText), Nothing, Me.Text, Nothing, Nothing)
                If mb1 = Windows.Forms.DialogResult.Yes Then
                    With gridAVBearb
                        If .SelectedRows.Count > 0 Then
                            For i = .SelectedRows.Count - 1 To 0 Step -1

                                ' Setting Bookmark makes the selected row the current one, which
                                ' is what the gridAVBearb.Row lookup in the call below reads.
                                .Bookmark = .SelectedRows(i)
                                delete_AVBearb( _
                                    gridProfile(gridProfile.Row, "ProfilName").ToString, _
                                    gridProfile(gridProfile.Row, "Farbe").ToString, _
                                    gridAVBearb(gridAVBearb.Row, "AVBearbNr").ToString)
                            Next
                            .SelectedRows.Clear()

                        Else
                            delete_AVBearb( _
                                gridProfile(gridProfile.Row, "ProfilName").ToString, _
                                gridProfile(gridProfile.Row, "Farbe").ToString, _
                                gridAVBearb(gridAVBearb.Row, "AVBearbNr").ToString)
                        End If

                        ' Runs once more after the batch, in addition to the reload done inside
                        ' each delete_AVBearb call.
                        reloadAVBearbTab()
                    End With
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Offers the current AVBearbNr prefilled and passes the entered value to rename_AVBearb, which
    ''' renames the current entry of the current profile.
    ''' </summary>
    Private Sub renameSelectAVBearb()
        Try
            Using inpbox As New valroLix.MyDataInputBox
                Dim items() As String = {""}
                Dim values() As String = {""}
                items(0) = gridAVBearb.Splits(0).DisplayColumns("AVBearbNr").Name & ":"
                values(0) = gridAVBearb(gridAVBearb.Row, "AVBearbNr").ToString
                preSetMyInputBox(inpbox, getResText(LOCAL_TEXTID.LBL_RENAVBAB, Nothing).Replace("%s", gridAVBearb(gridAVBearb.Row, "AVBearbNr").ToString), items, values, False)
                getAVBearbNrDropDownList(inpbox.cmbLabel0)
                inpbox.ShowDialog()
                If inpbox.DialogResult = Windows.Forms.DialogResult.OK Then
                    rename_AVBearb(inpbox.cmbLabel0.Text)
                End If
            End Using


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Asks for a target number prefilled with the current AVBearbNr and passes it to copy_AVBearb.
    ''' </summary>
    Private Sub copySelectAVBearb()
        Try
            ' Runs only with zero or one selected row, so a multi-selection is never copied this
            ' way.
            If gridAVBearb.SelectedRows.Count <= 1 Then
                Using inpbox As New valroLix.MyDataInputBox
                    Dim items() As String = {""}
                    Dim values() As String = {""}
                    items(0) = gridAVBearb.Splits(0).DisplayColumns("AVBearbNr").Name & ":"
                    values(0) = gridAVBearb(gridAVBearb.Row, "AVBearbNr").ToString
                    preSetMyInputBox(inpbox, getResText(LOCAL_TEXTID.LBL_CPYAVBAB, Nothing).Replace("%s", gridAVBearb(gridAVBearb.Row, "AVBearbNr").ToString), items, values, False)
                    getAVBearbNrDropDownList(inpbox.cmbLabel0)
                    inpbox.ShowDialog()
                    If inpbox.DialogResult = Windows.Forms.DialogResult.OK Then
                        copy_AVBearb(inpbox.cmbLabel0.Text)
                    End If
                End Using
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Asks for a target profile name and colour and passes both to copy_AVBearbToProfil.
    ''' </summary>
    Private Sub copyAVBearbToProfil()
        Try
            Using inpbox As New valroLix.MyDataInputBox
                Dim items() As String = {"", ""}
                Dim values() As String = {"", ""}
                ' Field labels and the current AVBearbNr in the title are set only when no rows of
                ' gridConvertData are selected; otherwise the labels stay empty and %s is removed
                ' from the title.
                If gridConvertData.SelectedRows.Count = 0 Then
                    items(0) = gridProfile.Splits(0).DisplayColumns("ProfilName").Name & ": "
                    items(1) = gridProfile.Splits(0).DisplayColumns("Farbe").Name & ": "
                    preSetMyInputBox(inpbox, getResText(LOCAL_TEXTID.LBL_CPYAVBAB, Nothing).Replace("%s", gridConvertData(gridConvertData.Row, "AVBearbNr").ToString), items, values, False)
                Else
                    ' Here the labels stay "" because items keeps its initial values.
                    preSetMyInputBox(inpbox, getResText(LOCAL_TEXTID.LBL_CPYAVBAB, Nothing).Replace("%s", "").ToString, items, values, False)
                End If
                getProfilDropDownList(inpbox.cmbLabel0)
                inpbox.ShowDialog()
                If inpbox.DialogResult = Windows.Forms.DialogResult.OK Then
                    copy_AVBearbToProfil(inpbox.cmbLabel0.Text, inpbox.cmbLabel1.Text)
                End If
            End Using

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:202>")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the selected AVBearb entries, or the current one, into every profile chosen in a
    ''' multi-select list.
    ''' </summary>
    Private Sub copyAVBearbToSelectedProfil()
        Try
            Using inpbox As New valroLix.MyDataInputBox
                Dim items() As String = {""}
                items(0) = getResText(LOCAL_TEXTID.TXT_HEADER_PRF, Nothing) 'Profilliste
                preSetMyInputBox(inpbox, getResText(LOCAL_TEXTID.LBL_CPYAVBAB, Nothing).Replace("%s", "").ToString, items, Nothing, True)
                getProfilSelectList(inpbox.gridSelectList)
                inpbox.ShowDialog()
                If inpbox.DialogResult = Windows.Forms.DialogResult.OK Then
                    Dim i As Integer
                    Dim k As String
                    Dim val As String
                    'Liste mit den gefundenen Zeilen erstellen
                    Dim aRowDic As New System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, String))
                    Dim emptyColorCode As String = ""

                    ' Each selected list row gives column 0 as profile name and column 1 as
                    ' colour.
                    For i = 0 To inpbox.gridSelectList.SelectedRows.Count - 1
                        'hier die Zeile abholen
                        Try
                            ' A cell that cannot be read becomes Nothing; a row without a name is
                            ' then skipped, one without a colour is kept with Nothing.
                            k = inpbox.gridSelectList(inpbox.gridSelectList.SelectedRows(i), 0).ToString
                        Catch ex As Exception
                            k = Nothing
                        End Try

                        Try
                            val = inpbox.gridSelectList(inpbox.gridSelectList.SelectedRows(i), 1).ToString
                        Catch ex As Exception
                            val = Nothing
                        End Try

                        If Not k Is Nothing Then
                            ' Each selected name and colour is kept as its own entry; copying
                            ' starts only after this loop.
                            aRowDic.Add(New System.Collections.Generic.KeyValuePair(Of String, String)(k, val))
                        End If

                    Next

                    ' Work is profile by profile: for 2 chosen profiles and 3 selected AVBearb
                    ' rows, cpy_To_Profil is called 6 times.
                    For Each pair As KeyValuePair(Of String, String) In aRowDic
                        'leere Farbe? ------------------------------------------
                        If pair.Value Is Nothing OrElse _
                        pair.Value.Length = 0 Then
                            ' Looked up only for an empty colour; a pair with a colour passes "".
                            emptyColorCode = gridGetEmptyColorCode(pair.Key)
                        Else
                            emptyColorCode = ""
                        End If

                        ' Without a selection in gridAVBearb only the current entry is copied.
                        If gridAVBearb.SelectedRows.Count > 0 Then
                            For i = 0 To gridAVBearb.SelectedRows.Count - 1
                                cpy_To_Profil(gridAVBearb(gridAVBearb.SelectedRows(i), "AVBearbNr").ToString, _
                                              pair.Key, pair.Value, emptyColorCode)
                            Next
                        Else
                            cpy_To_Profil(gridAVBearb(gridAVBearb.Row, "AVBearbNr").ToString, _
                                          pair.Key, pair.Value, emptyColorCode)
                        End If

                    Next

                    ' The info text appears only when at least one profile was chosen, even if a
                    ' copy call inside the loop did nothing.
                    If aRowDic.Count > 0 Then
                        infoText = getResText(LOCAL_TEXTID.TXT_AVBAB, Nothing) '!$1$! hinzugefügt:
                        infoText &= " "
                        infoText &= getResText(LOCAL_TEXTID.HINT_INSERT, Nothing) '!$3$! geändert
                        setInfoText()
                    End If


                ElseIf inpbox.DialogResult = Windows.Forms.DialogResult.Cancel Then
                End If


            End Using

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:203>")
        End Try
    End Sub


    ''' <summary>
    ''' Appends one Konvert row for the current profile with the entered values and writes it
    ''' through adapConvertData.
    ''' </summary>
    Private Sub insert_AVBearb(ByVal txtAVBearbNr As String, ByVal txtBezeichnung As String, ByVal txtBearbNr As String)

        Try
            ' The guard checks the BearbNr field, so an empty BearbNr cancels the insert even when
            ' an AVBearbNr was entered.
            If txtBearbNr.Length > 0 Then
                ' The row is added only when gridGetSelectionFromDisplayedLists returns False for
                ' the entered AVBearbNr.
                If gridGetSelectionFromDisplayedLists(gridAVBearb, txtAVBearbNr, "", "", True) = False Then

                    'Zeile anhängen
                    'ProfilName, AVBearbNr, WerkzNr, XOffset, ...
                    Dim aRow As DataRow = dsConvertData.Tables(dsConvertDataTabName).NewRow
                    aRow.Item("ProfilName") = gridProfile(gridProfile.Row, "ProfilName").ToString
                    If gridProfile(gridProfile.Row, "Farbe").ToString.Length = 0 Then
                        ' An empty colour is written in the same form ('' or Null) the profile
                        ' already uses. The queries elsewhere match both forms.
                        aRow.Item("Farbe") = If(CObj(gridGetEmptyColorCode(gridProfile(gridProfile.Row, "ProfilName").ToString)), System.DBNull.Value)
                    Else
                        aRow.Item("Farbe") = gridProfile(gridProfile.Row, "Farbe").ToString
                    End If

                    aRow.Item("AVBearbNr") = txtAVBearbNr
                    aRow.Item("Bezeichnung") = txtBezeichnung
                    aRow.Item("BearbNr") = txtBearbNr

                    ' Columns the dialog does not ask for get fixed starting values: WerkzNr 0,
                    ' XOffset "XPos", Aktiv True and ID -1.
                    aRow.Item("WerkzNr") = 0
                    aRow.Item("XOffset") = "XPos"
                    aRow.Item("Aktiv") = True
                    aRow.Item("ID") = -1
                    dsConvertData.Tables(dsConvertDataTabName).Rows.Add(aRow)

                    gridConvertData.UpdateData()
                    ' The grid's pending edits are pushed into the table first, so the adapter
                    ' Update also writes those along with the new row.
                    adapConvertData.Update(dsConvertData.Tables(dsConvertDataTabName))

                    ' The reload must come before gridSetSelection so the new AVBearbNr is present
                    ' in the grid to be selected.
                    reloadAVBearbTab()

                    gridAVBearb.SelectedRows.Clear()

                    gridSetSelection(gridAVBearb, txtAVBearbNr, "", "")

                    infoText = getResText(LOCAL_TEXTID.TXT_AVBAB, Nothing) '!$1$! hinzugefügt:
                    infoText &= " " & txtAVBearbNr & " "
                    infoText &= getResText(LOCAL_TEXTID.HINT_INSERT, Nothing) '!$3$! geändert
                    setInfoText()
                End If
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:204>")
        End Try
    End Sub

    ''' <summary>
    ''' Sets AVBearbNr to the new value on every Konvert row of the current profile that carries the
    ''' current AVBearbNr, through a temp table and builder-made UPDATE.
    ''' </summary>
    Private Sub rename_AVBearb(ByVal txtAVBearbNr As String)
        Try
            If txtAVBearbNr.Length > 0 Then
                ' Renaming stops when gridGetSelectionFromDisplayedLists returns True for the new
                ' number.
                If gridGetSelectionFromDisplayedLists(gridAVBearb, txtAVBearbNr, "", "", True) = False Then
                    Dim daTemp As OleDb.OleDbDataAdapter 'temporärer Datenadapter
                    Dim commTemp As New OleDb.OleDbCommandBuilder
                    Dim sqlString As String
                    Dim sqlCommand As String
                    sqlString = "SELECT * FROM Konvert WHERE "
                    With gridProfile
                        ' Rows are chosen by current profile, colour (empty meaning '' or Null)
                        ' and the old AVBearbNr taken from the current gridAVBearb row.
                        If gridProfile(gridProfile.Row, "Farbe").ToString.Length = 0 Then
                            sqlCommand = "ProfilName='" & gridProfile(.Row, "ProfilName").ToString.Replace("'", "''") & _
                                         "' AND (Farbe='' OR Farbe Is Null) AND AVBearbNr='" & gridAVBearb(gridAVBearb.Row, "AVBearbNr").ToString.Replace("'", "''") & "';"
                        Else
                            sqlCommand = "ProfilName='" & gridProfile(.Row, "ProfilName").ToString.Replace("'", "''") & _
                             "' AND Farbe='" & gridProfile(.Row, "Farbe").ToString.Replace("'", "''") & _
                             "' AND AVBearbNr='" & gridAVBearb(gridAVBearb.Row, "AVBearbNr").ToString.Replace("'", "''") & "';"
                        End If

                    End With

                    daTemp = New OleDb.OleDbDataAdapter(sqlString & sqlCommand, aktConn)

                    daTemp.SelectCommand = New OleDb.OleDbCommand(sqlString & sqlCommand, aktConn)

                    commTemp = New OleDb.OleDbCommandBuilder(daTemp)
                    ' Only the UPDATE is built, since rows are changed but none are added or
                    ' removed.
                    daTemp.UpdateCommand = commTemp.GetUpdateCommand
                    'die alte TempTable dsConvertTempTab aus dsConvertData entfernen - wenn vorhanden
                    Try
                        dsConvertData.Tables.Remove(dsConvertTempTab)
                    Catch ex As Exception

                    End Try

                    'neue TempTable daTemp dsConvertTempTab in dsConvertData erzeugen

                    daTemp.Fill(dsConvertData, dsConvertTempTab)

                    ' All matching rows get the same new number, e.g. three rows with "10" renamed
                    ' to "20" all become "20".
                    For Each row1 As DataRow In dsConvertData.Tables(dsConvertTempTab).Rows
                        row1.Item("AVBearbNr") = txtAVBearbNr
                    Next

                    ' Update sends one UPDATE per changed row using the builder command; the temp
                    ' table stays in dsConvertData until the next removal.
                    daTemp.Update(dsConvertData.Tables(dsConvertTempTab))
                    reloadAVBearbTab()
                    gridAVBearb.SelectedRows.Clear()

                    daTemp.Dispose()

                    gridSetSelection(gridAVBearb, txtAVBearbNr, "", "")


                    infoText = getResText(LOCAL_TEXTID.TXT_AVBAB, Nothing) '!$1$! hinzugefügt:
                    infoText &= " " & txtAVBearbNr & " "
                    infoText &= getResText(LOCAL_TEXTID.HINT_RENAMED, Nothing) '!$4$! umbenannt
                    setInfoText()


                End If
            End If

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:201>")
        End Try
    End Sub


    ''' <summary>
    ''' Deletes the Konvert rows of one AVBearb entry of one profile, built from the given strings
    ''' rather than from the grids.
    ''' </summary>
    Private Sub delete_AVBearb(ByVal txtProfil As String, ByVal txtFarbe As String, ByVal txtAVBearbNr As String)
        Try
            Dim sqlComm1 As String
            ' An empty colour matches both '' and Null, as in the profile routines.
            If txtFarbe.Length = 0 Then
                sqlComm1 = "DELETE FROM Konvert WHERE ProfilName='" & txtProfil.Replace("'", "''") & "' AND (Farbe='' OR Farbe Is Null) "
            Else
                sqlComm1 = "DELETE FROM Konvert WHERE ProfilName='" & txtProfil.Replace("'", "''") & "' AND Farbe='" & txtFarbe.Replace("'", "''") & "' "
            End If

            ' An empty AVBearbNr is matched only as Null; e.g. profile "P1", colour "", number
            ' "10" yields … (Farbe='' OR Farbe Is Null)  AND AVBearbNr='10';.
            If txtAVBearbNr.Length = 0 Then
                adapConvertData.DeleteCommand.CommandText = sqlComm1 & " AND AVBearbNr Is Null;"
            Else
                adapConvertData.DeleteCommand.CommandText = sqlComm1 & " AND AVBearbNr='" & txtAVBearbNr.Replace("'", "''") & "';"
            End If

            Dim recsAff As Integer
            ' The shared DeleteCommand keeps this text after the call.
            recsAff = adapConvertData.DeleteCommand.ExecuteNonQuery()


            reloadAVBearbTab()

            infoText = getResText(LOCAL_TEXTID.TXT_AVBAB, Nothing) '!$1$! hinzugefügt:
            infoText &= " " & txtAVBearbNr & " "
            infoText &= getResText(LOCAL_TEXTID.HINT_DELETED, Nothing) '!$5$! gelöscht
            setInfoText()

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:203>")
        End Try
    End Sub

#End Region


End Class
