' Runs Windows Task Scheduler tasks for the backup jobs listed in a grid, opens the system
' scheduler console and Event Viewer, lays out the form's group boxes on resize, keeps the
' favourite (quick-call) buttons, and sets up MyResourceInputBox dialogs for batch entries and
' backup programs. Scheduler calls go through newTaskService; with scheduler version 2 the tasks
' live in the "Privalix-Project" subfolder, whose index getTaskPrivalixFolderIndex finds or
' creates. Favourites flow from the '#'-separated FormSettings entry FRMRES_QUICKCALL through
' setQuickCallButton into colQuickCalls, keyed by ident and checked against dtBackupBatchList.
' generateQuickCallButtons then builds colQuickCallBtn in the same order and writes the list back.
' refreshQuickCallButtons and resizeQuickCallButtons rely on both collections staying paired by
' position.
#Region "Imports"
Imports System.IO
Imports ProjNetMain.modMain
Imports ProjNetMain.modEnumeratons
Imports System.Xml
Imports Microsoft.Win32.TaskScheduler
Imports projStyleIcons.modStyleImages
#End Region

Partial Class frmBackupCfg
    Inherits System.Windows.Forms.Form

    'Für DataTable dtBackupProgList

    Private f As Double

#Region "Timetask starten"
    ''' <summary>
    ''' Starts scheduler tasks by name, taking each name from the description column of the grid.
    ''' All selected rows are run; with no selection, only the current row is run. A failed Run only
    ''' clears bResult, so the remaining rows are still tried.
    ''' </summary>
    Private Sub startTasks()
        With gridTimerTasks
            Dim iRowIndex As Integer
            Dim service As TaskService = newTaskService()
            Dim resultList() As String = Nothing
            Dim iOutTaskIndex As Integer
            Dim bResult As Boolean = True

            ' The folder index is looked up once, before the loop. Under version 1 it stays 0 and
            ' is not used, because those tasks are addressed directly under the root folder.
            If aktTaskSchedulerVersion = 2 Then
                iOutTaskIndex = getTaskPrivalixFolderIndex()
            End If
            If .SelectedRows.Count > 0 Then
                ' Each entry of SelectedRows is used as a row index for CellText.
                For Each iRowIndex In .SelectedRows
                    Try
                        If aktTaskSchedulerVersion = 2 Then
                            Try
                                ' Run raises when no task has that name or the task cannot start.
                                ' That error only marks the whole batch as failed; no message is
                                ' shown here.
                                service.RootFolder.SubFolders(iOutTaskIndex).Tasks(gridTimerTasks.Columns(Local_Text(LOCAL_TEXTID.COLTP_DESCR)).CellText(iRowIndex).ToString).Run()
                            Catch
                                bResult = False
                            End Try
                        Else
                            Try
                                service.RootFolder.Tasks(.Columns(Local_Text(LOCAL_TEXTID.COLTP_DESCR)).CellText(iRowIndex)).Run()
                            Catch
                                bResult = False
                            End Try
                        End If
                    Catch ex As Exception
                        cBase.msgBoxComm(ex)
                    End Try
                Next
                ' The success text appears only when every selected task started. A single failure
                ' suppresses it, and nothing else reports the failure.
                If bResult Then
                    aktBatchCall = "Timetask(s) manual"
                    ' The call text and the local time are joined with '#' before they go to
                    ' setInfoText.
                    setInfoText(LOCAL_TEXTID.BAK_DONE, aktBatchCall & "#" & Now.ToLocalTime)
                End If
            ' Fallback when nothing is selected. A Row below 0 means the grid has no current row,
            ' so nothing is started.
            ElseIf .RowCount > 0 AndAlso Not .Row < 0 Then
                If aktTaskSchedulerVersion = 2 Then
                    Try
                        service.RootFolder.SubFolders(iOutTaskIndex).Tasks(.Columns(Local_Text(LOCAL_TEXTID.COLTP_DESCR)).CellText(.Row)).Run()
                    Catch
                        bResult = False
                    End Try
                Else
                    Try
                        service.RootFolder.Tasks(.Columns(Local_Text(LOCAL_TEXTID.COLTP_DESCR)).CellText(.Row)).Run()
                    Catch
                        bResult = False
                    End Try
                End If
                If bResult Then
                    ' For a single task, the info text names the task taken from the description
                    ' cell.
                    aktBatchCall = "Timetask manual: " & .Columns(Local_Text(LOCAL_TEXTID.COLTP_DESCR)).CellText(.Row)
                    setInfoText(LOCAL_TEXTID.BAK_DONE, aktBatchCall & "#" & Now.ToLocalTime)
                End If
            End If
        End With
    End Sub
#End Region

#Region "Windows-Taskmanaer aufrufen"
    Private Sub callWindowsTaskmanager()
        Try
            ' newTaskService throws PlatformNotSupportedException off Windows. That exception
            ' lands in the Catch below and is shown as a hint, like any failure to open the
            ' console.
            Dim ts As TaskService = newTaskService()

            ts.StartSystemTaskSchedulerManager()
        Catch ex As Exception
            ShowHint(ex.Message, "callWindowsTaskmanager", "Message from internal function:", True)
        End Try
    End Sub
#End Region

#Region "Öffnet Windows Eventviewer"
    Private Sub callWindowsEventViewer()
        Try
            ' Opens Event Viewer with the Application log selected. Any failure to start it is
            ' shown as a hint.
            Process.Start("eventvwr.exe", "/c:Application")
        Catch ex As Exception
            ShowHint(ex.Message, "callWindowsEventViewer", "Message from internal function:", True)
        End Try
    End Sub
#End Region

#Region "Unterordner für Privalix in Scheduled Tasks suchen und ggf. anlegen"
    ''' <summary>
    ''' Returns the index of the "Privalix-Project" subfolder under the scheduler root, creating the
    ''' folder first if it is missing. The search is a linear name comparison. The return value
    ''' starts at 0, and any exception falls into the empty Catch, so every failure yields 0.
    ''' </summary>
    Private Function getTaskPrivalixFolderIndex() As Integer
        getTaskPrivalixFolderIndex = 0
        Try
            Dim i As Integer = 0
            Dim flgOrdnerPrivalix As Boolean = False
            Dim service As TaskService = newTaskService()
            'vorhandene Unterordner durchsuchen
            Do While i < service.RootFolder.SubFolders.Count
                ' When the name matches, i keeps that position and the loop ends.
                If service.RootFolder.SubFolders(i).Name = "Privalix-Project" Then
                    flgOrdnerPrivalix = True
                    Exit Do
                End If
                i += 1
            Loop
            'Privalix-Ordner anlegen
            If Not flgOrdnerPrivalix Then
                ' CType(Nothing, String) selects the overload that takes a security descriptor
                ' string, passing none. The True asks the library to raise if the folder already
                ' exists, which the empty Catch turns into a result of 0.
                service.RootFolder.CreateFolder("Privalix-Project", CType(Nothing, String), True)
                i = 0
                ' The search is repeated because the position of the new folder among the
                ' subfolders is not known in advance.
                Do While i < service.RootFolder.SubFolders.Count
                    If service.RootFolder.SubFolders(i).Name = "Privalix-Project" Then
                        getTaskPrivalixFolderIndex = i
                        Exit Do
                    End If
                    i += 1
                Loop
            End If
            ' This covers both paths: i is wherever the first search, or the second after
            ' creation, stopped.
            getTaskPrivalixFolderIndex = i
        Catch
        End Try
    End Function
#End Region

#Region "Welche Taskscheduler-Version liegt im System vor?"
    ''' <summary>
    ''' Maps the library's highest supported scheduler version onto 1 or 2. For example, 1.1 gives
    ''' 1, while 1.2 or any higher minor gives 2. The callers in this file compare
    ''' aktTaskSchedulerVersion against 2 to choose between root tasks and the subfolder.
    ''' </summary>
    Private Function getTaskSchedulerVesion() As Integer
        Try
            Dim service As TaskService = newTaskService()

            ' Only the Minor part is tested; the Major part is ignored.
            If service.HighestSupportedVersion.Minor < 2 Then
                getTaskSchedulerVesion = 1
            Else
                getTaskSchedulerVesion = 2
            End If
        Catch
            getTaskSchedulerVesion = 1                          'Windows XP etc.
        End Try
    End Function

    ''' <summary>
    ''' The connection to the Windows Task Scheduler. Where there is none (not Windows) the callers get
    ''' the exception of an absent scheduler without touching TaskService: its type initializer fails
    ''' there and the instance it left half made ends the program in its finalizer.
    ''' </summary>
    Private Function newTaskService() As TaskService
        ' Every non-NT platform raises here, before the TaskService constructor runs.
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Throw New PlatformNotSupportedException("No Windows Task Scheduler on this machine")
        Return New TaskService
    End Function
#End Region

#Region "Alle Listen, Boxen, Menüs neu einlesen"
    ''' <summary>
    ''' Reloads language, menus and the batch list.
    ''' </summary>
    Private Sub refreshForm()
        setLanguage()
        'refresh menu
        setAllEnabledMenuFields(True)
        '-------------------------------------------------------------------
        'refresh dropdown list with batch-files
        getBatchList(tslActProjName.Text, "", True)
        ' The scheduler is queried only while the fourth tab (index 3) is showing.
        If tabBackup.SelectedIndex = 3 Then
            getTasksFromScheduler("")
        End If
    End Sub
#End Region

#Region "Sprache im Formular neu einlesen"
    Private Sub refreshLanguage()
        setLanguage()
        ' Re-issues the stored info message so it reappears in the newly set language.
        setInfoText(aktInfoID, aktInfoText)
    End Sub
#End Region

#Region "Resize Form"
    ''' <summary>
    ''' Each resize has its own empty Catch, so a failure in one group does not stop the others.
    ''' </summary>
    Private Sub resizeForm()
        Try
            resize_BackupData()         'BackupData
            resize_LocalPath()          'LocalPath
            resize_NetPath()            'NetPath
            resize_SpecPath()           'SpecPath
        Catch
        End Try
    End Sub
#End Region

#Region "Resize BackupData"
    Private Sub resize_BackupData()
        Try
            ' Each group fills the tab width minus three times its own left offset. For example, a
            ' tab of 800 with the group at X 8 gives 776.
            grpBackupData.Width = tabBackup.Size.Width - 3 * grpBackupData.Location.X
            ' The project-number box takes half of the room left after its own left offset and the
            ' left offset of btnGetLocalPath. For example, 776 − (100 + 20) = 656, halved gives
            ' 328.
            txtProjNumber.Width = CInt((grpBackupData.Width - (txtProjNumber.Location.X + btnGetLocalPath.Location.X)) / 2)
            Dim myP As Point = txtProjNumber.Location   'Lokation von Textfeld Projektnummer holen ...
            myP.X += txtProjNumber.Width + 10           ' ... und um Breite plus 10 nach rechts
            ' The button sits 10 px right of the text box and is 10 px narrower than it. With the
            ' numbers above, 328 + 10 + 318 fill exactly the 656 px available.
            btnGetProjNumber.Location = myP
            btnGetProjNumber.Width = txtProjNumber.Width - 10
            ' The grid and the batch-path box get the full remaining width, 656 in the example.
            gridBackupProgs.Width = grpBackupData.Width - (txtProjNumber.Location.X + btnGetLocalPath.Location.X)
            txtBatchPath.Width = gridBackupProgs.Width
        Catch
        End Try
    End Sub
#End Region

#Region "Resize LocalPath"
    Private Sub resize_LocalPath()
        Try
            grpLocalPath.Width = tabBackup.Size.Width - 3 * grpLocalPath.Location.X
            ' Same rule as the group boxes: the text box ends short of the right edge by its own
            ' left offset plus the browse button's left offset.
            txtLocalPath.Width = grpLocalPath.Width - (txtLocalPath.Location.X + btnGetLocalPath.Location.X)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Resize NetPath"
    Private Sub resize_NetPath()
        Try
            grpNetPath.Width = tabBackup.Size.Width - 3 * grpNetPath.Location.X
            ' Same layout rule as resize_LocalPath, applied to the network-path group.
            txtNetPath.Width = grpNetPath.Width - (txtNetPath.Location.X + btnGetNetPath.Location.X)
        Catch
        End Try
    End Sub

    Private Sub resize_SpecPath()
        Try
            ' Same layout rule again, for the special-path group.
            grpSpecPath.Width = tabBackup.Size.Width - 3 * grpSpecPath.Location.X
            txtSpecPath.Width = grpSpecPath.Width - (txtSpecPath.Location.X + btnGetSpecPath.Location.X)
        Catch
        End Try
    End Sub

#End Region

#Region "QuickButtons einlesen"
    ''' <summary>
    ''' Rebuilds colQuickCalls from the stored ident list, keeping only idents still found in
    ''' dtBackupBatchList. generateQuickCallButtons("") then redraws the buttons and writes the
    ''' filtered list back, so vanished idents disappear from the setting. Every error ends the
    ''' method silently.
    ''' </summary>
    Private Sub setQuickCallButton()
        Try
            Dim resStr() As String = GetCheckedSettingParameter(FormSettings.Item(FRMRES_QUICKCALL), "").Split(CType("#", Char))
            Dim dRows() As DataRow
            Dim oQCData As clsQuickCallData
            If Not resStr.GetUpperBound(0) < 0 Then     'Es wurden gespeicherte Buttons gefunden
                colQuickCalls = New Collection
                For i As Integer = 0 To resStr.GetUpperBound(0)
                    ' An empty setting splits into one empty string, which is skipped here. The
                    ' new, empty collection then clears all buttons and stores "".
                    If resStr(i).Length > 0 Then        'Leerstrings verwerfen!
                        ' Single quotes are doubled for the DataTable filter, so Bob's becomes
                        ' 'Bob''s'.
                        dRows = dtBackupBatchList.Select(Local_Text(LOCAL_TEXTID.COLBATCH_IDENT) & "='" & resStr(i).Replace("'", "''") & "'")
                        If System.Linq.Enumerable.Count(dRows) > 0 Then
                            oQCData = New clsQuickCallData
                            oQCData.Group = CType(dRows(0).Item(Local_Text(LOCAL_TEXTID.COLBATCH_GROUP)), String)
                            oQCData.Cmd = CType(dRows(0).Item(Local_Text(LOCAL_TEXTID.COLBATCH_CMD)), String)
                            oQCData.Descr = CType(dRows(0).Item(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)), String)
                            oQCData.Typ = CType(dRows(0).Item(Local_Text(LOCAL_TEXTID.COLBATCH_TYP)), String)
                            oQCData.Ident = CType(dRows(0).Item(Local_Text(LOCAL_TEXTID.COLBATCH_IDENT)), String)
                            ' The ident is the collection key. A repeated ident makes Add throw,
                            ' and the empty Catch then exits before any buttons are generated.
                            colQuickCalls.Add(oQCData, resStr(i))
                        End If
                    End If
                Next
                generateQuickCallButtons("")
            Else                                        'Keine Buttons gefunden
                If colQuickCalls.Count > 0 Then
                    colQuickCalls = New Collection
                    generateQuickCallButtons("")        'vorhandene Buttons löschen
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Optionally adds one favourite by ident, then disposes and recreates every button from
    ''' colQuickCalls. The buttons are stacked to fill grpFavorites, and the ident list is stored
    ''' again. An empty buttonIdent only redraws and stores the list. bRefreshOnly also skips the
    ''' store.
    ''' </summary>
    Private Sub generateQuickCallButtons(ByVal buttonIdent As String, Optional ByVal bRefreshOnly As Boolean = False)
        Dim tempBtn As MyTempButton
        Dim resultString As String = ""

        Dim iCourntBtnIndex As Integer              'für Laufzeit
        Dim iBtnHeight As Integer                   'Höhe von den einzelnen Buttons
        Dim iBtnWidth As Integer                    'Breite von den einzelnen Buttons
        Dim iMax As Integer                         'Anzahl von Elementen in der Collection 
        Dim tmpFont As System.Drawing.Font

        Dim dRows() As DataRow
        Dim oQuickCallData As clsQuickCallData
        'Wenn Abbrechen gedrückt wurde und wenn vorhin erzeugte Buttons vorhanden sind, bleibt die Funktion ohne Ergebnis!
        If Not bRefreshOnly Then
            If buttonIdent.Length > 0 Then              'Wenn vorher canceled wurde, nicht starten!
                If colQuickCalls.Count > 0 Then
                    Try
                        ' Remove raises when the key is absent, and that error is ignored. Because
                        ' the entry is added again after removal, re-adding an existing favourite
                        ' moves it to the bottom.
                        colQuickCalls.Remove(buttonIdent)   'ggf. existierenden Eintrag löschen
                    Catch
                    End Try
                End If
                dRows = dtBackupBatchList.Select(Local_Text(LOCAL_TEXTID.COLBATCH_IDENT) & "='" & buttonIdent.Replace("'", "''") & "'")
                If System.Linq.Enumerable.Count(dRows) > 0 Then
                    oQuickCallData = New clsQuickCallData
                    oQuickCallData.Group = CType(dRows(0).Item(Local_Text(LOCAL_TEXTID.COLBATCH_GROUP)), String)
                    oQuickCallData.Cmd = CType(dRows(0).Item(Local_Text(LOCAL_TEXTID.COLBATCH_CMD)), String)
                    oQuickCallData.Descr = CType(dRows(0).Item(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR)), String)
                    oQuickCallData.Typ = CType(dRows(0).Item(Local_Text(LOCAL_TEXTID.COLBATCH_TYP)), String)
                    oQuickCallData.Ident = CType(dRows(0).Item(Local_Text(LOCAL_TEXTID.COLBATCH_IDENT)), String)
                    ' A batch row with an empty command is not added. If it was a favourite
                    ' before, it stays removed.
                    If oQuickCallData.Cmd.Length > 0 Then
                        colQuickCalls.Add(oQuickCallData, buttonIdent)
                    End If
                End If
            End If
        End If

        'vorhandene Buttons löschen
        If Not colQuickCallBtn Is Nothing Then
            ' Disposing a control also detaches it from grpFavorites, so old buttons do not pile
            ' up under the new ones.
            For Each tempBtn In colQuickCallBtn
                tempBtn.Dispose()
            Next
        End If

        colQuickCallBtn = New Collection
        'Font erzeugen
        tmpFont = New System.Drawing.Font("Arial", 16, FontStyle.Bold)
        'Breite und Höhe von den einzelnen Buttons rechnen und in Variablen ablegen
        iMax = colQuickCalls.Count

        If iMax > 0 Then                        'nur wenn Buttons zu erzeugen sind!
            ' The height is divided evenly and rounded. For example, 300 px with 4 entries gives
            ' 75 each; with 7 entries, 42.86 becomes 43, and the seventh button ends at 301.
            iBtnHeight = CType(grpFavorites.Height / iMax, Integer)
            iBtnWidth = grpFavorites.Width
            ' Width has a floor of 130. The button is 6 px narrower and placed at Left 3, leaving
            ' 3 px on each side.
            If iBtnWidth < 130 Then
                iBtnWidth = 130
            End If

            'Die einzelnen Buttons erzeugen
            With grpFavorites
                ' The index is 1-based because VB Collection items are indexed from 1.
                For iCourntBtnIndex = 1 To iMax
                    'Button erzeugen
                    tempBtn = New MyTempButton
                    'Eigenschaften einrichten
                    tempBtn.Visible = True
                    tempBtn.Left = 3
                    ' The first button sits at Top 0, and each following button sits one button
                    ' height lower.
                    tempBtn.Top = iBtnHeight * (iCourntBtnIndex - 1)
                    tempBtn.Height = iBtnHeight
                    tempBtn.Width = iBtnWidth - 6
                    tempBtn.Image = mnuCallBatch.Image
                    tempBtn.ImageAlign = ContentAlignment.TopLeft
                    tempBtn.Font = tmpFont
                    tempBtn.TextAlign = ContentAlignment.MiddleCenter
                    tempBtn.ContextMenuStrip = cMnuStripFavorits
                    ' Odd and even positions take the two alternate row colours of the colour
                    ' schema.
                    If CInt(iCourntBtnIndex Mod 2) = 0 Then
                        tempBtn.BackColor = CType(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ALTERNATEROWCOLOR), Color)
                    Else
                        tempBtn.BackColor = CType(colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.ALTERNATEROWCOLOR2), Color)
                    End If
                    ' The number is only a placeholder; loadQuickButtonInfo replaces it below once
                    ' the handlers are attached.
                    tempBtn.Text = iCourntBtnIndex.ToString
                    tempBtn.BringToFront()
                    tempBtn.Name = "btnQuickCall_" & iCourntBtnIndex.ToString
                    'in Collection einfügen
                    colQuickCallBtn.Add(tempBtn)
                    'und in Fenster einfügen
                    .Controls.Add(tempBtn)
                    'Eventhandler zuweisen
                    AddHandler tempBtn.Click, AddressOf ctrlShellCallFromQuickCall
                    ' Each new button gets the shared click and hover handlers.
                    AddHandler tempBtn.MouseHover, AddressOf ctrlMouseHoverForQuickCall
                    'Text für den Button festelegen
                    tempBtn.Text = loadQuickButtonInfo(CType(colQuickCalls.Item(iCourntBtnIndex), clsQuickCallData), tslActProjName.Text _
                        & "\" & txtBatchPath.Text)
                    ' Idents are joined in collection order, so A, B, C become "A#B#C". That is
                    ' the format setQuickCallButton splits on '#'.
                    If Not bRefreshOnly Then
                        If resultString.Length > 0 Then
                            resultString &= "#"
                        End If
                        oQuickCallData = CType(colQuickCalls.Item(iCourntBtnIndex), clsQuickCallData)
                        resultString &= oQuickCallData.Ident
                    End If
                Next
            End With
        End If
        'Resultstring speichern
        If Not bRefreshOnly Then
            ' Only calls that are not refresh-only persist the list, so an empty list overwrites
            ' the stored one.
            FormSettings.Item(FRMRES_QUICKCALL) = resultString
        End If
    End Sub
    ''' <summary>
    ''' Updates only the button texts, for example after a project or path change. Button n is
    ''' paired with colQuickCalls item n. If the collections differ in length, Item raises and the
    ''' empty Catch leaves the remaining buttons unchanged.
    ''' </summary>
    Private Sub refreshQuickCallButtons()
        Try
            If Not colQuickCallBtn Is Nothing Then                              'Buttons schon da? 
                If colQuickCallBtn.Count > 0 Then
                    Dim tmpBtn As MyTempButton
                    Dim counter As Integer = 1
                    For Each tmpBtn In colQuickCallBtn
                        tmpBtn.Text = loadQuickButtonInfo(CType(colQuickCalls.Item(counter), clsQuickCallData), tslActProjName.Text _
                            & "\" & txtBatchPath.Text)
                        counter += 1
                    Next
                End If
            End If
        Catch
        End Try
    End Sub
    Private Sub resizeQuickCallButtons()
        Try
            Dim iButtonHeight As Integer
            Dim iButtonWidth As Integer
            Dim iCounter As Integer
            If Not colQuickCallBtn Is Nothing Then                                  'Buttons schon da?
                If colQuickCallBtn.Count > 0 Then
                    ' The geometry matches generateQuickCallButtons, but with a 0-based counter,
                    ' so buttons land on the same spots after the group box is resized.
                    iButtonHeight = CType(grpFavorites.Height / colQuickCallBtn.Count, Integer)
                    iButtonWidth = grpFavorites.Width
                    If iButtonWidth < 130 Then
                        iButtonWidth = 130
                    End If
                    iCounter = 0
                    Dim tmpBtn As MyTempButton
                    For Each tmpBtn In colQuickCallBtn
                        tmpBtn.Left = 3
                        tmpBtn.Top = iButtonHeight * iCounter
                        tmpBtn.Height = iButtonHeight
                        tmpBtn.Width = iButtonWidth - 6
                        iCounter += 1
                    Next
                End If
            End If
        Catch
        End Try
    End Sub
#End Region

#Region "Ein- und Ausgabemaske einrichten"
    ''' <summary>
    ''' Prepares the batch-entry dialog: labels, the buttons, and a file filter chosen by backup
    ''' type. A bakTyp of "*" allows all files; any other type builds the filter from that program's
    ''' code and configured file extension. It also fills the group, parameter and type drop-downs.
    ''' The empty Catch can leave the dialog only partly configured.
    ''' </summary>
    Private Sub preSetBatchInput(ByRef inpBox As MyResourceInputBox, ByVal applpath As String, ByVal bakTyp As String, Optional ByVal withCopyKey As String = "")
        Try
            Dim labelTexts As New MyResourceInputBox.labeltext
            Dim indexOfBackupProg As Integer
            If bakTyp = "*" Then
                indexOfBackupProg = -1
            Else
                indexOfBackupProg = getBackupProgExeID(bakTyp)
            End If
            With labelTexts
                .DialogHeader = getResText(LOCAL_TEXTID.HEADERBATCHES_TEXT, Nothing)
                .DialogCaption = getResText(LOCAL_TEXTID.QUEST_ADD, Nothing)
                .Label(0) = getResText(LOCAL_TEXTID.COLBATCH_GROUP, Nothing)
                .Label(1) = getResText(LOCAL_TEXTID.COLBATCH_DESCR, Nothing)
                .Label(2) = getResText(LOCAL_TEXTID.COLBATCH_CMD, Nothing)
                .Label(3) = getResText(LOCAL_TEXTID.COLBATCH_TYP, Nothing)
                .Label(4) = ""
                .Label(5) = getResText(LOCAL_TEXTID.COLBATCH_IDENT, Nothing)
                .ButtonText(0) = cBase.resStr("Ok")
                .ButtonText(1) = withCopyKey
                .ButtonText(2) = cBase.resStr("Abbruch")
                .SelectedFilePath = applpath
                If indexOfBackupProg < 0 Then
                    .SelectFileFilter = Local_Text(LOCAL_TEXTID.COLBATCH_TYP) & " (*.*) |*.*"
                Else
                    .SelectFileFilter = getBackupProgData(indexOfBackupProg, Local_Text(LOCAL_TEXTID.COLBAK_PPRGCODE)) _
                        & " (*." & getBackupProgData(indexOfBackupProg, Local_Text(LOCAL_TEXTID.COLBAK_CFGEXT)) _
                        & "|*." & getBackupProgData(indexOfBackupProg, Local_Text(LOCAL_TEXTID.COLBAK_CFGEXT))
                End If
                .FileDialogDescriptionen = getResText(LOCAL_TEXTID.DESC_SELECTPRG, Nothing)
                ' Dialog row settings for MyResourceInputBox, passed to it unchanged.
                .SelectIconYRow = 2
                .SelectFullPath = False
                .SelectParamYRow = 2
            End With
            ' The mask is applied before the combo boxes are touched below.
            inpBox.SetInputMask(labelTexts)

            '"text-summary" muss wirklich am Anfang stehen, da es nachfolgenden Text-Controls bedarf
            inpBox.cmbLabel4.Visible = False                                        'text-summary am Anfang wegmachen

            ' The group drop-down gets each distinct, non-empty group from the batch list once,
            ' and is sorted afterwards.
            Dim strValue As String                                                  'aktuellen Wert kopieren und prüfen, ob schon eingetragen
            inpBox.cmbLabel0.DropDownStyle = ComboBoxStyle.DropDown
            For i As Integer = 0 To dtBackupBatchList.Rows.Count - 1
                strValue = CType(dtBackupBatchList.Rows(i).Item(Local_Text(LOCAL_TEXTID.COLBATCH_GROUP)), String)
                If strValue.Length > 0 Then
                    If Not (inpBox.cmbLabel0.Items.Contains(strValue)) Then _
                        inpBox.cmbLabel0.Items.Add(strValue)
                End If
            Next
            inpBox.SortComboxItems(inpBox.cmbLabel0.Items)

            ' Parameter suggestions: the command lines of all programs except the BAT type,
            ' followed by the global cmdArgs.
            inpBox.cmbGetParameter.Visible = True

            ' 1. programFileName (für's ausführen)
            For i As Integer = 0 To dtBackupProgList.Rows.Count - 1
                ' Only the program code is upper-cased before the comparison with BACKUPTYP_BAT.
                If Not getBackupProgData(i, Local_Text(LOCAL_TEXTID.COLBAK_PPRGCODE)).ToUpper = BACKUPTYP_BAT Then
                    inpBox.cmbGetParameter.Items.Add(getBackupProgData(i, Local_Text(LOCAL_TEXTID.COLBAK_CMDLINE)))
                End If
            Next
            ' 2. Argument-Parameter (ab 11/5/7 hier systemweit gültige)
            For Each strValue In cmdArgs
                inpBox.cmbGetParameter.Items.Add(strValue)
            Next

            ' 1. Typ (oder im Hinblick auf Zukunft Nutzung als DropDown mit festen Bezeichnungen)
            inpBox.cmbLabel3.DropDownStyle = ComboBoxStyle.DropDown
            ' The type list contains every program code, BAT included, in table order.
            For i As Integer = 0 To dtBackupProgList.Rows.Count - 1
                inpBox.cmbLabel3.Items.Add(getBackupProgData(i, Local_Text(LOCAL_TEXTID.COLBAK_PPRGCODE)))
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the backup-program dialog with the fields code, exe path, command line, edit
    ''' command line and config extension. It also registers threadsSafed_DropDownSelectedCheck, so
    ''' choosing a type fills in default parameters. The type list offers six fixed constants.
    ''' </summary>
    Private Sub preSetBackupProgInput(ByRef inpBox As MyResourceInputBox)
        Try
            Dim labelTexts As New MyResourceInputBox.labeltext
            With labelTexts
                .DialogHeader = lblBackupProgs.Text
                .DialogCaption = getResText(LOCAL_TEXTID.HEADERBAKPRGCFG, Nothing)
                .Label(0) = getResText(LOCAL_TEXTID.COLBAK_PPRGCODE, Nothing)
                .Label(1) = getResText(LOCAL_TEXTID.COLBAK_EXEPATH, Nothing)
                .Label(2) = getResText(LOCAL_TEXTID.COLBAK_CMDLINE, Nothing)
                .Label(3) = getResText(LOCAL_TEXTID.COLBAK_CMDEDIT, Nothing)
                .Label(4) = getResText(LOCAL_TEXTID.COLBAK_CFGEXT, Nothing)
                .ButtonText(0) = cBase.resStr("Ok")
                .ButtonText(1) = ""
                .ButtonText(2) = cBase.resStr("Abbruch")
                ' The starting folder is fixed, and only .exe or .bat files can be chosen.
                .SelectedFilePath = "C:\"
                .SelectFileFilter = "EXE-File (*.exe)|*.exe|Batch-File (*.bat)|*.bat"
                .FileDialogDescriptionen = getResText(LOCAL_TEXTID.DESC_SELECTPRG, Nothing)
                .SelectIconYRow = 1
                .addressOf_SetDefaultDropDownSelect = AddressOf threadsSafed_DropDownSelectedCheck
            End With
            inpBox.SetInputMask(labelTexts)
            inpBox.cmbLabel0.DropDownStyle = ComboBoxStyle.DropDown
            'Hinweis, dass folgende Einträge wirklich stimmig sein müssen, das dafür keine direkte
            'Validation existiert!
            inpBox.cmbLabel0.Items.Add(BACKUPTYP_PERSBACKUP)
            inpBox.cmbLabel0.Items.Add(BACKUPTYP_BACKUPEVL)
            inpBox.cmbLabel0.Items.Add(BACKUPTYP_BAT)
            inpBox.cmbLabel0.Items.Add(BACKUPTYP_WINZIP)
            inpBox.cmbLabel0.Items.Add(BACKUPTYP_WINRAR)
            inpBox.cmbLabel0.Items.Add(BACKUPTYP_EVENTLOG)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Callback from the dialog when a drop-down entry is chosen; only field 0, the program type,
    ''' is handled. It fills cmbLabel2, 3 and 4, which are the command line, edit command line and
    ''' config extension labelled in preSetBackupProgInput. An unmatched type leaves those fields as
    ''' they were.
    ''' </summary>
    Private Sub threadsSafed_DropDownSelectedCheck(ByVal fieldIndex As Integer, ByVal selectedDropDown As String, ByRef inpBox As MyResourceInputBox)
        Try
            Select Case fieldIndex
                Case 0  'Typect: BACKUPTYP-Const
                    'Defaults für "Program-parameter-value" setzen:
                    Select Case selectedDropDown.ToUpper
                        Case BACKUPTYP_PERSBACKUP
                            ' Placeholders such as %pBAppl are written literally; nothing here
                            ' expands them.
                            inpBox.cmbLabel2.Text = "/taskdir:%pBAppl\ " _
                            & " /log:2 /hide /wait:1 /force /noaction" 'taskdir wird dynamisch eingefügt
                            inpBox.cmbLabel3.Text = "/taskdir:%pBAppl\ " _
                            & " /log:2 /narrow /edit"
                            inpBox.cmbLabel4.Text = "?uj"
                        Case BACKUPTYP_WINRAR
                            inpBox.cmbLabel2.Text = "-a -en -p"
                            inpBox.cmbLabel3.Text = ""
                            inpBox.cmbLabel4.Text = ""
                        Case BACKUPTYP_WINZIP
                            inpBox.cmbLabel2.Text = "a -dh -inul -m5 -r"
                            inpBox.cmbLabel3.Text = ""
                            inpBox.cmbLabel4.Text = ""
                        Case BACKUPTYP_BACKUPEVL
                            inpBox.cmbLabel2.Text = "/QueryFile="
                            inpBox.cmbLabel3.Text = ""
                            inpBox.cmbLabel4.Text = "XML"
                        Case BACKUPTYP_EVENTLOG.ToUpper
                            inpBox.cmbLabel2.Text = "-f %pBLoc\oldlogFile-%sDate#%sTime.txt -c "
                            inpBox.cmbLabel3.Text = ""
                            inpBox.cmbLabel4.Text = ""
                    End Select
                Case Else
                    'keine uinteresant
            End Select
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <BCFG:190>")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the backup-program dialog. On OK with a non-empty type, it deletes the rows with that
    ''' code and writes the new entry with the code upper-cased, which replaces an existing
    ''' definition instead of adding a second one.
    ''' </summary>
    Private Sub addBackupProgToList()
        Try
            Using inpBox As New MyResourceInputBox()
                ' Both names refer to the same dialog, so what preSetBackupProgInput sets through
                ' otester shows on inpBox.
                Dim otester As MyResourceInputBox = inpBox
                preSetBackupProgInput(otester)
                With inpBox
                    .ShowDialog()
                    If .DialogResult = Windows.Forms.DialogResult.OK AndAlso .cmbLabel0.Text.Length > 0 Then
                        ' The typed text is used as a LIKE pattern with quotes doubled. Without
                        ' wildcards it matches that code only; * or % in it would match and delete
                        ' several rows.
                        Dim altRows() As DataRow = dtBackupProgList.Select(Local_Text(LOCAL_TEXTID.COLBAK_PPRGCODE) & " Like '" & .cmbLabel0.Text.Replace("'", "''") & "'")
                        Dim iInList As Integer = altRows.GetUpperBound(0)
                        For idf As Integer = 0 To iInList
                            ' The rows come from Select, so removing them does not disturb the
                            ' loop over altRows.
                            dtBackupProgList.Rows.Remove(altRows(idf))
                        Next
                        writeBackupProgList(CType(.cmbLabel0.Text.ToUpper, String), .cmbLabel1.Text, .cmbLabel4.Text, .cmbLabel2.Text, .cmbLabel3.Text)
                    End If
                End With
            End Using
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
