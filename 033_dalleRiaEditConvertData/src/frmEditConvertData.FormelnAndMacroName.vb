' Adds, copies, renames and deletes entries in the formula table (Formeln) and the macro name
' table (MacroKonverter), and copies Konvert rows to a new AVBearbNr. The add and rename subs run
' only in edit mode. They collect input through a MyDataInputBox and hand the two combo texts to
' an underscore-named worker, which rejects empty input and names already in the grid, changes the
' in-memory table and writes it back through the table's adapter. Deletes ask for confirmation
' first, then run DELETE statements directly and refill the dataset table. All of them share
' dsConvertData, the adapters and infoText, which setInfoText then shows.
Imports System.Reflection
Imports ProjNetMain
Imports ProjNetMain.clsMain
Imports ProjNetMain.modMain
Imports valroLix
Imports valroLix.modABTools
Imports valroLix.frmABTools

Partial Friend Class frmEditConvertData
    Inherits System.Windows.Forms.Form

#Region "Constant declarations"

	'The different text IDs for this form.
	Public Enum LOCAL_TEXTID
		''' <summary>
		''' Members are numbered from zero in declaration order, and getResText is called with one
		''' of them to pick the text.
		''' </summary>
		TXT_HEADER_PRF  'CONV header profile
		TXT_HEADER_AVBAB  'CONV header AVBearbNr
		TXT_HEADER_QUAMEVEX  'CONV header QUAMEVEX
		TXT_HEADER_FORMELN  'CONV header formeln
		TXT_HEADER_MACRONAME  'CONV header Makro name
		LBL_NEWPRF  'CONV create new profile
		LBL_NEWAVBAB  'CONV create new AVBearbNr
		LBL_NEWBAB  'CONV create new quamevex
		LBL_CPYPRF  'CONV copy profile
		LBL_CPYAVBAB  'CONV copy AVBearbNr
		LBL_CPYBAB  'CONV copy QUAMEVEX
		LBL_DBLBAB  'CONV double quamevex
		LBL_RENPRF  'CONV rename profile
		LBL_RENAVBAB  'CONV rename AVBearbNr
		LBL_REN  'CONV rename
		LBL_NEWMACRONAME  'CONV create new macro name
		LBL_NEWFORMEL  'CONV create new formula
		QUEST_DEL  'CONV delete files question
		TXT_PRF  'CONV profile
		TXT_AVBAB  'CONV AVBearbNr
		TXT_QUAMEVEX  'CONV QUAMEVEX
		TXT_MAKRO  'CONV Makro
		TXT_FORMEL  'CONV formula
		HINT_INSERT  'CONV insert
		HINT_RENAMED  'CONV renamed
		HINT_DELETED  'CONV deleted
		HINT_NAMEEXIST  'CONV name exist
		HINT_WRCHG  'CONV wrong change
		HINT_MISSING  'CONV missing value
		HINT_INTERNALERR  'CONV internal error
		HINT_CONVDB  'CONV connect database
		HINT_NOCONVDB  'CONV no connect database
		HINT_MISPARAM  'CONV missing parameter
		HINT_PLEASERESTART  'CONV please restart profile
		''' <summary>
		''' MAX comes after the last real ID, so its value is the count of IDs above it (34).
		''' </summary>
		MAX
	End Enum


#End Region


#Region "Class variables"

#End Region


#Region "Copy data subs"

	'This function copies the AVBearbNr with the selected profile and ID.
	Private Sub cpy_To_AVBearb(ByVal txtAVBearbNr As String)
		' Reads the Konvert rows that match the selected profile, its Farbe and the selected ID
		' into a temp table, then inserts each row again with txtAVBearbNr in its AVBearbNr
		' column.
		Try

			Dim cmdBuild As New OleDb.OleDbCommandBuilder
			Dim strSql As String = "SELECT * FROM Konvert WHERE "
			Dim strP As String
			With gridProfile
				' An empty Farbe chooses a filter that matches either '' or Null and has no Farbe
				' placeholder. OleDb fills the ? placeholders by position, so the parameters added
				' below must follow the order ProfilName, [Farbe], ID. For example, an empty Farbe
				' gives two parameters, ProfilName and ID.
				If gridProfile(gridProfile.Row, "Farbe").ToString.Length = 0 Then
					strP = "ProfilName=? AND (Farbe='' OR Farbe Is Null) AND ID=?;"
				Else
					strP = "ProfilName=? AND Farbe=? AND ID=?;"
				End If
			End With

			'Build dataadapters and insertcommands.
			Dim adapConvertTempDispData As New OleDb.OleDbDataAdapter(strSql & strP, aktConn)
			adapConvertTempDispData.SelectCommand = New OleDb.OleDbCommand(strSql & strP, aktConn)
			With adapConvertTempDispData.SelectCommand.Parameters
				.AddWithValue("ProfilName", gridProfile(gridProfile.Row, "ProfilName").ToString)
				' The Farbe parameter is added only in the case where the filter above has a Farbe
				' placeholder, which keeps the parameter count equal to the placeholder count.
				If gridProfile(gridProfile.Row, "Farbe").ToString.Length > 0 Then .AddWithValue("Farbe", gridProfile(gridProfile.Row, "Farbe").ToString)
				.AddWithValue("ID", gridConvertData(gridConvertData.Row, "ID"))
			End With
			' The command builder takes the Konvert table and its columns from this select and
			' builds the INSERT text from them.
			cmdBuild = New OleDb.OleDbCommandBuilder(adapConvertTempDispData)
			adapConvertTempDispData.InsertCommand = cmdBuild.GetInsertCommand

			'Delete temp table.
			Try
				' Drops any temp table left from an earlier copy, so Fill builds it fresh from the
				' current query. If the table does not exist, the exception is ignored.
				dsConvertData.Tables.Remove(dsConvertTempTab)
			Catch ex As Exception
			End Try

			'Fill temp table.
			adapConvertTempDispData.Fill(dsConvertData, dsConvertTempTab)

			'Loop the table and insert records.
			With adapConvertTempDispData.InsertCommand
				' Each fetched row becomes one INSERT. The temp table itself is never written back
				' through the adapter.
				For Each myRow As DataRow In dsConvertData.Tables(dsConvertTempTab).Rows
					' Parameters are rebuilt for each row because the Char sizes depend on the
					' row's values. They are added one per column in table order, to line up with
					' the positional placeholders of the generated INSERT.
					.Parameters.Clear()
					For Each myCol As DataColumn In dsConvertData.Tables(dsConvertTempTab).Columns
						Dim fieldName As String = myCol.ColumnName
						' For a Null field this is the DBNull type, so the field takes the Char
						' branch with length 0, since DBNull's ToString is empty.
						Dim fieldType As Type = myRow(fieldName).GetType
						Dim fld As OleDb.OleDbParameter
						Select Case fieldName
							' The AVBearbNr value is overwritten in the row, and the jump skips
							' the type check so the value is assigned at nextColumn. For example,
							' a row with AVBearbNr "A1" copied with "B2" is inserted with "B2" and
							' all other fields unchanged.
							Case "AVBearbNr"
								fld = .Parameters.Add(fieldName, OleDb.OleDbType.Char)
								myRow(fieldName) = txtAVBearbNr  'add AVBearbNr
								GoTo nextColumn

						End Select
						If fieldType = GetType(System.Boolean) Then
							fld = .Parameters.Add(fieldName, OleDb.OleDbType.Boolean)
						Else
							' The Char size is the current text length of the value, for example 3
							' for "abc".
							fld = .Parameters.Add(fieldName, OleDb.OleDbType.Char, myRow(fieldName).ToString.Length)
						End If
nextColumn:
						If myRow(fieldName) Is Nothing Then
							If fieldName.ToLower = "farbe" Then
								fld.Value = ""
							Else
								fld.Value = DBNull.Value
							End If
						Else
							fld.Value = myRow(fieldName)
						End If
					Next
					'Execute insert.
					.ExecuteNonQuery()
				Next
			End With

		Catch ex As Exception
			' The tag after the internal-error text identifies where the failure happened.
			cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:302-3>")
		End Try

	End Sub

#End Region


#Region "Formeln edit section"

	'This function adds a new formula to konvert.mdb.
	Private Sub addNewFormel(ByVal asCopy As Boolean)

		' With asCopy set, the dialog is prefilled with the selected formula's text, and its name
		' is added to the title.
		Try

			' Does nothing unless the edit mode menu item is checked.
			If Not mnuEditOnOff.Checked Then Return

			Using myDlg As New MyDataInputBox
				Dim labels() As String = {"", ""}
				Dim values() As String = {"", ""}
				' The labels come from the grid's display column names, so the dialog shows the
				' same captions as the grid.
				labels(0) = gridFormeln.Splits(0).DisplayColumns("Formelname").Name & ":"
				labels(1) = gridFormeln.Splits(0).DisplayColumns("Formel").Name & ": "

				' A copy prefills only the formula field; values(0) stays empty, so the user has
				' to type a new name.
				If asCopy Then
					values(1) = gridFormeln(gridFormeln.Row, "Formel").ToString
					preSetMyInputBox(myDlg, getResText(LOCAL_TEXTID.LBL_NEWFORMEL, Nothing) & " (" & gridFormeln(gridFormeln.Row, "Formelname").ToString & ")", labels, values, False)
				Else
					preSetMyInputBox(myDlg, getResText(LOCAL_TEXTID.LBL_NEWFORMEL, Nothing), labels, Nothing, False)
				End If

				With myDlg
					'Show dialog.
					.ShowDialog()
					If .DialogResult = DialogResult.OK Then
						' The first combo holds the name and the second the formula, matching the
						' order of the labels.
						insert_Formel(.cmbLabel0.Text, .cmbLabel1.Text)
					End If
				End With
			End Using

		Catch ex As Exception
			cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:401>")
		End Try

	End Sub

	''' <summary>
	''' Adds a formula row only when both texts are non-empty and gridGetSelectionFromDisplayedLists
	''' returns False for the name.
	''' </summary>
	Private Sub insert_Formel(ByVal txtFormelName As String, ByVal txtFormel As String)

		Try

			If txtFormelName.Length <= 0 Then Exit Sub
			If txtFormel.Length <= 0 Then Exit Sub

			'Update file konvert.mdb if the entries are unique.
			If Not gridGetSelectionFromDisplayedLists(gridFormeln, txtFormelName, "", "", True) Then
				Dim newRow As DataRow = dsConvertData.Tables(dsConvertFormelTabName).NewRow
				newRow("Formelname") = txtFormelName
				newRow("Formel") = txtFormel
				dsConvertData.Tables(dsConvertFormelTabName).Rows.Add(newRow)
				' Pending grid edits are committed first; the adapter then writes the added row to
				' the database.
				gridFormeln.UpdateData()
				adapFormelnData.Update(dsConvertData.Tables(dsConvertFormelTabName))
				' The status text is the column caption, the new name and the insert hint.
				infoText = gridFormeln.Splits(0).DisplayColumns("Formelname").Name
				infoText &= " " & txtFormelName & getResText(LOCAL_TEXTID.HINT_INSERT, Nothing)
				setInfoText()
			End If

		Catch ex As Exception
			cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:401-1>")
		End Try

	End Sub

	'This function renames a formula.
	Private Sub renameFormel()

		' Both fields start with the current row's values. values(0) is also passed on as the old
		' name, so that keeping the same name is accepted.
		Try

			If Not mnuEditOnOff.Checked Then Return

			Using myDlg As New MyDataInputBox
				Dim labels() As String = {"", ""}
				Dim values() As String = {"", ""}
				labels(0) = gridFormeln.Splits(0).DisplayColumns("Formelname").Name & ":"
				labels(1) = gridFormeln.Splits(0).DisplayColumns("Formel").Name & ": "
				values(0) = gridFormeln(gridFormeln.Row, "Formelname").ToString
				values(1) = gridFormeln(gridFormeln.Row, "Formel").ToString

				' The "%s" in the rename text is replaced by the name caption and the current
				' name.
				preSetMyInputBox(myDlg, getResText(LOCAL_TEXTID.LBL_REN, Nothing).Replace("%s", labels(0) & " & " & values(0) & " ..."), labels, values, False)

				With myDlg
					'Show dialog.
					.ShowDialog()
					If .DialogResult = DialogResult.OK Then
						rename_Formel(.cmbLabel0.Text, .cmbLabel1.Text, values(0))
					End If
				End With
			End Using

		Catch ex As Exception
			cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:402>")
		End Try

	End Sub

	''' <summary>
	''' Changes the current row's name, and also its formula when a new one is given, then writes
	''' the change to the database.
	''' </summary>
	Private Sub rename_Formel(ByVal txtFormelName As String, ByVal txtFormel As String, ByVal oldFormelName As String)

		Try

			If txtFormelName.Length <= 0 Then Exit Sub

			'Update file konvert.mdb if the entries are unique.
			If txtFormelName = oldFormelName OrElse Not gridGetSelectionFromDisplayedLists(gridFormeln, txtFormelName, "", "", True) Then
				gridFormeln(gridFormeln.Row, "Formelname") = txtFormelName
				' An empty formula text leaves column index 1 of the current row as it is.
				If txtFormel.Length > 0 Then gridFormeln(gridFormeln.Row, 1) = txtFormel
				gridFormeln.UpdateData()
				adapFormelnData.Update(dsConvertData.Tables(dsConvertFormelTabName))

				infoText = gridFormeln.Splits(0).DisplayColumns("Formelname").Name
				infoText &= " " & txtFormelName & getResText(LOCAL_TEXTID.LBL_REN, Nothing).Replace("%s", "...")
				setInfoText()
			End If

		Catch ex As Exception
			cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:402-1>")
		End Try

	End Sub

	'This function deletes the selected entries in the dataviewgrid named gridFormeln.
	Private Sub deleteSelectFormel()

		Try

			' With more than one row selected, the title is the generic formula text. Otherwise
			' the current name is added in angle brackets.
			Dim myTitle As String
			If gridFormeln.SelectedRows.Count > 1 Then
				myTitle = getResText(LOCAL_TEXTID.TXT_FORMEL, Nothing)
			Else
				myTitle = getResText(LOCAL_TEXTID.TXT_FORMEL, "")
				myTitle &= ": <" & gridFormeln(gridFormeln.Row, "Formelname").ToString & ">"
			End If
			Dim myReply As DialogResult = questionAndAnswer(cBase, getResText(LOCAL_TEXTID.QUEST_DEL, Nothing).Replace("%s", myTitle), Nothing, getResText(LOCAL_TEXTID.TXT_HEADER_FORMELN, Nothing), Nothing, Nothing)
			' The title is passed on so the status message names what was deleted.
			If DialogResult.Yes = myReply Then delete_Formeln(myTitle)

		Catch ex As Exception
			cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:403>")
		End Try

	End Sub

	''' <summary>
	''' Deletes the selected formula rows, or the current row if none is selected, directly in the
	''' database, then reloads the table.
	''' </summary>
	Private Sub delete_Formeln(ByVal msgText As String)

		Try

			' An empty grid leaves nothing to delete.
			If gridFormeln.RowCount <= 0 Then Exit Sub

			Dim myRows As Integer
			With gridFormeln
				'Build delete command.
				Dim oleDelStrg As String = "DELETE * FROM Formeln WHERE "
				Dim oleCmd As String
				If .SelectedRows.Count > 0 Then
					' Moving the Bookmark to each selected row makes it the current row, so the
					' name is read from that row. The loop runs from the last selection to the
					' first.
					For lngRow As Integer = .SelectedRows.Count - 1 To 0 Step -1
						.Bookmark = .SelectedRows(lngRow)
						adapFormelnData.DeleteCommand.Parameters.Clear()
						' An empty name uses the Is Null form with no parameter. Otherwise the
						' name is bound to the single placeholder. Every row with that name is
						' deleted.
						If gridFormeln(gridFormeln.Row, "Formelname").ToString.Length = 0 Then
							oleCmd = "Formelname Is Null;"
						Else
							oleCmd = "Formelname=?;"
							adapFormelnData.DeleteCommand.Parameters.AddWithValue("Formelname", .Item(.Row, "Formelname").ToString)
						End If
						'Execute delete command.
						adapFormelnData.DeleteCommand.CommandText = oleDelStrg & oleCmd
						myRows = adapFormelnData.DeleteCommand.ExecuteNonQuery()
					Next
					'Clear selected rows collection.
					.SelectedRows.Clear()
				Else
					' With no selection, only the current row's name is deleted.
					adapFormelnData.DeleteCommand.Parameters.Clear()
					If gridFormeln(gridFormeln.Row, "Formelname").ToString.Length = 0 Then
						oleCmd = "Formelname Is Null;"
					Else
						oleCmd = "Formelname=?;"
						adapFormelnData.DeleteCommand.Parameters.AddWithValue("Formelname", .Item(.Row, "Formelname").ToString)
					End If
					'Execute delete command.
					adapFormelnData.DeleteCommand.CommandText = oleDelStrg & oleCmd
					myRows = adapFormelnData.DeleteCommand.ExecuteNonQuery()
				End If
				Try
					' The deletes bypassed the DataTable, so it is cleared and refilled to match
					' the database. A failure while clearing is ignored.
					dsConvertData.Tables(dsConvertFormelTabName).Clear()
				Catch ex As Exception
				End Try
				'Fill formeln dataset table.
				adapFormelnData.Fill(dsConvertData, dsConvertFormelTabName)
			End With
			gridFormeln.Refresh()

			infoText = msgText & " " & getResText(LOCAL_TEXTID.HINT_DELETED, Nothing)
			setInfoText()

		Catch ex As Exception
			cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:403-1>")
		End Try

	End Sub

#End Region


#Region "MacroName edit section"

	'This function adds a new macro name.
	Private Sub addNewMacroName(ByVal asCopy As Boolean)

		' Works like addNewFormel, except that the second field is an AVBearbNr and a copy
		' prefills it from the selected macro.
		Try

			If Not mnuEditOnOff.Checked Then Return

			Using myDlg As New MyDataInputBox
				Dim labels() As String = {"", ""}
				Dim values() As String = {"", ""}
				labels(0) = gridMacroName.Splits(0).DisplayColumns("Macro").Name & ":"
				labels(1) = gridMacroName.Splits(0).DisplayColumns("AVBearbNr").Name & ": "

				If asCopy Then
					values(1) = gridMacroName(gridMacroName.Row, "AVBearbNr").ToString
					preSetMyInputBox(myDlg, getResText(LOCAL_TEXTID.LBL_NEWMACRONAME, Nothing) & " (" & gridMacroName(gridMacroName.Row, "Macro").ToString & ")", labels, values, False)
				Else
					preSetMyInputBox(myDlg, getResText(LOCAL_TEXTID.LBL_NEWMACRONAME, Nothing), labels, Nothing, False)
				End If
				' The AVBearbNr combo is given its drop-down list before the dialog opens, after
				' the preset.
				getAVBearbNrDropDownList(myDlg.cmbLabel1)
				With myDlg
					'Show dialog.
					.ShowDialog()
					If .DialogResult = DialogResult.OK Then
						insert_MacroName(.cmbLabel0.Text, .cmbLabel1.Text)
					End If
				End With
			End Using

		Catch ex As Exception
			cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing))
		End Try

	End Sub

	Private Sub insert_MacroName(ByVal txtMacroName As String, ByVal txtAVBearbNr As String)

		Try

			' Both the macro name and the AVBearbNr must be non-empty.
			If txtMacroName.Length <= 0 OrElse txtAVBearbNr.Length <= 0 Then Exit Sub

			'Update the database if the entries are unique.
			If Not gridGetSelectionFromDisplayedLists(gridMacroName, txtMacroName, "", "", True) Then
				Dim newRow As DataRow = dsConvertData.Tables(dsConvertMacroNameTabName).NewRow
				newRow("Macro") = txtMacroName
				newRow("AVBearbNr") = txtAVBearbNr
				dsConvertData.Tables(dsConvertMacroNameTabName).Rows.Add(newRow)
				gridMacroName.UpdateData()
				adapMacroNameData.Update(dsConvertData.Tables(dsConvertMacroNameTabName))
				infoText = gridMacroName.Splits(0).DisplayColumns("Macro").Name
				infoText &= " " & txtMacroName & getResText(LOCAL_TEXTID.HINT_INSERT, Nothing)
				setInfoText()
			End If

		Catch ex As Exception
			cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:501>")
		End Try

	End Sub

	'This function renames a macro name.
	Private Sub renameMacroName()

		' Prefills both fields from the current row, fills the AVBearbNr list, and passes the
		' current name as the old name.
		Try

			If Not mnuEditOnOff.Checked Then Return

			Using myDlg As New MyDataInputBox
				Dim labels() As String = {"", ""}
				Dim values() As String = {"", ""}
				labels(0) = gridMacroName.Splits(0).DisplayColumns("Macro").Name & ":"
				labels(1) = gridMacroName.Splits(0).DisplayColumns("AVBearbNr").Name & ": "
				values(0) = gridMacroName(gridMacroName.Row, "Macro").ToString
				values(1) = gridMacroName(gridMacroName.Row, "AVBearbNr").ToString

				preSetMyInputBox(myDlg, getResText(LOCAL_TEXTID.LBL_REN, Nothing).Replace("%s", labels(0) & " & " & values(0)), labels, values, False)
				getAVBearbNrDropDownList(myDlg.cmbLabel1)
				With myDlg
					'Show dialog.
					.ShowDialog()
					If .DialogResult = DialogResult.OK Then
						rename_MacroName(.cmbLabel0.Text, .cmbLabel1.Text, values(0))
					End If
				End With
			End Using

		Catch ex As Exception
			cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing))
		End Try

	End Sub

	Private Sub rename_MacroName(ByVal txtMacroName As String, ByVal txtAVBearbNr As String, ByVal oldMacroName As String)

		Try

			' An empty AVBearbNr is allowed here and keeps the current value. An empty macro name
			' stops the rename.
			If txtMacroName.Length <= 0 Then Exit Sub

			'Update file konvert.mdb if the entries are unique.
			If txtMacroName = oldMacroName OrElse Not gridGetSelectionFromDisplayedLists(gridMacroName, txtMacroName, "", "", True) Then
				gridMacroName(gridMacroName.Row, "Macro") = txtMacroName
				' A new AVBearbNr is written to column index 1 of the current row.
				If txtAVBearbNr.Length > 0 Then gridMacroName(gridMacroName.Row, 1) = txtAVBearbNr
				gridMacroName.UpdateData()
				adapMacroNameData.Update(dsConvertData.Tables(dsConvertMacroNameTabName))

				infoText = gridMacroName.Splits(0).DisplayColumns("Macro").Name
				infoText &= " " & txtMacroName & getResText(LOCAL_TEXTID.LBL_REN, Nothing).Replace("%s", "...")
				setInfoText()
			End If

		Catch ex As Exception
			cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:503>")
		End Try

	End Sub

	'This function deletes the selected entries in the dataviewgrid named gridMacroName.
	Private Sub deleteSelectMacroName()

		Try

			Dim myTitle As String
			' The title is built as for formulas, but the confirmation dialog below uses the
			' form's own Text as its header.
			If gridMacroName.SelectedRows.Count > 1 Then
				myTitle = getResText(LOCAL_TEXTID.TXT_MAKRO, Nothing)
			Else
				myTitle = getResText(LOCAL_TEXTID.TXT_MAKRO, "")
				myTitle &= ": <" & gridMacroName(gridMacroName.Row, "Macro").ToString & ">"
			End If
			Dim myReply As DialogResult = questionAndAnswer(cBase, getResText(LOCAL_TEXTID.QUEST_DEL, Nothing).Replace("%s", myTitle), Nothing, Text, Nothing, Nothing)
			If DialogResult.Yes = myReply Then delete_MacroName(myTitle)

		Catch ex As Exception
			cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing))
		End Try

	End Sub

	''' <summary>
	''' Uses the same delete logic as delete_Formeln, on the MacroKonverter table keyed by Macro.
	''' </summary>
	Private Sub delete_MacroName(ByVal msgText As String)

		Try

			If gridMacroName.RowCount <= 0 Then Exit Sub

			Dim myRows As Integer
			With gridMacroName
				'Build delete command.
				Dim oleDelStrg As String = "DELETE * FROM MacroKonverter WHERE "
				Dim oleCmd As String
				If .SelectedRows.Count > 0 Then
					For lngRow As Integer = .SelectedRows.Count - 1 To 0 Step -1
						' The Bookmark makes each selected row current in turn, working backwards,
						' and all rows with that macro name are deleted.
						.Bookmark = .SelectedRows(lngRow)
						adapMacroNameData.DeleteCommand.Parameters.Clear()
						If gridMacroName(gridMacroName.Row, "Macro").ToString.Length = 0 Then
							oleCmd = "Macro Is Null;"
						Else
							oleCmd = "Macro=?;"
							adapMacroNameData.DeleteCommand.Parameters.AddWithValue("Macro", .Item(.Row, "Macro").ToString)
						End If
						'Execute delete command.
						adapMacroNameData.DeleteCommand.CommandText = oleDelStrg & oleCmd
						myRows = adapMacroNameData.DeleteCommand.ExecuteNonQuery()
					Next
					'Clear selected rows collection.
					.SelectedRows.Clear()
				Else
					adapMacroNameData.DeleteCommand.Parameters.Clear()
					' With no selection, only the current row's macro name is deleted.
					If gridMacroName(gridMacroName.Row, "Macro").ToString.Length = 0 Then
						oleCmd = "Macro Is Null;"
					Else
						oleCmd = "Macro=?;"
						adapMacroNameData.DeleteCommand.Parameters.AddWithValue("Macro", .Item(.Row, "Macro").ToString)
					End If
					'Execute delete command.
					adapMacroNameData.DeleteCommand.CommandText = oleDelStrg & oleCmd
					myRows = adapMacroNameData.DeleteCommand.ExecuteNonQuery()
				End If
				Try
					' The table is cleared and refilled because the deletes bypassed the
					' DataTable. A failure while clearing is ignored.
					dsConvertData.Tables(dsConvertMacroNameTabName).Clear()
				Catch ex As Exception
				End Try
				'Fill macro name dataset table.
				adapMacroNameData.Fill(dsConvertData, dsConvertMacroNameTabName)
			End With
			gridMacroName.Refresh()

			infoText = msgText & " " & getResText(LOCAL_TEXTID.HINT_DELETED, Nothing)
			setInfoText()

		Catch ex As Exception
			cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:404>")
		End Try

	End Sub

#End Region

End Class
