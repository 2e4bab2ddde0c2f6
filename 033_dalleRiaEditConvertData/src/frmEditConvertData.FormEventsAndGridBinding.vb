' Event handlers and grid helpers for a form that edits conversion data in an OLE DB database,
' shown across five C1 TrueDBGrid grids: profiles, AV processing, conversion data, formulas and
' macro names. Loading starts in showProfilTab, which builds a new shared DataSet dsConvertData,
' binds gridProfile to the profile table's DefaultView and then calls showAVBearb. rebindGrid
' unbinds every grid and reconnects through initDBConnection. Edits in gridConvertData go through
' updateDBFromGrid, which normalises the row and then writes back and refills through
' adapConvertData. Restyling is deferred: handlers store a grid's DataMember in
' sflagRefreshGridStyle and enable tmrRefresh, whose tick restyles the grids and switches the
' timer off again.
Imports System.Data.OleDb

Imports CKG = System.Windows.Forms.Keys
Imports ProjNetMain.clsFormRes
Imports valroLix
Imports valroLix.modABTools
Imports System.Text

Partial Friend Class frmEditConvertData
    Inherits System.Windows.Forms.Form

#Region "Timer Functions"
    ''' <summary>
    ''' Acts once per enable, because the Finally turns the timer off. The grid named by
    ''' sflagRefreshGridStyle is the source: it gets Grid_SetDiplayFont first, and then its
    ''' RowHeight is copied to the other two of the profile, AV and conversion grids before they are
    ''' styled. For example, resizing a gridAVBearb row to 30 makes gridProfile and gridConvertData
    ''' 30 as well. The formula and macro-name grids are only restyled on their own and share no
    ''' height.
    ''' </summary>
    Private Sub tmrRefresh_Tick(sender As System.Object, e As System.EventArgs) Handles tmrRefresh.Tick
        Try
            Select Case sflagRefreshGridStyle
                Case dsConvertProfilTabName
                    Grid_SetDiplayFont(gridProfile)
                    gridAVBearb.RowHeight = gridProfile.RowHeight
                    Grid_SetDiplayFont(gridAVBearb)
                    gridConvertData.RowHeight = gridProfile.RowHeight
                    Grid_SetDiplayFont(gridConvertData)
                Case dsConvertAVBearbTabName
                    Grid_SetDiplayFont(gridAVBearb)
                    gridProfile.RowHeight = gridAVBearb.RowHeight
                    Grid_SetDiplayFont(gridProfile)
                    gridConvertData.RowHeight = gridAVBearb.RowHeight
                    Grid_SetDiplayFont(gridConvertData)
                Case dsConvertDataTabName
                    Grid_SetDiplayFont(gridConvertData)
                    gridAVBearb.RowHeight = gridConvertData.RowHeight
                    Grid_SetDiplayFont(gridAVBearb)
                    gridProfile.RowHeight = gridConvertData.RowHeight
                    Grid_SetDiplayFont(gridProfile)
                Case dsConvertFormelTabName
                    Grid_SetDiplayFont(gridFormeln)
                Case dsConvertMacroNameTabName
                    Grid_SetDiplayFont(gridMacroName)
            End Select
            ' Runs after the Select even when no case matched, so these three grids always return
            ' to dsCaptionHeight.
            gridProfile.CaptionHeight = dsCaptionHeight
            gridAVBearb.CaptionHeight = dsCaptionHeight
            gridConvertData.CaptionHeight = dsCaptionHeight
        Catch ex As Exception
        Finally
            ' Because this sits in Finally, a styling exception still stops the timer, and the
            ' tick cannot repeat on every interval.
            tmrRefresh.Enabled = False
        End Try
    End Sub
#End Region
#Region "Grid Functions"
    ''' <summary>
    ''' Draws the background image at its own size, anchored to the bottom-right corner: the origin
    ''' is grid size minus image size, so a 100x40 image in a 600x300 grid is drawn at (500,260).
    ''' Clearing with BackColor first paints over the whole surface. Nothing is drawn when no image
    ''' is set, and painting errors are swallowed.
    ''' </summary>
    Private Sub gridConvertData_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles gridConvertData.Paint
        Try
            If gridConvertData.BackgroundImage IsNot Nothing Then
                e.Graphics.Clear(gridConvertData.BackColor)
                gridConvertData.BackgroundImageLayout = ImageLayout.Zoom
                e.Graphics.DrawImage(gridConvertData.BackgroundImage, gridConvertData.Width - gridConvertData.BackgroundImage.Width, _
                                                gridConvertData.Height - gridConvertData.BackgroundImage.Height)
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "Events from ResourceManager für Debug und so was..."
    ''' <summary>
    ''' Error lines from the resource manager are shown in lblSPS only while the form is visible;
    ''' while it is hidden they are dropped.
    ''' </summary>
    Private Sub resF_errLine(ByVal e As evErrLineArgs) Handles ResF.errLine
        Try
            If Me.Visible Then ShowErrorInLine(e, lblSPS, Me.BackColor)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Dispatches function-key commands raised by the shared resource manager to this form's
    ''' routines. Setting handled marks the key as consumed.
    ''' </summary>
    Private Sub resF_evUserFkt(ByRef e As evUserFktArgs) Handles ResF.evUserFkt
        Try
            ' Only the key-release event goes on, so each command runs once per press.
            If Not e.buttonUp Then Exit Sub
        Catch
        End Try

        Try
            With e
                If .fktName = "EditConvertData" OrElse .fktName = "EditConvertData" Then

                    Select Case .subFktName
                        ' The Show key is handled even when the form is hidden and opens the menu
                        ' for aktAppPath.
                        Case FrmResFkey_Show
                            'öffnen eines anderen Menüs
                            ShowMenue(aktAppPath, "", "", False)
                            .handled = True

                        Case Else
                            ' All other keys act only while the form is visible. When it is
                            ' hidden, the event is still marked handled but nothing runs.
                            If Me.Visible Then

                                Select Case .subFktName

                                    Case LocFRMResFKey_DelFilter
                                        delTabfilter()
                                        .handled = True

                                    Case LocFRMResFKey_RefreshFrm
                                        refreshForm(0)
                                        .handled = True

                                    Case LocFRMResFKey_AddProfil
                                        addNewProfil()
                                        .handled = True

                                    Case LocFRMResFKey_AddAVBearb
                                        addNewAVBearb()
                                        .handled = True

                                    Case LocFRMResFKey_AddBearb
                                        keyAddNewEntry()
                                        .handled = True

                                    Case LocFRMResFKey_Copy
                                        keyCopyData()
                                        .handled = True

                                    Case LocFRMResFKey_Del
                                        keyDeleteData()
                                        .handled = True

                                    Case LocFRMResFKey_EndTab
                                        keyExitSpecialTab()
                                        .handled = True

                                    Case LocFRMResFKey_Exit
                                        closeInternal()
                                        .handled = True

                                End Select
                            Else
                                e.handled = True

                            End If

                    End Select

                End If
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Re-reads the resize lock from cBase before refreshing, so a changed LockResize takes effect
    ''' on this refresh.
    ''' </summary>
    Private Sub resF_refreshForm() Handles ResF.refreshForm
        ' Field sizing is locked for any nonzero LockResize, as on show.
        setFieldSizingLocked(cBase.LockResize <> 0)
        refreshForm(0)
    End Sub
#End Region
#Region "Settings-Handling"
    ''' <summary>
    ''' Refreshes with mode 2 only when the saved display format for "EditConvertData" actually
    ''' changed; other settings saves leave the form alone.
    ''' </summary>
    Private Sub projSettings_SettingsSaved() Handles ProjSettings.SettingsSaved
        Try
            If BaseGridDisplFormat.HasChanged("EditConvertData") Then
                refreshForm(2)
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region
#Region "Form Command Functions"
    ''' <summary>
    ''' Reapplies colour schema 0 after form settings are saved. Failures here are shown to the user
    ''' tagged CONV: 90, while most other handlers swallow theirs.
    ''' </summary>
    Private Sub formSettings_SettingsSaved() Handles FormSettings.SettingsSaved
        Try
            setFrmColorSchema(0)
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV: 90>")
        End Try
    End Sub
#End Region

#Region "Form related routines"
    ''' <summary>
    ''' Loads the profile list as the distinct ProfilName/Farbe pairs of table Konvert, since
    ''' grouping on both columns yields each combination once. Every call replaces dsConvertData
    ''' with a new DataSet, so later tables must be filled into it again; showAVBearb is chained at
    ''' the end for that. Without a connection, the edit functions are locked, and an info hint is
    ''' set if no connection was open before.
    ''' </summary>
    Private Sub showProfilTab(ByVal conn As OleDbConnection)

        Const selstr As String = _
              "SELECT ProfilName, Farbe FROM Konvert" & _
              " GROUP By ProfilName, Farbe;"

        Try
            ' in unbound and bound case
            If dsConvertData IsNot Nothing Then
                ' Clearing the old set empties any grid still bound to it before the replacement
                ' is built.
                dsConvertData.Clear()
            End If

            dsConvertData = New DataSet()

            If conn IsNot Nothing Then
                ' A failed Fill is swallowed here, but then the table is never created, so the
                ' binding below throws; the outer handler then reports CONV: 100 and clears
                ' aktConn.
                Try
                    adapProfilData = New OleDbDataAdapter(selstr, conn)
                    adapProfilData.AcceptChangesDuringUpdate = True
                    adapProfilData.AcceptChangesDuringFill = True
                    adapProfilData.Fill(dsConvertData, dsConvertProfilTabName)
                Catch
                End Try

                Call releaseAllEditFuncs()

                ' The grid stays disabled while its source, columns and filters change, and is
                ' re-enabled only after they are set.
                gridProfile.Enabled = False
                ' Binding to DefaultView is what lets the RowFilter values set by
                ' setTabProfilFilter and cleared by delTabfilter show up in this grid.
                gridProfile.DataSource = dsConvertData.Tables(dsConvertProfilTabName).DefaultView
                gridProfile.DataMember = dsConvertProfilTabName

                gridProfile.Rebind(False)
                gridSetColumsLocked(gridProfile, False, True, True)

                gridProfile.Columns("ProfilName").FilterDropdown = True
                gridProfile.Columns("Farbe").FilterDropdown = True

                gridProfile.Enabled = True

                ' aktConn is set only after the binding succeeded; delTabfilter relies on it to
                ' know the tables exist.
                aktConn = conn
                Call Grid_GetColumnsText(gridProfile, cBase, "~Column")

                flagProfileLoaded = True

                Call showAVBearb()
            Else
                Call lockAllEditFuncs()
                If aktConn Is Nothing Then
                    infoText = getResText(LOCAL_TEXTID.HINT_NOCONVDB, Nothing)
                End If
            End If

        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV: 100>")
            aktConn = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Resets the form to its base layout, detaches all five grids, closes the connection and
    ''' reconnects through initDBConnection with aktAppPath. An active service view gets both split
    ''' panels back, AllowAddNew on gridConvertData following edit mode, and a cleared filter; an
    ''' active formula or macro-name view is switched through its toggle routine. All loaded flags
    ''' are reset, so each table counts as not loaded until it is filled again.
    ''' </summary>
    Private Sub rebindGrid()

        ' flag is never changed, so AllowAddNew depends only on mnuEditOnOff.
        Dim flag As Boolean = True

        Try
            If mnuServiceTab.Checked Then
                SplitContainer1.Panel1Collapsed = False
                SplitContainer2.Panel1Collapsed = False
                gridConvertData.AllowAddNew = flag And mnuEditOnOff.Checked
                delTabfilter(dsConvertDataTabName)
                mnuServiceTab.Checked = False

            ElseIf mnuFormelTab.Checked Then
                toggleFormelTable()

            ElseIf mnuMacroNameTab.Checked Then
                toggleMacroNameTable()

            End If

            flagProfileLoaded = False
            flagAVBearbLoaded = False
            flagConvDataLoaded = False
            flagFormelnLoaded = False
            flagMacroNameLoaded = False

            ' The schema is created here only if missing; reloadColorSchema is what replaces an
            ' existing one.
            If colorSchemaData Is Nothing Then
                colorSchemaData = New clsColorSchema(cBase.appPath(), "EditConvertData", frmSchemaName)
            End If

            ' Each grid is detached in its own Try, so one failure does not keep the others bound.
            ' The filter bar is cleared before DataSource is dropped.
            Try
                If gridConvertData IsNot Nothing Then
                    Call delTabFilterAt(gridConvertData)
                    gridConvertData.Enabled = False
                    gridConvertData.DataSource = Nothing
                End If
            Catch
            End Try

            Try
                If gridAVBearb IsNot Nothing Then
                    Call delTabFilterAt(gridAVBearb)
                    gridAVBearb.Enabled = False
                    gridAVBearb.DataSource = Nothing
                End If
            Catch
            End Try


            Try
                If gridProfile IsNot Nothing Then
                    Call delTabFilterAt(gridProfile)
                    gridProfile.Enabled = False
                    gridProfile.DataSource = Nothing
                End If
            Catch
            End Try


            Try
                If gridFormeln IsNot Nothing Then
                    Call delTabFilterAt(gridFormeln)
                    gridFormeln.Enabled = False
                    gridFormeln.DataSource = Nothing
                End If
            Catch
            End Try



            Try
                If gridMacroName IsNot Nothing Then
                    Call delTabFilterAt(gridMacroName)
                    gridMacroName.Enabled = False
                    gridMacroName.DataSource = Nothing
                End If
            Catch
            End Try


            ' The old connection is closed before initDBConnection opens a new one.
            If aktConn IsNot Nothing Then
                aktConn.Close()
            End If

            initDBConnection(aktAppPath)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds a fresh colour schema on every call and applies it to each grid that exists. The
    ''' profile, AV and conversion grids get dsCaptionHeight as caption height, while the formula
    ''' and macro-name grids pass 0. txtEditor takes the schema's grid back colour.
    ''' </summary>
    Private Sub reloadColorSchema()

        Try


            colorSchemaData = New clsColorSchema(cBase.appPath(), "EditConvertData", frmSchemaName)

            If gridConvertData IsNot Nothing Then
                Call Grid_SetToColorSchema(gridConvertData, colorSchemaData, False, "", dsCaptionHeight, False, "", 0)
            End If

            If gridAVBearb IsNot Nothing Then
                Call Grid_SetToColorSchema(gridAVBearb, colorSchemaData, False, "", dsCaptionHeight, False, "", 0)
            End If

            If gridProfile IsNot Nothing Then
                Call Grid_SetToColorSchema(gridProfile, colorSchemaData, False, "", dsCaptionHeight, False, "", 0)
            End If

            If gridFormeln IsNot Nothing Then
                Call Grid_SetToColorSchema(gridFormeln, colorSchemaData, False, "", 0, False, "", 0)
            End If

            If gridMacroName IsNot Nothing Then
                Call Grid_SetToColorSchema(gridMacroName, colorSchemaData, False, "", 0, False, "", 0)
            End If


            If txtEditor IsNot Nothing Then
                txtEditor.BackColor = colorSchemaData.getDataFromSchema(clsColorSchema.SCHEMADATA_ID.gridBackColor, False, 25.0F, Nothing)
            End If

        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Special Grid Functions"

    ''' <summary>
    ''' Writes edits in gridConvertData back to the database. colIndex is the display column of
    ''' split 0 that was just edited. The default -1 skips the cell normalisation and goes straight
    ''' to the save, but only when edit mode is on. Inside, resetting colIndex to -1 is what
    ''' requests the save at the end, and nothing is written while mnuEditOnOff is unchecked.
    ''' </summary>
    Private Sub updateDBFromGrid(Optional ByVal colIndex As Integer = -1)

        Dim what, bearbStr, macro As String
        Dim flagNewRecord As Boolean = False
        Try
            what = ""
            bearbStr = ""
            macro = ""
            ' wenn man gar nicht im Edit-Mode ist, mach ich nirgends was
            If colIndex >= 0 Then
                ' Formeln NUR mit Makro verbknüpfen
                what = gridConvertData.Splits(0).DisplayColumns(colIndex).DataColumn.DataField
                ' A non-empty Macro is stored trimmed and upper-cased, and BearbNr is forced to
                ' "0", so " m12 " becomes "M12" with BearbNr 0. A row without ProfilName is left
                ' for the new-record path.
                If what.ToUpper = "MACRO" Then
                    Try
                        If (gridConvertData.Item(gridConvertData.Row, "Macro")).ToString.Trim.Length > 0 Then

                            macro = (gridConvertData.Item(gridConvertData.Row, "Macro")).ToString.Trim.ToUpper
                            ' BearbNr 0 setzen und falls nötig hinzufügen
                            bearbStr = "0"

                            If (gridConvertData.Item(gridConvertData.Row, "ProfilName")).ToString.Length = 0 Then
                                ' nur falls ein neuer Record gauscht wurde, and Profil, Farbe und AvBearbNr hinzufügen
                                flagNewRecord = True
                            Else
                                gridConvertData.Item(gridConvertData.Row, "BearbNr") = bearbStr
                                gridConvertData.Item(gridConvertData.Row, "Macro") = macro
                                colIndex = -1
                            End If

                        End If

                    Catch ex As Exception

                    End Try

                ElseIf (gridConvertData.Item(gridConvertData.Row, "BearbNr")).ToString.Trim.Length > 0 Then

                    ' Reached for any other column, but only when BearbNr holds text. A Macro that
                    ' cannot be read counts as empty.
                    Try
                        macro = (gridConvertData.Item(gridConvertData.Row, "Macro")).ToString.Trim.ToUpper
                    Catch ex As Exception
                        macro = ""
                    End Try

                    bearbStr = (gridConvertData.Item(gridConvertData.Row, "BearbNr")).ToString.Trim


                    ' wenn eine echte Bearb angegeben wurde, dann kein MAKRO angeben!
                    Try
                        ' A nonzero BearbNr clears the macro, so a row keeps either a real
                        ' processing number or a macro: "5" with "M1" saves 5 and an empty Macro,
                        ' while "0" keeps the macro. A non-numeric BearbNr makes CInt throw, which
                        ' is caught, and the macro is kept.
                        If CInt(bearbStr) <> 0 AndAlso bearbStr.Length > 0 Then
                            macro = ""
                        End If
                    Catch ex As Exception

                    End Try

                    ' An empty ProfilName marks a row that was just added in the grid.
                    If (gridConvertData.Item(gridConvertData.Row, "ProfilName")).ToString.Length = 0 Then
                        ' nur falls ein neuer Record gauscht wurde, and Profil, Farbe und AvBearbNr hinzufügen
                        flagNewRecord = True
                    Else
                        gridConvertData.Item(gridConvertData.Row, "BearbNr") = bearbStr
                        Try
                            gridConvertData.Item(gridConvertData.Row, "Macro") = macro
                        Catch

                        End Try

                        colIndex = -1
                    End If

                End If

            End If


            If mnuEditOnOff.Checked Then


                ' The new row gets the currently loaded profile, colour and AV processing, Aktiv
                ' True and ID -1, and then the normalised BearbNr and Macro.
                If flagNewRecord Then

                    ' require new Record
                    If (gridConvertData.Item(gridConvertData.Row, "ProfilName")).ToString.Length = 0 Then


                        gridConvertData.Item(gridConvertData.Row, "ProfilName") = sLoadedProfil
                        ' When no colour is loaded, the code from gridGetEmptyColorCode is stored
                        ' instead of the empty text.
                        If sLoadedColor.Length > 0 Then
                            gridConvertData.Item(gridConvertData.Row, "Farbe") = sLoadedColor
                        Else
                            gridConvertData.Item(gridConvertData.Row, "Farbe") = gridGetEmptyColorCode(sLoadedColor)
                        End If

                        gridConvertData.Item(gridConvertData.Row, "AVBearbNr") = sLoadedAVBearb
                        gridConvertData.Item(gridConvertData.Row, "Aktiv") = True
                        gridConvertData.Item(gridConvertData.Row, "ID") = -1
                        ' WerkzNr defaults to 0 and XOffset to "XPos" only when they are empty and
                        ' are not the column being edited, so the user's entry is kept.
                        If what <> "WerkzNr" Then
                            If (gridConvertData.Item(gridConvertData.Row, "WerkzNr")).ToString.Trim.Length = 0 Then
                                gridConvertData.Item(gridConvertData.Row, "WerkzNr") = 0
                            End If
                        End If
                        If what <> "XOffset" Then
                            If (gridConvertData.Item(gridConvertData.Row, "XOffset")).ToString.Trim.Length = 0 Then
                                gridConvertData.Item(gridConvertData.Row, "XOffset") = "XPos"
                            End If
                        End If

                        gridConvertData.Item(gridConvertData.Row, "BearbNr") = bearbStr
                        Try
                            Try
                                macro = (gridConvertData.Item(gridConvertData.Row, "Macro")).ToString.Trim.ToUpper
                            Catch ex As Exception
                                macro = ""
                            End Try

                            gridConvertData.Item(gridConvertData.Row, "Macro") = macro
                        Catch

                        End Try


                    End If

                    ' Only on the new-record path, edited columns with display index above 6 have
                    ' their text passed through checkValueText before saving.
                    If colIndex > 6 Then
                        ' aufbereiten falls es der Wert ist 
                        gridConvertData.Item(gridConvertData.Row, what) = checkValueText(gridConvertData.Item(gridConvertData.Row, what).ToString)
                    End If

                    colIndex = -1
                End If

                ' Order matters: UpdateData first, then the adapter Update, then the clear and
                ' refill of the table.
                If colIndex < 0 Then
                    Try
                        ' UpdateData first pushes the pending cell edit into the table, otherwise
                        ' the adapter would miss it. The table is then cleared and refilled so the
                        ' grid shows what the database holds after the write. Save errors are
                        ' reported to the user.
                        gridConvertData.UpdateData()
                        Call adapConvertData.Update(dsConvertData.Tables(dsConvertDataTabName))
                        dsConvertData.Tables(dsConvertDataTabName).Clear()
                        Call adapConvertData.Fill(dsConvertData.Tables(dsConvertDataTabName))
                    Catch ex As Exception
                        cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing))
                    End Try

                    ' After saving, restyling is requested through the timer, with this grid's
                    ' DataMember as the source.
                    sflagRefreshGridStyle = gridConvertData.DataMember
                    tmrRefresh.Enabled = True
                End If

            End If

        Catch

        End Try


    End Sub

    ''' <summary>
    ''' Clears one grid's filter bar through Grid_DelTabFilterbar with "-" and txtEditor, then calls
    ''' Update. Errors are ignored so that callers in teardown keep going.
    ''' </summary>
    Private Sub delTabFilterAt(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Try
            Grid_DelTabFilterbar(grid, "-", txtEditor)
            grid.Update()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' With an empty tabName the profile, AV and conversion filters are all cleared; with a table
    ''' name only that one is. Both the filter bar and the DefaultView RowFilter are reset, because
    ''' the grids show the filtered view. Nothing happens while aktConn is unset, and the formula
    ''' and macro-name grids are never touched here.
    ''' </summary>
    Private Sub delTabfilter(Optional ByVal tabName As String = "")

        Try
            ' in unbound and bound case
            If aktConn IsNot Nothing Then
                ' delete filter Dateneditierung nicht benötigt, da im unbound Modus immer alle Daten geliefert werden
                If tabName.Length = 0 Or tabName = dsConvertDataTabName Then

                    Call delTabFilterAt(gridConvertData)

                    dsConvertData.Tables(dsConvertDataTabName).DefaultView.RowFilter = ""

                End If

                If tabName.Length = 0 Or tabName = dsConvertAVBearbTabName Then

                    Call delTabFilterAt(gridAVBearb)

                    dsConvertData.Tables(dsConvertAVBearbTabName).DefaultView.RowFilter = ""

                End If

                If tabName.Length = 0 Or tabName = dsConvertProfilTabName Then
                    Call delTabFilterAt(gridProfile)

                    dsConvertData.Tables(dsConvertProfilTabName).DefaultView.RowFilter = ""

                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds a prefix Like filter and applies it to the table matching grid.DataMember; grids
    ''' bound to other members are ignored. For example, selProfil "AB" and selColor "Red" give
    ''' ProfilName Like 'AB*' AND Farbe Like 'Red*'. Single quotes are doubled, so A'B becomes
    ''' 'A''B*'. With both values empty the filter is empty and all rows show.
    ''' </summary>
    Private Sub setTabProfilFilter(ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid, ByVal selProfil As String, ByVal selColor As String)
        Try
            ' in unbound and bound case
            If grid IsNot Nothing Then

                Dim filtertext As New StringBuilder
                Dim viewType As String

                If selProfil.Length > 0 Then
                    If filtertext.Length > 0 Then
                        filtertext.Append(" And ")
                    End If
                    filtertext.Append("ProfilName Like '" & selProfil.Replace("'", "''") & "*'")

                End If

                If selColor.Length > 0 Then
                    If filtertext.Length > 0 Then
                        filtertext.Append(" AND ")
                    End If
                    filtertext.Append("Farbe Like '" & selColor.Replace("'", "''") & "*'")
                End If


                Try
                    viewType = grid.DataMember
                    Select Case viewType
                        Case dsConvertProfilTabName
                            dsConvertData.Tables(dsConvertProfilTabName).DefaultView.RowFilter = filtertext.ToString
                        Case dsConvertAVBearbTabName
                            dsConvertData.Tables(dsConvertAVBearbTabName).DefaultView.RowFilter = filtertext.ToString
                        Case dsConvertDataTabName
                            dsConvertData.Tables(dsConvertDataTabName).DefaultView.RowFilter = filtertext.ToString
                        Case Else

                    End Select
                Catch ex As Exception
                    cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:81>")
                End Try


            End If

        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Form Grid Events"

    ''' <summary>
    ''' Shared by all five grids. It records which grid changed and starts tmrRefresh, so the new
    ''' row height is spread to the peer grids on the next tick rather than inside the event.
    ''' </summary>
    Private Sub grid_RowResize(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.CancelEventArgs) Handles gridConvertData.RowResize, gridProfile.RowResize, gridAVBearb.RowResize, gridFormeln.RowResize, gridMacroName.RowResize

        Try
            Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = CType(sender, C1.Win.C1TrueDBGrid.C1TrueDBGrid)

            sflagRefreshGridStyle = grid.DataMember

            tmrRefresh.Enabled = True
        Catch

        End Try

    End Sub

#End Region

End Class
