Option Explicit On

Imports System.Data.OleDb
Imports C1.Win.C1TrueDBGrid
Imports ProjNetMain
Imports ProjNetMain.clsFormRes
Imports ProjNetMain.clsConnBuilder.enumLogEntry
Imports valroLix.clsColorSchema
Imports valroLix.modABTools
Imports projStyleIcons.StyleIcons

Partial Friend Class frmEditConvertData
    Inherits System.Windows.Forms.Form

#Region "init proc"
    '***************************************************************************
    '* function initForm                                                       *
    '*                                                                         *
    '* task: initialized every variable/control for this form                  *
    '* param: file path                                                        *
    Private Sub initForm(ByVal applPath As String)
        ' Order matters here. txtEditor must exist before setFrmColorSchema sets its BackColor.
        ' FormSettings must exist before the schema name is read from it. The DB is opened only
        ' after the grids are styled.
        Try

            '* set default 'EditBox' (outside of grid) to TextBox
            txtEditor = New System.Windows.Forms.TextBox() 'aktive classVariable
            '* set here properties which not changed from begin to end                 *
            setFixProperties()

            '* get the resource text
            Call modABTools.MyResource_SetText(cBase, Local_Text)

            '* initialize local variables
            ResF = New clsFormRes(Me, "EditConvertData", "EditConvertData", Panel1)

            '* set the shortcuts
            ResF.setFktButtonText(System.Windows.Forms.Keys.F2, 0, "Zelle editieren", cBase.GetImageFromStyleImageList(DefIconNames.Arrow4, -1), "EditConvertData", LOCFRMRESFKEY_EDIT)
            ' F2 passes an image directly. F3 to F8 pass the German default text plus the function
            ' key that holds the icon and localized text.
            ResF.setFktButtonText(System.Windows.Forms.Keys.F3, 0, "Neues Profil", "EditConvertData", LOCFRMRESFKEY_ADDPROFIL)
            ResF.setFktButtonText(System.Windows.Forms.Keys.F4, 0, "Neue AV-Bearb.", "EditConvertData", LOCFRMRESFKEY_ADDAVBEARB)
            ResF.setFktButtonText(System.Windows.Forms.Keys.F5, 0, "Neue Bearb.", "EditConvertData", LOCFRMRESFKEY_ADDBEARB)
            ResF.setFktButtonText(System.Windows.Forms.Keys.F6, 0, "Kopieren", "EditConvertData", LOCFRMRESFKEY_COPY)
            ResF.setFktButtonText(System.Windows.Forms.Keys.F8, 0, "Eintrag löschen", "EditConvertData", LOCFRMRESFKEY_DEL)

            ' F12 uses the exit key as its default text. Its last argument is False, unlike the
            ' other keys.
            ResF.setFktButtonText(System.Windows.Forms.Keys.F12, 0, LOCFRMRESFKEY_EXIT, "EditConvertData", LOCFRMRESFKEY_EXIT, False)
            FormSettings = New clsMySettings("EditConvertData")
            ProjSettings = cBase.getSettings("ProjectSettings")

            '* set to default
            Me.Visible = False
            ' aktConn stays Nothing until initDBConnection opens the database. Until then,
            ' setLanguage skips the profile grid caption.
            aktConn = Nothing

            '* set global displaySetting TrueDBGrid properties
            Call BaseGridDisplFormat.AddModul("EditConvertData")

            '* set the properties for displaying the data
            frmSchemaName = GetCheckedSettingParameter(FormSettings.add(FRMRES_DISPLSCHEMA, "Base"), "Base")

            ' The font-size key must be registered before setFrmColorSchema(1) reads it through
            ' FormSettings.Item.
            FormSettings.Add(FRMRES_GRIDFONTSIZE, "")

            '* set the grid-style('colorSchema')
            Call setFrmColorSchema(1)

            '* initialize the DB connection and set the content to the grid
            Call initDBConnection(applPath)

            '* display the last info
            Call setInfoText()
        Catch ex As Exception
            ' Any failure stops the remaining init steps, so later members may still be unset. The
            ' user gets a message tagged CONV: 3.
            cBase.msgBoxComm(ex.Message & " < CONV: " & CStr(3) & ">", ApplicationLog, EventLogEntryType.Error)
        End Try
    End Sub
    '***************************************************************************
    '* function closeInternal                                                  *
    '*                                                                         *
    '* task: close all the open proc depended on current openMode              *
    Private Sub closeInternal()
        Try

            '* nun close the form
            If mnuServiceTab.Checked Then
                ' Only the first checked extra table is toggled off, in the order service,
                ' formula, macro. The form itself closes only when none of them is shown.
                Call toggleServiceTable()
            ElseIf mnuFormelTab.Checked Then
                Call toggleFormelTable()
            ElseIf mnuMacroNameTab.Checked Then
                Call toggleMacroNameTable()
            Else
                Me.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub
    '***************************************************************************
    '* function initDBConnection                                               *
    '*                                                                         *
    '* task: initialize the DB connection                                      *
    '* param: file path                                                        *
    Private Sub initDBConnection(ByVal applPath As String)
        Try

            ' Only Nothing falls back to cBase.appPath. An empty string is used as given and
            ' yields a relative "\system\..." path.
            If applPath Is Nothing Then
                aktAppPath = cBase.appPath
            Else
                aktAppPath = applPath
            End If

            '* connect to DB, default
            '* Connection
            aktConn = New OleDbConnection
            ' For example, an aktAppPath of C:\App gives C:\App\system\konvert.mdb. A trailing
            ' backslash in the path would double the separator.
            aktConn.ConnectionString = DB_GetConString(aktAppPath & "\system\konvert.mdb")

            '*  'Profil'-Data
            Try
                ' If Open fails, aktConn is set back to Nothing and infoText is not updated.
                ' showProfilTab then receives Nothing.
                aktConn.Open()
                ' The %s placeholder in resource text 30 is replaced by the database file name.
                infoText = getResText(LOCAL_TEXTID.HINT_CONVDB).Replace("%s", "konvert.mdb")
            Catch
                aktConn = Nothing
            End Try
            Call showProfilTab(aktConn)
            ' aktEditGrid takes the profile grid's DataMember, which showProfilTab sets first.
            aktEditGrid = gridProfile.DataMember

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR) & " <CONV:10-1")
        End Try
    End Sub
#End Region

#Region "refresh proc"
    '***************************************************************************
    '* function refreshForm                                                    *
    '*                                                                         *
    '* task: refresh this form before show                                     *
    '* param: reLoadRes: ==1 --> refresh the resourceTexts                     *
    '*                   ==2 --> refresh the resourceFunctionButtons           *
    Private Sub refreshForm(Optional ByVal reLoadRes As Integer = 0)
        Try

            ' reLoadRes is passed on as the schema bit mask. A value of 1 rebuilds the schema as
            ' on init, and 0 only reapplies fonts unless the setting changed.
            setFrmColorSchema(reLoadRes)
            rebindGrid()
            setLanguage()

            '* refresh the function-buttons
            If (reLoadRes And 2) Then
                Call ResF.refresh()
            End If
        Catch ex As Exception
        End Try
    End Sub
    '***************************************************************************
    '* function setFrmColorSchema                                              *
    '*                                                                         *
    '* task: Get the DB-colorschema for 'conv' and set it to this form.        *
    '*       Do it for the standard coloumn and the grid and also the style    *
    '* param: funcCall: 1 ==> defines this proc call from init routine         *
    '*                  2 ==> defines this proc call from refresh routine      *
    Private Sub setFrmColorSchema(Optional ByVal funcCall As Integer = 0)
        Try
            ' 0 converts to False.
            Dim changedSchema As Boolean = 0
            Dim init_call As Boolean = False

            ' funcCall is a bit mask. Bit 1 always reloads the schema with init_call set, and this
            ' branch wins over bit 2. A value of 3 is handled as an init call.
            If (funcCall And 1) Then
                '* the color schema from DB not read before, do it now
                colorSchemaData = New clsColorSchema(cBase.appPath, "EditConvertData", frmSchemaName)
                init_call = True
                changedSchema = True
            Else
                ' On a refresh, the schema is rebuilt only when bit 2 is set or
                ' GetChangedSettingParameter reports True for the schema setting. Otherwise only
                ' the fonts below are reapplied.
                If (funcCall And 2) OrElse GetChangedSettingParameter(FormSettings.Item(FRMRES_DISPLSCHEMA), "Base", frmSchemaName) Then
                    '* the color schema name is changed or refresh wid F5, do it now
                    colorSchemaData = New clsColorSchema(cBase.appPath, "EditConvertData", frmSchemaName)
                    changedSchema = True
                End If
            End If

            If changedSchema Then
                '* read the data from schema and set the changed Data to the related control
                If txtEditor IsNot Nothing Then txtEditor.BackColor = CType(colorSchemaData.getDataFromSchema(SCHEMADATA_ID.clrBackSelectCell, False, 25, BaseGridDisplFormat.DefaultGridSelectedCellColor), System.Drawing.Color)

                '* set the grid-style from changed schema
                If gridProfile IsNot Nothing Then Call modABTools.Grid_SetToColorSchema(gridProfile, colorSchemaData, init_call, getResText(LOCAL_TEXTID.TXT_HEADER_PRF), dsCaptionHeight)
                ' The AV and convert grids get no caption text, only the caption height. The
                ' formula and macro grids below get a caption text but no height.
                If gridAVBearb IsNot Nothing Then Call modABTools.Grid_SetToColorSchema(gridAVBearb, colorSchemaData, init_call, , dsCaptionHeight)
                If gridConvertData IsNot Nothing Then Call modABTools.Grid_SetToColorSchema(gridConvertData, colorSchemaData, init_call, , dsCaptionHeight)
                If gridFormeln IsNot Nothing Then Call modABTools.Grid_SetToColorSchema(gridFormeln, colorSchemaData, init_call, getResText(LOCAL_TEXTID.TXT_HEADER_FORMELN))
                If gridMacroName IsNot Nothing Then Call modABTools.Grid_SetToColorSchema(gridMacroName, colorSchemaData, init_call, getResText(LOCAL_TEXTID.TXT_HEADER_MACRONAME))
            End If

            ' Fonts are applied on every call, even when the schema was not reloaded. Only the
            ' profile, AV and convert grids get dsCaptionHeight.
            If gridProfile IsNot Nothing Then Call modABTools.Grid_SetDiplayFont(gridProfile, FormSettings.Item(FRMRES_GRIDFONTSIZE), False, , , dsCaptionHeight)
            If gridAVBearb IsNot Nothing Then Call modABTools.Grid_SetDiplayFont(gridAVBearb, FormSettings.Item(FRMRES_GRIDFONTSIZE), False, , , dsCaptionHeight)
            If gridConvertData IsNot Nothing Then Call modABTools.Grid_SetDiplayFont(gridConvertData, FormSettings.Item(FRMRES_GRIDFONTSIZE), False, , , dsCaptionHeight)
            If gridFormeln IsNot Nothing Then Call modABTools.Grid_SetDiplayFont(gridFormeln, FormSettings.Item(FRMRES_GRIDFONTSIZE))
            If gridMacroName IsNot Nothing Then Call modABTools.Grid_SetDiplayFont(gridMacroName, FormSettings.Item(FRMRES_GRIDFONTSIZE))

        Catch ex As Exception
        End Try
    End Sub
    '***************************************************************************
    '* function setFixFieldText                                                *
    '*                                                                         *
    '* task  set the fix text from res-file to field-text of different form    *
    '*       items like menuFields, labels, textboxes depend on language       *
    Private Sub setFixFieldText()
        Try
            ' The version suffix is fixed text and is not read from the assembly.
            mnuSubVersion.Text = Me.ProductName & vbCrLf & Me.Name & " / V 1.0.0.21"

            '* set the product style
            Call setPrivalixStyle()
        Catch
        End Try
    End Sub
    '***************************************************************************
    '* function setFixProperties                                               *
    '*                                                                         *
    '* task  set the fix properties for specify variables at one place         *
    '*       ==> no change more now                                            *
    Private Sub setFixProperties()
        Try
            ' These registrations under "EditConvertData" come before the function keys in
            ' initForm use the same keys. The three add entries are registered with Null as their
            ' icon.
            cBase.resAddUserFkt("EditConvertData", FRMRESFKEY_SHOW, BlueLight)
            cBase.resAddUserFkt("EditConvertData", LOCFRMRESFKEY_DELFILTER, ClearFilter)
            cBase.resAddUserFkt("EditConvertData", LOCFRMRESFKEY_REFRESHFRM, blackRefresh)

            cBase.resAddUserFkt("EditConvertData", LOCFRMRESFKEY_ADDPROFIL, Null)
            cBase.resAddUserFkt("EditConvertData", LOCFRMRESFKEY_ADDAVBEARB, Null)
            cBase.resAddUserFkt("EditConvertData", LOCFRMRESFKEY_ADDBEARB, Null)
            cBase.resAddUserFkt("EditConvertData", LOCFRMRESFKEY_EDIT, Edit3)
            cBase.resAddUserFkt("EditConvertData", LOCFRMRESFKEY_COPY, Copy)
            cBase.resAddUserFkt("EditConvertData", LOCFRMRESFKEY_DEL, eraser)
            cBase.resAddUserFkt("EditConvertData", LOCFRMRESFKEY_ENDTAB, Exit_28)
            cBase.resAddUserFkt("EditConvertData", LOCFRMRESFKEY_EXIT, Close_X2)

            ' The info label gets the UpDown1 icon at size 16.
            cBase.WriteStyleIconInfoToCtrlTag(lblInfo, UpDown1, 16)

            '* set to projectStyle
            cBase.WriteStyleIconInfoToCtrlTag(mnuData, preferences)
            cBase.WriteStyleIconInfoToCtrlTag(mnuVersion, DefIconNames.Version)
            cBase.WriteStyleIconInfoToCtrlTag(mnuSubVersion, DefIconNames.Version)
            cBase.WriteStyleIconInfoToCtrlTag(mnuExit, Close_X2)
            cBase.WriteStyleIconInfoToCtrlTag(mnuDelFilter, ClearFilter)
            cBase.WriteStyleIconInfoToCtrlTag(mnuRefresh, blackRefresh)
            cBase.WriteStyleIconInfoToCtrlTag(mnuSubVersion, DefIconNames.Version)

            '* set to projectStyle
            cBase.WriteStyleIconInfoToCtrlTag(cMnuProfilDelFilter, ClearFilter)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuProfilDelLine, DeleteTable)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuProfileCopy, Copy)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuProfilAddNew, NewObjekt)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuProfilRename, EditPencil)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuAVBearbDelFilter, ClearFilter)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuAVBearbDelLine, DeleteTable)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuAVBearbCopy, Copy)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuAVBearbCopyToProfile, Copy)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuAVBearbCopyToSelect, Copy)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuAVBearbAddNew, NewObjekt)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuAVBearbRename, EditPencil)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuConvDataDelFilter, ClearFilter)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuConvDataDelLine, DeleteTable)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuConvDataDelAll, DeleteTable)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuProfileCopy, Copy)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuConvDataAddNew, NewObjekt)

            cBase.WriteStyleIconInfoToCtrlTag(cMnuAdditionalTabDelFilter, ClearFilter)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuAdditionalTabDelKonvert, DeleteTable)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuAdditionalTabDelMacroName, DeleteTable)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuAdditionalTabDelFormel, DeleteTable)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuAdditionalAddMacro, NewObjekt)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuAdditionalRenMacro, EditPencil)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuAdditionalCopyMacro, Copy)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuAdditionalNewFormel, NewObjekt)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuAdditionalRenFormel, EditPencil)
            cBase.WriteStyleIconInfoToCtrlTag(cMnuAdditionalCopyFormel, Copy)

        Catch
        End Try

    End Sub
    '***************************************************************************
    '* function setPrivalixStyle                                               *
    '*                                                                         *
    '* task: set the property dependent on ProjectStyle if changed             *
    Private Sub setPrivalixStyle()
        Try
            ' After this block, flag_PrivalixStyle matches the current project style.
            ' setEditEnable passes it when scaling the menu icon.
            If flag_PrivalixStyle <> VisuInBeckhoffstyle(cBase) OrElse Not bFirstDisplayDone Then
                flag_PrivalixStyle = VisuInBeckhoffstyle(cBase)
            End If

        Catch
        End Try
    End Sub
    '***************************************************************************
    '* function setLanguage                                                    *
    '*                                                                         *
    '* task  set the language of different form items like menuFields, labels, *
    '*       textboxes depend on language                                      *
    Private Sub setLanguage()
        Try
            If aktConn IsNot Nothing Then
                ' The profile grid caption is set only when the DB connection is open.
                If gridProfile IsNot Nothing Then gridProfile.Caption = getResText(LOCAL_TEXTID.TXT_HEADER_PRF)
            End If
            Call setFixFieldText()
        Catch
        End Try
    End Sub
    '***************************************************************************
    '* function setMnuVisible                                                  *
    '*                                                                         *
    '* task: set the menuVisible                                               *
    '* param: showMaximized: show teh Form Maximized if True (for TabMake)     *
    Private Sub setMnuVisible(Optional ByVal showMaximized As Boolean = False)
        Call setLanguage()
        ' The window state is forced to Normal only on the first display. bFirstDisplayDone is
        ' also read by setPrivalixStyle.
        If Not bFirstDisplayDone Then
            bFirstDisplayDone = True
            Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        End If

        If Not showMaximized Then
            Call cBase.showFrm(Me, "")
        Else
            ' The maximized path bypasses cBase.showFrm and shows and activates the form directly.
            Me.WindowState = FormWindowState.Maximized
            Me.Show()
            Me.Activate()
        End If
    End Sub
    '***************************************************************************
    '* function setDataEditEnable                                              *
    '*                                                                         *
    '* task: enable or disable the possibility to edit data inside grid        *
    '*                                                                         *
    Private Function setDataEditEnable(ByVal enable As Boolean) As Boolean
        Try
            '* set the property from user opening a form
            Dim dispCol As C1DisplayColumn
            Dim gridStyle As New C1.Win.C1TrueDBGrid.Style
            ' The flag is stored before any grid access. If the grid code throws, the new value is
            ' still returned.
            flagDataInputEnabled = enable

            '* set first the lock-property
            For Each dispCol In gridConvertData.Splits(0).DisplayColumns
                If dispCol.Visible Then
                    ' The ID column is never unlocked. The ToUpper comparison matches "id" in any
                    ' case. Hidden columns keep their lock state.
                    If dispCol.DataColumn.DataField.ToUpper <> "ID" Then
                        dispCol.Locked = Not enable
                    End If
                End If
            Next dispCol
            ' And binds tighter than Or, so this is (Not mnuServiceTab.Checked) And enable. New
            ' rows can only be added when editing is on and the service table is not shown. The
            ' leading False changes nothing.
            gridConvertData.AllowAddNew = CBool(False Or (Not mnuServiceTab.Checked) And enable)

            '* special handle to set editable behaviour, default
            If enable Then
                gridStyle.BackColor = CType(colorSchemaData.getDataFromSchema(SCHEMADATA_ID.clrBackSelectCell, False, 0, Nothing), System.Drawing.Color)
                gridStyle.BackColor2 = CType(colorSchemaData.getDataFromSchema(SCHEMADATA_ID.clrBackSelectCell2, False, 0, Nothing), System.Drawing.Color)
                gridStyle.GradientMode = CType(colorSchemaData.getDataFromSchema(SCHEMADATA_ID.gradientModeSelectCell, False, 0, Nothing), Integer)
                gridConvertData.AddCellStyle(CellStyleFlag.CurrentCell, gridStyle)
                ' Edit mode is opened only when the current column is past column 0.
                If gridConvertData.Col > 0 Then
                    gridConvertData.EditActive = enable
                End If
            Else
                gridStyle.BackColor = CType(colorSchemaData.getDataFromSchema(SCHEMADATA_ID.clrBackSelectCell, False, 0, Nothing), System.Drawing.Color)
                gridConvertData.ClearCellStyle(CellStyleFlag.CurrentCell)
                gridConvertData.EditActive = False
            End If

        Catch ex As Exception
        End Try

        ' Callers get the requested state back, not a value read from the grid.
        Return flagDataInputEnabled
    End Function
    '***************************************************************************
    '* function setEditEnable                                                  *
    '*                                                                         *
    '* task: enable or disable the possibility to edit data inside grid        *
    '* param: setEnable: --> enable or disable the possibility to edit         *
    Private Sub setEditEnable(ByVal setEnable As Boolean)
        Try
            Dim y As Integer
            Dim gridStyle As New C1.Win.C1TrueDBGrid.Style

            '* if not empty and changed, question for  update to DB
            If Not mnuFormelTab.Checked AndAlso _
            Not mnuMacroNameTab.Checked Then
                ' The save question is asked only outside the formula and macro tables, with at
                ' least one profile row and unsaved changes in the convert grid. Only Yes writes
                ' to the DB, using the current column.
                If gridProfile.RowCount > 0 Then
                    If gridConvertData.DataChanged Then
                        Dim ret = questionAndAnswer(cBase, getResText(LOCAL_TEXTID.HINT_WRCHG), Nothing, Me.Text)
                        If ret = Windows.Forms.DialogResult.Yes Then Call updateDBFromGrid(gridConvertData.Col)
                    End If
                End If
            End If

            mnuEditOnOff.Checked = setEnable
            If setEnable Then
                Call VisuInBeckhoffstyle(y)
                mnuEditOnOff.Image = cBase.ConnBuilder.StyleIcons.ImageScalToSize(flag_PrivalixStyle, DefIconNames.uncheck, y, y)
                '* is it the service table
                If mnuServiceTab.Checked Then
                    setDataEditEnable(True)
                Else
                    ' Outside the service table, editing is enabled only when at least one profile
                    ' exists.
                    setDataEditEnable(gridProfile.RowCount > 0)
                End If
                ' gridStyle is a new default Style here, so the current-cell style of the formula
                ' and macro grids is reset.
                gridFormeln.AddCellStyle(CellStyleFlag.CurrentCell, gridStyle)
                gridSetColumsLocked(gridFormeln, True, False, True)
                gridMacroName.AddCellStyle(CellStyleFlag.CurrentCell, gridStyle)
                gridSetColumsLocked(gridMacroName, True, False, True)
            Else
                Call VisuInBeckhoffstyle(y)
                mnuEditOnOff.Image = cBase.ConnBuilder.StyleIcons.ImageScalToSize(flag_PrivalixStyle, DefIconNames.eraser, y, y)
                Call setDataEditEnable(False)
                gridSetColumsLocked(gridFormeln, False, True, True)
                gridSetColumsLocked(gridMacroName, False, True, True)
            End If

            '* action to do for all grids
            modABTools.Grid_SetMultiSelect(gridConvertData, setEnable)
            modABTools.Grid_SetMultiSelect(gridAVBearb, setEnable)
            modABTools.Grid_SetMultiSelect(gridFormeln, setEnable)
            modABTools.Grid_SetMultiSelect(gridMacroName, setEnable)
        Catch ex As Exception
        End Try
    End Sub
    '***************************************************************************
    '* function setFieldSizingLocked                                           *
    '*                                                                         *
    '* task: lock and unlock the sizeAble property of a form                   *
    '* param: value: --> Locked or unLocked                                    *
    Private Sub setFieldSizingLocked(ByVal value As Boolean)
        ' This only stores the flag. Any effect on form sizing depends on code that reads
        ' flag_LockSizing.
        flag_LockSizing = value
    End Sub
#End Region

#Region "find/read resource text"
    '***************************************************************************
    '* function getResText                                                     *
    '*                                                                         *
    '* task  : normally, the resource texts were read with the init proc and   *
    '*         put them to a list. If this function was called it search the   *
    '*         needed text in the list and return them as string ot the caller *
    '* param: req resource ID                                                  *
    '* return: the resource text                                               *
    Private Function getResText(ByVal resTextID As Integer, Optional ByVal killPlural As String = Nothing) As String

        Try
            Return MyResource_GetText(cBase, Local_Text, resTextID, killPlural, Me.Text)

        Catch
            ' If a text is missing, the ID is returned instead, for example "ConvertDataResMsgID:
            ' 29 ", so the gap shows on screen.
            Return "ConvertDataResMsgID:  " & CStr(resTextID) & " "
        End Try
    End Function
    '***************************************************************************
    '* function getBackgroundImage                                             *
    '*                                                                         *
    '* task  : read the background image from directory                        *
    '*         and set to the form                                             *
    '* param: the name of the bmp file                                         *
    Private Sub getBackgroundImage(ByVal profilName As String)

        Try
            ' A profilName of Nothing throws on Length. The outer Catch then clears the image.
            If profilName.Length > 0 Then
                Try
                    ' For example, profile Std loads aktAppPath\Bilder\Profile\Std.bmp, scaled to
                    ' 200 x 200. A missing or unreadable file leaves no image.
                    Dim newBmp As New Drawing.Bitmap(IO.Path.Combine(aktAppPath, "Bilder", "Profile", profilName & ".bmp"))
                    gridConvertData.BackgroundImage = cBase.ConnBuilder.StyleIcons.ImageScalToSize(newBmp, 200, 200)
                Catch
                    gridConvertData.BackgroundImage = Nothing
                End Try
            Else
                gridConvertData.BackgroundImage = Nothing
            End If
        Catch
            gridConvertData.BackgroundImage = Nothing
        End Try
    End Sub
#End Region

End Class
