' Lets the user keep backup batch calls, backup program definitions and scheduled tasks for a
' project folder, and runs those batches. Outside callers can show the form for a path, run a
' batch by description or ident, or start any program. Function keys from the resource class also
' reach these routines, through resF_evUserFkt. Each batch run goes through the single shared
' Proc, and its Exited event is marshalled back to the UI thread. The constructor needs cBase
' before initForm, and initForm needs ResF and the settings before the grids and batch list load.
' Closing by the user only hides the form; CloseForm really disposes it.
Option Explicit On
Imports ProjNetMain
Imports C1.Win.C1TrueDBGrid
Imports Microsoft.Win32.TaskScheduler

Partial Class frmBackupCfg
    Inherits System.Windows.Forms.Form
#Region "privte Const"
#End Region
#Region "public Const"
#End Region
#Region "private or public Structure"
#End Region
#Region "private vars"
    ''' <summary>
    ''' The one process used for every batch run, so only one batch can run at a time. It is created
    ''' here so that ShellExcecuteBatch can read StartInfo.FileName (empty until the first run)
    ''' without a null check. WithEvents ties its Exited event to proc_Exited.
    ''' </summary>
    Private WithEvents Proc As System.Diagnostics.Process = New Process
    ''' <summary>
    ''' Has no instance here; edit_Exited handles its Exited event, and CloseForm disposes it only
    ''' when it has been assigned.
    ''' </summary>
    Private WithEvents Edit As System.Diagnostics.Process
    Private colQuickCalls As New Collection

    ''' <summary>
    ''' The index of each entry is a LOCAL_TEXTID value, so inserting or reordering entries shifts
    ''' every text after it. Some entries also act as DataTable column names: ShellExcecuteBatch
    ''' filters on entry 8 or 12. Callers replace the "%s" markers with String.Replace, which
    ''' replaces every marker, so all three markers in entry 45 get the same word.
    ''' </summary>
    Private Local_Text() As String = New String() {
            "Backup-Batchkonfigurationen",          ' 0   formText 
            "Code",                                 ' 1   Grid Backuptyp  
            "ExePfad",                              ' 2   Grid Pfad-Executable 
            "CmdLine",                              ' 3   Grid Befehlszeile 
            "CmdEdit",                              ' 4   Grid editierbarer Teil der Befehlszeile 
            "CfgExt",                               ' 5   Grid extension des Commandfiles 
            "Backupprogrammkonfigurtion anlegen:",  ' 6   Überschrift Grid in Region Backupprog
            "Geplante Tasks",                       ' 7   Tabellenüberschrift Zeittaskliste 
            "Beschreibung",                         ' 8   Grid Betchname, Grid Beschreibung
            "Gruppe",                               ' 9   Grid Group für Grid Batchliste
            "Befehlsanweisung",                     ' 10   Titel für Gridspalte 
            "Type",                                 ' 11  Titel für Gridspalte: Backuptyp (normal o evl)
            "Ident",                                ' 12  Identifizierer für Batches (als Lookup im Batch)
            "Aktuelles Projekt:",                   ' 13  Label 
            "Bitte Projektverzeichnis für Datensicherung wählen",    ' 14
            "Backupprogramm wählen",                ' 15  Dialog Title Filedialog Backupprog 
            "Keine Projektbezeichnung vorgegeben!", ' 16
            "Bitte Sicherungspfad(e) vorgeben!",    ' 17
            "Ausführung von %s noch aktiv!!",        ' 18
            "Backup-Konfiguration geschrieben: %s-File(s)",    ' 19
            "Backup erstellt: %s1 - %s2",         ' 20
            "Neuen Backup-Batchaufruf erstellen:",  ' 21                           
            "Löschfunktion",                        ' 22
            "Möchten Sie die folgenden Einträge %swirklich löschen?", ' 23
            "Eintrag gelöscht:",                    ' 24             
            "Möchten Sie den Favorit %swirklich löschen?",            ' 25 
            "Möchten Sie %s als Zeittask verarbeiten?",               ' 26 
            "Zeittask(s) erstellt:",                ' 27                                      
            "Beschreibung",                         ' 28
            "Nächste Laufzeit",                     ' 29
            "Letzte Laufzeit",                      ' 30
            "Letztes Ergebnis",                     ' 31
            "Trigger",                              ' 32
            "Aufruf von",                           ' 33
            "Aktion",                               ' 34
            "Typ",                                  ' 35
            "Bemerkung",                            ' 36
            "Ziel",                                 ' 37
            "Zip-Name",                             ' 38
            "Beschreibung",                         ' 39 
            "Quelle",                               ' 40
            "LastBackup",                           ' 41
            "Version",                              ' 42 
            "Error",                                ' 43
            "Backupbatch %s enthält Fehler!?",      ' 44
            "Unbekannter Backup-Aufruf mit %s, bitte %s anlegen, oder Aufruf-%s ändern!!: ",  ' 45
            "Interner Fehler / Funktion nicht möglich! (siehe Details)",  ' 46 
            "- Fehlende Befehlsangaben?",           ' 47
            "- Falsche Batchfileversion? (Version %s.x gefordert)",  ' 48
            "- Fehlendes Ident in Batchkonfiguration",  ' 49
            "- Konvertierung über Sicherung (%s)",  ' 50 
            "Schreibe Zeittask",                    ' 51 
            "(Doppelklick hier)",                 ' 52 
            "Nur ausführen wenn Benutzer angemeldet ist",  ' 53
            "Unabhängig vom Benutzer / Passwort nicht speichern", ' 54 
            "Mit S4U-Funktionalität",               ' 55 
            "Mit Serviceaccount",                   ' 56 
            ""}
    ''' <summary>
    ''' Captions for the four tab pages.
    ''' </summary>
    Private TABPAGEBackupHeader() As String = {"Favoriten",
                                               "Aufrufe",
                                               "Konfigurationen",
                                               "Zeitmanagement"}


    ' Verwendbare Pseudovariablen für Backupaufruf
    '   under cmdline Pathinformations are available (unter Letzter Backuppfad)
    '   "%proj" = Projektname
    '   "%date" = Sicherungsdatum ISO 
    '   "%time" = Sicherungszeit 24er
    Private cmdArgs() As String = New String() {"%args",       ' Arguments im Batchfile
                                                "%pBLoc",      ' lokaler Pfad 
                                                "%pBNet",      ' Netzwerkpfad 
                                                "%pBSpc",      ' Spezialpfad
                                                "%pAppl",      ' Application Pfad
                                                "%pBAppl",     ' BackupAppstart With%pAppl
                                                "%exeBak",     ' Pfad+Name Backupexecutalbe
                                                "%sDate",      ' Datum mit aktueller Trennung
                                                "%sTime",      ' Zeit mit aktueller Trennung
                                                "%date",       ' Datum standart formatiert
                                                "%time",      ' Zeit standart formatiert
                                                "%proj"}       ' Projekt,

#End Region

    ''' <summary>
    ''' InitializeComponent must run first so that the controls exist. cBase must be set before
    ''' initForm, because initForm reads texts, settings and the application path through it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        cBase = New clsAppData


        Me.initForm()
    End Sub

    ''' <summary>
    ''' Nothing falls back to cBase.appPath, but an empty string is taken as given. The chosen path
    ''' goes to aktAppPath and to the status label, and the batch list is reloaded from the label
    ''' text. The cursor is reset after the Try block, so it is restored even when loading fails and
    ''' the error box (BCFG: 1) is shown.
    ''' </summary>
    Public Sub ShowBackupConfigMenue(Optional ByVal applPath As String = Nothing)
        Me.Cursor = Cursors.WaitCursor

        Try
            If applPath Is Nothing Then
                aktAppPath = cBase.appPath()
            Else
                aktAppPath = applPath
            End If
            tslActProjName.Text = aktAppPath
            getBatchList(tslActProjName.Text, "", True)
            setMnuVisible()
            checkBatchPBackupFiles()
        Catch ex As Exception
            Call cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) & " <BCFG:  1>")
        End Try
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Looks up the batch row by description or ident in dtBackupBatchList and gets the backup
    ''' program index from the row's type column. It builds the command line through getArguments
    ''' and starts it on the shared Proc. A Nothing or empty batchName, or an empty grid, returns
    ''' without any message. aktBatchPath and aktBatchCall are set only after Start succeeds, so the
    ''' exit handler sees the run that really started.
    ''' </summary>
    Public Sub ShellExcecuteBatch(ByVal path As String, ByVal batchName As String, Optional ByVal execByIdent As Boolean = False)
        Dim startInfo As ProcessStartInfo = Nothing
        Dim rows() As DataRow
        Dim idx As Integer


        Try
            If Not batchName Is Nothing Then
                If batchName.Length > 0 Then
                    Dim toExec As Boolean = False
                    ' 8 and 12 index Local_Text, giving the column names "Beschreibung" and
                    ' "Ident" for the row filter.
                    Dim spNr As Integer = 8

                    If execByIdent Then spNr = 12

                    ' The resolved path is used here only to store it in aktBatchPath. Nothing or
                    ' empty gives aktAppPath plus the batch folder box. A path without ":" counts
                    ' as relative: for example "cfg" with aktAppPath "C:\P" gives "C:\P\cfg". A
                    ' path with a drive colon is kept as given.
                    If path Is Nothing Then
                        path = aktAppPath & "\" & txtBatchPath.Text
                    Else
                        If path.Length = 0 Then
                            path = aktAppPath & "\" & txtBatchPath.Text
                        ElseIf Not path.Contains(":") Then
                            path = aktAppPath & "\" & path
                        End If
                    End If

                    If gridBackupBatches.RowCount > 0 Then
                        ' Single quotes are doubled for the DataTable filter: the name O'Neil with
                        ' spNr 8 gives Beschreibung='O''Neil'. Only the first matching row is
                        ' used.
                        rows = dtBackupBatchList.Select(Local_Text(spNr) & "='" & batchName.Replace("'", "''") & "'")

                        If rows.Count > 0 Then
                            ' A negative index means the row's type matches no known backup
                            ' program, so toExec stays False.
                            idx = getBackupProgExeID(rows(0)(Local_Text(LOCAL_TEXTID.COLBATCH_TYP)).ToString)
                            If idx >= 0 Then
                                ' A nonzero length means Proc has been started before. HasExited
                                ' is read only then, because Process.HasExited throws on a process
                                ' that never started.
                                If Proc.StartInfo.FileName.Length Then
                                    If Not Proc.HasExited Then
                                        Call ShowHintMsgBox(getResText(LOCAL_TEXTID.PROC_RUNS).Replace("%s",
                                                                                   getIdentedText(Proc.StartInfo.FileName, 5)), Nothing,
                                                                                   getResText(LOCAL_TEXTID.HEADERBATCHES_TEXT), Me, "$1000$",
                                                                                   20)
                                    Else
                                        toExec = True
                                    End If
                                Else
                                    toExec = True
                                End If
                            End If
                        End If
                        ' toExec stays False when no row matched, when the program type is
                        ' unknown, or when the previous run is still active. In each of these
                        ' cases the call error message below is shown.
                        If toExec Then
                            startInfo = New ProcessStartInfo

                            startInfo.FileName = getBackupProgData(idx, Local_Text(LOCAL_TEXTID.COLBAK_EXEPATH))
                            ' This is a substring test on the upper-cased name, so any name
                            ' containing ".bat" starts minimized.
                            If startInfo.FileName.ToUpper.Contains(".BAT") Then
                                startInfo.WindowStyle = ProcessWindowStyle.Minimized
                            Else
                                startInfo.WindowStyle = ProcessWindowStyle.Normal
                            End If
                            startInfo.Arguments = getArguments(rows(0)(Local_Text(LOCAL_TEXTID.COLBATCH_CMD)).ToString, idx, False, True)
                            ' Backup programs of the EVL type always run minimized through the
                            ' shell, whatever the extension test chose.
                            Select Case getBackupProgData(idx, Local_Text(LOCAL_TEXTID.COLBAK_PPRGCODE)).ToUpper
                                Case BACKUPTYP_BACKUPEVL
                                    startInfo.WindowStyle = ProcessWindowStyle.Minimized
                                    startInfo.UseShellExecute = True
                            End Select

                            ' Without EnableRaisingEvents the Exited event never fires, and
                            ' threadsSafed_BatchExited would never run.
                            Proc.EnableRaisingEvents = True
                            Proc.StartInfo = startInfo
                            Proc.Start()

                            aktBatchPath = path
                            aktBatchCall = batchName

                        Else
                            Dim msg As String

                            If execByIdent Then
                                ' Entry 45 has three "%s" markers, and all of them become "Ident"
                                ' or "BatchName", matching how the batch was looked up.
                                msg = getResText(LOCAL_TEXTID.HINT_CALLERR).Replace("%s", "Ident")
                            Else
                                msg = getResText(LOCAL_TEXTID.HINT_CALLERR).Replace("%s", "BatchName")
                            End If
                            Call cBase.msgBoxComm(msg & vbNewLine & vbNewLine & batchName)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' A non-null startInfo means the failure came after the program was chosen, so the
            ' message names the file. Assigning a fresh Process to the WithEvents field moves the
            ' Exited handler to it, so the next call begins with an empty FileName and skips the
            ' running check.
            If Not startInfo Is Nothing Then
                Call cBase.msgBoxComm(ex.Message & vbNewLine & vbNewLine & startInfo.FileName & vbNewLine & "<BCFG:20-1>",
                                      clsConnBuilder.enumLogEntry.ApplicationLog,
                                      EventLogEntryType.Error, True)
            Else
                Call cBase.msgBoxComm(ex.Message & " <BCFG:20-2>",
                                      clsConnBuilder.enumLogEntry.ApplicationLog,
                                      EventLogEntryType.Error, True)
            End If
            Try
                Proc = New Process
            Catch : End Try

        End Try
    End Sub
    ''' <summary>
    ''' Starts a program on its own: the Process is not kept, so it raises no Exited event and gets
    ''' no running check. A Nothing or blank path does nothing. Errors are logged with the file name
    ''' when one was set (BCFG:21-1), and without it otherwise.
    ''' </summary>
    Public Sub ShellExecute(ByVal progPath As String, ByVal args As String)
        Dim startInfo As ProcessStartInfo = Nothing
        Try
            If Not progPath Is Nothing Then
                If progPath.Trim.Length > 0 Then
                    startInfo = New ProcessStartInfo
                    startInfo.FileName = progPath
                    startInfo.WindowStyle = ProcessWindowStyle.Normal

                    startInfo.Arguments = args
                    Process.Start(startInfo)
                End If
            End If
        Catch ex As Exception
            If Not startInfo Is Nothing Then
                Call cBase.msgBoxComm(ex.Message & vbNewLine & vbNewLine & startInfo.FileName & vbNewLine & "<BCFG:21-1>", clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Error, True)
            Else
                Call cBase.msgBoxComm(ex.Message & " <BCFG:21-2>", clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Error, True)
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Errors while closing ResF or disposing the processes are ignored, so the form always closes.
    ''' Visible is set to False before Close, so FormClosing does not take its hide-instead branch,
    ''' and the form really closes.
    ''' </summary>
    Public Sub CloseForm()
        Try
            ResF.close()
            If Not Proc Is Nothing Then
                Proc.Dispose()
            End If
            If Not Edit Is Nothing Then
                Edit.Dispose()
            End If
            Proc = Nothing
            Edit = Nothing

        Catch
        End Try
        Me.Visible = False
        Me.Close()
    End Sub
#Region "Menu Events"
    Private Sub mnuWriteConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWriteConfig.Click
        Call writeProjectBackupConfig()
    End Sub
    Private Sub mnuCallBatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCallBatch.Click, cMnuCallBatch.Click
        callSelectedBatch()
    End Sub
    Private Sub mnuNewBatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewBatch.Click, cMnuNewBatch.Click
        Call addBatchToSelectList()
    End Sub
    Private Sub mnuEditBatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditBatch.Click, cMnuEditBatch.Click
        Call editBatchInList()
    End Sub
    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click, cMnuDelete.Click, mnuDeleteBatch.Click
        Call deleteBatchFromSelectListe()
    End Sub
    Private Sub mnuEditBefehlsCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditBefehlsCmd.Click, cMnuEditBefehlsCfg.Click
        callEditCmdCfg()
    End Sub
    ''' <summary>
    ''' The check state of the menu item decides between expanding and collapsing the grouped batch
    ''' list.
    ''' </summary>
    Private Sub cMnuToggleExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuToggleExpand.Click
        Try
            If cMnuToggleExpand.Checked Then
                expandGroupBatchList()
            Else
                collapseGroupBatchList()
            End If
        Catch
        End Try

    End Sub

    Private Sub mnuCallBackupPrg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCallBackupPrg.Click
        Call callSelectedBackupProg()
    End Sub
    Private Sub mnuCallWindowsTaskManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCallWindowsTaskManager.Click
        ' Invoke called from the UI thread runs the delegate at once and waits for it to finish.
        Me.Invoke(New threadSafed_DelegateCalling(AddressOf callWindowsTaskmanager))
    End Sub
    Private Sub mnuCallWindowsEventViewer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCallWindowsEventViewer.Click
        Me.Invoke(New threadSafed_DelegateCalling(AddressOf callWindowsEventViewer))
    End Sub
    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Call refreshForm()
    End Sub
    Private Sub mnuSetProjectPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        getFolderPath(aktAppPath, tslActProjName.Text, getResText(LOCAL_TEXTID.DESC_SELECT), False, True)
    End Sub
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Try
            Me.Close()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Starts the folder dialog from the current local backup path; the network and special path
    ''' buttons below do the same for their own boxes.
    ''' </summary>
    Private Sub btnGetLocalPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetLocalPath.Click, mnuSetLocalBAKPath.Click
        getFolderPath("", txtLocalPath.Text, getResText(LOCAL_TEXTID.DESC_SELECT), True, True)
    End Sub
    Private Sub btnGetNetPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetNetPath.Click, mnuSetNetBAKPath.Click
        getFolderPath("", txtNetPath.Text, getResText(LOCAL_TEXTID.DESC_SELECT), True, True)
    End Sub
    Private Sub btnGetSpecPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetSpecPath.Click
        getFolderPath("", txtSpecPath.Text, getResText(LOCAL_TEXTID.DESC_SELECT), True, True)
    End Sub
    ''' <summary>
    ''' Fills the project number box with the name that getProjectName derives from the current
    ''' project path label.
    ''' </summary>
    Private Sub getProjPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsTakeProjPath.Click, btnGetProjNumber.Click, mnuTakeProjPath.Click
        txtProjNumber.Text = getProjectName(tslActProjName.Text)
    End Sub
    Private Sub cMnuDeleteTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuDeleteTask.Click
        deleteTasks()
    End Sub
    Private Sub cMnuAddToQuickCall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuAddQuickCall.Click
        addBatchToQuickCall()
    End Sub
    ''' <summary>
    ''' Despite its name, this handles the Click of the three interval radio buttons and updates the
    ''' visible time plan fields.
    ''' </summary>
    Private Sub rbSchedulerTiming_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMonthly.Click, rbDaily.Click, rbWeekly.Click
        Call visibleTimeplan()
    End Sub
    ''' <summary>
    ''' Only a real data row (bookmark &gt;= 0) is written as a task, keyed by its description; any
    ''' error is ignored.
    ''' </summary>
    Private Sub btnWriteToScheduler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWriteToScheduler.Click
        Try
            With gridBackupBatches
                If .RowBookmark(.Row) >= 0 Then
                    addTask(.Columns(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)).CellText(.Row).ToString, "")
                End If
            End With
        Catch
        End Try
    End Sub
    Private Sub cMnuStartTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuStartTask.Click
        startTasks()
    End Sub
    Private Sub cMnuNewBAKProg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuNewBAKProg.Click
        addBackupProgToList()
    End Sub
    Private Sub cMnuEditBAKProg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuEditBAKProg.Click
        editBackupProgInList()
    End Sub
    Private Sub cMnuDeleteBAKProg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMnuDeleteBAKProg.Click
        deleteBackupProgFromList()
    End Sub
#End Region
#Region "Me Events" 

    ''' <summary>
    ''' A user close while the form is visible is cancelled, and the form is only hidden, so the
    ''' same instance can be shown again by ShowBackupConfigMenue. Other close reasons, or a form
    ''' that is already hidden, close normally.
    ''' </summary>
    Private Sub frmBackupCfg_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                If Me.Visible Then
                    e.Cancel = True
                    Me.Visible = False
                    Exit Sub
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub frmBackupCfg_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        resizeForm()
    End Sub

#End Region
#Region "other Events"

    ''' <summary>
    ''' Selecting a tab calls setAllEnabledMenuFields with True; opening a context menu calls it
    ''' with False.
    ''' </summary>
    Private Sub tabSet_AllEnabledMenuFields(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles tabBackup.Selected
        Call setAllEnabledMenuFields(True)
    End Sub

    Private Sub mnu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cMnuStripBatches.Opening, cMnuStripTasks.Opening
        Call setAllEnabledMenuFields(False)
    End Sub

#End Region
#Region "singleCtrl Events"
    ''' <summary>
    ''' The button text is rebuilt from entry 51 on every row change. On a data row, the row's
    ''' description is added: "Daily" gives the entry 51 text plus " (Daily)". That row's batch data
    ''' is loaded from the project path plus the batch folder, and the button gets the schema's cell
    ''' select color. Off a data row, the batch info is cleared and the button turns silver.
    ''' </summary>
    Private Sub gridBackupBatches_RowColChange(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles gridBackupBatches.RowColChange
        Try
            With gridBackupBatches
                btnWriteToScheduler.Text = getResText(LOCAL_TEXTID.BTN_WRITETASK)
                If .RowBookmark(.Row) >= 0 Then
                    loadBatchData(.Columns(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)).CellText(.Row).ToString,
                                  tslActProjName.Text & "\" & txtBatchPath.Text)
                    btnWriteToScheduler.Text += " (" & .Columns(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)).CellText(.Row).ToString & ")"
                    btnWriteToScheduler.BackColor = CType(colorSchemaData.getDataFromSchema _
                                                        (clsColorSchema.SCHEMADATA_ID.CELLSELECTCOLOR, False, 0.0F, Nothing), Color)
                Else
                    Call batchInfoClear()
                    btnWriteToScheduler.BackColor = Color.Silver
                End If
            End With
        Catch
        End Try
    End Sub
    Private Sub grpFavorites_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grpFavorites.SizeChanged
        Call resizeQuickCallButtons()
    End Sub
#End Region
#Region "threadSafeCalls"
    ''' <summary>
    ''' Process.Exited is raised off the UI thread, so the handler is marshalled with Invoke, which
    ''' blocks until threadsSafed_BatchExited returns. If the form is already gone, the exception is
    ''' swallowed.
    ''' </summary>
    Private Sub proc_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles Proc.Exited
        Dim b As Boolean
        Try
            b = Not Proc.StartInfo.ErrorDialog
            If b Then
                Me.Invoke(New threadSafed_DelegateExited(AddressOf threadsSafed_BatchExited))
            End If

        Catch : End Try
    End Sub
    ''' <summary>
    ''' Same marshalling as proc_Exited, for the Edit process, into threadsSafed_EditExited.
    ''' </summary>
    Private Sub edit_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles Edit.Exited
        Dim b As Boolean
        Try
            b = Not Edit.StartInfo.ErrorDialog
            If b Then
                Me.Invoke(New threadSafed_DelegateExited(AddressOf threadsSafed_EditExited))
            End If

        Catch : End Try
    End Sub
#End Region
#Region "Form Events"



#End Region
#Region "frmRessourceEvents"
    ''' <summary>
    ''' Error lines are shown in lblSPS only while the form is visible.
    ''' </summary>
    Private Sub resF_errLine(ByVal e As clsFormRes.evErrLineArgs) Handles ResF.errLine

        Try
            If Me.Visible Then
                ShowErrorInLine(e, Me.lblSPS, Me.BackColor)
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Only button-up events are handled; if buttonUp cannot be read, the event is still processed.
    ''' Showing the form, running a batch by name or ident, and starting a program work whether the
    ''' form is visible or not. The other keys act only while the form is visible; while it is
    ''' hidden they are marked handled and do nothing.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As clsFormRes.evUserFktArgs) Handles ResF.evUserFkt

        Try
            If e.buttonUp = False Then Exit Sub
        Catch : End Try

        Try
            If e.fktName = "BackupConfig" OrElse
                e.fktName = "BackupConfig" Then

                ' bearbeitung der evUserFkt - wird immer bei bearbeiten funk Aufgerufen 
                Select Case e.subFktName

                    Case FRMRESFKEY_SHOW
                        Call ShowBackupConfigMenue(aktAppPath)
                        e.handled = True

                    Case FRMRESFKEY_BACKUPNAME

                        Call ShellExcecuteBatch(e.path, e.parameter)
                        e.handled = True

                    Case FRMRESFKEY_BACKUPIDENT
                        Call ShellExcecuteBatch(e.path, e.parameter, True)
                        e.handled = True

                    Case FRMRESFKEY_SHELL
                        Call ShellExecute(e.path, e.parameter)
                        e.handled = True

                    Case Else
                        If Not Me.Visible Then
                            e.handled = True

                        Else
                            Select Case e.subFktName

                                Case LOCFRMRESFKEY_WRCONFIG
                                    Call writeProjectBackupConfig()
                                    e.handled = True

                                Case LOCFRMRESFKEY_CALLSELBATCH
                                    Call callSelectedBatch()
                                    e.handled = True

                                Case LOCFRMRESFKEY_CALLFIXBATCH
                                    ' The batch is looked up under the project label path plus the
                                    ' batch folder; a drive letter in that path keeps it unchanged
                                    ' in ShellExcecuteBatch.
                                    Call ShellExcecuteBatch(tslActProjName.Text & "\" & txtBatchPath.Text, e.parameter)
                                    e.handled = True

                                Case LOCFRMRESFKEY_CALLBAKPROG
                                    Call callSelectedBackupProg()
                                    e.handled = True

                                Case LOCFRMRESFKEY_REFRESHFRM
                                    Call refreshForm()
                                    e.handled = True

                                Case LOCFRMRESFKEY_EXIT
                                    Me.Close()
                                    e.handled = True

                            End Select

                        End If
                End Select
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Reapplies the language texts and path infos, then enables menu fields the same way as a tab
    ''' change does.
    ''' </summary>
    Private Sub resF_refreshForm() Handles ResF.refreshForm
        Call setLanguage()
        Call setActualPathInfos()
        Call setAllEnabledMenuFields(True)
    End Sub
#End Region
#Region "Setting Events"

    ''' <summary>
    ''' Acts only when the grid display format of the "BackupConfig" module changed: color schema 2
    ''' is applied, then ResF is refreshed. Any exception is ignored.
    ''' </summary>
    Private Sub projSettings_SettingsSaved() Handles ProjSettings.SettingsSaved
        Try
            If (BaseGridDisplFormat.HasChanged("BackupConfig")) Then

                Call setFrmColorSchema(2)
                ResF.refresh()

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies changed form settings to the path boxes, the batch folder, the tab font and the
    ''' color schema, then rebuilds the quick call buttons.
    ''' </summary>
    Private Sub formSettings_SettingsSaved() Handles FormSettings.SettingsSaved

        ' in this Metho all Settings for BackupMainMenues are instanciated or refreshed
        Try

            If GetChangedSettingParameter(FormSettings.Item(FRMRES_BACKUPNAME), "",
                                          Me.txtProjNumber.Text) Then
                ' If the project name setting changed and the box is now empty, the project's
                ' ProjectName setting fills it.
                If Me.txtProjNumber.Text.Length = 0 Then
                    Me.txtProjNumber.Text = ProjSettings.Item("ProjectName")
                End If
            End If

            Call GetChangedSettingParameter(FormSettings.Item(FRMRES_BACKUPDIR), "",
                                            Me.txtLocalPath.Text)
            Call GetChangedSettingParameter(FormSettings.Item(FRMRES_BACKUPNET), "",
                                            Me.txtNetPath.Text)
            Call GetChangedSettingParameter(FormSettings.Item(FRMRES_BACKUPSPC), "",
                                            Me.txtSpecPath.Text)
            ' The batch folder is reset (second argument True) only when its setting reports a
            ' change. initForm passes False for the first load.
            If GetChangedSettingParameter(FormSettings.Item(FRMRES_BACKUPCFG), BACKUPCFG_FOLDER,
                                          Me.txtBatchPath.Text) Then
                Call setCfgBatchfolder(Me.txtBatchPath.Text, True)
            End If
            Me.tabBackup.SetFontSize(GetCheckedSettingParameter(FormSettings.Item(FRMRES_FONTTABPAGE),
                                                                 10, "8#30"))
            Call setFrmColorSchema(0)
            Call setQuickCallButton()

        Catch ex As Exception
            Call cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) & " <BCFG:  90>")
        End Try


    End Sub
#End Region
#Region "ResFct and SubFct"
    ''' <summary>
    ''' If the lookup throws, the text falls back to the ID: ID 45 gives "BackupCfgResMsgID: 45 ".
    ''' Callers that replace "%s" then find nothing to replace.
    ''' </summary>
    Private Function getResText(ByVal resTextID As Integer,
                                Optional ByVal killPlural As String = Nothing) As String

        Try
            getResText = MyResource_GetText(cBase, Local_Text, resTextID, killPlural, Me.Text)
        Catch : getResText = "BackupCfgResMsgID: " & resTextID & " " : End Try
    End Function

    ''' <summary>
    ''' The order matters. Resource texts and ResF come first; then settings are registered with
    ''' defaults, and the value returned by FormSettings.add feeds the boxes. The form is hidden,
    ''' and the path and task scheduler version are set. The three grids are built before
    ''' getBatchList fills them, and the base tab pages are set last. Any failure is logged as
    ''' BCFG:3.
    ''' </summary>
    Private Sub initForm()
        Try
            Call setFixProperties()

            Call MyResource_SetText(cBase, Local_Text)

            ResF = New clsFormRes(Me, "BackupConfig", "BackupConfig", Me.Panel1, Nothing)
            ' F5, F8, F11 and F12 send local function keys, which resF_evUserFkt acts on only
            ' while the form is visible. The F12 caption is the exit key constant itself.
            ResF.setFktButtonText(Keys.F5, 0, "Call Batch", "BackupConfig", LOCFRMRESFKEY_CALLSELBATCH)
            ResF.setFktButtonText(Keys.F8, 0, "Backup Prog", "BackupConfig", LOCFRMRESFKEY_CALLBAKPROG)
            ResF.setFktButtonText(Keys.F11, 0, "Save", "BackupConfig", LOCFRMRESFKEY_WRCONFIG)
            ResF.setFktButtonText(Keys.F12, 0, LOCFRMRESFKEY_EXIT, "BackupConfig", LOCFRMRESFKEY_EXIT)

            ''' do your Form specific Functionality
            FormSettings = New clsMySettings("BackupConfig")
            ProjSettings = cBase.getSettings("ProjectSettings")

            Me.txtProjNumber.Text = GetCheckedSettingParameter(FormSettings.add(FRMRES_BACKUPNAME,
                                                              ProjSettings.Item("ProjectName")), "")
            ' The local backup path defaults to "D:\Backup"; the network and special paths default
            ' to empty.
            Me.txtLocalPath.Text = GetCheckedSettingParameter(FormSettings.add(FRMRES_BACKUPDIR,
                                                              "D:\Backup"), "")
            Me.txtNetPath.Text = GetCheckedSettingParameter(FormSettings.add(FRMRES_BACKUPNET, ""), "")
            Me.txtSpecPath.Text = GetCheckedSettingParameter(FormSettings.add(FRMRES_BACKUPSPC, ""), "")
            Call setCfgBatchfolder(GetCheckedSettingParameter(FormSettings.add(FRMRES_BACKUPCFG,
                                                                               BACKUPCFG_FOLDER), BACKUPCFG_FOLDER), False)

            Call BaseGridDisplFormat.AddModul("BackupConfig")
            Me.frmSchemaName = GetCheckedSettingParameter(FormSettings.add(FRMRES_DISPLSCHEMA, "Base"), "Base")
            Call FormSettings.add(FRMRES_GRIDFONTSIZE, "")
            FormSettings.add(FRMRES_FONTTABPAGE, "10")

            Me.tabBackup.SetFontSize(GetCheckedSettingParameter(FormSettings.Item(FRMRES_FONTTABPAGE), 10, "8#30"))
            Call setFrmColorSchema(1)

            FormSettings.add(FRMRES_QUICKCALL, "")

            ' The form starts hidden; ShowBackupConfigMenue or the show function key brings it up.
            Call Me.Hide()

            aktAppPath = cBase.appPath()
            tslActProjName.Text = aktAppPath
            aktTaskSchedulerVersion = getTaskSchedulerVesion()
            Call setActualPathInfos()
            Call setInfoText(LOCAL_TEXTID.MAX, "")

            Call initGrid_BackupProgs()
            Call initGrid_BackupBatches()
            Call initGrid_TimerTasks()

            ' known Backupprog complete to Dataset
            Call getBatchList(aktAppPath, "", False)
            tabBackup.SetBasePages()

        Catch ex As Exception
            Call cBase.msgBoxComm(ex.Message & " <BCFG:3>", clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Error, True)

        End Try
    End Sub
#End Region
End Class
