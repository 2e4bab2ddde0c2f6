Imports System.IO
Imports System.Xml
Imports Microsoft.Win32.TaskScheduler

Partial Class frmBackupCfg
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The backup programs and the batch calls of a project stand in this file of its batch folder
    ''' (App_Path\&lt;batch folder&gt;). Group and description are kept in the language they were
    ''' entered in; their translations are user texts keyed by the batch ident.
    ''' </summary>
    Private Const BACKUPCFG_FILE As String = "BackupConfig.xml"

#Region "Info list and info line"
    ''' <summary>One line of the info list: the label text of the id and the info.</summary>
    Private Sub batchInfoShow(ByVal id As LOCAL_TEXTID, ByVal info As String)
        Try
            Dim item As New ListViewItem(getResText(id, Nothing), lvBackupInfo.Groups(0))
            item.SubItems.Add(info)
            lvBackupInfo.Items.Add(item)
        Catch
        End Try
    End Sub

    Private Sub batchInfoClear()
        Try
            lvBackupInfo.Items.Clear()
            lvBackupInfo.Groups(0).Header = ""
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Shows a message text in the info line. "%s" takes the text; a text "a#b" fills "%s1" and
    ''' "%s2". LOCAL_TEXTID.MAX clears the line.
    ''' </summary>
    Private Sub setInfoText(ByVal id As LOCAL_TEXTID, ByVal text As String)
        Try
            aktInfoID = id
            aktInfoText = text
            If id = LOCAL_TEXTID.MAX Then
                lblInfo.Text = ""
                Exit Sub
            End If
            Dim msg As String = getResText(id, Nothing)
            Dim parts() As String = text.Split("#"c)
            If parts.Length > 1 Then
                msg = msg.Replace("%s1", parts(0)).Replace("%s2", parts(1))
            ElseIf msg.Contains("%s") Then
                msg = msg.Replace("%s", text)
            Else
                msg &= " " & text
            End If
            lblInfo.Text = msg
        Catch
        End Try
    End Sub

    Private Sub showProgressBar(ByVal showBar As Boolean, ByVal setBar As Boolean, ByVal max As Integer, ByVal stepping As Integer, ByVal styleMarquee As Boolean)
        modABTools.ShowProgressBar(progressBar.ProgressBar, showBar, setBar, max, stepping, styleMarquee)
        progressBar.Visible = progressBar.ProgressBar.Visible
    End Sub
#End Region

#Region "Backup programs"
    ''' <summary>Row index of the backup program of this type (code), -1 if there is none.</summary>
    Private Function getBackupProgExeID(ByVal bakTyp As String) As Integer
        Try
            For i As Integer = 0 To dtBackupProgList.Rows.Count - 1
                If String.Compare(CStr(dtBackupProgList.Rows(i)(Local_Text(LOCAL_TEXTID.COLBAK_PPRGCODE))), bakTyp.Trim, True) = 0 Then Return i
            Next
        Catch
        End Try
        Return -1
    End Function

    ''' <summary>Value of a column of the backup program in row idx, "" if there is none.</summary>
    Private Function getBackupProgData(ByVal idx As Integer, ByVal colName As String) As String
        Try
            If idx >= 0 AndAlso idx < dtBackupProgList.Rows.Count Then Return dtBackupProgList.Rows(idx)(colName).ToString
        Catch
        End Try
        Return ""
    End Function

    ''' <summary>Version info of a backup program file, Nothing if it can't be read.</summary>
    Private Function getBackupProgrammInfos(ByVal exePath As String) As FileVersionInfo
        Try
            If File.Exists(exePath) Then Return FileVersionInfo.GetVersionInfo(exePath)
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The task folder of PBACKUP is inserted in front of its command lines when they have none
    ''' ("taskdir wird dynamisch eingefügt").
    ''' </summary>
    Private Function getCheckedCmdParam(ByVal bakTyp As String, ByRef cmdLine As String, ByRef cmdEdit As String) As Boolean
        If bakTyp.ToUpper <> BACKUPTYP_PERSBACKUP Then Return False
        Dim changed As Boolean = False
        If Not cmdLine.ToLower.Contains("/taskdir:") Then cmdLine = "/taskdir:%pBAppl\ " & cmdLine : changed = True
        If Not cmdEdit.ToLower.Contains("/taskdir:") Then cmdEdit = "/taskdir:%pBAppl\ " & cmdEdit : changed = True
        Return changed
    End Function

    ''' <summary>
    ''' Adds a backup program (a non-empty code) to the list and writes the list to the batch
    ''' folder's configuration file.
    ''' </summary>
    Private Sub writeBackupProgList(ByVal code As String, ByVal exePath As String, ByVal cfgExt As String, ByVal cmdLine As String, ByVal cmdEdit As String)
        Try
            If code.Length > 0 Then
                getCheckedCmdParam(code, cmdLine, cmdEdit)
                Dim row As DataRow = dtBackupProgList.NewRow
                row(Local_Text(LOCAL_TEXTID.COLBAK_PPRGCODE)) = code
                row(Local_Text(LOCAL_TEXTID.COLBAK_EXEPATH)) = exePath
                row(Local_Text(LOCAL_TEXTID.COLBAK_CFGEXT)) = cfgExt
                row(Local_Text(LOCAL_TEXTID.COLBAK_CMDLINE)) = cmdLine
                row(Local_Text(LOCAL_TEXTID.COLBAK_CMDEDIT)) = cmdEdit
                dtBackupProgList.Rows.Add(row)
            End If
            writeBackupConfigFile(tslActProjName.Text)
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <BCFG:60>")
        End Try
    End Sub
#End Region

#Region "Arguments"
    ''' <summary>
    ''' Builds a command line: "%args" takes the command line of the backup program (its edit
    ''' line with forEdit), then the pseudo variables are filled. %sDate and %sTime are left for
    ''' the helper program unless withTimeArgs.
    ''' </summary>
    Private Function getArguments(ByVal cmd As String, ByVal progID As Integer, ByVal forEdit As Boolean, ByVal withTimeArgs As Boolean) As String
        Dim ret As String = cmd
        Try
            If forEdit Then
                ret = getBackupProgData(progID, Local_Text(LOCAL_TEXTID.COLBAK_CMDEDIT)) & " " & killArguments(cmd)
            Else
                ret = ret.Replace(cmdArgs(0), getBackupProgData(progID, Local_Text(LOCAL_TEXTID.COLBAK_CMDLINE)))
            End If
            ret = ret.Replace(cmdArgs(1), txtLocalPath.Text)
            ret = ret.Replace(cmdArgs(2), txtNetPath.Text)
            ret = ret.Replace(cmdArgs(3), txtSpecPath.Text)
            ret = ret.Replace(cmdArgs(5), tslActProjName.Text & "\" & txtBatchPath.Text)
            ret = ret.Replace(cmdArgs(4), tslActProjName.Text)
            ret = ret.Replace(cmdArgs(6), getBackupProgData(progID, Local_Text(LOCAL_TEXTID.COLBAK_EXEPATH)))
            If withTimeArgs Then
                ret = ret.Replace(cmdArgs(7), Now.ToShortDateString)
                ret = ret.Replace(cmdArgs(8), Now.ToLongTimeString)
            End If
            ret = ret.Replace(cmdArgs(9), Now.ToString("yyyy-MM-dd"))
            ret = ret.Replace(cmdArgs(10), Now.ToString("HH-mm-ss"))
            ret = ret.Replace(cmdArgs(11), txtProjNumber.Text)
        Catch
        End Try
        Return ret.Trim
    End Function

    ''' <summary>The file name of a batch command: the command without switches and pseudo variables.</summary>
    Private Function killArguments(ByVal cmd As String) As String
        Dim parts As New List(Of String)
        For Each part As String In cmd.Split(" "c)
            If part.Length > 0 AndAlso Not part.StartsWith("%") AndAlso Not part.StartsWith("/") AndAlso Not part.StartsWith("-") Then parts.Add(part)
        Next
        Return String.Join(" ", parts)
    End Function
#End Region

#Region "Batch list"
    ''' <summary>
    ''' Reads the backup programs and batch calls of the project into the lists. selIdent selects
    ''' that batch; refresh also renews the favorites and the info of the selected batch.
    ''' </summary>
    Private Sub getBatchList(ByVal projPath As String, ByVal selIdent As String, ByVal refresh As Boolean)
        Try
            dtBackupProgList.Rows.Clear()
            dtBackupBatchList.Rows.Clear()
            Dim cfgFile As String = projPath & "\" & txtBatchPath.Text & "\" & BACKUPCFG_FILE
            If File.Exists(cfgFile) Then
                Dim doc As New XmlDocument
                doc.Load(cfgFile)
                For Each node As XmlNode In doc.DocumentElement.SelectNodes("BackupProg")
                    Dim row As DataRow = dtBackupProgList.NewRow
                    row(Local_Text(LOCAL_TEXTID.COLBAK_PPRGCODE)) = xmlAttr(node, "Code")
                    row(Local_Text(LOCAL_TEXTID.COLBAK_EXEPATH)) = xmlAttr(node, "ExePath")
                    row(Local_Text(LOCAL_TEXTID.COLBAK_CFGEXT)) = xmlAttr(node, "CfgExt")
                    row(Local_Text(LOCAL_TEXTID.COLBAK_CMDLINE)) = xmlAttr(node, "CmdLine")
                    row(Local_Text(LOCAL_TEXTID.COLBAK_CMDEDIT)) = xmlAttr(node, "CmdEdit")
                    dtBackupProgList.Rows.Add(row)
                Next
                For Each node As XmlNode In doc.DocumentElement.SelectNodes("Batch")
                    Dim row As DataRow = dtBackupBatchList.NewRow
                    row(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)) = xmlAttr(node, "Descr")
                    row(Local_Text(LOCAL_TEXTID.COLBATCH_GROUP)) = xmlAttr(node, "Group")
                    row(Local_Text(LOCAL_TEXTID.COLBATCH_CMD)) = xmlAttr(node, "Cmd")
                    row(Local_Text(LOCAL_TEXTID.COLBATCH_TYP)) = xmlAttr(node, "Type")
                    row(Local_Text(LOCAL_TEXTID.COLBATCH_IDENT)) = xmlAttr(node, "Ident")
                    dtBackupBatchList.Rows.Add(row)
                Next
            End If
            getTranslationToBackupList()

            If selIdent.Length > 0 Then
                For i As Integer = 0 To dtBackupBatchList.DefaultView.Count - 1
                    If CStr(dtBackupBatchList.DefaultView(i)(Local_Text(LOCAL_TEXTID.COLBATCH_IDENT))) = selIdent Then gridBackupBatches.Row = i
                Next
            End If
            If refresh Then
                setQuickCallButton()
                If gridBackupBatches.RowCount > 0 Then
                    loadBatchData("", projPath & "\" & txtBatchPath.Text)
                Else
                    batchInfoClear()
                End If
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <BCFG:61>")
        End Try
    End Sub

    Private Function xmlAttr(ByVal node As XmlNode, ByVal name As String) As String
        If node.Attributes(name) Is Nothing Then Return ""
        Return node.Attributes(name).Value
    End Function

    ''' <summary>
    ''' Adds a batch call (a non-empty description) with its translations and writes the lists to
    ''' the batch folder's configuration file.
    ''' </summary>
    Private Sub writeBatchToBackupXML(ByVal projPath As String, ByVal group As String, ByVal descr As String, ByVal cmd As String, ByVal bakTyp As String, ByVal ident As String)
        Try
            If descr.Length > 0 Then
                ident = getUniqueText(ident, LOCAL_TEXTID.COLBATCH_IDENT, descr)
                Dim row As DataRow = dtBackupBatchList.NewRow
                row(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)) = descr
                row(Local_Text(LOCAL_TEXTID.COLBATCH_GROUP)) = group
                row(Local_Text(LOCAL_TEXTID.COLBATCH_CMD)) = cmd
                row(Local_Text(LOCAL_TEXTID.COLBATCH_TYP)) = bakTyp
                row(Local_Text(LOCAL_TEXTID.COLBATCH_IDENT)) = ident
                dtBackupBatchList.Rows.Add(row)
                setTranslationData(LANGUAGEKEY_GROUP, ident, group)
                setTranslationData(LANGUAGEKEY_DESCR, ident, descr)
            End If
            writeBackupConfigFile(projPath)
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <BCFG:62>")
        End Try
    End Sub

    Private Sub writeBackupConfigFile(ByVal projPath As String)
        Dim folder As String = projPath & "\" & txtBatchPath.Text
        If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
        Dim doc As New XmlDocument
        doc.AppendChild(doc.CreateXmlDeclaration("1.0", "utf-8", Nothing))
        Dim root As XmlElement = doc.AppendChild(doc.CreateElement("BackupConfig"))
        For Each row As DataRow In dtBackupProgList.Rows
            Dim el As XmlElement = root.AppendChild(doc.CreateElement("BackupProg"))
            el.SetAttribute("Code", row(Local_Text(LOCAL_TEXTID.COLBAK_PPRGCODE)).ToString)
            el.SetAttribute("ExePath", row(Local_Text(LOCAL_TEXTID.COLBAK_EXEPATH)).ToString)
            el.SetAttribute("CfgExt", row(Local_Text(LOCAL_TEXTID.COLBAK_CFGEXT)).ToString)
            el.SetAttribute("CmdLine", row(Local_Text(LOCAL_TEXTID.COLBAK_CMDLINE)).ToString)
            el.SetAttribute("CmdEdit", row(Local_Text(LOCAL_TEXTID.COLBAK_CMDEDIT)).ToString)
        Next
        For Each row As DataRow In dtBackupBatchList.Rows
            Dim el As XmlElement = root.AppendChild(doc.CreateElement("Batch"))
            el.SetAttribute("Ident", row(Local_Text(LOCAL_TEXTID.COLBATCH_IDENT)).ToString)
            el.SetAttribute("Group", row(Local_Text(LOCAL_TEXTID.COLBATCH_GROUP)).ToString)
            el.SetAttribute("Descr", row(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)).ToString)
            el.SetAttribute("Cmd", row(Local_Text(LOCAL_TEXTID.COLBATCH_CMD)).ToString)
            el.SetAttribute("Type", row(Local_Text(LOCAL_TEXTID.COLBATCH_TYP)).ToString)
        Next
        doc.Save(folder & "\" & BACKUPCFG_FILE)
    End Sub

    ''' <summary>Group and description of each batch in the current language, where translated.</summary>
    Private Sub getTranslationToBackupList()
        Try
            aktBackupListLanguage = cBase.getCurrendLangString()
            For Each row As DataRow In dtBackupBatchList.Rows
                Dim ident As String = row(Local_Text(LOCAL_TEXTID.COLBATCH_IDENT)).ToString
                Dim txt As String = cBase.getLanguageResStr("", "~user.txt~" & LANGUAGEKEY_GROUP & ident, aktBackupListLanguage)
                If txt IsNot Nothing AndAlso txt.Trim.Length > 0 Then row(Local_Text(LOCAL_TEXTID.COLBATCH_GROUP)) = txt.Trim
                txt = cBase.getLanguageResStr("", "~user.txt~" & LANGUAGEKEY_DESCR & ident, aktBackupListLanguage)
                If txt IsNot Nothing AndAlso txt.Trim.Length > 0 Then row(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)) = txt.Trim
            Next
        Catch
        End Try
    End Sub

    Private Sub expandGroupBatchList()
        gridBackupBatches.ExpandGroupRow(-1, True)
    End Sub

    Private Sub collapseGroupBatchList()
        gridBackupBatches.CollapseGroupRow(-1)
    End Sub

    ''' <summary>Checks the job files of all PBACKUP batches and shows the faulty ones.</summary>
    Private Function checkBatchPBackupFiles() As Boolean
        Dim errText As String = ""
        Try
            For Each row As DataRow In dtBackupBatchList.Rows
                If row(Local_Text(LOCAL_TEXTID.COLBATCH_TYP)).ToString.ToUpper = BACKUPTYP_PERSBACKUP Then
                    Dim ident As String = row(Local_Text(LOCAL_TEXTID.COLBATCH_IDENT)).ToString
                    Dim addErr As String = ""
                    If Not checkBatchData(ident, tslActProjName.Text & "\" & txtBatchPath.Text, True, addErr, True) Then
                        errText &= getResText(LOCAL_TEXTID.HINT_ERR, Nothing).Replace("%s", ident) & vbNewLine & addErr & vbNewLine
                    End If
                End If
            Next
            If errText.Length > 0 Then ShowHintMsgBox(errText, Nothing, getResText(LOCAL_TEXTID.HEADERBATCHES_TEXT, Nothing), Me, "$1000$", 20)
        Catch
        End Try
        Return errText.Length = 0
    End Function
#End Region

#Region "Configuration"
    ''' <summary>
    ''' Stores the paths, rewrites the PBACKUP job files and the BAT batch, and reports the count.
    ''' </summary>
    Private Function writeProjectBackupConfig() As Boolean
        Try
            FormSettings.Item(FRMRES_BACKUPNAME) = txtProjNumber.Text
            FormSettings.Item(FRMRES_BACKUPDIR) = txtLocalPath.Text
            FormSettings.Item(FRMRES_BACKUPNET) = txtNetPath.Text
            FormSettings.Item(FRMRES_BACKUPSPC) = txtSpecPath.Text
            If writeBatchPBackupFiles() AndAlso writeBatchBATFile() Then
                setInfoText(LOCAL_TEXTID.BAKCFG_DONE, aktInfoText)
                Return True
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <BCFG:63>")
        End Try
        Return False
    End Function

    ''' <summary>Sets the batch folder (under the project path); reload reads its lists again.</summary>
    Private Sub setCfgBatchfolder(ByVal folder As String, ByVal reload As Boolean)
        txtBatchPath.Text = folder
        setActualPathInfos()
        If reload Then getBatchList(tslActProjName.Text, "", True)
    End Sub

    Private Sub setActualPathInfos()
        Try
            tslActProjName.Text = aktAppPath
            tslActProjName.ToolTipText = aktAppPath & "\" & txtBatchPath.Text
        Catch
        End Try
    End Sub

    ''' <summary>Project name of a project path: its last folder (X:\AT95462 gives AT95462).</summary>
    Private Function getProjectName(ByVal projPath As String) As String
        Try
            Return Path.GetFileName(projPath.TrimEnd("\"c))
        Catch
            Return ""
        End Try
    End Function
#End Region

#Region "Form display"
    Private Sub setMnuVisible()
        Me.Visible = True
        If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
        Me.BringToFront()
        setAllEnabledMenuFields(True)
    End Sub

    ''' <summary>
    ''' Enables the menu entries for the selected tab and rows; withTabData also reads the task
    ''' list when the task tab is shown.
    ''' </summary>
    Private Sub setAllEnabledMenuFields(ByVal withTabData As Boolean)
        Try
            Dim batchSel As Boolean = gridBackupBatches.RowCount > 0 AndAlso gridBackupBatches.Row >= 0
            Dim onCalls As Boolean = (tabBackup.SelectedIndex = TABPAGESBackupIndex.TABP_CALLs)
            mnuCallBatch.Enabled = onCalls AndAlso batchSel
            cMnuCallBatch.Enabled = batchSel
            mnuCallBackupPrg.Enabled = batchSel
            mnuEditBatch.Enabled = batchSel
            cMnuEditBatch.Enabled = batchSel
            mnuEditBefehlsCmd.Enabled = batchSel
            cMnuEditBefehlsCfg.Enabled = batchSel
            mnuDelete.Enabled = batchSel
            mnuDeleteBatch.Enabled = batchSel
            cMnuDelete.Enabled = batchSel
            cMnuAddQuickCall.Enabled = batchSel
            mnuNewBatch.Enabled = dtBackupProgList.Rows.Count > 0
            cMnuNewBatch.Enabled = mnuNewBatch.Enabled
            cMnuStartTask.Enabled = gridTimerTasks.RowCount > 0
            cMnuDeleteTask.Enabled = gridTimerTasks.RowCount > 0
            btnWriteToScheduler.Enabled = batchSel
            If withTabData AndAlso tabBackup.SelectedIndex = TABPAGESBackupIndex.TABP_TASKs Then
                getTasksFromScheduler("")
                visibleTimeplan()
            End If
        Catch
        End Try
    End Sub

    Private Sub visibleTimeplan()
        grpDaily.Visible = rbDaily.Checked
        grpWeekly.Visible = rbWeekly.Checked
        grpMonthly.Visible = rbMonthly.Checked
    End Sub
#End Region

#Region "Scheduler"
    ''' <summary>
    ''' Lists the tasks of the project's task folder (root folder for scheduler version 1); a
    ''' non-empty filter keeps the tasks whose name contains it.
    ''' </summary>
    Private Sub getTasksFromScheduler(ByVal filter As String)
        Try
            dtTasksList.Rows.Clear()
            Using ts As TaskService = newTaskService()
                Dim folder As TaskFolder = ts.RootFolder
                If aktTaskSchedulerVersion = 2 Then folder = ts.RootFolder.SubFolders(getTaskPrivalixFolderIndex())
                For Each tsk As Task In folder.Tasks
                    If filter.Length = 0 OrElse tsk.Name.Contains(filter) Then
                        Dim row As DataRow = dtTasksList.NewRow
                        row(Local_Text(LOCAL_TEXTID.COLTP_DESCR)) = tsk.Name
                        row(Local_Text(LOCAL_TEXTID.COLTP_NEXTRUN)) = tsk.NextRunTime.ToString
                        row(Local_Text(LOCAL_TEXTID.COLTP_LASTRUN)) = tsk.LastRunTime.ToString
                        row(Local_Text(LOCAL_TEXTID.COLTP_LASTRES)) = tsk.LastTaskResult.ToString
                        row(Local_Text(LOCAL_TEXTID.COLTP_TRIGGER)) = If(tsk.Definition.Triggers.Count > 0, tsk.Definition.Triggers(0).ToString, "")
                        row(Local_Text(LOCAL_TEXTID.COLTP_CALL)) = tsk.Definition.RegistrationInfo.Description
                        row(Local_Text(LOCAL_TEXTID.COLTP_ACTION)) = If(tsk.Definition.Actions.Count > 0, tsk.Definition.Actions(0).ToString, "")
                        dtTasksList.Rows.Add(row)
                    End If
                Next
            End Using
        Catch ex As Exception
            ShowHint(ex.Message, "getTasksFromScheduler", "Message from internal function:", True)
        End Try
    End Sub
#End Region

#Region "Process exits"
    ''' <summary>A batch has ended: report it and show the batch info (last backup) anew.</summary>
    Private Sub threadsSafed_BatchExited()
        Try
            setInfoText(LOCAL_TEXTID.BAK_DONE, aktBatchCall & "#" & Now.ToLocalTime)
            If gridBackupBatches.RowCount > 0 Then loadBatchData(aktBatchCall, aktBatchPath)
            refreshQuickCallButtons()
        Catch
        End Try
    End Sub

    ''' <summary>The editor has ended: a new edit may start, and the edited job is shown anew.</summary>
    Private Sub threadsSafed_EditExited()
        aktEditCall = False
        Try
            If gridBackupBatches.RowCount > 0 Then loadBatchData("", tslActProjName.Text & "\" & txtBatchPath.Text)
            refreshQuickCallButtons()
        Catch
        End Try
    End Sub
#End Region

End Class
