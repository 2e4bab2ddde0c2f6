' Loads lookup lists and grids for the Konvert data editor from Access databases over OleDb, and
' switches the form between its profile, service, formula and macro-name layouts. Three readers
' fill combo boxes or a selection grid from their own short-lived connections. The grid loaders
' form a chain over the shared connection aktConn and DataSet dsConvertData: showAVBearb(row)
' loads the AV numbers for the chosen profile row, then calls showMaschinenBearb(row, 0), which
' loads the matching Konvert rows and stores them in sLoadedProfil, sLoadedColor and
' sLoadedAVBearb. getProfilSelectList later reads those fields to leave out the loaded pair. The
' flags flagProfileLoaded and flagAVBearbLoaded gate each stage, so a stage only runs after the
' one before it has loaded.
Imports C1.Win.C1TrueDBGrid
Imports ProjNetMain.clsAppData
Imports System.Data.OleDb

Imports valroLix

Partial Friend Class frmEditConvertData
    Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' Replaces the combo items with every Profilname in ProfilListe of profildatenbank.mdb. When
    ''' the table has no rows, the list stays empty and DropDownStyle is left unchanged. An error
    ''' while opening the connection is swallowed by the outer Catch without a message, while an
    ''' error during the query shows the internal-error hint.
    ''' </summary>
    Private Sub getProfilDropDownList(ByRef cmbDropDown As ComboBox)
        Try
            Dim readerDB As OleDb.OleDbDataReader = Nothing
            Dim myCmd As New OleDbCommand
            Dim actConInner As New OleDb.OleDbConnection

            actConInner.ConnectionString = DB_GetConString(aktAppPath & "\Profil\" & "profildatenbank.mdb", False)
            actConInner.Open()
            ' Verbindungs-Command
            myCmd.Connection = actConInner

            myCmd.CommandText = "SELECT Profilname FROM ProfilListe;"
            Try
                ' Clearing before the query runs means a failing query leaves an empty list rather
                ' than stale entries.
                cmbDropDown.Items.Clear()
                readerDB = myCmd.ExecuteReader
                ' Datensätze raus schreiben
                If readerDB.HasRows Then
                    cmbDropDown.DropDownStyle = ComboBoxStyle.DropDown
                    Do While readerDB.Read
                        cmbDropDown.Items.Add(readerDB("Profilname"))
                    Loop
                End If
                readerDB.Close()

            Catch excToAll As Exception
                cBase.msgBoxComm(excToAll, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing)) 'RESTEXT

            Finally
                ' The Finally block closes the connection whether reading succeeded or not.
                If Not actConInner Is Nothing Then
                    actConInner.Close()
                End If
            End Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds ProfilName and Farbe string columns to the given grid, then adds one row per distinct
    ''' profile and colour pair from Konvert. It skips the pair that showMaschinenBearb last loaded,
    ''' so that pair can't be chosen as a target of itself.
    ''' </summary>
    Private Sub getProfilSelectList(ByRef selectList As C1.Win.C1TrueDBGrid.C1TrueDBGrid)
        Try
            Dim readerDB As OleDb.OleDbDataReader = Nothing
            Dim myCmd As New OleDbCommand
            Dim actConInner As New OleDb.OleDbConnection
            Dim fieldProfil As String
            Dim FieldColor As String
            Dim specArr As Collection
            Dim colIndex As Integer

            actConInner.ConnectionString = DB_GetConString(aktAppPath & "\System\Konvert.mdb", False)
            actConInner.Open()
            ' Verbindungs-Command
            myCmd.Connection = actConInner

            ' GROUP BY on both columns returns each stored pair once, with a Null colour grouped
            ' as its own pair.
            myCmd.CommandText = "SELECT ProfilName, Farbe FROM Konvert GROUP BY ProfilName, Farbe;"
            Try
                colIndex = selectList.Columns.Add(New C1.Win.C1TrueDBGrid.C1DataColumn("ProfilName", GetType(String)))
                colIndex = selectList.Columns.Add(New C1.Win.C1TrueDBGrid.C1DataColumn("Farbe", GetType(String)))
                ' The columns are defined before binding, and each row is passed to AddRow as one
                ' string joined by a semicolon, profile first, in the same order as the columns.
                selectList.SetDataBinding()

                Grid_GetColumnsText(selectList, cBase, "~Column")
                Grid_ColAutoSize(selectList)

                specArr = New Collection

                readerDB = myCmd.ExecuteReader
                ' Datensätze raus schreiben
                If readerDB.HasRows Then
                    Do While readerDB.Read
                        fieldProfil = readerDB("ProfilName").ToString.Trim
                        ' A Null colour becomes an empty string, so a Null colour and a '' colour
                        ' give the same key and both compare equal to an empty sLoadedColor.
                        If readerDB("Farbe") Is System.DBNull.Value Then
                            FieldColor = ""
                        Else
                            FieldColor = readerDB("Farbe").ToString.Trim
                        End If

                        ' Example: with sLoadedProfil "A" and sLoadedColor "", the row ("A", Null)
                        ' is skipped, while ("A", "red") is added as "A;red".
                        If fieldProfil <> sLoadedProfil OrElse FieldColor <> sLoadedColor Then
                            ' Because of trimming, "A " and "A" both become "A;" and only the
                            ' first is added. Keys of a VB Collection also compare without regard
                            ' to case, so "a;x" after "A;X" is dropped too.
                            If Not specArr.Contains(fieldProfil & ";" & FieldColor) Then
                                specArr.Add(fieldProfil & ";" & FieldColor, fieldProfil & ";" & FieldColor, Nothing, Nothing)
                                selectList.AddRow(fieldProfil & ";" & FieldColor)
                            End If
                        End If
                    Loop
                End If
                ' The collection only removes duplicates within this one call and is discarded
                ' afterwards.
                specArr.Clear()
                specArr = Nothing
                readerDB.Close()

            Catch excToAll As Exception
                cBase.msgBoxComm(excToAll, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing)) 'RESTEXT

            Finally
                If Not actConInner Is Nothing Then
                    actConInner.Close()
                End If
            End Try


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fills the combo with every distinct AVBearbNr in Konvert, then appends the customer entries
    ''' from avbearbnr.txt.
    ''' </summary>
    Private Sub getAVBearbNrDropDownList(ByRef cmbDropDown As ComboBox)
        Try
            Dim readerDB As OleDb.OleDbDataReader = Nothing
            Dim myCmd As New OleDbCommand
            Dim actConInner As New OleDb.OleDbConnection


            actConInner.ConnectionString = DB_GetConString(aktAppPath & "\System\Konvert.mdb", False)
            actConInner.Open()
            ' Verbindungs-Command
            myCmd.Connection = actConInner

            myCmd.CommandText = "SELECT AVBearbNr FROM Konvert GROUP BY AVBearbNr;"
            Try
                cmbDropDown.Items.Clear()
                readerDB = myCmd.ExecuteReader
                ' Datensätze raus schreiben
                If readerDB.HasRows Then
                    cmbDropDown.DropDownStyle = ComboBoxStyle.DropDown
                    Do While readerDB.Read
                        cmbDropDown.Items.Add(readerDB("AVBearbNr"))
                    Loop
                End If
                readerDB.Close()

            Catch excToAll As Exception
                cBase.msgBoxComm(excToAll, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing)) 'RESTEXT

            Finally
                If Not actConInner Is Nothing Then
                    actConInner.Close()
                End If
            End Try

            ' This runs after the inner Try, so the file entries are still appended when the query
            ' fails. It is skipped only when opening the connection throws, because that jumps
            ' straight to the outer Catch.
            kundenAVBearbtungen_lesen(cmbDropDown, aktAppPath & "\avbearbnr.txt")

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Appends each non-empty line of the text file, preceded by a "--- Customer ---" separator, to
    ''' the items already in the combo. A missing or unreadable file is silently ignored, and the
    ''' combo keeps its database entries.
    ''' </summary>
    Private Sub kundenAVBearbtungen_lesen(ByRef cmbDropDown As ComboBox, ByVal fName As String)
        Dim mfileFS As System.IO.FileStream
        Dim mfile As System.IO.StreamReader
        Dim wertReadLine As String

        Try
            mfileFS = New System.IO.FileStream(fName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            mfile = New System.IO.StreamReader(mfileFS)
            mfile.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)

            ' The separator depends only on the file holding at least one character, so a file of
            ' blank lines still adds the separator alone.
            If mfile.Peek() > -1 Then
                cmbDropDown.Items.Add("--- Customer ---")
            End If

            While mfile.Peek() > -1
                wertReadLine = mfile.ReadLine()
                ' Tabs are removed anywhere in the line, not just at its ends, because Trim only
                ' strips spaces. Example: a line of tab "1" tab "2" space becomes "12".
                wertReadLine = wertReadLine.Replace(vbTab, "")
                wertReadLine = Trim(wertReadLine)
                If wertReadLine.Length > 0 Then
                    cmbDropDown.Items.Add(wertReadLine)
                End If
            End While

            mfile.Close()
            mfileFS.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets Locked and Visible for the ProfilName, Farbe and AVBearbNr columns to the given states,
    ''' but leaves them as they are while the service view is checked. The ID column is always made
    ''' locked and visible, whatever the arguments. showMaschinenBearb passes (True, False), which
    ''' hides these three while their values appear in the grid caption instead.
    ''' </summary>
    Private Sub gridConvertDataSetDisplColunms(ByVal lockedState As Boolean, ByVal visibleState As Boolean)
        Dim currCol As C1.Win.C1TrueDBGrid.C1DisplayColumn
        Dim colName As String
        Try
            For Each currCol In gridConvertData.Splits(0).DisplayColumns
                colName = currCol.DataColumn.DataField
                Select Case colName
                    Case "ProfilName", "Farbe", "AVBearbNr"
                        If mnuServiceTab.Checked = False Then
                            currCol.Locked = lockedState
                            currCol.Visible = visibleState
                        End If

                    Case "ID"
                        currCol.Locked = True
                        currCol.Visible = True
                End Select

            Next

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Switches the service view on or off based on the current mnuServiceTab state, which this
    ''' method reads but never sets. Turning the view on collapses the profile and AV panels so only
    ''' gridConvertData shows, blocks new rows, and calls switchOnOffServiceTab. Turning it off
    ''' restores the panels, reloads the Konvert rows for the current selection, and rebuilds the
    ''' profile list.
    ''' </summary>
    Private Sub toggleServiceTable()
        Dim chkEditMode As Boolean = True
        Dim currCol As C1.Win.C1TrueDBGrid.C1DisplayColumn
        Try
            If mnuServiceTab.Checked = False Then
                ' The formula and macro views are closed first through their own toggles, whose
                ' restore branches expand the panels before this branch collapses them.
                If mnuFormelTab.Checked Then
                    toggleFormelTable()
                End If
                If mnuMacroNameTab.Checked Then
                    toggleMacroNameTable()
                End If
                SplitContainer1.Panel1Collapsed = True
                SplitContainer2.Panel1Collapsed = True
                gridConvertData.AllowAddNew = False

                Call delTabfilter(dsConvertDataTabName)
                Call switchOnOffServiceTab(showServiceTab)
                ' Every visible column except ID follows the edit menu: it is unlocked in edit
                ' mode and locked otherwise.
                For Each currCol In Me.gridConvertData.Splits(0).DisplayColumns
                    If currCol.Visible Then
                        If currCol.DataColumn.DataField.ToUpper <> "ID" Then
                            currCol.Locked = Not mnuEditOnOff.Checked
                        End If
                    End If
                Next

                gridShowSelect(gridConvertData, True)
            Else
                SplitContainer1.Panel1Collapsed = False
                SplitContainer2.Panel1Collapsed = False
                ' The Konvert rows are reloaded for the current profile and AV rows before the
                ' service table is switched off.
                Call showMaschinenBearb(Me.gridProfile.Row, Me.gridAVBearb.Row)
                ' chkEditMode is always True here, so AllowAddNew follows mnuEditOnOff alone.
                gridConvertData.AllowAddNew = chkEditMode And mnuEditOnOff.Checked

                Call delTabfilter(dsConvertDataTabName)
                Call switchOnOffServiceTab(False)
                Call reloadProfilTab()
                ' With no profile rows, showMaschinenBearb loads nothing because of its RowCount
                ' guard, so the key columns are hidden and both captions are reset to their plain
                ' headers.
                If gridProfile.RowCount = 0 Then
                    Call gridConvertDataSetDisplColunms(True, False)
                    gridConvertData.Caption = getResText(LOCAL_TEXTID.TXT_HEADER_QUAMEVEX, Nothing)
                    gridAVBearb.Caption = getResText(LOCAL_TEXTID.TXT_HEADER_AVBAB, Nothing)
                End If
                gridShowSelect(gridProfile, True)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens or closes the formula view based on mnuFormelTab. On opening, the layout changes only
    ''' when switchOnOffFormelTab returns True: the other views are switched off, the second panel
    ''' of SplitContainer1 collapses, and gridProfile is hidden so the formula grid fills the space.
    ''' On closing, all panels and gridProfile are restored before the formula table is switched
    ''' off.
    ''' </summary>
    Private Sub toggleFormelTable()

        Try
            If mnuFormelTab.Checked = False Then
                If Me.switchOnOffFormelTab(showFormelTab) Then
                    switchOnOffMacroNameTab(False)
                    switchOnOffServiceTab(False)
                    SplitContainer1.Panel1Collapsed = False
                    SplitContainer1.Panel2Collapsed = True
                    gridProfile.Visible = False
                    gridShowSelect(gridFormeln, True)
                End If
            Else
                SplitContainer1.Panel1Collapsed = False
                SplitContainer2.Panel1Collapsed = False
                SplitContainer1.Panel2Collapsed = False
                gridProfile.Visible = True
                gridShowSelect(gridProfile, True)
                switchOnOffFormelTab(False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirrors toggleFormelTable for the macro-name view, switching off the service and formula
    ''' tables when it opens.
    ''' </summary>
    Private Sub toggleMacroNameTable()

        Try
            If mnuMacroNameTab.Checked = False Then
                If Me.switchOnOffMacroNameTab(showMacroNameTab) Then
                    switchOnOffServiceTab(False)
                    switchOnOffFormelTab(False)

                    SplitContainer1.Panel1Collapsed = False
                    SplitContainer1.Panel2Collapsed = True
                    gridProfile.Visible = False
                    gridShowSelect(gridMacroName, True)
                End If
            Else
                SplitContainer1.Panel1Collapsed = False
                SplitContainer2.Panel1Collapsed = False
                SplitContainer1.Panel2Collapsed = False
                Call switchOnOffMacroNameTab(False)
                gridProfile.Visible = True
                gridShowSelect(gridProfile, True)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Puts the form into a read-only state: editing is disabled, the three view menus are
    ''' unchecked and disabled, the formula and macro grids are hidden, the panels are expanded, and
    ''' SplitContainer1 is hidden as a whole.
    ''' </summary>
    Private Sub lockAllEditFuncs()
        Try
            Call setEditEnable(False)
            Me.mnuEditOnOff.Enabled = False
            SplitContainer1.Panel1Collapsed = False
            SplitContainer1.Panel2Collapsed = False
            SplitContainer2.Panel1Collapsed = False
            mnuServiceTab.Checked = False
            mnuServiceTab.Enabled = False
            gridFormeln.Visible = False
            mnuFormelTab.Checked = False
            mnuFormelTab.Enabled = False
            gridMacroName.Visible = False
            mnuMacroNameTab.Checked = False
            mnuMacroNameTab.Enabled = False
            mnuDelFilter.Enabled = False
            SplitContainer1.Visible = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Enables the menus again and shows SplitContainer1. It does not call setEditEnable or restore
    ''' any menu check marks, so views closed by lockAllEditFuncs stay closed.
    ''' </summary>
    Private Sub releaseAllEditFuncs()
        Try
            ' infoText is cleared only when the form is coming out of the locked state, so
            ' repeated calls while unlocked keep the current text. lblInfo changes only when
            ' setInfoText runs.
            If mnuEditOnOff.Enabled = False Then
                infoText = ""
            End If

            mnuEditOnOff.Enabled = True
            mnuDelFilter.Enabled = True
            mnuServiceTab.Enabled = True
            mnuFormelTab.Enabled = True
            mnuMacroNameTab.Enabled = True
            SplitContainer1.Visible = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub setInfoText()
        Try
            lblInfo.Text = infoText
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Binds gridAVBearb to the AVBearbNr column of the whole Konvert table so that the grid gets
    ''' its columns and headings, then clears the rows. The grid stays disabled and empty until
    ''' showAVBearb(row) loads it. It then does the same for the Konvert grid through the overload
    ''' of showMaschinenBearb without arguments.
    ''' </summary>
    Private Sub showAVBearb()
        Try
            adapAVBearbData = New OleDbDataAdapter("SELECT AVBearbNr FROM Konvert;", aktConn)
            adapAVBearbData.Fill(dsConvertData, dsConvertAVBearbTabName)
            gridAVBearb.Enabled = False
            gridAVBearb.DataSource = dsConvertData.Tables(dsConvertAVBearbTabName).DefaultView
            gridAVBearb.DataMember = dsConvertAVBearbTabName
            gridAVBearb.Rebind(False)
            gridAVBearb.Update()
            gridAVBearb.Caption = getResText(LOCAL_TEXTID.TXT_HEADER_AVBAB, Nothing)
            Grid_GetColumnsText(gridAVBearb, cBase, "~Column")
            dsConvertData.Tables(dsConvertAVBearbTabName).Clear()
            showMaschinenBearb()
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:200>") 'RESTEXT
        End Try
    End Sub
    ''' <summary>
    ''' Runs only when the row index is inside gridProfile and flagProfileLoaded is set. An empty
    ''' colour selects a query that matches a Null or '' Farbe and takes one parameter; otherwise
    ''' both profile and colour are bound. Example: profile "P1" with colour "" gives one
    ''' placeholder and the caption suffix " (P1)", while colour "W" gives two placeholders and "
    ''' (P1 / W)". GROUP BY returns each AV number of that pair once. The method finishes by loading
    ''' the Konvert rows for the first AV row.
    ''' </summary>
    Private Sub showAVBearb(ByVal row As Integer)
        Dim sNewAVSQL As String
        Dim caption2 As String
        Dim currCol As C1.Win.C1TrueDBGrid.C1DisplayColumn

        Try
            If ((gridProfile.RowCount > 0) AndAlso (row < gridProfile.RowCount)) AndAlso flagProfileLoaded Then
                Call getBackgroundImage(gridProfile(row, "ProfilName").ToString)
                If gridProfile(row, "Farbe").ToString.Length = 0 Then
                    sNewAVSQL = "SELECT AVBearbNr FROM Konvert GROUP By AVBearbNr, ProfilName, Farbe HAVING ((ProfilName=?) AND (Farbe Is Null Or Farbe=''));"
                    caption2 = " (" & gridProfile(row, "ProfilName").ToString & ")"
                Else
                    sNewAVSQL = "SELECT AVBearbNr FROM Konvert GROUP By AVBearbNr, ProfilName, Farbe HAVING ProfilName=? AND Farbe=?;"
                    caption2 = " (" & gridProfile(row, "ProfilName").ToString & " / " & gridProfile(row, "Farbe").ToString & ")"
                End If

                Try
                    ' While the flag is False, any showMaschinenBearb call made before this load
                    ' completes is skipped by its guard.
                    flagAVBearbLoaded = False
                    gridAVBearb.Visible = False
                    Try
                        ' This Clear has its own Try because the table does not exist on the first
                        ' load: the Tables indexer then returns Nothing, and Fill below creates
                        ' the table.
                        dsConvertData.Tables(dsConvertAVBearbTabName).Clear()
                    Catch exTab As Exception

                    End Try
                    adapAVBearbData = New OleDbDataAdapter(sNewAVSQL, aktConn)
                    ' OleDb placeholders are positional and the names here are ignored, so values
                    ' must be added in the order of the question marks in the SQL.
                    adapAVBearbData.SelectCommand.Parameters.AddWithValue("@ProfilName", gridProfile(row, "ProfilName").ToString)
                    If gridProfile(row, "Farbe").ToString.Length > 0 Then
                        adapAVBearbData.SelectCommand.Parameters.AddWithValue("@Farbe", gridProfile(row, "Farbe").ToString)
                    End If
                    adapAVBearbData.AcceptChangesDuringUpdate = True
                    ' AcceptChangesDuringFill leaves the loaded rows Unchanged, so the grid starts
                    ' with no pending edits.
                    adapAVBearbData.AcceptChangesDuringFill = True

                    adapAVBearbData.Fill(dsConvertData, dsConvertAVBearbTabName)

                    delTabfilter(dsConvertAVBearbTabName)

                    gridAVBearb.Enabled = False
                    gridAVBearb.DataSource = dsConvertData.Tables(dsConvertAVBearbTabName).DefaultView
                    gridAVBearb.DataMember = dsConvertAVBearbTabName
                    gridAVBearb.Rebind(False)
                    gridAVBearb.Enabled = True
                    gridAVBearb.Update()

                    gridAVBearb.Caption = getResText(LOCAL_TEXTID.TXT_HEADER_AVBAB, Nothing) & caption2

                    Try
                        ' An error from one column ends the autosizing loop but does not abort the
                        ' load.
                        For Each currCol In gridAVBearb.Splits(0).DisplayColumns
                            currCol.AutoSize()
                        Next
                    Catch exCol As Exception

                    End Try

                    Grid_SetMultiSelect(gridAVBearb, mnuEditOnOff.Checked)
                    Grid_GetColumnsText(gridAVBearb, cBase, "~Column")
                    gridAVBearb.Visible = True
                    flagAVBearbLoaded = True
                    showMaschinenBearb(row, 0)
                Catch ex As Exception
                    ' On failure the grid is shown again, but flagAVBearbLoaded stays False, which
                    ' blocks Konvert loads until a later reload succeeds.
                    gridAVBearb.Visible = True
                    cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:201>") 'RESTEXT
                End Try
            End If
        Catch excOuter As Exception
            cBase.msgBoxComm(excOuter, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:201-1>") 'RESTEXT
        End Try
    End Sub

    ''' <summary>
    ''' Loads the Konvert rows for one profile, colour and AV number into gridConvertData and
    ''' records those three values in the sLoaded fields. Each empty value becomes a Null test, and
    ''' the colour test also matches ''. Each non-empty value adds a placeholder. Example: "P1", ""
    ''' and "12" give WHERE ProfilName=? AND (Farbe Is NULL Or Farbe='') AND AVBearbNr=? with the
    ''' parameters P1 and 12, and the caption suffix " (P1 / 12)".
    ''' </summary>
    Private Sub showMaschinenBearb(ByVal prfRow As Integer, ByVal avRow As Integer)
        Dim sConvertDataSQL As String
        Dim caption As String

        Try
            If ((gridProfile.RowCount > 0) AndAlso (prfRow < gridProfile.RowCount)) AndAlso flagAVBearbLoaded Then
                sLoadedProfil = gridProfile(prfRow, "ProfilName").ToString
                sLoadedColor = gridProfile(prfRow, "Farbe").ToString
                sLoadedAVBearb = gridAVBearb(avRow, "AVBearbNr").ToString

                If gridProfile(prfRow, "ProfilName").ToString.Length = 0 Then
                    sConvertDataSQL = "SELECT * FROM Konvert WHERE ProfilName Is Null "
                    caption = " ( Null"
                Else
                    sConvertDataSQL = "SELECT * FROM Konvert WHERE ProfilName=? "
                    caption = " (" & sLoadedProfil
                End If

                If gridProfile(prfRow, "Farbe").ToString.Length <> 0 Then
                    sConvertDataSQL = sConvertDataSQL & " AND Farbe=?"
                    caption = caption & " / " & sLoadedColor
                Else
                    sConvertDataSQL = sConvertDataSQL & " AND (Farbe Is NULL Or Farbe='')"
                End If

                If gridAVBearb(avRow, "AVBearbNr").ToString.Length = 0 Then
                    sConvertDataSQL = sConvertDataSQL & " AND AVBearbNr Is Null "
                    caption = caption & ")"
                Else
                    sConvertDataSQL = sConvertDataSQL & " AND AVBearbNr=? "
                    caption = caption & " / " & sLoadedAVBearb & ")"
                End If

                ' Both AV branches end with a space, which keeps ORDER BY separate from the last
                ' condition.
                sConvertDataSQL = sConvertDataSQL & "ORDER BY ID"

                Try
                    Dim sCommBuilder As OleDbCommandBuilder
                    gridConvertData.Visible = False
                    Try
                        dsConvertData.Tables(dsConvertDataTabName).Clear()
                    Catch exTab As Exception

                    End Try
                    adapConvertData = New OleDbDataAdapter(sConvertDataSQL, aktConn)

                    adapConvertData.SelectCommand = New OleDbCommand(sConvertDataSQL, aktConn)
                    ' These tests use the same strings as the SQL branches above, so the number of
                    ' parameters always matches the number of placeholders and they are added in
                    ' the same order.
                    If sLoadedProfil.Length > 0 Then adapConvertData.SelectCommand.Parameters.AddWithValue("@ProfilName", sLoadedProfil)
                    If sLoadedColor.Length > 0 Then adapConvertData.SelectCommand.Parameters.AddWithValue("@Farbe", sLoadedColor)
                    If sLoadedAVBearb.Length > 0 Then adapConvertData.SelectCommand.Parameters.AddWithValue("@AVBearbNr", sLoadedAVBearb)
                    ' The command builder derives the update and delete commands from this select
                    ' command. They are read before Fill, so grid edits can later be written back
                    ' through adapConvertData.
                    sCommBuilder = New OleDbCommandBuilder(adapConvertData)
                    adapConvertData.UpdateCommand = sCommBuilder.GetUpdateCommand()
                    adapConvertData.DeleteCommand = sCommBuilder.GetDeleteCommand()

                    adapConvertData.AcceptChangesDuringUpdate = True
                    adapConvertData.AcceptChangesDuringFill = True

                    adapConvertData.Fill(dsConvertData, dsConvertDataTabName)

                    delTabfilter(dsConvertDataTabName)

                    gridConvertData.Enabled = False
                    gridConvertData.DataSource = dsConvertData.Tables(dsConvertDataTabName).DefaultView
                    gridConvertData.DataMember = dsConvertDataTabName
                    gridConvertData.Rebind(False)
                    gridConvertData.Enabled = True
                    gridConvertData.AllowUpdate = True

                    ' A filter drop-down is enabled on the BearbNr and WerkzNr columns only.
                    gridConvertData.Columns("BearbNr").FilterDropdown = True '7.5.2010
                    gridConvertData.Columns("WerkzNr").FilterDropdown = True '7.5.2010
                    gridConvertData.Update()

                    ' The order matters: gridConvertDataSetDisplColunms runs after the general
                    ' locking and overrides it for the key columns and ID.
                    gridSetColumsLocked(gridConvertData, mnuEditOnOff.Checked, Not mnuEditOnOff.Checked, True)
                    gridConvertDataSetDisplColunms(True, False)
                    gridConvertData.Caption = getResText(LOCAL_TEXTID.TXT_HEADER_QUAMEVEX, Nothing) & caption
                    gridConvertData.AllowArrows = True
                    gridConvertData.WrapCellPointer = True
                    gridConvertData.DirectionAfterEnter = C1.Win.C1TrueDBGrid.DirectionAfterEnterEnum.MoveRight
                    Grid_SetMultiSelect(gridConvertData, mnuEditOnOff.Checked)
                    Grid_GetColumnsText(gridConvertData, cBase, "~Column")


                    ' The flag is set only when the whole setup succeeds, and the Finally block
                    ' shows the grid again in either case.
                    flagConvDataLoaded = True
                Catch ex As Exception
                    cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:301>") 'RESTEXT
                Finally
                    gridConvertData.Visible = True
                End Try
            End If
        Catch excOuter As Exception
            cBase.msgBoxComm(excOuter, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:301-1>") 'RESTEXT
        End Try
    End Sub

    ''' <summary>
    ''' Binds gridConvertData to the whole Konvert table so that it gets its columns, locking,
    ''' headings and caption, then clears the rows. The grid shows headings but no data until
    ''' showMaschinenBearb(prfRow, avRow) loads a selection.
    ''' </summary>
    Private Sub showMaschinenBearb()
        Dim sConvertDataSQL As String = "SELECT * FROM Konvert ORDER BY ID;"

        Try
            gridConvertData.Visible = False
            adapConvertData = New OleDbDataAdapter(sConvertDataSQL, aktConn)

            adapConvertData.SelectCommand = New OleDbCommand(sConvertDataSQL, aktConn)
            Dim sCommBuilder As OleDbCommandBuilder = New OleDbCommandBuilder(adapConvertData)

            adapConvertData.Fill(dsConvertData, dsConvertDataTabName)

            gridConvertData.Enabled = False
            gridConvertData.DataSource = dsConvertData.Tables(dsConvertDataTabName).DefaultView
            gridConvertData.DataMember = dsConvertDataTabName
            gridConvertData.Rebind(False)
            gridConvertData.Enabled = True
            gridConvertData.Update()

            gridSetColumsLocked(gridConvertData, mnuEditOnOff.Checked, Not mnuEditOnOff.Checked, True)
            gridConvertDataSetDisplColunms(True, False)
            gridConvertData.Caption = getResText(LOCAL_TEXTID.TXT_HEADER_QUAMEVEX, Nothing)
            Grid_GetColumnsText(gridConvertData, cBase, "~Column")
            ' Clearing removes only the rows, so the column schema stays in the DataTable and
            ' later Fill calls into this table reuse it.
            dsConvertData.Tables(dsConvertDataTabName).Clear()
        Catch ex As Exception
            cBase.msgBoxComm(ex, getResText(LOCAL_TEXTID.HINT_INTERNALERR, Nothing) & " <CONV:300>") 'RESTEXT
        Finally
            gridConvertData.Visible = True
        End Try
    End Sub


End Class
