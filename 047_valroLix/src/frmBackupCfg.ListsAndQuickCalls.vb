' Maintains the backup form's two editable lists, backup programs and batches, and the quick-call
' buttons built from batches. Each edit, add or delete routine reads the current grid row and
' fills a MyResourceInputBox with it. On OK it changes the grid columns, calls UpdateData and then
' saves through writeBackupProgList or writeBatchToBackupXML; a Retry result instead adds the
' dialog values as a new entry. Grid and DataTable columns are addressed by the localized names
' from Local_Text, so both must use the same texts. Quick-call buttons carry their collection
' index in their name: the hover handler records that name for the delete menu, and the
' double-click handler uses it to run the batch.
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.Win32.TaskScheduler

Partial Class frmBackupCfg
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Key prefixes for the translation store; setTranslationData combines one of them with a batch
    ''' ident, so group and description texts are kept per ident.
    ''' </summary>
    Private Const LANGUAGEKEY_GROUP As String = "BackupGroup~"
    Private Const LANGUAGEKEY_DESCR As String = "BackupDescr~"

    ''' <summary>
    ''' Data behind one quick-call button: Ident names the batch that ShellExcecuteBatch runs, Descr
    ''' heads the button info and the delete question, and Typ chooses how loadQuickButtonInfo
    ''' builds the rest of the info.
    ''' </summary>
    Public Class clsQuickCallData
        Public Descr As String
        Public Group As String
        Public Cmd As String
        Public Typ As String
        Public Ident As String
    End Class

    ''' <summary>
    ''' Text ids for this form; Local_Text and getResText turn a value into its localized string,
    ''' and the COLBAK_ and COLBATCH_ values also serve as column names of the grids and tables. MAX
    ''' follows the last id, so new ids belong above it.
    ''' </summary>
    Public Enum LOCAL_TEXTID
        HEADERBATCHES_TEXT
        COLBAK_PPRGCODE
        COLBAK_EXEPATH
        COLBAK_CMDLINE
        COLBAK_CMDEDIT
        COLBAK_CFGEXT
        HEADERBAKPRGCFG
        HEADERTASKS_TEXT
        COLBATCH_DESCR
        COLBATCH_GROUP
        COLBATCH_CMD
        COLBATCH_TYP
        COLBATCH_IDENT
        ACT_PROJ
        DESC_SELECT
        DESC_SELECTPRG
        NO_PPNAME
        NO_BAKPATH
        PROC_RUNS
        BAKCFG_DONE
        BAK_DONE
        QUEST_ADD
        HEADER_DEL
        QUEST_DEL
        DONE_DEL
        QUEST_DELQUICKCALL
        QUEST_TASK
        DONE_TASK
        COLTP_DESCR
        COLTP_NEXTRUN
        COLTP_LASTRUN
        COLTP_LASTRES
        COLTP_TRIGGER
        COLTP_CALL
        COLTP_ACTION
        LBLINFO_TYPE
        LBLINFO_NOTE
        LBLINFO_DEST
        LBLINFO_ZIPNAME
        LBLINFO_DESCR
        LBLINFO_SRC
        LBLINFO_LASTBAK
        LBLINFO_PRGVERSION
        LBLINFO_ERR
        HINT_ERR
        HINT_CALLERR
        HINT_INTERNALERR
        HINT_CMDERR
        HINT_VERSIONERR
        HINT_IDENTERR
        HINT_CONVERT
        BTN_WRITETASK
        PLEASE_CLICKHERE
        TSKLOGON_INTERACTIVTOKEN
        TSKLOGON_INTERACTIVTOKENORPASSW
        TSKLOGON_S4U
        TSKLOGON_SERVICEACC

        MAX
    End Enum

    Public Enum TABPAGESBackupIndex
        TABP_FAVs
        TABP_CALLs
        TABP_CFGs
        TABP_TASKs
    End Enum

    Public Delegate Sub threadSafed_DelegateCalling()
    Public Delegate Sub threadSafed_DelegateExited()

    ''' <summary>
    ''' Edits the selected backup program. OK with an unchanged code (compared case-insensitively)
    ''' updates the row in place. OK with a changed code adds a new entry under the upper-cased code
    ''' only when no row has that code yet, and the old row stays as it was. Retry adds the dialog
    ''' values as a new entry under the same duplicate check. Any exception is swallowed, so a
    ''' failure leaves the grid as far as the code got.
    ''' </summary>
    Private Sub editBackupProgInList()
        Try
            If gridBackupProgs.RowCount > 0 AndAlso gridBackupProgs.Row >= 0 Then
                Using inpDlg As New MyResourceInputBox
                    preSetBackupProgInput(inpDlg)
                    With inpDlg

                        ' Dialog fields map to columns as 0 code, 1 exe path, 2 command line, 3
                        ' edit command and 4 config extension; the write calls below take them in
                        ' the order 0, 1, 4, 2, 3.
                        .cmbLabel0.Text = gridBackupProgs.Columns(Local_Text(LOCAL_TEXTID.COLBAK_PPRGCODE)).CellText(gridBackupProgs.Row)
                        .cmbLabel1.Text = gridBackupProgs.Columns(Local_Text(LOCAL_TEXTID.COLBAK_EXEPATH)).CellText(gridBackupProgs.Row)
                        .cmbLabel4.Text = gridBackupProgs.Columns(Local_Text(LOCAL_TEXTID.COLBAK_CFGEXT)).CellText(gridBackupProgs.Row)
                        .cmbLabel2.Text = gridBackupProgs.Columns(Local_Text(LOCAL_TEXTID.COLBAK_CMDLINE)).CellText(gridBackupProgs.Row)
                        .cmbLabel3.Text = gridBackupProgs.Columns(Local_Text(LOCAL_TEXTID.COLBAK_CMDEDIT)).CellText(gridBackupProgs.Row)
                        .ShowDialog()
                        If .DialogResult = Windows.Forms.DialogResult.OK Then
                            Dim foundRows As DataRow()
                            If .cmbLabel0.Text.ToUpper <> gridBackupProgs.Columns(Local_Text(LOCAL_TEXTID.COLBAK_PPRGCODE)).CellText(gridBackupProgs.Row).ToUpper() Then
                                ' Single quotes are doubled so a code such as A'B stays inside the
                                ' filter literal; the pattern has no wildcard, so this is a
                                ' whole-value match, and DataTable comparisons ignore case by
                                ' default.
                                foundRows = dtBackupProgList.Select(Local_Text(LOCAL_TEXTID.COLBAK_PPRGCODE) & " Like '" & .cmbLabel0.Text.Replace("'", "''") & "'")
                                If foundRows.Count() = 0 Then
                                    writeBackupProgList(.cmbLabel0.Text.ToUpper, .cmbLabel1.Text, .cmbLabel4.Text, .cmbLabel2.Text, .cmbLabel3.Text)
                                End If
                            Else
                                ' getCheckedCmdParam runs before the columns are overwritten, with
                                ' the code and both command strings taken from the dialog.
                                getCheckedCmdParam(.cmbLabel0.Text, .cmbLabel2.Text, .cmbLabel3.Text)
                                gridBackupProgs.Columns(Local_Text(LOCAL_TEXTID.COLBAK_EXEPATH)).Value = .cmbLabel1.Text
                                gridBackupProgs.Columns(Local_Text(LOCAL_TEXTID.COLBAK_CFGEXT)).Value = .cmbLabel4.Text
                                gridBackupProgs.Columns(Local_Text(LOCAL_TEXTID.COLBAK_CMDLINE)).Value = .cmbLabel2.Text
                                gridBackupProgs.Columns(Local_Text(LOCAL_TEXTID.COLBAK_CMDEDIT)).Value = .cmbLabel3.Text
                                gridBackupProgs.UpdateData()
                                ' Empty arguments are passed here because the changed values are
                                ' already in the grid row; the add paths pass the new values
                                ' instead.
                                writeBackupProgList("", "", "", "", "")
                            End If
                        ElseIf .DialogResult = Windows.Forms.DialogResult.Retry Then
                            Dim foundRows As DataRow()
                            foundRows = dtBackupProgList.Select(Local_Text(LOCAL_TEXTID.COLBAK_PPRGCODE) & " Like '" & .cmbLabel0.Text.Replace("'", "''") & "'")
                            If foundRows.Count() = 0 Then
                                writeBackupProgList(.cmbLabel0.Text.ToUpper, .cmbLabel1.Text, .cmbLabel4.Text, .cmbLabel2.Text, .cmbLabel3.Text)
                            End If
                        End If
                    End With
                End Using
            End If

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the selected backup program after a yes/no question whose %s is replaced by the
    ''' indented code, then saves the list and logs the code as a user information entry. The code
    ''' is read before Delete so it can still be shown after the row is gone.
    ''' </summary>
    Private Sub deleteBackupProgFromList()
        Try
            With gridBackupProgs
                If .RowCount > 0 AndAlso .Row >= 0 Then
                    Dim ppName As String = .Columns(Local_Text(LOCAL_TEXTID.COLBAK_PPRGCODE)).CellText(.Row)

                    Dim Msg As String = getResText(LOCAL_TEXTID.QUEST_DEL, Nothing)
                    Msg = Msg.Replace("%s", getIdentedText(ppName, 5))
                    Dim answ As DialogResult = questionAndAnswer(cBase, Msg, Nothing, getResText(LOCAL_TEXTID.HEADERBATCHES_TEXT, Nothing), Nothing, Nothing)
                    If answ = Windows.Forms.DialogResult.Yes Then
                        .Delete(gridBackupProgs.Row)

                        .UpdateData()
                        writeBackupProgList("", "", "", "", "")

                        cBase.msgBoxComm(ResF.resStr(Local_Text(LOCAL_TEXTID.DONE_DEL)) + " " + ppName, ProjNetMain.clsConnBuilder.enumLogEntry.UserLog, EventLogEntryType.Information, False)
                    End If
                End If
            End With
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Adds a new batch, and does nothing while no backup program exists, because the dialog's
    ''' program field is filled from the first program row (index 0). The description is made unique
    ''' before writeBatchToBackupXML stores it for the active project.
    ''' </summary>
    Private Sub addBatchToSelectList()
        Try
            If dtBackupProgList.Rows.Count() > 0 Then
                Using inpDlg As New MyResourceInputBox
                    ' The path is the project name and the batch folder joined by a backslash,
                    ' e.g. Proj1 and Batches give Proj1\Batches.
                    preSetBatchInput(inpDlg, tslActProjName.Text & "\" & txtBatchPath.Text, "*", "")
                    With inpDlg
                        .cmbLabel3.Text = getBackupProgData(0, Local_Text(LOCAL_TEXTID.COLBAK_PPRGCODE))
                        .ShowDialog()
                        If .DialogResult = Windows.Forms.DialogResult.OK Then
                            writeBatchToBackupXML(tslActProjName.Text, .cmbLabel0.Text, getUniqueText(.cmbLabel1.Text, LOCAL_TEXTID.COLBATCH_DESCR), .cmbLabel2.Text, .cmbLabel3.Text, .cmbLabel5.Text)
                        End If
                    End With
                End Using
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Edits the selected batch. Translations are stored per ident, so a changed ident is first
    ''' made unique, and then both group and description are written under the new ident, even if
    ''' they did not change. With the ident unchanged, only fields that differ are written. The
    ''' description goes through getUniqueText only when it changed, so an unchanged one never gets
    ''' a suffix by matching itself. Retry stores the dialog values as an extra batch.
    ''' </summary>
    Private Sub editBatchInList()
        Try
            With gridBackupBatches
                ' RowBookmark of the current row is negative when no data row is selected, e.g. on
                ' an empty grid.
                If .RowBookmark(.Row) >= 0 Then
                    Using inpDlg As New MyResourceInputBox
                        preSetBatchInput(inpDlg, tslActProjName.Text & "\" & txtBatchPath.Text, .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_TYP)).CellText(.Row).ToString, cBase.resStr("Kopie"))
                        inpDlg.cmbLabel0.Text = .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_GROUP)).CellText(.Row).ToString
                        inpDlg.cmbLabel1.Text = .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)).CellText(.Row).ToString
                        inpDlg.cmbLabel2.Text = .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_CMD)).CellText(.Row).ToString
                        inpDlg.cmbLabel3.Text = .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_TYP)).CellText(.Row).ToString
                        inpDlg.cmbLabel5.Text = .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_IDENT)).CellText(.Row).ToString
                        inpDlg.ShowDialog()
                        If inpDlg.DialogResult = Windows.Forms.DialogResult.OK Then
                            If inpDlg.cmbLabel5.Text <> .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_IDENT)).CellText(.Row).ToString Then
                                inpDlg.cmbLabel5.Text = getUniqueText(inpDlg.cmbLabel5.Text, LOCAL_TEXTID.COLBATCH_IDENT)
                                setTranslationData(LANGUAGEKEY_GROUP, inpDlg.cmbLabel5.Text, inpDlg.cmbLabel0.Text)
                                .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_GROUP)).Value = inpDlg.cmbLabel0.Text
                                If inpDlg.cmbLabel1.Text <> .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)).CellText(.Row).ToString Then
                                    inpDlg.cmbLabel1.Text = getUniqueText(inpDlg.cmbLabel1.Text, LOCAL_TEXTID.COLBATCH_DESCR)
                                End If
                                setTranslationData(LANGUAGEKEY_DESCR, inpDlg.cmbLabel5.Text, inpDlg.cmbLabel1.Text)
                                .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)).Value = inpDlg.cmbLabel1.Text
                            Else
                                If inpDlg.cmbLabel0.Text <> .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_GROUP)).CellText(.Row).ToString Then
                                    setTranslationData(LANGUAGEKEY_GROUP, inpDlg.cmbLabel5.Text, inpDlg.cmbLabel0.Text)
                                    .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_GROUP)).Value = inpDlg.cmbLabel0.Text
                                End If
                                If inpDlg.cmbLabel1.Text <> .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)).CellText(.Row).ToString Then
                                    inpDlg.cmbLabel1.Text = getUniqueText(inpDlg.cmbLabel1.Text, LOCAL_TEXTID.COLBATCH_DESCR)
                                    setTranslationData(LANGUAGEKEY_DESCR, inpDlg.cmbLabel5.Text, inpDlg.cmbLabel1.Text)
                                    .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)).Value = inpDlg.cmbLabel1.Text
                                End If
                            End If

                            ' Command, type and ident are copied back in both branches; UpdateData
                            ' commits the row before writeBatchToBackupXML is called with empty
                            ' arguments, unlike the add paths that pass values.
                            .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_CMD)).Value = inpDlg.cmbLabel2.Text
                            .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_TYP)).Value = inpDlg.cmbLabel3.Text
                            .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_IDENT)).Value = inpDlg.cmbLabel5.Text
                            .UpdateData()
                            writeBatchToBackupXML(tslActProjName.Text, "", "", "", "", "")
                        ElseIf inpDlg.DialogResult = Windows.Forms.DialogResult.Retry Then
                            writeBatchToBackupXML(tslActProjName.Text, inpDlg.cmbLabel0.Text, getUniqueText(inpDlg.cmbLabel1.Text, LOCAL_TEXTID.COLBATCH_DESCR), inpDlg.cmbLabel2.Text, inpDlg.cmbLabel3.Text, inpDlg.cmbLabel5.Text)
                        End If
                    End Using

                End If
            End With
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the selected batch after confirmation; rows with an empty description are ignored.
    ''' AllowDelete is switched on only around Delete, so the grid keeps refusing deletions at other
    ''' times. Refresh redraws the grid before the XML write and the log entry.
    ''' </summary>
    Private Sub deleteBatchFromSelectListe()
        Try
            With gridBackupBatches
                If .Bookmark >= 0 Then
                    Dim cmdDescr As String = .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)).CellText(.Row).ToString
                    If cmdDescr.Length > 0 Then
                        Dim Msg As String = getResText(LOCAL_TEXTID.QUEST_DEL, Nothing)
                        Msg = Msg.Replace("%s", getIdentedText(cmdDescr, 5))
                        Dim answ As DialogResult = questionAndAnswer(cBase, Msg, Nothing, getResText(LOCAL_TEXTID.HEADERBATCHES_TEXT, Nothing), Nothing, Nothing)
                        If answ = Windows.Forms.DialogResult.Yes Then
                            .AllowDelete = True
                            .Delete(.Bookmark)
                            .AllowDelete = False
                            .UpdateData()
                            .Refresh()
                            writeBatchToBackupXML(tslActProjName.Text, "", "", "", "", "")
                            cBase.msgBoxComm(ResF.resStr(Local_Text(LOCAL_TEXTID.DONE_DEL)) + " " + cmdDescr, ProjNetMain.clsConnBuilder.enumLogEntry.UserLog, EventLogEntryType.Information, False)
                        End If

                    End If
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Cleans a text for use as a name. Both modes turn # into $. The first flag chooses whether
    ''' &lt; &gt; \ / are removed or turned into -, and the second flag also turns spaces into _ and
    ''' drops ? &amp; ( ). Example with true, true: A/B (x)? becomes AB_x.
    ''' </summary>
    Private Function replaceSpecialChars(ByVal srcStr As String, ByVal replaceToEmptyChar As Boolean, ByVal replaceAddChars As Boolean) As String
        Dim strRet As String = srcStr
        Try
            If replaceToEmptyChar Then
                strRet = strRet.Replace("#", "$")
                strRet = strRet.Replace("<", "")
                strRet = strRet.Replace(">", "")
                strRet = strRet.Replace("\", "")
                strRet = strRet.Replace("/", "")
            Else
                strRet = strRet.Replace("#", "$")
                strRet = strRet.Replace("<", "-")
                strRet = strRet.Replace(">", "-")
                strRet = strRet.Replace("\", "-")
                strRet = strRet.Replace("/", "-")
            End If

            If replaceAddChars Then
                strRet = strRet.Replace(" ", "_")
                strRet = strRet.Replace("?", "")
                strRet = strRet.Replace("&", "")
                strRet = strRet.Replace("(", "")
                strRet = strRet.Replace(")", "")
            End If
        Catch
        End Try

        Return strRet
    End Function

    ''' <summary>
    ''' Same result as the three-argument form with both flags false: # becomes $ and &lt; &gt; \ /
    ''' become -.
    ''' </summary>
    Private Function replaceSpecialChars(ByVal srcStr As String) As String
        Dim strRet As String = srcStr
        Try
            strRet = strRet.Replace("#", "$")
            strRet = strRet.Replace("<", "-")
            strRet = strRet.Replace(">", "-")
            strRet = strRet.Replace("\", "-")
            strRet = strRet.Replace("/", "-")
        Catch
        End Try

        Return strRet
    End Function

    ''' <summary>
    ''' Makes a text unique within one column of dtBackupBatchList, chosen by searchInCol. Idents
    ''' are upper-cased and cleaned with the strict rules; an empty ident falls back to defText, or
    ''' to the current tick count when both are empty. Other columns get only the light cleaning. If
    ''' the cleaned text already exists, a suffix counting the rows that start with it is added.
    ''' Example: with Daily and Daily (1) present, Daily% matches two rows and gives Daily (2); if
    ''' that also exists, the result is Daily (3).
    ''' </summary>
    Private Function getUniqueText(ByVal sText As String, ByVal searchInCol As Integer, Optional ByVal defText As String = "") As String
        Dim strRet As String = Nothing
        If searchInCol = LOCAL_TEXTID.COLBATCH_IDENT Then
            If sText.Length = 0 Then
                If defText.Length > 0 Then
                    strRet = replaceSpecialChars(defText.ToUpper, True, True)
                Else
                    ' Ticks of the current time serve as the ident when neither a text nor a
                    ' default was given.
                    strRet = CStr(DateTime.Now.Ticks)
                End If
            Else
                strRet = replaceSpecialChars(sText.ToUpper, True, True)
            End If
        Else
            strRet = replaceSpecialChars(sText)
        End If

        Dim Count As Integer
        Dim baseText As String = strRet
        Try
            ' This first filter has no wildcard, so it only asks whether the exact text is already
            ' taken; doubled quotes keep the literal intact.
            Dim qRows As DataRow() = dtBackupBatchList.Select(Local_Text(searchInCol) & " LIKE '" & strRet.Replace("'", "''") & "'")
            If qRows.Count > 0 Then
                ' The % wildcard counts the original and every suffixed copy, and also any other
                ' value that merely starts with the same text.
                qRows = dtBackupBatchList.Select(Local_Text(searchInCol) & " LIKE '" & strRet.Replace("'", "''") & "%'")
                If qRows.Count() > 0 Then
                    strRet = strRet & " (" & qRows.Count.ToString() & ")"
                    Count = qRows.Count()
                End If
                ' The second check catches a suffix already in use after an earlier copy was
                ' deleted. This branch builds from the same cleaned base text as the first
                ' suffix.
                qRows = dtBackupBatchList.Select(Local_Text(searchInCol) & " LIKE '" & strRet.Replace("'", "''") & "%'")
                If qRows.Count() > 0 Then
                    strRet = baseText & " (" & (Count + 1).ToString() & ")"
                End If
            End If
        Catch
        End Try

        Return strRet

    End Function
    ''' <summary>
    ''' Turns the selected batch into a quick-call button once checkBatchData accepts it for the
    ''' project's batch folder. Otherwise a hint shows the HINT_ERR text, with %s replaced by the
    ''' ident, followed by whatever strErr holds after the check.
    ''' </summary>
    Private Sub addBatchToQuickCall()
        Try
            Dim strErr As String = ""
            Dim batchFileName As String
            With gridBackupBatches
                If .RowBookmark(.Row) >= 0 Then
                    batchFileName = .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_IDENT)).CellText(.Row).ToString
                    If checkBatchData(batchFileName, tslActProjName.Text & "\" & txtBatchPath.Text, True, strErr, True) Then
                        generateQuickCallButtons(batchFileName, False)
                    Else
                        strErr = getResText(LOCAL_TEXTID.HINT_ERR, Nothing).Replace("%s", batchFileName) & vbNewLine & strErr
                        ShowHintMsgBox(strErr, Nothing, Me.Text, Me, "$1000$", 20)
                    End If
                End If
            End With
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Click handler of a quick-call button; it acts only on a second click within half a second of
    ''' the previous one. DateAndTime.Timer gives seconds since midnight, so clicks at 100.2 and
    ''' 100.5 run the batch on the second click, while clicks at 100.2 and 101.0 do nothing. The
    ''' static lastShellCall keeps the previous click time across calls and is updated after each
    ''' click handled without an exception.
    ''' </summary>
    Private Sub ctrlShellCallFromQuickCall(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Static lastShellCall As Double = 0.0
            Dim timer As Double = DateAndTime.Timer
            If timer > lastShellCall + 0.5 Then
                ' no doubleclick
            Else
                Dim MBTmp As MyTempButton = CType(sender, MyTempButton)
                Dim qCallElement As clsQuickCallData
                ' The part after the first underscore of the button name is the collection index,
                ' e.g. a name ending in _3 selects entry 3; names without an underscore are
                ' ignored.
                Dim name As String() = MBTmp.Name.Split("_"c)
                If name.GetUpperBound(0) >= 1 Then
                    If colQuickCalls.Count() >= CInt(name(1)) Then
                        ' aktQuickCall is set before the run, so it holds the index of the quick
                        ' call being executed.
                        aktQuickCall = CInt(name(1))
                        qCallElement = CType(colQuickCalls(aktQuickCall), clsQuickCallData)
                        ShellExcecuteBatch("", qCallElement.Ident, True)
                    End If
                End If
            End If
            lastShellCall = DateAndTime.Timer
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <BCFG:50>")
        End Try
    End Sub


    ''' <summary>
    ''' Records the name of the control under the mouse; deleteQuickCall reads this value, so the
    ''' hover must happen before the context menu item is clicked.
    ''' </summary>
    Private Sub ctrlMouseHoverForQuickCall(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Ctrl As Control = CType(sender, Control)
        aktQuickCallSel = Ctrl.Name
    End Sub

    ''' <summary>
    ''' Deletes the quick call whose button was last hovered, after a question naming its
    ''' description. A name without an index part, or with an index above the collection's count,
    ''' makes it return silently. After removal the buttons are generated again from the collection,
    ''' and the info line shows the first 25 characters of the description.
    ''' </summary>
    Private Sub deleteQuickCall(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuDelQuickCall.Click
        Try
            If aktQuickCallSel.Length > 0 Then
                Dim name As String() = aktQuickCallSel.Split("_"c)
                If name.GetUpperBound(0) < 1 Then Return
                If colQuickCalls.Count() < Val(name(1)) Then Return

                Dim qCallElement As clsQuickCallData = CType(colQuickCalls(CInt(name(1))), clsQuickCallData)
                Dim Msg As String = getResText(LOCAL_TEXTID.QUEST_DELQUICKCALL, Nothing)
                Msg = Msg.Replace("%s", getIdentedText(qCallElement.Descr, 5))
                Dim answ As DialogResult = questionAndAnswer(cBase, Msg, Nothing, getResText(LOCAL_TEXTID.HEADERBATCHES_TEXT, Nothing), Nothing, Nothing)
                If answ = Windows.Forms.DialogResult.Yes Then
                    colQuickCalls.Remove(CInt(name(1)))
                    generateQuickCallButtons("", False)
                    setInfoText(LOCAL_TEXTID.DONE_DEL, Strings.Left(qCallElement.Descr, 25) & "... ")
                End If

            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Builds the info text of a quick-call button. It starts with the description framed by
    ''' dashes. Then come either the settings read from the backup job file, for personal backups,
    ''' or the group and type. The PLEASE_CLICKHERE text follows after a blank line.
    ''' </summary>
    Private Function loadQuickButtonInfo(ByVal quickCallData As clsQuickCallData, ByVal path As String) As String
        Dim Info As String = "- " & quickCallData.Descr & " -" & vbNewLine

        Select Case quickCallData.Typ.ToUpper
            Case BACKUPTYP_PERSBACKUP
                ' The job file name is the command after killArguments, read from the given
                ' folder.
                Info = Info & loadQuickButtonInfoFromBUJ(path, killArguments(quickCallData.Cmd))
            Case Else
                Info = Info & loadQuickButtonInfoFromListView(quickCallData)
        End Select

        Info = Info & vbNewLine & vbNewLine & getResText(LOCAL_TEXTID.PLEASE_CLICKHERE, Nothing)
        Return Info
    End Function

    ''' <summary>
    ''' Lists group and type, each preceded by a line break, and skips empty ones.
    ''' </summary>
    Private Function loadQuickButtonInfoFromListView(ByVal quickCallData As clsQuickCallData) As String
        Dim infoCalContent As String = ""
        Try
            With quickCallData
                If .Group.Length > 0 Then infoCalContent = infoCalContent & vbNewLine & .Group
                If .Typ.Length > 0 Then infoCalContent = infoCalContent & vbNewLine & .Typ

            End With
        Catch
        End Try
        Return infoCalContent
    End Function

    ''' <summary>
    ''' Reads a key=value job file line by line and collects chosen values, each followed by a blank
    ''' line: the note text looked up by its key, destination, last backup, directory and date. The
    ''' [Cleanup] section header is added as text itself, and ZipName adds nothing. lastResetCount
    ''' follows the sections: 1 after [Global], 2 after [Dir000], and 3 at the first Source in that
    ''' section. A read error shows a hint and returns an empty text, and Finally closes the reader
    ''' in every case.
    ''' </summary>
    Private Function loadQuickButtonInfoFromBUJ(ByVal path As String, ByVal fileName As String) As String
        Dim lastResetCount As Integer
        Dim infoCalContent As String = ""
        Try
            Dim sr As StreamReader = Nothing
            Try
                sr = New StreamReader(path & "\" & fileName)
                Dim line As String = sr.ReadLine
                While Not line Is Nothing
                    Dim content As String() = line.Split("="c)
                    If content.Count() >= 1 Then
                        Select Case content(0)
                            Case "Note"
                                ' Note values hold a key wrapped in # signs; with the signs
                                ' removed (e.g. #N1# becomes N1), the key is passed to
                                ' cBase.resStr together with a key under ~user.txt~BackupNote~.
                                Dim textKey As String = content(1).Replace("#", "")
                                infoCalContent = infoCalContent & cBase.resStr(textKey, "~user.txt~BackupNote~" & textKey).Trim & vbNewLine & vbNewLine
                            Case "Destination"
                                infoCalContent = infoCalContent & content(1) & vbNewLine & vbNewLine
                            Case "ZipName"
                            Case "Source"
                                ' Only the first Source after [Dir000] raises the counter to 3;
                                ' later ones leave it unchanged.
                                If lastResetCount = 2 Then lastResetCount = lastResetCount + 1
                            Case "LastBackup"
                                infoCalContent = infoCalContent & content(1) & vbNewLine & vbNewLine
                            Case "[Dir000]"
                                lastResetCount = 2
                            Case "[Global]"
                                lastResetCount = 1
                            Case "[Cleanup]"
                                infoCalContent = infoCalContent & content(0) & vbNewLine & vbNewLine
                            Case "Directory"
                                infoCalContent = infoCalContent & content(1) & vbNewLine & vbNewLine
                            Case "Date"
                                infoCalContent = infoCalContent & content(1) & vbNewLine & vbNewLine
                        End Select
                    End If
                    line = sr.ReadLine()
                End While

            Catch ex As Exception
                ShowHint(ex.Message, "loadQuickButtonInfoFromBUJ (1)", "Message from internal function:", True)
                infoCalContent = ""
            Finally
                If Not sr Is Nothing Then sr.Close()
            End Try

        Catch ex As Exception
            ShowHint(ex.Message, "loadQuickButtonInfoFromBUJ (0)", "Message from internal function:", True)
        End Try
        Return infoCalContent
    End Function

End Class
