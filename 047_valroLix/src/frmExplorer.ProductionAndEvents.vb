' Copies, deletes and opens the files listed in the production grid, and routes menu clicks,
' settings changes, timer ticks and user-function events from resF to those actions. A user
' function or menu item reaches copyToProduction, either directly or through writeToProduction.
' copyToProduction reads the form state aktTrgPath, aktDelcode and aktSelExtension, calls copyFile
' for each chosen row and then refreshes the grid. resF_evUserFkt resets aktDelcode from
' baseDelCode on every call, and formSettings_SettingsSaved refreshes baseDelCode, the paths and
' the flags. UpdateTimer_Tick polls fileBgWorkerData to show background read results and runs the
' delayed text search started by txtFind.
Imports System.IO
Imports System.Data.SqlClient
Imports ProjNetMain.clsConnBuilder
Imports C1.Win.C1TrueDBGrid
Imports ProjFIp
Imports Microsoft.Win32.TaskScheduler

Partial Class frmExplorer
    Inherits System.Windows.Forms.Form

#Region "File operations"
    ''' <summary> copy files to production environment 
    ''' <param name="copyAllFiles"> true copy all files from grid</param>
    ''' <param name="writeAttr"> write attributes for copy file process (release or optimize...)</param>
    ''' </summary>
    Private Sub copyToProduction(ByVal copyAllFiles As Boolean, Optional ByVal writeAttr As String = "")

        ' True when copyFile is asked to copy with delete; it is set only when aktDelcode shares a
        ' bit with the drive type of the shown directory.
        Dim flagCopyWithDel As Boolean
        Dim flagCopied As Boolean
        ' Text listing the copied files, which replaces "%s" in the done message; it starts with a
        ' padding block, so it is never empty.
        Dim text As String
        Dim fname As String
        Dim msg As String
        Dim i As Integer
        Dim grid As C1TrueDBGrid
        Dim k As Integer
        Dim fWrDetail() As String
        ' Index into aktSelExtension; entry 0 is skipped, so only entries 1 and up are copied as
        ' companion files.
        Dim mExt As Integer
        ' Grid row saved before refreshGridView and restored afterwards, so the cursor stays on
        ' the same row index after the grid reloads.
        Dim savedRow As Integer

        Try

            ' Copying needs a target path, and the target must differ from the directory on show;
            ' otherwise the else branch shows the source-equals-target hint and nothing is copied.
            If (aktTrgPath.Length > 0 AndAlso aktTrgPath <> stlActualDir.Text) Then

                'Initialize data
                flagCopyWithDel = False
                flagCopied = False
                text = ""
                fname = ""

                ' A delete code of 0 (for example after the NOTDELFILE or ONLYCOPY parameter)
                ' keeps flagCopyWithDel False, so the copy runs without delete.
                If (aktDelcode > 0) Then
                    'Calculate actual drive-type
                    i = GetDriveType(stlActualDir.Text)
                    If (i > 0) Then 'Found defined drivetype
                        ' Bitwise test: with aktDelcode 6 and a drive type of 4, 6 And 4 = 4 is
                        ' non-zero, so the copy runs with delete; with a drive type of 1 the
                        ' result is 0 and the copy runs without delete.
                        If (aktDelcode And i) Then
                            flagCopyWithDel = True 'allowed Function
                        End If
                    End If
                End If

                'assign selected rows from grid
                grid = gridProductionFiles
                ' Only the selected-row and current-row branches add names to this text; the
                ' copy-all branch leaves it as padding, so the message then lists no names.
                text = vbNewLine & Space(80) & vbNewLine & "  "
                If (copyAllFiles) Then
                    'Copy all files into production
                    If (grid.RowCount) Then 'data available 
                        'get name after read file process           
                        For k = 0 To grid.RowCount - 1
                            ' An empty third column marks a folder row; folders are skipped in
                            ' every branch, so only file rows are copied.
                            If (grid.Columns(FILELISTTABLE_COLNAME(2)).CellText(k).Length) Then 'file, not folder
                                fname = grid.Columns(FILELISTTABLE_COLNAME(0)).CellText(k)
                                'Copy other files (fWrDetail)
                                If (aktSelExtension.Length > 1) Then
                                    ' The name is cut at its first dot, so "Job.A.xml" gives the
                                    ' base "Job", and with aktSelExtension {"XML","LOG"} the
                                    ' companion "Job.LOG" is copied before "Job.A.xml" itself.
                                    fWrDetail = fname.Split(CType(".", Char))
                                    For mExt = 1 To aktSelExtension.Length - 1
                                        ' Companion files are passed False as the third argument
                                        ' and the main file True, so copyFile can tell the two
                                        ' apart; both get the same delete flag and writeAttr.
                                        copyFile(fWrDetail(0) & "." & aktSelExtension(mExt), flagCopyWithDel, False, writeAttr)
                                    Next mExt
                                End If
                                copyFile(fname, flagCopyWithDel, True, writeAttr)
                                ' aktFileProcess keeps only the last processed name and its time,
                                ' so after a loop it shows the final file.
                                aktFileProcess = fname & " - " & Now.ToShortTimeString
                                flagCopied = True
                            End If
                        Next k
                    End If
                Else
                    'check if more than one row selected
                    If (grid.SelectedRows.Count > 0) Then
                        'Copy all selected files
                        For Each k In grid.SelectedRows
                            ' SelectedRows yields row indexes, so the same folder test and copy
                            ' steps as in the copy-all loop run for each selected index.
                            If (grid.Columns(FILELISTTABLE_COLNAME(2)).CellText(k).Length) Then 'file, not folder
                                fname = grid.Columns(FILELISTTABLE_COLNAME(0)).CellText(k)
                                'Copy other files (fWrDetail)
                                If (aktSelExtension.Length > 1) Then
                                    fWrDetail = fname.Split(CType(".", Char))
                                    For mExt = 1 To aktSelExtension.Length - 1
                                        copyFile(fWrDetail(0) & "." & aktSelExtension(mExt), flagCopyWithDel, False, writeAttr)
                                    Next mExt
                                End If
                                copyFile(fname, flagCopyWithDel, True, writeAttr)
                                text &= fname & vbNewLine & "  "
                                aktFileProcess = fname & " - " & Now.ToShortTimeString
                                flagCopied = True
                            End If
                        Next
                    ElseIf (grid.RowCount > 0) Then
                        'copy file data, only of one file
                        If (grid.Columns(FILELISTTABLE_COLNAME(2)).CellText(grid.Row).Length) Then
                            fname = grid.Columns(FILELISTTABLE_COLNAME(0)).CellText(grid.Row)
                            'Copy other files (fWrDetail)
                            If (aktSelExtension.Length > 1) Then
                                fWrDetail = fname.Split(CType(".", Char))
                                For mExt = 1 To aktSelExtension.Length - 1
                                    copyFile(fWrDetail(0) & "." & aktSelExtension(mExt), flagCopyWithDel, False, writeAttr)
                                Next mExt
                            End If
                            copyFile(fname, flagCopyWithDel, True, writeAttr)
                            text &= fname & vbNewLine & "  "
                            aktFileProcess = fname & " - " & Now.ToShortTimeString
                            flagCopied = True
                        End If
                    End If
                End If
                grid = Nothing

                'refresh grid
                If (flagCopied) Then
                    savedRow = gridProductionFiles.Row
                    ' Runs only when at least one file row was copied, so a selection made only of
                    ' folders gives no refresh, message or info text.
                    refreshGridView()
                    'Show message
                    If ((iMode_ShowApplMsg And 1) <> 0 AndAlso text.Length > 0) Then
                        msg = getResText(LOCAL_TEXTID.DONE_COPY, Nothing)
                        msg = msg.Replace("%s", text & vbNewLine)
                        ShowHintMsgBox(msg, getResText(LOCAL_TEXTID.HEADER_COPY, Nothing), getResText(LOCAL_TEXTID.GRIDNAME, Nothing), Me, "$1000$", 20)
                    End If
                    'Write info text
                    setInfoText(LOCAL_TEXTID.INFOLINE_COPY)
                    gridProductionFiles.Row = savedRow
                End If
            Else
                'no target path defined
                ShowHintMsgBox(getResText(LOCAL_TEXTID.SRCEQTRG, Nothing), getResText(LOCAL_TEXTID.HEADER_COPY, Nothing), getResText(LOCAL_TEXTID.GRIDNAME, Nothing), Me, "$1000$", 20)
            End If

        Catch ex As Exception
            ' Any exception stops the rest of the loop; files copied before the failure stay
            ' copied, but the grid is not refreshed.
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <PEXP:62>")
        End Try

    End Sub

    ''' <summary> copy function to production with release process </summary>
    Private Sub writeToProduction(ByVal param As String)

        ' Release-style copy: always works on the selected or current rows, never on all rows, and
        ' passes param on as writeAttr.
        Try
            ' An empty param gives an empty writeAttr, which is the same as a plain
            ' copyToProduction(False).
            If (param.Length = 0) Then
                copyToProduction(False, "")
            Else
                copyToProduction(False, param)
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <PEXP:64>")
        End Try

    End Sub

    ''' <summary> write optimize and release attribute into file  </summary>
    Private Sub writeXmlAttribute(ByVal sPath As String, ByVal sFilename As String, ByVal convExt As String, ByVal writeAttr As String)

        ' Writes 1 into the Optimize, Release and ConverterOnOff attributes of the option table in
        ' the file sPath & sFilename & convExt, then renames that file over sPath & sFilename.
        Dim ds As Data.DataSet
        Dim flagOptimize As Boolean
        Dim flagRelease As Boolean
        Dim flagConverter As Boolean

        Try

            'Write to the file
            Try
                ' The DataSet is created fresh for each call and disposed after the write; on an
                ' exception the inner catch returns before the dispose.
                ds = New Data.DataSet
                flagOptimize = False
                flagRelease = False
                flagConverter = False

                'set attribute for file output (option words for the copy process are not attributes;
                'Replace gives Nothing for an empty text)
                writeAttr = If(Replace(Replace(writeAttr, "NOTDELFILE", "", Compare:=CompareMethod.Text), "ONLYCOPY", "", Compare:=CompareMethod.Text), "")
                ' The single-letter test is case-sensitive while the long form is not: "R" and
                ' "useRelease" set Release, but a lone "r" does not.
                If (writeAttr.Contains("R") OrElse writeAttr.ToLower.Contains("userelease")) Then
                    flagRelease = True
                End If

                ' The option words are removed first because NOTDELFILE and ONLYCOPY both contain
                ' "O", and ONLYCOPY also contains "C"; without the removal, "ONLYCOPY" alone would
                ' set Optimize and Converter.
                If (writeAttr.Contains("O") OrElse writeAttr.ToLower.Contains("useoptimize")) Then
                    flagOptimize = True
                End If

                If (writeAttr.Contains("C") OrElse writeAttr.ToLower.Contains("useconverter")) Then
                    flagConverter = True
                End If

                'load as data model
                ds.ReadXml(sPath & sFilename & convExt)

                'Get data table
                For Each dT As DataTable In ds.Tables
                    ' The table name is upper-cased, so any casing of OptiData or OptiDaten
                    ' matches.
                    Select Case dT.TableName.ToUpper
                        Case "OPTIDATA", "OPTIDATEN"
                            'include optimize (if enabled)
                            If (flagOptimize) Then
                                If (Not dT.Columns.Contains("Optimize")) Then
                                    ' Attribute mapping makes WriteXml write the new column as an
                                    ' attribute of each row element, not as a child element.
                                    dT.Columns.Add(New DataColumn("Optimize") With {
                                        .ColumnMapping = MappingType.Attribute})
                                End If
                                For Each r As DataRow In dT.Rows
                                    ' Every row of the table gets the value, so a file with
                                    ' several option rows has all of them flagged.
                                    r.Item("Optimize") = 1
                                Next r
                            End If

                            'include release (if enabled)
                            If (flagRelease) Then
                                If (Not dT.Columns.Contains("Release")) Then
                                    dT.Columns.Add(New DataColumn("Release") With {
                                        .ColumnMapping = MappingType.Attribute})
                                End If
                                For Each r As DataRow In dT.Rows
                                    r.Item("Release") = 1
                                Next r
                            End If

                            'include converter-on-off (if enabled)
                            If (flagConverter) Then
                                If (Not dT.Columns.Contains("ConverterOnOff")) Then
                                    dT.Columns.Add(New DataColumn("ConverterOnOff") With {
                                        .ColumnMapping = MappingType.Attribute})
                                End If
                                For Each r As DataRow In dT.Rows
                                    r.Item("ConverterOnOff") = 1
                                Next r
                            End If
                            'End case
                            Exit For
                    End Select
                Next dT
                ' Overwrites the same converted file it was read from; the original name is
                ' replaced only in the next step.
                ds.WriteXml(sPath & sFilename & convExt)
                'close data set
                ds.Dispose()
            Catch ex As Exception
                cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <PEXP:66>")
                ' A failed read or write leaves the original file untouched, because the delete
                ' and rename below are skipped.
                Exit Sub
            End Try

            'Replace original file with converted file
            Try
                If (My.Computer.FileSystem.FileExists(sPath & sFilename)) Then
                    ' The original must be removed before the rename, since RenameFile fails when
                    ' the new name already exists.
                    My.Computer.FileSystem.DeleteFile(sPath & sFilename)
                End If
                ' RenameFile takes only the new file name, not a path, so the file stays in sPath
                ' under sFilename.
                My.Computer.FileSystem.RenameFile(sPath & sFilename & convExt, sFilename)
            Catch ex As Exception
                cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <PEXP:67>")
            End Try

        Catch
        End Try
    End Sub

    ''' <summary> delete filter header in grid  </summary>
    Private Sub deleteTabFilter()
        Try
            ' Clears the grid's filter bar and the search box; emptying txtFind also fires
            ' txtFind_TextChanged, which restarts the text selection.
            Grid_DelTabFilterbar(gridProductionFiles, "-", txtEditor)
            txtFind.Text = ""
        Catch
        End Try
    End Sub

    ''' <summary> delete selected file from view list  </summary>
    Private Sub deleteFile()
        ' Question text; its "%s" is replaced with the list of entries before the user is asked.
        Dim tmpQ As String
        ' List of the selected entries, built once before the question and reused in the done
        ' message after deletion.
        Dim tmpT As String
        Dim grid As C1TrueDBGrid
        Dim delPath As String
        Dim i, j As Integer
        Dim dr As DialogResult

        Try

            'Show Form for question
            grid = gridProductionFiles
            ' With deletion disabled in the settings, the method does nothing at all, not even
            ' show a hint.
            If (flag_EnableDeletefunc) Then
                ' Unlike the copy, deletion has no current-row fallback: it needs an explicit
                ' selection, or it shows the no-data hint.
                If (grid.SelectedRows.Count) Then
                    'Get question string
                    tmpQ = getResText(LOCAL_TEXTID.QUEST_DEL, Nothing)
                    'list of selected entries
                    tmpT = vbNewLine & Space(60) & vbNewLine & "  "
                    Try
                        'Read all file names
                        For Each i In grid.SelectedRows
                            ' Folder rows are listed and later deleted only when folder selection
                            ' is enabled; otherwise they are skipped silently.
                            If (grid.Columns(FILELISTTABLE_COLNAME(2)).CellText(i).Length = 0) Then
                                'is a folder
                                If (flag_EnableFolderSelect) Then
                                    tmpT &= getResText(LOCAL_TEXTID.SELFOLDER, Nothing) & grid.Columns(FILELISTTABLE_COLNAME(0)).CellText(i) & vbNewLine & "  "
                                End If
                            Else 'is a file
                                tmpT &= getResText(LOCAL_TEXTID.SELFILE, Nothing) & grid.Columns(FILELISTTABLE_COLNAME(0)).CellText(i) & vbNewLine & "  "
                            End If
                        Next i
                    Catch
                    End Try
                    'Create text for question
                    tmpQ = tmpQ.Replace("%s", tmpT & vbNewLine)

                    'Ask user
                    dr = questionAndAnswer(cBase, tmpQ, Nothing, getResText(LOCAL_TEXTID.GRIDNAME, Nothing), Nothing, Nothing)
                    ' Any answer other than Yes leaves every file in place.
                    If (dr = System.Windows.Forms.DialogResult.Yes) Then
                        'Delete all files
                        Try
                            For Each j In grid.SelectedRows
                                'Read file information
                                Try
                                    ' Builds the path from aktOrdner, while mnuOpenFile_Click
                                    ' builds its path from stlActualDir.Text.
                                    delPath = getPath(aktOrdner) & grid.Columns(FILELISTTABLE_COLNAME(0)).CellText(j)
                                    If (grid.Columns(FILELISTTABLE_COLNAME(2)).CellText(j).Length = 0) Then
                                        'is a folder
                                        If (flag_EnableFolderSelect) Then
                                            ' Sends the item to the recycle bin and shows only
                                            ' error dialogs; if the user cancels, an exception is
                                            ' thrown, which the catch below reports before the
                                            ' loop goes on to the next entry.
                                            My.Computer.FileSystem.DeleteDirectory(delPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.ThrowException)
                                            aktFileProcess = grid.Columns(FILELISTTABLE_COLNAME(0)).CellText(j) & " - " & Now.ToShortTimeString
                                        End If
                                    Else 'Is a File
                                        My.Computer.FileSystem.DeleteFile(delPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.ThrowException)
                                        aktFileProcess = grid.Columns(FILELISTTABLE_COLNAME(0)).CellText(j) & " - " & Now.ToShortTimeString
                                    End If
                                Catch ex As Exception
                                    ' A failed entry is reported, and the loop still deletes the
                                    ' rest.
                                    cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <PEXP:63>")
                                End Try
                            Next j
                            'show message Process finished = delete all selected files
                            cBase.msgBoxComm(getResText(LOCAL_TEXTID.DONE_DEL, Nothing) & " " & tmpT, enumLogEntry.UserLog, EventLogEntryType.Information, False)
                            'refresh grid and write data
                            refreshGridView()
                            setInfoText(LOCAL_TEXTID.INFOLINE_DEL)
                        Catch
                        End Try
                    End If
                Else
                    ShowHintMsgBox(getResText(LOCAL_TEXTID.NO_DATASEL, Nothing), getResText(LOCAL_TEXTID.HEADER_DEL, Nothing), getResText(LOCAL_TEXTID.GRIDNAME, Nothing), Me, "$1000$", 20)
                End If
            End If
            grid = Nothing
        Catch
        End Try

    End Sub

#End Region

#Region "Form Result definition"

    ''' <summary>show error line if necessary </summary>
    Private Sub resF_errLine(e As ProjNetMain.clsFormRes.evErrLineArgs) Handles resF.errLine
        ' Error lines are drawn into lblSPS only while the form is shown; a hidden form ignores
        ' them.
        Try
            If (Me.Visible) Then
                ShowErrorInLine(e, Me.lblSPS, Me.BackColor)
            End If
        Catch
        End Try
    End Sub

    ''' <summary> eventhandler for user functions in form (resF_evUserFkt) </summary>
    Private Sub resF_evUserFkt(ByRef e As ProjNetMain.clsFormRes.evUserFktArgs) Handles resF.evUserFkt

        Try
            ' Acts only on key or button release, so one press runs a function once.
            If (Not e.buttonUp) Then Exit Sub
        Catch
        End Try

        'execute user functions
        If (e.fktName = "ProdFileExplorer") OrElse (e.fktName = "ProdFileExplorer") Then
            ' The delete code is reset to the setting value on each call, so a NOTDELFILE given
            ' before does not carry over to the next call.
            aktDelcode = baseDelCode
            'Read delete code
            Try
                If (e.parameter IsNot Nothing) Then
                    Dim ar As String()
                    ' Parameters are separated by "/"; for example, "R/NOTDELFILE" yields "R" and
                    ' "NOTDELFILE", and the second one clears the delete code.
                    ar = e.parameter.Split(CType("/", Char))
                    If (ar.Count > 0) Then
                        'Read all parameter
                        For Each tmpP As String In ar
                            Select Case tmpP.ToUpper
                                ' The match is case-insensitive through ToUpper, and the loop
                                ' stops at the first option word found.
                                Case "NOTDELFILE", "ONLYCOPY"
                                    'Clear delcode
                                    aktDelcode = 0
                                    Exit For
                                Case Else
                            End Select
                        Next
                    End If
                End If
            Catch
            End Try
            Try
                'execute user functions
                If (e.fktName = "ProdFileExplorer") OrElse (e.fktName = "ProdFileExplorer") Then
                    Select Case e.subFktName
                        ' SHOW is handled even while the form is hidden, because ShowDir(False) is
                        ' the call that brings up the directory view.
                        Case FRMRESFKEY_SHOW
                            'Only a directory display for dialog
                            ShowDir(False)
                            e.handled = True
                            Exit Sub
                        Case Else
                            'Other functions, show only if form is visible
                            If (Me.Visible) Then
                                'Check which key is used and handle the event (set e.handled to true)
                                Select Case e.subFktName
                                    ' The keyCode text and the ctrl flag are passed on, so ShowDir
                                    ' receives the key modifiers of the trigger.
                                    Case LOCFRMRESFKEY_SELECTPATH
                                        'show actual path selected ! setting
                                        ShowDir(e.path, True, False, False, e.keyCode.ToString, e.ctrl)
                                        e.handled = True
                                    Case LOCFRMRESFKEY_SELECTBASE
                                        'select base path
                                        ShowDir(aktSrcPath, True, False, False, e.keyCode.ToString, e.ctrl)
                                        e.handled = True
                                    Case LOCFRMRESFKEY_SELECTUSB
                                        'show actual path selected  ! setting
                                        ShowDir(e.path, True, True, False, e.keyCode.ToString, e.ctrl)
                                        e.handled = True
                                    Case LOCFRMRESFKEY_REFRESHFRM
                                        'refresh form data
                                        refreshForm(0)
                                        e.handled = True
                                    Case LOCFRMRESFKEY_DESELECTALL
                                        'remove all user select (only if FolderTreeView is focussed)
                                        gridFileSelectDeselect(False)
                                        e.handled = True
                                    Case LOCFRMRESFKEY_PATH_UP
                                        'select parent directory of actual path
                                        directoryUp()
                                        e.handled = True
                                    Case LOCFRMRESFKEY_SHOWTARGET
                                        'show target Path (paramters or setting)
                                        ShowDir(aktTrgPath, True, False, False, e.keyCode.ToString, e.ctrl)
                                        e.handled = True
                                    Case LOCFRMRESFKEY_COPYTOPROD
                                        'copy selected files into production environment
                                        copyToProduction(False)
                                        e.handled = True
                                    Case LOCFRMRESFKEY_COPYALL
                                        'copy all files into production environment
                                        copyToProduction(True)
                                        e.handled = True
                                    Case LOCFRMRESFKEY_FUNCTOPROD
                                        'copy all selected files into production environment
                                        writeToProduction(If(e.parameter, "").Trim)
                                        e.handled = True
                                    Case LOCFRMRESFKEY_DELFILTER
                                        'reset tabfilter
                                        deleteTabFilter()
                                        e.handled = True
                                    Case LOCFRMRESFKEY_EXIT
                                        'Close actual form                        
                                        Me.Close()
                                        ' Goes through frmExplorer_FormClosing, which hides the
                                        ' visible form instead of closing it.
                                        e.handled = True
                                End Select
                            Else
                                'set handeled for visble false
                                e.handled = True
                            End If
                    End Select

                End If
            Catch
            End Try
        End If

    End Sub

    ''' <summary> eventhandler - refresh form if neccessary (resF_refreshForm) </summary>
    Private Sub resF_refreshForm() Handles resF.refreshForm
        'set resizing locked (from project settings)
        setFieldSizingLocked(cBase.LockResize <> 0)
        'show or hide folder tree
        setShowFolder(GetCheckedSettingParameter(FormSettings.add(FRMRES_FOLDERTREEDISPL, "0"), False))
        'Refresh language
        refreshLanguage()
    End Sub

#End Region


#Region "Handles, which is part of this class ..."

    ''' <summary>Handles FormClosing</summary>
    Private Sub frmExplorer_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing      'FormclosingEventArgs
        ' When the user closes the visible form, the close is cancelled and the form is hidden, so
        ' the instance and its state stay in place for the next ShowDir; other close reasons close
        ' it normally.
        Try
            Select Case e.CloseReason
                Case CloseReason.UserClosing
                    If (Me.Visible) Then
                        e.Cancel = True
                        Me.Hide()
                    End If
            End Select
        Catch
        End Try
    End Sub

    '''<summary>Handles SettingsSaved</summary>
    Private Sub projSettings_SettingsSaved() Handles ProjSettings.SettingsSaved
        ' A full refresh (mode 2) runs only when the grid display format for "ProdFileExplorer"
        ' has changed.
        Try
            'check if changed
            If (BaseGridDisplFormat.HasChanged("ProdFileExplorer")) Then
                'Refresh form (full)
                refreshForm(2)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Handles SettingsSaved</summary>
    Private Sub formSettings_SettingsSaved() Handles FormSettings.SettingsSaved
        ' Refresh mode for setFrmColorSchema: it stays 0 unless the schema or the alternating row
        ' color changed, in which case it is 2.
        Dim mod1 As Integer
        Try

            ' When the folder-tree or folder-select setting changes, the new flag is applied and
            ' the source directory is reloaded, so the grid matches the new setting.
            If (GetChangedSettingParameter(FormSettings.item(FRMRES_FOLDERTREEDISPL), False, flag_FolderTreeDisplay)) Then
                setShowFolder(flag_FolderTreeDisplay)
                'refresh folder grid data and ListGrid
                ShowDir(aktSrcPath, True, False, False, "", Nothing)
            End If
            ' The text "0#99" is passed with the message mode; its bit 0 controls the copy
            ' confirmation in copyToProduction.
            If (GetChangedSettingParameter(FormSettings.item(FRMRES_MSGDISPL), 0, iMode_ShowApplMsg, "0#99")) Then
                setShowApplMsg(iMode_ShowApplMsg)
            End If
            If (GetChangedSettingParameter(FormSettings.item(FRMRES_FOLDERSELECT), False, flag_EnableFolderSelect)) Then
                setEnableFolderSelection(flag_EnableFolderSelect)
                'refresh folder grid data and ListGrid
                ShowDir(aktSrcPath, True, False, False, "", Nothing)
            End If
            If (GetChangedSettingParameter(FormSettings.item(FRMRES_ENABLEDEL), False, flag_EnableDeletefunc)) Then
                setEnableDeleteFunc(flag_EnableDeletefunc)
            End If
            ' Only updates iFocusTo, with no further action here.
            GetChangedSettingParameter(FormSettings.item(FRMRES_FOCUSTO), 0, iFocusTo, "0#3")

            'Change path for operations, ifnot using path from Extern
            If (Not flag_PathFromExtern) Then
                ' The setting paths are resolved against aktSelAppPath, with "C:\" as the default
                ' source and "Prod" as the default target.
                aktSrcPath = getFullPath(aktSelAppPath, GetCheckedSettingParameter(FormSettings.item(FRMRES_FILESRCPATH), "C:\"))
                aktTrgPath = getFullPath(aktSelAppPath, GetCheckedSettingParameter(FormSettings.item(FRMRES_FILETRGPATH), "Prod"))
                'Change extension list
                setExtensionList(GetCheckedSettingParameter(FormSettings.item(FRMRES_FILEEXT), "XML"))

                ' Base delete code that resF_evUserFkt copies into aktDelcode on each call.
                baseDelCode = GetCheckedSettingParameter(FormSettings.item(FRMRES_COPYANDDEL), 0, "0#15")
            End If

            'read correct schema -> set new color data
            If (GetChangedSettingParameter(FormSettings.item(FRMRES_DISPLSCHEMA), "Base", frmSchemaName)) Then
                mod1 = 2
            End If
            If (GetChangedSettingParameter(FormSettings.item(FRMRES_GRIDALTERNATING), "", gridAltRowColorSetting)) Then
                mod1 = 2
            End If
            ' Called on every save; mod1 is 2 only when a color setting changed.
            setFrmColorSchema(mod1)

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <PEXP:  90>")
        End Try
    End Sub

    ''' <summary> find text in Grid</summary>
    Private Sub txtFind_TextChanged(sender As Object, e As EventArgs) Handles txtFind.TextChanged
        Try
            ' Starts a countdown of two timer ticks; UpdateTimer_Tick runs the second selection
            ' pass when it reaches 0, and each keystroke restarts the count.
            iSelectOverText = 2
            ' Immediate selection by the search text; the delayed pass follows from the timer.
            gridFileSelectDeselect(True, txtFind.Text)
        Catch
        End Try
    End Sub

    'Show or hide context menues
    Private Sub mnuFile_DropDownOpening(sender As Object, e As EventArgs) Handles mnuFile.DropDownOpening
        ' The file menu items are enabled in full only when the folder tree does not have the
        ' focus.
        setMnuItems(Not trvVerzeichnis.Focused)
    End Sub
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cMnuEditData.Opening
        setMnuItems(True)
    End Sub

    ''' <summary> change actual directory </summary>
    Private Sub stlActualDir_TextChanged(sender As Object, e As EventArgs) Handles stlActualDir.TextChanged
        Try
            ' The status icon shows whether the directory on show is the target path or a source
            ' path.
            If (stlActualDir.Text = aktTrgPath) Then
                stlActualDir.Image = mnuShowTrgPath.Image
            Else
                stlActualDir.Image = mnuShowSrcPath.Image
            End If
        Catch
        End Try
    End Sub

    ''' <summary> update timer and file thread for refresh </summary>
    Private Sub UpdateTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdateTimer.Tick

        Try
            'Wait for background thread
            If (iSelectOverText > 0) Then
                ' Counts down the debounce started in txtFind_TextChanged; at 0 the search runs
                ' once with the current text.
                iSelectOverText -= 1
                'run only element
                If (iSelectOverText = 0) Then
                    gridFileSelectDeselect(txtFind.Text)
                End If
            End If

            'Reader background worker thread data 
            With fileBgWorkerData
                ' Polls the background reader on each tick; after an error or a finished read, the
                ' data is reset with resetClass before the next poll.
                Select Case .State
                    Case fileBgWorkData.workState.WORK_ERROR
                        'show read error
                        cBase.msgBoxComm(.errString, True)
                        Cursor = Windows.Forms.Cursors.Default
                        .resetClass()
                    Case fileBgWorkData.workState.IS_ACTIVE
                        setInfoText(LOCAL_TEXTID.BGLOAD_RUNS)
                    Case fileBgWorkData.workState.WORK_OK
                        'read file and write display
                        getData(fileBgWorkerData.filePath, fileBgWorkerData)
                        setInfoText(fileBgWorkerData.storedMsgID)
                        Cursor = Windows.Forms.Cursors.Default
                        .resetClass()
                End Select
            End With
        Catch
        End Try

    End Sub

    ''' <summary> open production run files</summary>
    Private Sub mnuOpenFile_Click(sender As Object, e As EventArgs) Handles mnuOpenFile.Click
        Dim grid As C1TrueDBGrid

        Try
            'Open selected file(s)
            grid = gridProductionFiles
            ' An empty grid does nothing; with no selection, only the current row is opened.
            If (grid.RowCount) Then
                'check if more than one row selected
                If (grid.SelectedRows.Count > 0) Then
                    Dim delPath As String
                    Dim i As Boolean
                    For Each j As Integer In grid.SelectedRows
                        delPath = getPath(stlActualDir.Text) & grid.Columns(FILELISTTABLE_COLNAME(0)).CellText(j)
                        ' An empty third column marks a directory, which is passed to openfile as
                        ' its first argument.
                        i = (grid.Columns(FILELISTTABLE_COLNAME(2)).CellText(j).Length = 0)            'is Directory
                        openfile(i, delPath)
                    Next j
                Else
                    'Open single file
                    Dim delPath As String
                    Dim i As Boolean
                    delPath = getPath(stlActualDir.Text) & grid.Columns(FILELISTTABLE_COLNAME(0)).CellText(grid.Row)
                    i = (grid.Columns(FILELISTTABLE_COLNAME(2)).CellText(grid.Row).Length = 0)          'is Directory
                    openfile(i, delPath)
                End If
            End If
            grid = Nothing
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <PEXP:20>")
        End Try

    End Sub

#Region "Production menu"
    ''' <summary> copy file to production folder, Folder are ignored </summary>
    Private Sub mnuCopyToProd_Click(sender As Object, e As EventArgs) Handles mnuCopyToProd.Click, cMnuCopyToProd.Click
        ' Selected rows, or the current row if none are selected, are copied with an empty
        ' writeAttr.
        copyToProduction(False)
    End Sub

    ''' <summary> copy all file to production folder, Folder are ignored </summary>
    Private Sub mnuCopyAllToProd_Click(sender As Object, e As EventArgs) Handles mnuCopyAllToProd.Click
        ' Every file row in the grid is copied, whatever the selection.
        copyToProduction(True)
    End Sub

    ''' <summary> copy all selected file to production folder with release process</summary>
    Private Sub mnuReleaseToProd_Click(sender As Object, e As EventArgs) Handles mnuRelaeaseToProd.Click
        ' Passes "R", which writeXmlAttribute reads as the Release flag, for the selected or
        ' current rows.
        writeToProduction("R")
    End Sub

#End Region

#End Region


End Class
