' Loads three database tables (Konvert, Formeln, MacroKonverter) into the shared DataSet
' dsConvertData over aktConn and binds each to its grid. It routes keyboard add, copy, delete and
' exit actions to per-table handlers chosen by aktEditGrid, and only while mnuEditOnOff is
' checked. It also handles profile entries, meaning groups of Konvert rows that share a ProfilName
' and Farbe: they are inserted, renamed, copied or deleted after a MyDataInputBox dialog or a
' yes/no question. insert_Profil writes through adapConvertData, so showServiceTab, which builds
' that adapter and its command builder, must have run first. Most routines swallow exceptions, so
' a failure usually leaves the form unchanged and shows no message.
Imports ProjNetMain
Imports valroLix
Imports valroLix.modABTools
Imports valroLix.frmABTools
Imports ProjNetMain.LogPrintMode
Imports ProjNetMain.clsAppData


Partial Friend Class frmEditConvertData
    Inherits System.Windows.Forms.Form

    ' Datenbankverbindung

    ' Name der Tabelle, welche Editier aktiv


#Region "Service Tab Part"

    ''' <summary>
    ''' Reloads the whole Konvert table, ordered by ID, into the table named dsConvertDataTabName
    ''' and binds it to gridConvertData. Locking and multi-select follow the edit menu. Returns True
    ''' only when every step succeeds; any exception shows the internal-error box tagged CONV:302
    ''' and returns False.
    ''' </summary>
    Private Function showServiceTab() As Boolean
        showServiceTab = False

        Dim konvertText As String = "SELECT * FROM Konvert ORDER BY ID;"
        Try
            ' On the first call the table is not yet in the DataSet, so Clear throws and the empty
            ' Catch ignores it. On later calls the clear stops Fill from appending a second copy
            ' of the rows.
            Try
                dsConvertData.Tables(dsConvertDataTabName).Clear()
            Catch
            End Try
            adapConvertData = New OleDb.OleDbDataAdapter(konvertText, aktConn)
            adapConvertData.SelectCommand = New OleDb.OleDbCommand(konvertText, aktConn)
            ' The command builder derives UPDATE and DELETE from the SELECT, which needs a key
            ' column in Konvert. Without one, GetUpdateCommand throws and the method ends in the
            ' Catch. The builder also supplies the INSERT that insert_Profil later relies on.
            Dim cb1 As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(adapConvertData)
            adapConvertData.UpdateCommand = cb1.GetUpdateCommand()
            adapConvertData.DeleteCommand = cb1.GetDeleteCommand()
            ' After a successful write the rows are marked Unchanged, so a later Update does not
            ' send them again.
            adapConvertData.AcceptChangesDuringUpdate = True

            ' Loaded rows start as Unchanged, so Update only sends rows the user edited or added.
            adapConvertData.AcceptChangesDuringFill = True
            adapConvertData.Fill(dsConvertData, dsConvertDataTabName)

            delTabfilter(dsConvertDataTabName)
            ' The grid is disabled while it is rebound and re-enabled once the new DataSource is
            ' in place.
            gridConvertData.Enabled = False

            gridConvertData.DataSource = dsConvertData.Tables(dsConvertDataTabName).DefaultView
            gridConvertData.DataMember = dsConvertDataTabName

            gridConvertData.Rebind(False)

            gridConvertData.Enabled = True

            gridConvertData.AllowUpdate = True
            ' Ohne grid - allowEditing !!

            gridConvertData.Columns("BearbNr").FilterDropdown = True
            ' These column names must exist in Konvert. If one is missing, Columns() throws and
            ' the whole method returns False.
            gridConvertData.Columns("WerkzNr").FilterDropdown = True
            gridConvertData.Columns("ProfilName").FilterDropdown = True
            gridConvertData.Columns("AVBearbNr").FilterDropdown = True

            gridConvertData.Update()
            ' The service view passes the inverse of the edit state as the third argument. The
            ' Formeln and MacroName views pass False there.
            gridSetColumsLocked(gridConvertData, mnuEditOnOff.Checked, (Not mnuEditOnOff.Checked), True)

            ' Builds a two-line caption: the resource header, then "(Service)", which marks this
            ' view apart from the normal Konvert display.
            gridConvertData.Caption = getResText(LOCAL_TEXTID.TXT_HEADER_QUAMEVEX, Nothing)
            gridConvertData.Caption &= vbNewLine & "(Service)"
            gridConvertData.AllowArrows = True

            ' Multi-select is on only in edit mode. Column captions come from resources using the
            ' "~Column" key suffix, and all grids share the same txtEditor.
            Grid_SetMultiSelect(gridConvertData, mnuEditOnOff.Checked)
            Grid_GetColumnsText(gridConvertData, cBase, "~Column")
            Grid_SetInternalEditor(gridConvertData, txtEditor, Nothing)

            showServiceTab = True
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:302>")
        End Try

    End Function

    ''' <summary>
    ''' Only records the state in flagConvDataLoaded and the menu check. Unlike the Formel and
    ''' MacroName switches, it leaves grid visibility untouched and returns nothing. Called without
    ''' an argument, it switches off.
    ''' </summary>
    Private Sub switchOnOffServiceTab(Optional ByVal bOnOff As Boolean = False)
        Try
            flagConvDataLoaded = bOnOff
            mnuServiceTab.Checked = bOnOff
        Catch
        End Try
    End Sub


#End Region

#Region "Formel Tab Part"

    ''' <summary>
    ''' Follows the same load-and-bind pattern as showServiceTab for the Formeln table. The query
    ''' has no ORDER BY, so rows appear in whatever order the database returns them. On failure it
    ''' shows a "missing" hint naming the Formeln table instead of the internal-error box, and
    ''' returns False.
    ''' </summary>
    Private Function showFormelTab() As Boolean
        showFormelTab = False

        Dim konvertText As String = "SELECT * FROM Formeln;"
        Try
            Try
                ' Ignores the exception thrown when the table has not been loaded yet; otherwise
                ' empties it before refilling.
                dsConvertData.Tables(dsConvertFormelTabName).Clear()
            Catch
            End Try
            adapFormelnData = New OleDb.OleDbDataAdapter(konvertText, aktConn)
            adapFormelnData.SelectCommand = New OleDb.OleDbCommand(konvertText, aktConn)
            ' Option hilft beim Editieren ohne Primary Key
            Dim cb1 As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(adapFormelnData)
            ' Only UPDATE and DELETE are fetched explicitly. The builder stays attached to the
            ' adapter and generates INSERT on demand.
            adapFormelnData.UpdateCommand = cb1.GetUpdateCommand()
            adapFormelnData.DeleteCommand = cb1.GetDeleteCommand()
            adapFormelnData.AcceptChangesDuringUpdate = True

            adapFormelnData.AcceptChangesDuringFill = True
            ' Fills the table under dsConvertFormelTabName in the same DataSet that holds the
            ' Konvert data.
            adapFormelnData.Fill(dsConvertData, dsConvertFormelTabName)
            gridFormeln.Enabled = False

            gridFormeln.DataSource = dsConvertData.Tables(dsConvertFormelTabName).DefaultView
            gridFormeln.DataMember = dsConvertFormelTabName
            gridFormeln.Rebind(False)


            gridFormeln.Enabled = True

            gridFormeln.AllowUpdate = True
            ' Ohne grid - allowEditing !!

            gridFormeln.Update()
            ' The third argument is always False here, unlike the service view, which passes the
            ' inverse of the edit state.
            gridSetColumsLocked(gridFormeln, mnuEditOnOff.Checked, False, True)

            gridFormeln.AllowArrows = True

            Grid_SetMultiSelect(gridFormeln, mnuEditOnOff.Checked)
            Grid_GetColumnsText(gridFormeln, cBase, "~Column")
            Grid_SetInternalEditor(gridFormeln, txtEditor, Nothing)

            showFormelTab = True
        Catch ex As Exception
            ' The %s placeholder of the HINT_MISSING text is replaced by the localized Formeln
            ' header.
            ShowHint(getResText(LOCAL_TEXTID.HINT_MISSING, Nothing).Replace("%s", getResText(LOCAL_TEXTID.TXT_HEADER_FORMELN, Nothing)), Nothing, Me.Text, True)
        End Try

    End Function

    ''' <summary>
    ''' Returns bOnOff itself, even if setting the flag, menu or grid visibility throws. The caller
    ''' therefore cannot detect a failure from the result.
    ''' </summary>
    Private Function switchOnOffFormelTab(Optional ByVal bOnOff As Boolean = False) As Boolean
        switchOnOffFormelTab = bOnOff
        Try
            flagFormelnLoaded = bOnOff
            mnuFormelTab.Checked = bOnOff
            gridFormeln.Visible = bOnOff

        Catch
        End Try
    End Function
#End Region

#Region "MacroName Tab Part"

    ''' <summary>
    ''' Same pattern as showFormelTab, applied to the MacroKonverter table under
    ''' dsConvertMacroNameTabName.
    ''' </summary>
    Private Function showMacroNameTab() As Boolean
        showMacroNameTab = False

        Dim konvertText As String = "SELECT * FROM MacroKonverter;"
        Try
            Try
                ' Empties the previous contents; the exception thrown on the first load, when the
                ' table does not exist yet, is ignored.
                dsConvertData.Tables(dsConvertMacroNameTabName).Clear()
            Catch
            End Try
            adapMacroNameData = New OleDb.OleDbDataAdapter(konvertText, aktConn)
            adapMacroNameData.SelectCommand = New OleDb.OleDbCommand(konvertText, aktConn)
            ' Option hilft beim Editieren ohne Primary Key
            Dim cb1 As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(adapMacroNameData)
            adapMacroNameData.UpdateCommand = cb1.GetUpdateCommand()
            adapMacroNameData.DeleteCommand = cb1.GetDeleteCommand()
            adapMacroNameData.AcceptChangesDuringUpdate = True

            adapMacroNameData.AcceptChangesDuringFill = True
            ' Reuses dsConvertData, so all three special tables live side by side in one DataSet.
            adapMacroNameData.Fill(dsConvertData, dsConvertMacroNameTabName)
            gridMacroName.Enabled = False

            gridMacroName.DataSource = dsConvertData.Tables(dsConvertMacroNameTabName).DefaultView
            gridMacroName.DataMember = dsConvertMacroNameTabName
            gridMacroName.Rebind(False)


            gridMacroName.Enabled = True

            gridMacroName.AllowUpdate = True
            ' Ohne grid - allowEditing !!

            gridMacroName.Update()
            ' Same locking call as the Formeln grid, with False as the third argument.
            gridSetColumsLocked(gridMacroName, mnuEditOnOff.Checked, False, True)

            gridMacroName.AllowArrows = True

            Grid_SetMultiSelect(gridMacroName, mnuEditOnOff.Checked)
            Grid_GetColumnsText(gridMacroName, cBase, "~Column")
            Grid_SetInternalEditor(gridMacroName, txtEditor, Nothing)

            showMacroNameTab = True
        Catch ex As Exception
            ' On failure the hint names the MacroName header, and the function returns False.
            ShowHint(getResText(LOCAL_TEXTID.HINT_MISSING, Nothing).Replace("%s", getResText(LOCAL_TEXTID.TXT_HEADER_MACRONAME, Nothing)), Nothing, Me.Text, True)
        End Try

    End Function

    ''' <summary>
    ''' Stores the flag, the menu check and grid visibility from one value, and returns that value
    ''' unchanged.
    ''' </summary>
    Private Function switchOnOffMacroNameTab(Optional ByVal bOnOff As Boolean = False) As Boolean
        switchOnOffMacroNameTab = bOnOff
        Try
            flagMacroNameLoaded = bOnOff
            mnuMacroNameTab.Checked = bOnOff
            gridMacroName.Visible = bOnOff

        Catch
        End Try
    End Function
#End Region

#Region "Edit Me"

    ''' <summary>
    ''' Fills a labeltext record and hands it to the dialog. The lbl and inpText arrays are passed
    ''' as given, Nothing included. Button captions come from cBase.resStr for "Ok" and "Abbruch".
    ''' The dialog header is this form's title. Exceptions are swallowed, so the dialog may open
    ''' without its mask set.
    ''' </summary>
    Private Sub preSetMyInputBox(ByRef inpBox As MyDataInputBox, ByVal caption As String, _
                                 Optional ByVal lbl() As String = Nothing, _
                                 Optional ByVal inpText() As String = Nothing, _
                                 Optional ByVal showSelBox As Boolean = False)
        Try
            Dim lblText As New MyDataInputBox.labeltext
            With lblText
                .DialogHeader = Me.Text
                .DialogCaption = caption
                .Label = lbl
                .ButtonText = New String() {cBase.resStr("Ok"), cBase.resStr("Abbruch")}
                .inpText = inpText
                .showSelectBox = showSelBox
            End With
            inpBox.SetInputMask(lblText)
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Normalizes numbers typed with a decimal comma. For example, "1, 5" becomes "1.5", while
    ''' "2.5" and an empty string come back unchanged. Text containing "IF" in any case is left
    ''' alone, so that commas separating formula arguments survive; "Dif" also matches this check.
    ''' Nothing makes Length throw; the Catch then returns Nothing.
    ''' </summary>
    Private Function checkValueText(ByVal inputTxt As String) As String
        checkValueText = inputTxt
        Try
            If inputTxt.Length > 0 Then
                If inputTxt.Contains(",") Then
                    ' Vorgabe einer Zahl ==> Komma + Spaces löschen
                    If Not inputTxt.ToUpper.Contains("IF") Then
                        checkValueText = inputTxt.Replace(" ", "")
                        checkValueText = checkValueText.Replace(",", ".")
                    End If
                End If
            End If
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Adds an entry to the grid named by aktEditGrid, only in edit mode. No case exists for the
    ''' profile or AVBearb tables. For Konvert, nothing happens while the service view is active.
    ''' </summary>
    Private Sub keyAddNewEntry()
        Try
            If mnuEditOnOff.Checked Then
                Select Case aktEditGrid
                    Case dsConvertDataTabName
                        ' Konvert
                        If Not (mnuServiceTab.Checked) Then
                            addNewMaschBearb()
                        End If
                    Case dsConvertFormelTabName
                        ' Formeln
                        addNewFormel(False)
                    Case dsConvertMacroNameTabName
                        ' MacroName
                        addNewMacroName(False)
                End Select
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Copies the selection of the active grid in edit mode. Konvert rows are copied only outside
    ''' the service view.
    ''' </summary>
    Private Sub keyCopyData()
        Try
            If mnuEditOnOff.Checked Then
                Select Case aktEditGrid
                    Case dsConvertProfilTabName
                        ' Profil
                        copySelectProfil()
                    Case dsConvertAVBearbTabName
                        ' AVBEarb
                        copySelectAVBearb()
                    Case dsConvertDataTabName
                        ' Konvert
                        If Not (mnuServiceTab.Checked) Then
                            copySelectMaschBearb()
                        End If

                    Case dsConvertFormelTabName
                        ' Formeln
                        addNewFormel(True)
                    Case dsConvertMacroNameTabName
                        ' MacroName
                        addNewMacroName(True)
                End Select
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selection of the active grid in edit mode. Unlike add and copy, deleting Konvert
    ''' rows is not blocked by the service view.
    ''' </summary>
    Private Sub keyDeleteData()
        Try
            If mnuEditOnOff.Checked Then
                Select Case aktEditGrid
                    Case dsConvertProfilTabName
                        ' Profil
                        deleteSelectProfil()
                    Case dsConvertAVBearbTabName
                        ' AVBEarb
                        deleteSelectAVBearb()
                    Case dsConvertDataTabName
                        ' Konvert
                        deleteSelectMaschBearb()

                    Case dsConvertFormelTabName
                        ' Formeln
                        deleteSelectFormel()
                    Case dsConvertMacroNameTabName
                        ' MacroName
                        deleteSelectMacroName()
                End Select
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Calls the toggle of every special tab whose menu item is checked. Several open views are
    ''' each toggled in one call.
    ''' </summary>
    Private Sub keyExitSpecialTab()
        ' eventEscape alle Grids
        Try
            If mnuServiceTab.Checked Then
                toggleServiceTable()
            End If
            If mnuFormelTab.Checked Then
                toggleFormelTable()
            End If
            If mnuMacroNameTab.Checked Then
                toggleMacroNameTable()
            End If

        Catch
        End Try
    End Sub

#Region "Tab Profile"

    ''' <summary>
    ''' Reloads the profile grid. If no profiles remain, it also reloads the AVBearb and Konvert
    ''' grids, restores their default captions, clears the background image by passing an empty
    ''' name, and disables data editing.
    ''' </summary>
    Private Sub reloadProfilTab()
        ' Neu lesen der Daten, ohne Änderung der aktuellen Zeilen-Selection
        Try
            gridReload(gridProfile)

            If gridProfile.RowCount = 0 Then
                ' alle anderen löschen:
                gridReload(gridAVBearb)
                gridReload(gridConvertData)
                gridConvertData.Caption = getResText(LOCAL_TEXTID.TXT_HEADER_QUAMEVEX, Nothing)
                gridAVBearb.Caption = getResText(LOCAL_TEXTID.TXT_HEADER_AVBAB, Nothing)
                getBackgroundImage("")
                setDataEditEnable(False)

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Works only in edit mode with the profile grid visible. Dialog labels take their text from
    ''' the grids' column names. On OK, the three box texts go to insert_Profil in the order name,
    ''' color, AVBearbNr.
    ''' </summary>
    Private Sub addNewProfil()
        Try
            If mnuEditOnOff.Checked Then
                If gridProfile.Visible Then
                    Using inpBox As New MyDataInputBox
                        ' Declaring upper bound 2 gives three slots, one for each dialog field.
                        Dim lblBox(2) As String

                        lblBox(0) = gridProfile.Splits(0).DisplayColumns("ProfilName").Name & ":"
                        lblBox(1) = gridProfile.Splits(0).DisplayColumns("Farbe").Name & ": "
                        lblBox(2) = gridAVBearb.Splits(0).DisplayColumns("AVBearbNr").Name & ": "

                        preSetMyInputBox(inpBox, getResText(LOCAL_TEXTID.LBL_NEWPRF, Nothing), lblBox)

                        With inpBox
                            ' Profilname = cmbLabel0
                            getProfilDropDownList(.cmbLabel0)
                            ' AVBearbNr = cmbLabel2
                            getAVBearbNrDropDownList(.cmbLabel2)
                            .ShowDialog(Me)

                            If inpBox.DialogResult = Windows.Forms.DialogResult.OK Then
                                insert_Profil(.cmbLabel0.Text, .cmbLabel1.Text, .cmbLabel2.Text)
                            End If
                        End With
                    End Using
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation before delete_Profil, and only if the profile grid has rows. The
    ''' question names the current profile when at most one row is selected; otherwise the generic
    ''' profile text is used.
    ''' </summary>
    Private Sub deleteSelectProfil()
        Try

            Dim msgAns As Windows.Forms.DialogResult
            Dim txt As String = getResText(LOCAL_TEXTID.TXT_PRF, Nothing)
            If gridProfile.RowCount > 0 Then
                ' Profilname löschen ==> älltere AVBearbNr zulässig !


                If Not gridProfile.SelectedRows.Count > 1 Then
                    ' nur 1 Eintrag
                    txt = getResText(LOCAL_TEXTID.TXT_PRF, ":")
                    ' Takes the name from the current row gridProfile.Row, which need not be a
                    ' selected row.
                    txt &= " " & gridProfile(gridProfile.Row, "ProfilName").ToString
                End If

                msgAns = questionAndAnswer(Me.cBase, getResText(LOCAL_TEXTID.QUEST_DEL, Nothing).Replace("%s", txt), Nothing, Me.Text, Nothing, Nothing)
                If msgAns = Windows.Forms.DialogResult.Yes Then
                    delete_Profil()
                End If
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Asks one question for deleting the whole list, titled "Question" rather than the form title,
    ''' and calls delete_ProfilList only on Yes.
    ''' </summary>
    Private Sub deleteProfilList()
        Try

            Dim msgAns As Windows.Forms.DialogResult
            msgAns = questionAndAnswer(Me.cBase, getResText(LOCAL_TEXTID.QUEST_DEL, Nothing).Replace("%s", getResText(LOCAL_TEXTID.TXT_QUAMEVEX, Nothing)), Nothing, "Question", Nothing, Nothing)
            If msgAns = Windows.Forms.DialogResult.Yes Then
                delete_ProfilList()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Pre-fills the dialog with the current row's name and color and passes them to rename_Profil
    ''' on OK. No edit-mode check is made here.
    ''' </summary>
    Private Sub renameSelectProfil()
        Try
            Using inpBox As New MyDataInputBox
                Dim lblBox(1) As String
                Dim contBox(1) As String

                lblBox(0) = gridProfile.Splits(0).DisplayColumns("ProfilName").Name & ":"
                lblBox(1) = gridProfile.Splits(0).DisplayColumns("Farbe").Name & ": "

                contBox(0) = gridProfile(gridProfile.Row, "ProfilName").ToString
                contBox(1) = gridProfile(gridProfile.Row, "Farbe").ToString

                ' The dialog caption inserts the old profile name into the LBL_RENPRF text.
                preSetMyInputBox(inpBox, getResText(LOCAL_TEXTID.LBL_RENPRF, Nothing).Replace("%s", gridProfile(gridProfile.Row, "ProfilName").ToString), lblBox, _
                                 contBox, False)

                With inpBox
                    .ShowDialog()
                    If inpBox.DialogResult = Windows.Forms.DialogResult.OK Then
                        rename_Profil(.cmbLabel0.Text, .cmbLabel1.Text)
                    End If
                End With
            End Using
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Pre-fills the dialog with the current row's values and offers the known profile names in box
    ''' 0. On OK it calls copy_Profil with the new name and color.
    ''' </summary>
    Private Sub copySelectProfil()
        Try
            Using inpBox As New MyDataInputBox
                Dim lblBox(1) As String
                Dim contBox(1) As String

                lblBox(0) = gridProfile.Splits(0).DisplayColumns("ProfilName").Name & ":"
                lblBox(1) = gridProfile.Splits(0).DisplayColumns("Farbe").Name & ": "
                contBox(0) = gridProfile(gridProfile.Row, "ProfilName").ToString
                contBox(1) = gridProfile(gridProfile.Row, "Farbe").ToString

                preSetMyInputBox(inpBox, getResText(LOCAL_TEXTID.LBL_CPYPRF, Nothing), lblBox, contBox, False)

                With inpBox
                    ' Profilname 
                    getProfilDropDownList(.cmbLabel0)
                    .ShowDialog()
                    If inpBox.DialogResult = Windows.Forms.DialogResult.OK Then
                        copy_Profil(.cmbLabel0.Text, .cmbLabel1.Text)
                    End If
                End With
            End Using
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds one Konvert row for a new profile, but only when both name and AVBearbNr are non-empty
    ''' and the name/color pair is not already listed. An existing pair does nothing. An empty name
    ''' with an AVBearbNr shows no message. A Nothing argument throws and ends in the CONV:101 box.
    ''' </summary>
    Private Sub insert_Profil(ByVal txtProfilName As String, ByVal txtFarbe As String, ByVal txtAVBearbNr As String)
        Try
            If txtProfilName.Length > 0 AndAlso txtAVBearbNr.Length > 0 Then
                If Not gridGetSelectionFromDisplayedLists(gridProfile, txtProfilName, txtFarbe, "", True) Then
                    ' insert
                    Dim newRow As DataRow = dsConvertData.Tables(dsConvertDataTabName).NewRow

                    newRow("ProfilName") = txtProfilName
                    newRow("Farbe") = txtFarbe
                    newRow("AVBearbNr") = txtAVBearbNr
                    newRow("Bezeichnung") = ""
                    ' Default values of the new row: BearbNr as the text "0", WerkzNr as the
                    ' number 0, XOffset "XPos", active, empty description.
                    newRow("BearbNr") = "0"
                    newRow("WerkzNr") = 0
                    newRow("XOffset") = "XPos"
                    newRow("Aktiv") = True
                    dsConvertData.Tables(dsConvertDataTabName).Rows.Add(newRow)

                    ' Writes the new row through the builder-generated INSERT of adapConvertData.
                    ' Because AcceptChangesDuringUpdate is on, the row is then Unchanged.
                    adapConvertData.Update(dsConvertData.Tables(dsConvertDataTabName))
                    reloadProfilTab()

                    ' Clear Selection
                    gridProfile.SelectedRows.Clear()

                    ' Switches editing on only if it is off and at least one profile exists after
                    ' the reload.
                    If Not flagDataInputEnabled Then
                        setDataEditEnable(gridProfile.RowCount > 0)
                    End If

                    ' Selects the new profile by the same name and color that were just written.
                    gridSetSelection(gridProfile, txtProfilName, txtFarbe, "")

                    infoText = getResText(LOCAL_TEXTID.TXT_PRF, Nothing)
                    infoText &= " " & txtProfilName & "/" & txtFarbe & " "
                    infoText &= getResText(LOCAL_TEXTID.HINT_INSERT, Nothing)

                    setInfoText()

                End If
            Else
                ' Only a missing AVBearbNr gets a hint. If the column lookup throws, the hint
                ' falls back to the literal name "AVBearbNr".
                If txtAVBearbNr.Length = 0 Then
                    Try
                        ShowHintMsgBox(getResText(LOCAL_TEXTID.HINT_MISPARAM, Nothing).Replace("%s", gridAVBearb.Splits(0).DisplayColumns("AVBearbNr").Name), Nothing, Me.Text, Nothing, "$1000$", 20)
                    Catch ex As Exception
                        ShowHintMsgBox(getResText(LOCAL_TEXTID.HINT_MISPARAM, Nothing).Replace("%s", "AVBearbNr"), Nothing, Me.Text, Nothing, "$1000$", 20)
                    End Try

                End If
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:101>")
        End Try
    End Sub

    ''' <summary>
    ''' Renames a profile by rewriting ProfilName and Farbe in every Konvert row that matches the
    ''' current row's old pair. It skips silently if the new name is empty or the new pair is
    ''' already listed.
    ''' </summary>
    Private Sub rename_Profil(ByVal txtProfilName As String, ByVal txtFarbe As String)
        Try

            If txtProfilName.Length > 0 Then
                If Not gridGetSelectionFromDisplayedLists(gridProfile, txtProfilName, txtFarbe, "", True) Then
                    Dim sqlSel As String = "SELECT * FROM Konvert WHERE "

                    ' This parameterless builder is replaced further down by one bound to the
                    ' local adapter.
                    Dim cb As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder()
                    ' alle Rows update/insert:
                    Dim selRowsTxt As String
                    Dim selProfilName As String
                    Dim selFarbe As String
                    With gridProfile
                        selProfilName = gridProfile(.Row, "ProfilName").ToString
                        selFarbe = gridProfile(.Row, "Farbe").ToString
                        ' An empty color must also match NULL in the database. That filter uses
                        ' one "?" and the other uses two. For example, old pair "P1"/"" selects
                        ' with the single parameter "P1".
                        If gridProfile(gridProfile.Row, "Farbe").ToString.Length = 0 Then
                            selRowsTxt = "ProfilName=? AND (Farbe='' OR Farbe Is Null); "
                        Else
                            selRowsTxt = "ProfilName=? AND Farbe=?;"
                        End If
                    End With

                    Dim ladapterConvertData As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(sqlSel & selRowsTxt, aktConn)
                    ladapterConvertData.SelectCommand = New OleDb.OleDbCommand(sqlSel & selRowsTxt, aktConn)
                    ' OleDb binds "?" placeholders by position, so parameters must be added in the
                    ' order they appear in the WHERE text.
                    ladapterConvertData.SelectCommand.Parameters.AddWithValue("@ProfilName", selProfilName)
                    If selFarbe.Length > 0 Then
                        ladapterConvertData.SelectCommand.Parameters.AddWithValue("@Farbe", selFarbe)
                    End If
                    ' Option hilft beim Editieren ohne Primary Key
                    cb = New OleDb.OleDbCommandBuilder(ladapterConvertData)
                    ladapterConvertData.UpdateCommand = cb.GetUpdateCommand()
                    Try
                        ' Drops the temp table left by an earlier rename, so that Fill creates it
                        ' fresh with only the matching rows. If no such table exists, the
                        ' exception is ignored.
                        dsConvertData.Tables.Remove(dsConvertTempTab)
                    Catch ex As Exception

                    End Try

                    ladapterConvertData.Fill(dsConvertData, dsConvertTempTab)

                    ' Changing the values marks each row Modified, so Update sends one UPDATE per
                    ' row.
                    For Each lRow As DataRow In dsConvertData.Tables(dsConvertTempTab).Rows
                        lRow("ProfilName") = txtProfilName
                        lRow("Farbe") = txtFarbe
                    Next
                    ' Update der dataGrid
                    ladapterConvertData.Update(dsConvertData.Tables(dsConvertTempTab))

                    reloadProfilTab()

                    gridProfile.SelectedRows.Clear()

                    ' Only the adapter is disposed; the temp table stays in the DataSet until the
                    ' next rename removes it.
                    ladapterConvertData.Dispose()
                    ' Selects the renamed profile under its new name and color after the reload.
                    gridSetSelection(gridProfile, txtProfilName, txtFarbe, "")

                    infoText = getResText(LOCAL_TEXTID.TXT_PRF, Nothing)
                    infoText &= " " & txtProfilName & "/" & txtFarbe & " "
                    infoText &= getResText(LOCAL_TEXTID.HINT_RENAMED, Nothing)

                    setInfoText()

                End If
            End If
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:101>")
        End Try
    End Sub

#End Region


#End Region

End Class
