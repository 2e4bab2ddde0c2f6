' Sets up and refreshes the production file explorer form. initForm reads the form's stored
' settings, registers function-key icons and applies the color schema, and the helper routines
' then keep menus, status labels, focus and styling in step with that state. Fields such as
' aktOrdner, aktTrgPath, aktInfoID and the flag_ switches are written here and read by the menu,
' info-text and copy routines. A directory load is handed to a background worker through the
' shared fileBgWorkerData record, and copyFile moves single files from the shown source folder
' into the target path via a temporary name. Many routines catch their own exceptions, so a
' failing step can leave the form partly updated instead of raising.
Imports System.IO
Imports C1.Win.C1TrueDBGrid
Imports ProjNetMain
Imports ProjNetMain.clsConnBuilder

Partial Friend Class frmExplorer
    Inherits Form

    '##################################################
    ' Privat
    ' Prozeduren

    Private Sub initForm(ByVal applPath As String)
        Try
            ' The editor box is created first because setFrmColorSchema, called at the end, sets
            ' its background color only when it is not Nothing.
            txtEditor = New TextBox

            ' Function-key icons are registered under "ProdFileExplorer" before clsFormRes is
            ' built for the same key, and the F2/F12 button texts are set right after that.
            setFixProperties()
            MyResource_SetText(cBase, Local_Text)
            ResF = New clsFormRes(Me, "ProdFileExplorer", "ProdFileExplorer", Panel1)
            ResF.setFktButtonText(Keys.F2, 0, "CopyTo", "ProdFileExplorer", LOCFRMRESFKEY_COPYTOPROD)
            ResF.setFktButtonText(Keys.F12, 0, LOCFRMRESFKEY_EXIT, "ProdFileExplorer", LOCFRMRESFKEY_EXIT)
            FormSettings = New clsMySettings("ProdFileExplorer")
            ProjSettings = cBase.getSettings("ProjectSettings")
            ' FormSettings.add registers each key with its default. Where its return value is
            ' used, GetCheckedSettingParameter turns it into the typed value that is stored or
            ' handed on.
            FormSettings.add(FRMRES_FILESRCPATH, "C:\")
            FormSettings.add(FRMRES_FILETRGPATH, "Prod")
            FormSettings.add(FRMRES_FILEEXT, "XML")


            ' The delete code and focus target are kept in fields. iFocusTo is read later by
            ' setFocusOnDisplay, where 1, 2 and 3 pick a focus target and other values fall back
            ' to the grid.
            baseDelCode = GetCheckedSettingParameter(FormSettings.add(FRMRES_COPYANDDEL, "0"), 0, "0#15")
            iFocusTo = GetCheckedSettingParameter(FormSettings.add(FRMRES_FOCUSTO, "0"), 0, "0#3")

            setShowFolder(GetCheckedSettingParameter(FormSettings.add(FRMRES_FOLDERTREEDISPL, "0"), False))

            setShowApplMsg(GetCheckedSettingParameter(FormSettings.add(FRMRES_MSGDISPL, "0"), 0, "0#99"))
            setEnableFolderSelection(GetCheckedSettingParameter(FormSettings.add(FRMRES_FOLDERSELECT, "0"), False))
            setEnableDeleteFunc(GetCheckedSettingParameter(FormSettings.add(FRMRES_ENABLEDEL, "0"), False))

            FormSettings.add(FRMRES_COPYWITHDBLCLICK, "0")

            BaseGridDisplFormat.AddModul("ProdFileExplorer")
            ' frmSchemaName and the grid font-size key must exist before setFrmColorSchema(1) runs
            ' below, since that call reads both.
            frmSchemaName = GetCheckedSettingParameter(FormSettings.add(FRMRES_DISPLSCHEMA, "Base"), "Base")

            ' The raw alternating-row setting is kept so that a later setFrmColorSchema call with
            ' bit 2 can reapply it without rereading the settings.
            gridAltRowColorSetting = GetCheckedSettingParameter(FormSettings.add(FRMRES_GRIDALTERNATING, ""), "")
            FormSettings.add(FRMRES_GRIDFONTSIZE, "")

            setFrmColorSchema(1)
            aktSelAppPath = applPath

        Catch ex As Exception
            ' Any setup failure is reported once with the tag PEXP:3 and written to the
            ' application log. Steps after the failing one are skipped.
            cBase.msgBoxComm(ex.Message & " <PEXP:3>", clsConnBuilder.enumLogEntry.ApplicationLog, EventLogEntryType.Error, True)
        End Try
    End Sub

    Private Sub setFixFieldText()
        Try
            ' The version menu item shows the product name and form name on two lines, with a
            ' fixed version suffix.
            mnuSubVersion.Text = ProductName & vbCrLf & Me.Name & " / V 1.0.0.15"
            setBeckhoffStyle()

            Grid_WriteCaptiontext(gridProductionFiles, -1, getResText(LOCAL_TEXTID.GRIDNAME), "")
            ' A colon in the call label means a button call with text was already shown by
            ' setCallInfo. Otherwise the base-path text is shown with its colons removed, so it
            ' never looks like a button call.
            If Not stlActualCall.Text.Contains(":") Then
                setCallInfo(getResText(LOCAL_TEXTID.BASEPATH).Replace(":", ""), Nothing)
            End If

        Catch
            ' nix, schluck
        End Try
    End Sub

    Private Sub setFocusOnDisplay()
        Try
            ' 1 puts the grid on its first column and activates the split's filter row, 3 focuses
            ' the search box, and 2 or any other value focuses the grid.
            Select Case iFocusTo
                Case 1
                    gridProductionFiles.Col = 0
                    gridProductionFiles.Splits(0).FilterActive = True
                Case 2
                    gridProductionFiles.Focus()
                Case 3
                    txtFind.Focus()
                Case Else
                    gridProductionFiles.Focus()
            End Select
        Catch
            ' schluck:
        End Try
    End Sub

    Private Sub setMnuVisible(Optional showMaximized As Boolean = False)
        setLanguage()
        setMnuItems(True)
        setInfoText()
        ' On the first display only, the window is forced to Normal. bFirstDisplayDone also makes
        ' setBeckhoffStyle reload its images once.
        If Not bFirstDisplayDone Then
            bFirstDisplayDone = True

            Me.WindowState = FormWindowState.Normal
        End If
        ' A minimized window is restored before cBase.showFrm shows it. The maximized path shows
        ' and activates the form directly.
        If Not showMaximized Then
            If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
            cBase.showFrm(Me)
        Else
            Me.WindowState = FormWindowState.Maximized
            Me.Show()
            Me.Activate()


        End If
    End Sub



    ''' <summary>
    ''' funcCall works as bit flags. Bit 1 rebuilds the schema and applies font size and alternating
    ''' rows in one grid call. Bit 2, checked only when bit 1 is clear, rebuilds the schema from the
    ''' stored alternating setting. Without bit 1 the font is always reapplied, so 0 changes only
    ''' the font. For example, 3 takes the bit-1 branch only.
    ''' </summary>
    Private Sub setFrmColorSchema(Optional funcCall As Integer = 0)
        Try
            If (funcCall And 1) <> 0 Then
                colorSchemaData = New clsColorSchema(cBase.appPath, Me, frmSchemaName)
                Grid_SetToColorSchema(gridProductionFiles, colorSchemaData, True, "", 0, , FormSettings(FRMRES_GRIDFONTSIZE), GetCheckedSettingParameter(FormSettings(FRMRES_GRIDALTERNATING), 0))
            Else
                If (funcCall And 2) <> 0 Then
                    colorSchemaData = New clsColorSchema(cBase.appPath, Me, frmSchemaName)
                    Grid_SetToColorSchema(gridProductionFiles, colorSchemaData, , , , , , GetCheckedSettingParameter(gridAltRowColorSetting, 0))

                    gridProductionFiles.AlternatingRows = (GetCheckedSettingParameter(gridAltRowColorSetting, 0) <> 0)
                End If
                Grid_SetDiplayFont(gridProductionFiles, FormSettings(FRMRES_GRIDFONTSIZE))
            End If

            If txtEditor IsNot Nothing Then
                ' This uses whatever colorSchemaData is current. With funcCall 0 that is the
                ' schema built by an earlier call.
                txtEditor.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.CELLSELECTCOLOR)
            End If
        Catch

        End Try
    End Sub


    Private Sub setLanguage()
        Try

            setFixFieldText()
            If gridProductionFiles IsNot Nothing Then
                ' Column headers are reloaded through cBase using the "~Column" key, after the
                ' fixed texts have been set.
                Grid_GetColumnsText(gridProductionFiles, cBase, "~Column")
            End If
        Catch
            ' kein Schwein
        End Try
    End Sub

    Private Sub setMnuItems(enable As Boolean)
        ' Disabling turns every action off and hides Open File. Enabling follows the delete flag
        ' for both delete items and blocks copying while the shown folder equals the target path,
        ' since a file would be copied onto itself.
        If Not enable Then
            cMnuDelete.Enabled = False
            cMnuCopyToProd.Enabled = False
            mnuDelete.Enabled = False
            mnuCopyToProd.Enabled = False
            mnuCopyAllToProd.Enabled = False
            mnuOpenFile.Visible = False
        Else
            cMnuDelete.Enabled = flag_EnableDeletefunc
            cMnuCopyToProd.Enabled = (aktOrdner <> aktTrgPath)
            mnuDelete.Enabled = flag_EnableDeletefunc
            mnuCopyToProd.Enabled = cMnuCopyToProd.Enabled
            mnuCopyAllToProd.Enabled = cMnuCopyToProd.Enabled
            mnuOpenFile.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' A msgID of 0 or more replaces the stored aktInfoID. The default -1 redisplays the current
    ''' message with fresh counts.
    ''' </summary>
    Private Sub setInfoText(Optional msgID As Integer = -1)
        Try
            If msgID >= 0 Then
                aktInfoID = msgID
            End If
            Dim msg = getResText(aktInfoID)
            ' While the background load runs, %s2 becomes the total file count and %s1 the files
            ' loaded so far.
            If aktInfoID = LOCAL_TEXTID.BGLOAD_RUNS Then
                msg = msg.Replace("%s2", fileBgWorkerData.fileCountMax.ToString)
                msg = msg.Replace("%s1", fileBgWorkerData.fileCount.ToString)
            Else
                ' %s1 and %s2 are replaced before the bare %s. Otherwise replacing "%s" would turn
                ' "%s1" into, for example, "51" and leave the digit behind.
                msg = msg.Replace("%s1", aktFileProcess.ToString)

                msg = msg.Replace("%s2", gridProductionFiles.RowCount.ToString)

                msg = msg.Replace("%s", gridProductionFiles.SelectedRows.Count.ToString)
            End If
            lblInfo.Text = msg
        Catch

        End Try
    End Sub

    Private Sub setBackgroundWorking(aktSrcPath As String)
        Try
            ' The shared record is filled before RunWorkerAsync so the worker sees the path, the
            ' first selected extension and state 1. storedMsgID keeps the current info message to
            ' restore later.
            With fileBgWorkerData
                .filePath = aktSrcPath
                .fileExt = aktSelExtension(0)
                .storedMsgID = aktInfoID
                .State = 1
            End With
            ' RunWorkerAsync throws if the worker is still busy. The catch below swallows that, so
            ' the wait cursor and directory label are not set in that case.
            fileBgWorker.RunWorkerAsync()
            Me.Cursor = Cursors.WaitCursor
            stlActualDir.Text = aktSrcPath
        Catch
            ' Schluck
        End Try
    End Sub

    Private Sub setBeckhoffStyle()
        Try
            ' Images are reloaded only when the style setting changed since the last call, or
            ' before the first display has completed.
            If flag_PrivalixStyle <> VisuInBeckhoffstyle(cBase) OrElse Not bFirstDisplayDone Then

                flag_PrivalixStyle = VisuInBeckhoffstyle(cBase)
                If flag_PrivalixStyle Then
                    trvVerzeichnis.ImageList = ImageListBkhf
                Else
                    trvVerzeichnis.ImageList = ImageListWin7
                End If
                lblInfo.Image = cBase.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.Info, 16)
                ToolStripLabel1.Image = cBase.GetImageFromStyleImageList(projStyleIcons.StyleIcons.DefIconNames.VersionInfo, 16)
            End If
        Catch

        End Try
    End Sub

    Private Sub setFixProperties()
        Try

            ' Each function key is registered with its style icon under the form's resource key
            ' "ProdFileExplorer".
            cBase.resAddUserFkt("ProdFileExplorer", FRMRESFKEY_SHOW, projStyleIcons.StyleIcons.DefIconNames.Search)
            cBase.resAddUserFkt("ProdFileExplorer", LOCFRMRESFKEY_SELECTPATH, projStyleIcons.StyleIcons.DefIconNames.Folder)
            cBase.resAddUserFkt("ProdFileExplorer", LOCFRMRESFKEY_SELECTUSB, projStyleIcons.StyleIcons.DefIconNames.USBFolder)
            cBase.resAddUserFkt("ProdFileExplorer", LOCFRMRESFKEY_SELECTBASE, projStyleIcons.StyleIcons.DefIconNames.BaseFolder)
            cBase.resAddUserFkt("ProdFileExplorer", LOCFRMRESFKEY_PATH_UP, projStyleIcons.StyleIcons.DefIconNames.Up)
            cBase.resAddUserFkt("ProdFileExplorer", LOCFRMRESFKEY_REFRESHFRM, projStyleIcons.StyleIcons.DefIconNames.Refresh)
            cBase.resAddUserFkt("ProdFileExplorer", LOCFRMRESFKEY_DESELECTALL, projStyleIcons.StyleIcons.DefIconNames.Checkout)
            cBase.resAddUserFkt("ProdFileExplorer", LOCFRMRESFKEY_DELFILTER, projStyleIcons.StyleIcons.DefIconNames.Clear)

            cBase.resAddUserFkt("ProdFileExplorer", LOCFRMRESFKEY_SHOWTARGET, projStyleIcons.StyleIcons.DefIconNames.Search)
            cBase.resAddUserFkt("ProdFileExplorer", LOCFRMRESFKEY_COPYTOPROD, projStyleIcons.StyleIcons.DefIconNames.CopyBack)
            cBase.resAddUserFkt("ProdFileExplorer", LOCFRMRESFKEY_COPYALL, projStyleIcons.StyleIcons.DefIconNames.CopyAll)
            cBase.resAddUserFkt("ProdFileExplorer", LOCFRMRESFKEY_FUNCTOPROD, projStyleIcons.StyleIcons.DefIconNames.downloadRedo)

            cBase.resAddUserFkt("ProdFileExplorer", LOCFRMRESFKEY_EXIT, projStyleIcons.StyleIcons.DefIconNames.ProgramExit)


            ' These calls store style icon information in each control's Tag, one icon per menu
            ' item, label or context-menu entry.
            cBase.WriteStyleIconInfoToCtrlTag(lblBack, projStyleIcons.StyleIcons.DefIconNames.Back)

            cBase.WriteStyleIconInfoToCtrlTag(stlActualDir, projStyleIcons.StyleIcons.DefIconNames.FileExplorerNew)
            cBase.WriteStyleIconInfoToCtrlTag(mnuFile, projStyleIcons.StyleIcons.DefIconNames.File)
            cBase.WriteStyleIconInfoToCtrlTag(mnuEdit, projStyleIcons.StyleIcons.DefIconNames.Edit)
            cBase.WriteStyleIconInfoToCtrlTag(mnuViewSelection, projStyleIcons.StyleIcons.DefIconNames.View)
            cBase.WriteStyleIconInfoToCtrlTag(mnuExit, projStyleIcons.StyleIcons.DefIconNames.ProgramExit)


            cBase.WriteStyleIconInfoToCtrlTag(mnuOpenFile, projStyleIcons.StyleIcons.DefIconNames.openFileFree)
            cBase.WriteStyleIconInfoToCtrlTag(mnuCopyToProd, projStyleIcons.StyleIcons.DefIconNames.CopyBack)
            cBase.WriteStyleIconInfoToCtrlTag(mnuCopyAllToProd, projStyleIcons.StyleIcons.DefIconNames.CopyAll)
            cBase.WriteStyleIconInfoToCtrlTag(mnuRelaeaseToProd, projStyleIcons.StyleIcons.DefIconNames.downloadRedo)
            cBase.WriteStyleIconInfoToCtrlTag(mnuOptiToProd, projStyleIcons.StyleIcons.DefIconNames.Optimized)

            cBase.WriteStyleIconInfoToCtrlTag(mnuSelectAll, projStyleIcons.StyleIcons.DefIconNames.DOTChecker)
            cBase.WriteStyleIconInfoToCtrlTag(mnuDeselectAll, projStyleIcons.StyleIcons.DefIconNames.Checkout)
            cBase.WriteStyleIconInfoToCtrlTag(mnuDelete, projStyleIcons.StyleIcons.DefIconNames.Delete)
            cBase.WriteStyleIconInfoToCtrlTag(mnuDeleteFilter, projStyleIcons.StyleIcons.DefIconNames.Clear)
            cBase.WriteStyleIconInfoToCtrlTag(mnuRefresh, projStyleIcons.StyleIcons.DefIconNames.Refresh)
            cBase.WriteStyleIconInfoToCtrlTag(mnuFolderUp, projStyleIcons.StyleIcons.DefIconNames.Back)

            cBase.WriteStyleIconInfoToCtrlTag(mnuSetTargetPath, projStyleIcons.StyleIcons.DefIconNames.SettingsGears)
            cBase.WriteStyleIconInfoToCtrlTag(mnuSetBasePath, projStyleIcons.StyleIcons.DefIconNames.SettingsGears)
            cBase.WriteStyleIconInfoToCtrlTag(mnuShowSrcPath, projStyleIcons.StyleIcons.DefIconNames.Folder)
            cBase.WriteStyleIconInfoToCtrlTag(mnuShowTrgPath, projStyleIcons.StyleIcons.DefIconNames.TargetFolder)
            cBase.WriteStyleIconInfoToCtrlTag(mnuVersion, projStyleIcons.StyleIcons.DefIconNames.Version)
            cBase.WriteStyleIconInfoToCtrlTag(mnuSubVersion, projStyleIcons.StyleIcons.DefIconNames.Version)

            cBase.WriteStyleIconInfoToCtrlTag(cMnuCopyToProd, projStyleIcons.StyleIcons.DefIconNames.CopyBack)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuDelelectAll, projStyleIcons.StyleIcons.DefIconNames.Checkout)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuDelete, projStyleIcons.StyleIcons.DefIconNames.Delete)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuDeleteFilter, projStyleIcons.StyleIcons.DefIconNames.Clear)
        Catch
            ' nix, schluck 
        End Try

    End Sub

    Private Sub setShowFolder(value As Boolean)
        flag_FolderTreeDisplay = value
        mnuShowFolders.Checked = value
        mnuShowFolders.Enabled = value
        mnuShowFolders.Visible = value
        ' The tree panel collapses whenever the folder display is off. Because the menu item is
        ' also disabled and hidden then, it cannot be switched back on from the menu.
        SplitContainer1.Panel1Collapsed = Not mnuShowFolders.Checked
    End Sub

    Private Sub setShowApplMsg(value As Integer)
        ' Negative modes are clamped to 0.
        If value < 0 Then value = 0
        iMode_ShowApplMsg = value
    End Sub

    Private Sub setEnableFolderSelection(value As Boolean)
        flag_EnableFolderSelect = value
        ' The tree stays enabled whatever the value. Only the Up menu item and the back label
        ' follow the flag.
        trvVerzeichnis.Enabled = True
        mnuFolderUp.Enabled = value
        mnuFolderUp.Visible = value

        lblBack.Enabled = value
        lblBack.Visible = value
    End Sub

    Private Sub setEnableDeleteFunc(value As Boolean)
        flag_EnableDeletefunc = value
        mnuDelete.Visible = value
        cMnuDelete.Visible = value
        ' Here the delete item is only ever disabled. It is enabled again by setMnuItems(True),
        ' based on flag_EnableDeletefunc.
        If Not value Then
            mnuDelete.Enabled = False
        End If
    End Sub

    Private Sub setFieldSizingLocked(value As Boolean)
        flag_LockSizing = value
        SplitContainer1.IsSplitterFixed = flag_LockSizing
    End Sub

    Private Sub setCallInfo(keyCode As String, ctrl As System.Windows.Forms.Button)
        Try
            ' The key code is trimmed and the button text is appended after ":   ", so "F2" with a
            ' button "Copy" gives "F2:   Copy". With an empty key code, the button text stands
            ' alone.
            stlActualCall.Text = keyCode.Trim
            If ctrl IsNot Nothing Then
                Try
                    ' If the button's image cannot be read, the label falls back to no image.
                    stlActualCall.Image = ctrl.Image
                Catch ex As Exception
                    stlActualCall.Image = Nothing
                End Try
                If stlActualCall.Text.Length > 0 Then
                    If ctrl.Text.Length > 0 Then
                        stlActualCall.Text &= ":   " & ctrl.Text
                    End If
                Else
                    stlActualCall.Text = ctrl.Text
                End If
            Else
                stlActualCall.Image = Nothing
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub refreshForm(Optional reLoadRes As Integer = 0)
        setFrmColorSchema(reLoadRes)
        setLanguage()
        ' With 0, only the font is reapplied and the current folder is reloaded. Any other value
        ' rebuilds the schema according to its bits and refreshes the form resources instead of
        ' reloading the folder.
        If reLoadRes = 0 Then
            ShowDir(aktOrdner, True, False, False, "")
        Else
            ResF.refresh()
        End If

    End Sub

    Private Sub refreshLanguage()

        setLanguage()
        setInfoText()
    End Sub

    Private Sub directoryUp()
        Try
            If mnuFolderUp.Enabled = True Then
                ' Going up stops at the base directory, compared without regard to case.
                If aktOrdner.ToLower = aktBaseDir.ToLower Then Exit Sub
                ' InStrRev searches backward from the second-to-last character, so a trailing
                ' backslash is skipped. "C:\Data\Sub\" has length 12, the search from 11 finds "\"
                ' at 8, and Substring(0, 8) gives "C:\Data\".
                aktOrdner = aktOrdner.Substring(0, InStrRev(aktOrdner, "\", Len(aktOrdner) - 1))
                ' Freeze and Defrost bracket the tree selection and grid reload so both update
                ' together.
                Freeze()
                showSelectPath(trvVerzeichnis, aktOrdner)
                getData(aktOrdner)
                setInfoText()
                Defrost()
            End If
        Catch
            ' kein schwein
        End Try
    End Sub

    Private Sub openfile(ByVal bDirectory As Boolean, ByVal filename As String)
        Try
            ' Directories are opened only when folder selection is enabled. Files are always
            ' handed to Process.Start, which opens them with their associated program.
            If bDirectory Then
                If flag_EnableFolderSelect Then
                    Dim directory As New DirectoryInfo(filename)
                    Process.Start(directory.ToString)
                End If
            Else
                Dim file As New FileInfo(filename)
                Process.Start(file.ToString)
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) & " <PEXP:61>")
        End Try
    End Sub

    Private Sub copyFile(ByVal filename As String, ByVal bDelFile As Boolean, Optional bWriteCopied As Boolean = False, Optional writeAttr As String = "")
        Dim quellDatei As String, targetDatei As String
        Dim bWriteAtr As Boolean
        Try
            ' The source is taken from the directory shown in the status label. The method does
            ' nothing if that file does not exist.
            quellDatei = getPath(stlActualDir.Text) & filename.Trim
            If My.Computer.FileSystem.FileExists(quellDatei) Then

                targetDatei = getPath(aktTrgPath) & filename

                ' The attribute is written only when an attribute text is given and the source
                ' name ends in "XML", in any case. For example, "a.xml" ends in "xml", which
                ' uppercases to "XML".
                If writeAttr.Length > 0 Then
                    If quellDatei.Substring(quellDatei.Length - 3, 3).ToUpper = "XML" Then
                        bWriteAtr = True
                    End If
                End If

                ' The copy first goes to the target name plus EXT_RENCOPY_TEMP, overwriting any
                ' earlier temporary file, so an existing target is not touched until the copy has
                ' finished.
                My.Computer.FileSystem.CopyFile(quellDatei, targetDatei & EXT_RENCOPY_TEMP, True)
                If bDelFile Then
                    If bDelFile Then
                        ' For a move, the source is deleted permanently after the copy, before the
                        ' temporary file is finalized.
                        My.Computer.FileSystem.DeleteFile(quellDatei, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently, Microsoft.VisualBasic.FileIO.UICancelOption.ThrowException)
                    End If
                End If
                If bWriteAtr Then
                    ' For XML with an attribute, the folder, name and temporary extension are
                    ' passed on, and that routine handles the temporary file.
                    writeXmlAttribute(getPath(aktTrgPath), filename, EXT_RENCOPY_TEMP, writeAttr)
                Else
                    ' Otherwise any existing target is deleted so the temporary copy can be
                    ' renamed to the final file name.
                    If My.Computer.FileSystem.FileExists(targetDatei) Then
                        My.Computer.FileSystem.DeleteFile(targetDatei)
                    End If

                    My.Computer.FileSystem.RenameFile(targetDatei & EXT_RENCOPY_TEMP, filename)
                End If

            End If
        Catch ex As Exception
            ' koa
            cBase.msgBoxComm(ex.Message & " <PEXP:65>")
        End Try

    End Sub

End Class
