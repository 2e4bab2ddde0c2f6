' Builds the backup configuration form's three C1TrueDBGrid views: the backup programs list, the
' grouped batch list and the scheduled task list. Each grid is fed by its own DataTable, whose
' columns are named with localized text, and the grids bind to that table's DefaultView.
' setLanguage reapplies the localized texts to the tabs, grid columns, combo box and labels, then
' calls setFixFieldText, which in turn calls setPrivalixStyle. setFrmColorSchema reloads the
' colour schema and pushes it into whichever grids exist, and setFixProperties records an icon
' name on each menu and context-menu item. Nearly every step sits in a Try whose Catch is empty,
' so a failure ends only the block it occurs in.
Imports C1.Win.C1TrueDBGrid
Imports ProjNetMain.clsAppData
Imports projStyleIcons.StyleIcons

Partial Class frmBackupCfg
    Inherits System.Windows.Forms.Form

#Region "init Form and Grids"
    ''' <summary>
    ''' Creates the program list table and binds the program grid to it. The column names are the
    ''' current Local_Text values, so later lookups by column must use Local_Text with the same text
    ''' ID rather than a fixed string.
    ''' </summary>
    Private Sub initGrid_BackupProgs()
        Try
            dtBackupProgList = New DataTable
            With dtBackupProgList
                .TableName = "BackupProgrammList"

                ' The five string columns, in this order, decide the grid's initial display column
                ' order once the grid is bound.
                .Columns.Add(Local_Text(LOCAL_TEXTID.COLBAK_PPRGCODE), GetType(System.String))
                .Columns.Add(Local_Text(LOCAL_TEXTID.COLBAK_EXEPATH), GetType(System.String))
                .Columns.Add(Local_Text(LOCAL_TEXTID.COLBAK_CFGEXT), GetType(System.String))
                .Columns.Add(Local_Text(LOCAL_TEXTID.COLBAK_CMDLINE), GetType(System.String))
                .Columns.Add(Local_Text(LOCAL_TEXTID.COLBAK_CMDEDIT), GetType(System.String))
            End With

            Try
                With gridBackupProgs
                    .AllowSort = True
                    .Caption = ""
                    ' Binding to the DefaultView lets the grid's sorting (AllowSort) act on the
                    ' view and leaves the table rows in place.
                    .DataSource = dtBackupProgList.DefaultView
                    .EmptyRows = False
                    .ExtendRightColumn = True
                End With
                ' Runs after binding, because the display columns only exist once DataSource is
                ' set, and the loop below walks those same columns.
                Grid_GetColumnsText(gridBackupProgs, cBase, "~Column")

                Grid_LockedSettings(gridBackupProgs, False, False, True, True, False, 0)

                With gridBackupProgs
                    .RowDivider.Color = Color.Gainsboro
                    Dim c As C1.Win.C1TrueDBGrid.C1DisplayColumn
                    ' Every column is made read-only and centred vertically. Only the command-edit
                    ' column also left-aligns its heading, found by comparing the display column
                    ' Name with the localized column text.
                    For Each c In .Splits(0).DisplayColumns
                        c.ColumnDivider.Color = Color.Gainsboro
                        c.Locked = True
                        c.Style.VerticalAlignment = AlignVertEnum.Center
                        c.Style.HorizontalAlignment = AlignHorzEnum.Near
                        If c.Name = Local_Text(LOCAL_TEXTID.COLBAK_CMDEDIT) Then c.HeadingStyle.HorizontalAlignment = AlignHorzEnum.Near
                    Next
                End With
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates the batch table and shows it as a grouped, header-less list. Only the description
    ''' and group columns stay visible, and the current cell gets its own colour style.
    ''' </summary>
    Private Sub initGrid_BackupBatches()
        Try
            dtBackupBatchList = New DataTable
            With dtBackupBatchList
                .TableName = "BackupBatchesList"

                .Columns.Add(Local_Text(LOCAL_TEXTID.COLBATCH_DESCR), GetType(System.String))
                .Columns.Add(Local_Text(LOCAL_TEXTID.COLBATCH_GROUP), GetType(System.String))
                .Columns.Add(Local_Text(LOCAL_TEXTID.COLBATCH_CMD), GetType(System.String))
                .Columns.Add(Local_Text(LOCAL_TEXTID.COLBATCH_TYP), GetType(System.String))
                .Columns.Add(Local_Text(LOCAL_TEXTID.COLBATCH_IDENT), GetType(System.String))

                ' The view is sorted by the group column so rows with the same group are adjacent
                ' before the grid groups them; AllowSort is off below, so this sort is not changed
                ' from the grid.
                .DefaultView.Sort = Local_Text(LOCAL_TEXTID.COLBATCH_GROUP)
            End With

            Try
                With gridBackupBatches
                    .AllowSort = False
                    .Caption = ""
                    .DataSource = dtBackupBatchList.DefaultView
                    .EmptyRows = True
                    .ExtendRightColumn = True
                    .RowDivider.Color = Color.FromArgb(240, 240, 240)

                    ' GroupBy mode with the group-by area hidden and column headers off shows the
                    ' rows under their group values without any header row.
                    .DataView = C1.Win.C1TrueDBGrid.DataViewEnum.GroupBy

                    .GroupByAreaVisible = False
                    .ColumnHeaders = False

                    ' Each colour comes from the form's colour schema. The last argument is passed
                    ' as the value to use when the schema has no entry, for example the default
                    ' highlight row colour here.
                    .HighLightRowStyle.BackColor = colorSchemaData.getDataFromSchema(valroLix.clsColorSchema.SCHEMADATA_ID.ROWHEIGHLIGHTCOLOR, False, 0, BaseGridDisplFormat.DefaultGridHighlightRowColor)
                    .HighLightRowStyle.ForeColor = Color.Blue
                    .HighLightRowStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.None

                    .SelectedStyle.BackColor = colorSchemaData.getDataFromSchema(valroLix.clsColorSchema.SCHEMADATA_ID.ROWSELECTCOLOR, False, 0, BaseGridDisplFormat.DefaultGridSelectedRowColor)
                    .SelectedStyle.ForeColor = colorSchemaData.getDataFromSchema(valroLix.clsColorSchema.SCHEMADATA_ID.ROWBASEFORECOLOR, False, 0, Nothing)
                    .SelectedStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.None
                End With
                Grid_GetColumnsText(gridBackupBatches, cBase, "~Column")

                Grid_LockedSettings(gridBackupBatches, False, False, False, False, False, 0)

                With gridBackupBatches
                    Dim c As C1.Win.C1TrueDBGrid.C1DisplayColumn
                    ' Every column is first hidden and locked; the branches below make only the
                    ' description and group columns visible again. Matching uses
                    ' DataColumn.DataField, which holds the localized column name given to the
                    ' table.
                    For Each c In .Splits(0).DisplayColumns
                        c.ColumnDivider.Color = colorSchemaData.getDataFromSchema(valroLix.clsColorSchema.SCHEMADATA_ID.BACKCOLOR, False, 0, Nothing)
                        c.Locked = True
                        c.Visible = False
                        c.Style.VerticalAlignment = AlignVertEnum.Center
                        c.Style.HorizontalAlignment = AlignHorzEnum.Near

                        If c.DataColumn.DataField = Local_Text(LOCAL_TEXTID.COLBATCH_DESCR) Then
                            c.Visible = True
                            c.Style.BackColor = colorSchemaData.getDataFromSchema(valroLix.clsColorSchema.SCHEMADATA_ID.BACKCOLOR, False, 0, Nothing)

                            ' The style is built only for the description column. AddCellStyle is
                            ' called on the grid inside the With block, with the CurrentCell flag,
                            ' so it colours whichever cell is current.
                            Dim cellStyle As C1.Win.C1TrueDBGrid.Style = New C1.Win.C1TrueDBGrid.Style()
                            With cellStyle
                                .BackColor = colorSchemaData.getDataFromSchema(valroLix.clsColorSchema.SCHEMADATA_ID.CELLSELECTCOLOR, False, 0, BaseGridDisplFormat.DefaultGridSelectedCellColor)
                                .BackColor2 = colorSchemaData.getDataFromSchema(valroLix.clsColorSchema.SCHEMADATA_ID.CELLSELECTCOLOR2, False, 0, BaseGridDisplFormat.DefaultGridSelectedCellColor2)
                                .GradientMode = GradientModeEnum.None

                            End With
                            .AddCellStyle(C1.Win.C1TrueDBGrid.CellStyleFlag.CurrentCell, cellStyle)

                        ElseIf c.DataColumn.DataField = Local_Text(LOCAL_TEXTID.COLBATCH_GROUP) Then
                            c.Visible = True
                            c.Style.BackColor = colorSchemaData.getDataFromSchema(valroLix.clsColorSchema.SCHEMADATA_ID.COLCAPTIONCOLOR, False, 0, Nothing)
                        End If
                    Next
                End With
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates the task table with seven string columns and binds the task grid to it, sortable and
    ''' with empty rows shown below the data.
    ''' </summary>
    Private Sub initGrid_TimerTasks()
        Try
            dtTasksList = New DataTable
            With dtTasksList
                .TableName = "TasksList"
                .Columns.Add(Local_Text(LOCAL_TEXTID.COLTP_DESCR), GetType(System.String))
                .Columns.Add(Local_Text(LOCAL_TEXTID.COLTP_NEXTRUN), GetType(System.String))
                .Columns.Add(Local_Text(LOCAL_TEXTID.COLTP_LASTRUN), GetType(System.String))
                .Columns.Add(Local_Text(LOCAL_TEXTID.COLTP_LASTRES), GetType(System.String))
                .Columns.Add(Local_Text(LOCAL_TEXTID.COLTP_TRIGGER), GetType(System.String))
                .Columns.Add(Local_Text(LOCAL_TEXTID.COLTP_CALL), GetType(System.String))
                .Columns.Add(Local_Text(LOCAL_TEXTID.COLTP_ACTION), GetType(System.String))
            End With

            Try
                ' Marks the first display column reached in the loop, so it can take a separate
                ' alignment branch before the column-specific checks.
                Dim firstCol As Boolean = True
                With gridTimerTasks
                    .AllowSort = True
                    .Caption = ""
                    .DataSource = dtTasksList.DefaultView
                    .EmptyRows = True
                    .ExtendRightColumn = True
                End With
                Grid_GetColumnsText(gridTimerTasks, cBase, "~Column")

                Grid_LockedSettings(gridTimerTasks, True, False, True, True, False, 0)

                With gridTimerTasks
                    .RowDivider.Color = Color.Gainsboro
                    Dim c As C1.Win.C1TrueDBGrid.C1DisplayColumn
                    For Each c In .Splits(0).DisplayColumns
                        c.ColumnDivider.Color = Color.Gainsboro
                        c.Locked = True
                        c.Style.VerticalAlignment = AlignVertEnum.Center
                        ' The action check runs before the firstCol check, so the action column
                        ' keeps its heading alignment even if it comes first. Trace with order
                        ' description, next run, last run, last result: description takes the
                        ' firstCol branch (Near), last result takes Far, and the others fall to
                        ' Else (Near).
                        If c.DataColumn.DataField = Local_Text(LOCAL_TEXTID.COLTP_ACTION) Then
                            c.HeadingStyle.HorizontalAlignment = AlignHorzEnum.Near
                            c.Style.HorizontalAlignment = AlignHorzEnum.Near
                        ElseIf firstCol Then
                            c.Style.HorizontalAlignment = AlignHorzEnum.Near
                            firstCol = False
                        ElseIf c.DataColumn.DataField = Local_Text(LOCAL_TEXTID.COLTP_LASTRES) Then
                            c.Style.HorizontalAlignment = AlignHorzEnum.Far
                        Else
                            c.Style.HorizontalAlignment = AlignHorzEnum.Near
                        End If
                    Next
                End With
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub setFixFieldText()
        Try
            ' Builds a three-line menu caption from the product name, the form name with its
            ' version and the task scheduler version held in aktTaskSchedulerVersion.
            Me.mnuSubVersion.Text = Me.ProductName & vbCrLf & Me.Name & " / V 1.0.0.14" _
                                    & vbCrLf & "TaskSchedulerversion: " & aktTaskSchedulerVersion
            ' The style icons are refreshed from here, so every caller of setFixFieldText,
            ' setLanguage included, also updates the images.
            setPrivalixStyle()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reapplies all language-dependent texts and then rebuilds the data that depends on them. It
    ''' can be run again after a language change.
    ''' </summary>
    Private Sub setLanguage()
        Try
            With tabBackup
                ' Each tab has its own Try, so a missing resource key for one tab leaves the
                ' others renamed.
                For itab As Integer = 0 To TABPAGEBackupHeader.GetUpperBound(0)
                    Try
                        .WriteNameTabPage(itab, cBase.resStr(TABPAGEBackupHeader(itab)))
                    Catch ex As Exception
                    End Try
                Next
            End With

            ' The Nothing checks let this run before the grids exist; the column captions are read
            ' again through the "~Column" resource prefix.
            If gridBackupProgs IsNot Nothing Then Grid_GetColumnsText(gridBackupProgs, cBase, "~Column")
            If gridBackupBatches IsNot Nothing Then Grid_GetColumnsText(gridBackupBatches, cBase, "~Column")
            If gridTimerTasks IsNot Nothing Then Grid_GetColumnsText(gridTimerTasks, cBase, "~Column")

            ' Clearing first keeps repeated calls from adding the four logon entries twice.
            ' SelectedIndex 0 then selects the first entry added, the interactive token.
            cmbTaskRunAs.Items.Clear()
            Try
                cmbTaskRunAs.Items.Add(getResText(LOCAL_TEXTID.TSKLOGON_INTERACTIVTOKEN, Nothing))
                cmbTaskRunAs.Items.Add(getResText(LOCAL_TEXTID.TSKLOGON_S4U, Nothing))
                cmbTaskRunAs.Items.Add(getResText(LOCAL_TEXTID.TSKLOGON_INTERACTIVTOKENORPASSW, Nothing))
                cmbTaskRunAs.Items.Add(getResText(LOCAL_TEXTID.TSKLOGON_SERVICEACC, Nothing))

                cmbTaskRunAs.SelectedIndex = 0
            Catch ex As Exception
            End Try

            tslActProjText.Text = getResText(LOCAL_TEXTID.ACT_PROJ, Nothing)
            lblFileHeader.Text = getResText(LOCAL_TEXTID.HEADERBATCHES_TEXT, Nothing)
            lblTimerTasks.Text = getResText(LOCAL_TEXTID.HEADERTASKS_TEXT, Nothing)
            ' The radio buttons copy their group box captions, so the group boxes must already
            ' hold translated text.
            rbDaily.Text = grpDaily.Text
            rbWeekly.Text = grpWeekly.Text
            rbMonthly.Text = grpMonthly.Text

            setFixFieldText()

            ' The backup list translation is reloaded before the batch XML is written for the
            ' current project name shown in tslActProjName; the other five arguments are passed
            ' empty. The quick-call buttons are set up last.
            getTranslationToBackupList()
            writeBatchToBackupXML(tslActProjName.Text, "", "", "", "", "")
            setQuickCallButton()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stores a user text under the key "~user.txt~" &amp; preKey &amp; key. For example, preKey
    ''' "P" and key "7" give "~user.txt~P7". The German entry is written only when it is empty, so a
    ''' first save also seeds that language.
    ''' </summary>
    Private Sub setTranslationData(ByVal preKey As String, ByVal key As String, ByVal text As String)

        Try
            If cBase.getLanguageResStr("", "~user.txt~" & preKey & key, "German").Trim().Length = 0 Then cBase.setLanguageResStr(text, "~user.txt~" & preKey & key, "German")
            ' The text is always written for aktBackupListLanguage. If either language call
            ' throws, the Catch hands the text and key to cBase.resStr instead.
            cBase.setLanguageResStr(text, "~user.txt~" & preKey & key, aktBackupListLanguage)
        Catch ex As Exception
            cBase.resStr(text, "~user.txt~" & preKey & key)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the user text stored under "~user.txt~" &amp; preKey &amp; key. If the lookup
    ''' throws, the return value stays preKey &amp; key, so callers get the bare key rather than an
    ''' error.
    ''' </summary>
    Private Function getTranslationData(ByVal preKey As String, ByVal key As String) As String
        getTranslationData = preKey & key
        Try
            getTranslationData = cBase.resStr("", "~user.txt~" & getTranslationData)
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reloads the "BackupConfig" colour schema when bit 0 of funcCall is set, or when the display
    ''' schema setting has changed, and then recolours the toolbars, info list and grids.
    ''' </summary>
    Private Sub setFrmColorSchema(Optional ByVal funcCall As Integer = 0)
        Try
            Dim BO_SchemaChanged As Boolean = False
            ' With Option Strict off, the bit test is used as a Boolean. funcCall 1 or 3 gives 1
            ' and forces a reload; 0 or 2 gives 0 and leaves the decision to
            ' GetChangedSettingParameter.
            If funcCall And 1 Then
                colorSchemaData = New clsColorSchema(cBase.appPath, "BackupConfig", frmSchemaName)
                BO_SchemaChanged = True
            Else
                If GetChangedSettingParameter(FormSettings(FRMRES_DISPLSCHEMA), "Base", frmSchemaName) OrElse funcCall And 1 Then
                    colorSchemaData = New clsColorSchema(cBase.appPath, "BackupConfig", frmSchemaName)
                    BO_SchemaChanged = True
                End If
            End If

            If BO_SchemaChanged Then

                Me.tsHeaderFiles.BackColor = colorSchemaData.getDataFromSchema(valroLix.clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR, False, 0, Nothing)
                Me.tsTimerTasks.BackColor = colorSchemaData.getDataFromSchema(valroLix.clsColorSchema.SCHEMADATA_ID.CAPTIONCOLOR, False, 0, Nothing)
                Me.lvBackupInfo.BackColor = colorSchemaData.getDataFromSchema(valroLix.clsColorSchema.SCHEMADATA_ID.INFOTEXTCOLOR, False, 0, Nothing)

                If gridBackupProgs IsNot Nothing Then Grid_SetToColorSchema(gridBackupProgs, colorSchemaData)
                ' Only the batch grid also gets the bit-0 value (0 or 1) as an extra argument.
                If gridBackupBatches IsNot Nothing Then Grid_SetToColorSchema(gridBackupBatches, colorSchemaData, funcCall And 1)
                If gridTimerTasks IsNot Nothing Then Grid_SetToColorSchema(gridTimerTasks, colorSchemaData)
            End If

            ' The batch grid font size is applied on every call, whether or not the schema was
            ' reloaded.
            If gridBackupBatches IsNot Nothing Then Grid_SetDiplayFont(gridBackupBatches, FormSettings(FRMRES_GRIDFONTSIZE))

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the toolbar and label images only when the style flag differs from the value
    ''' VisuInBeckhoffstyle returns for cBase, or before the first display is done. Storing the new
    ''' value makes later calls with no change skip the reload.
    ''' </summary>
    Private Sub setPrivalixStyle()
        Try
            Dim aktInPrivalixStyle As Boolean = flag_BeckhoffStyle

            If aktInPrivalixStyle <> VisuInBeckhoffstyle(cBase, -1) OrElse Not bFirstDisplayDone Then
                Me.flag_BeckhoffStyle = VisuInBeckhoffstyle(cBase, -1)
                Try
                    ' Each image is tagged with its icon name, and each toolbar image has its own
                    ' Try so one missing icon does not stop the next.
                    tsTakeProjPath.Image = cBase.GetImageFromStyleImageList(DefIconNames.ftbfolder_gr, 32)
                    tsTakeProjPath.Image.Tag = DefIconNames.ftbfolder_gr
                Catch ex As Exception
                End Try

                Try
                    tslActProjName.Image = cBase.GetImageFromStyleImageList(DefIconNames.tractor, 32)
                    tslActProjName.Image.Tag = DefIconNames.tractor
                Catch ex As Exception
                End Try
                ' This label image has no inner Try, so a failure here is caught only by the outer
                ' handler.
                Me.lblInfo.Image = cBase.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.chat, 16)
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Records an icon name on each main menu and context-menu item through cBase, all with -1 as
    ''' the third argument. Several items share an icon, for example the batch and command edit
    ''' items both use edit.
    ''' </summary>
    Private Sub setFixProperties()
        Try

            cBase.WriteStyleIconInfoToCtrlTag(mnuData, DefIconNames.database, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuEdit, DefIconNames.edittext, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuExit, DefIconNames.delete, -1)

            cBase.WriteStyleIconInfoToCtrlTag(mnuCallBackupPrg, DefIconNames.quickboot, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuCallWindowsTaskManager, DefIconNames.systemstart, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuCallWindowsEventViewer, DefIconNames.msginfoimp, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuWriteConfig, DefIconNames.compile, -1)

            cBase.WriteStyleIconInfoToCtrlTag(mnuNewBatch, DefIconNames.batchstart, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuCallBatch, DefIconNames.online, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuDelete, DefIconNames.trash, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuEditBatch, DefIconNames.edit, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuEditBefehlsCmd, DefIconNames.edit, -1)

            cBase.WriteStyleIconInfoToCtrlTag(mnuDeleteBatch, DefIconNames.closegr, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuSetLocalBAKPath, DefIconNames.filehdd, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuSetNetBAKPath, DefIconNames.filenet, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuTakeProjPath, DefIconNames.ftbfolder_gr, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuRefresh, DefIconNames.Refresh, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuVersion, DefIconNames.Helpbook, -1)
            cBase.WriteStyleIconInfoToCtrlTag(mnuSubVersion, DefIconNames.Helpbook, -1)


            ''''''''''''''''''''''''''''''''
            ' contextmenu
            cBase.WriteStyleIconInfoToCtrlTag(cMnuNewBAKProg, DefIconNames.batchstart, -1)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuNewBatch, DefIconNames.batchstart, -1)

            cBase.WriteStyleIconInfoToCtrlTag(cMnuStartTask, DefIconNames.process_play, -1)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuDeleteTask, DefIconNames.trash, -1)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuDelete, DefIconNames.closegr, -1)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuDeleteBAKProg, DefIconNames.closegr, -1)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuDelQuickCall, DefIconNames.closegr, -1)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuCallBatch, DefIconNames.online, -1)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuAddQuickCall, DefIconNames.plus, -1)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuEditBAKProg, DefIconNames.pencil, -1)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuEditBatch, DefIconNames.pencil, -1)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuEditBefehlsCfg, DefIconNames.quickboot, -1)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuToggleExpand, DefIconNames.expander, -1)

        Catch ex As Exception
        End Try
    End Sub
#End Region 'init Form and Grids
End Class
