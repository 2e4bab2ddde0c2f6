' Switches the main form's data grid to a connection object looked up by key, then rebuilds the
' captions, colours, resource handlers, tab pages, function buttons and edit mode around it.
' rebindGrid works through form-level state: it replaces aktClsConn and cGridRes on every call. It
' uses a static last region so that cFormRes and the menu visibility are rebuilt only when the
' region changes. updateAccess writes one column through OleDb with a positional parameter; if the
' plain string fails, it retries with the value that getTypedValue converts. getInFilterVal turns
' bits of the current user's member value into an SQL " In (...)" list.
Imports projStyleIcons
Imports System.Web
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Returns the newly bound connection, or Nothing when the key lookup fails or an error happens
    ''' before the grid is bound. Most steps sit in their own Try blocks, so one failing step does
    ''' not stop the rest of the switch.
    ''' </summary>
    Public Function rebindGrid(ByVal colCls As Collection, ByVal newClsID As String, ByVal aktCls As clsConn, ByVal grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid) As clsConn
        ' A Static local keeps its value between calls on this form. Starting at None means the
        ' first call for any other region always builds cFormRes.
        Static lastRegion As clsConnBuilder.enumRegion = clsConnBuilder.enumRegion.None
        Dim newColCls As clsConn = Nothing

        Dim col As C1.Win.C1TrueDBGrid.C1DisplayColumn
        Dim str As String
        Dim newCls As clsConn
        Dim colsCollection As DataColumnCollection
        'Diagmeldungen aktualisieren
        Try
            ' Refreshes the diagnostic list only before initialisation finishes or when
            ' flagRefreshVisible is set. Errors here are ignored so that they cannot block the
            ' rebind.
            If Not init Or flagRefreshVisible Then fillFlex()
        Catch ex As Exception
        End Try
        Try
            newCls = Nothing

            Try
                ' Runs while aktClsConn still refers to the previous connection, which is
                ' reassigned only further down.
                aktFinalyse()
            Catch ex As Exception
                cLog.msgBoxComm(ex, "Error Finalyse ", True)
            End Try
            Try
                ' A missing key makes Collection.Item throw. The jump then skips all grid and form
                ' work, and the function returns Nothing.
                newCls = colCls.Item(newClsID)
            Catch ex As Exception
                cLog.msgBoxComm(ex, "Error rebind grid : " & newClsID, True)
                GoTo nullFehler2
            End Try
            Try
                cellDataChanged()
            Catch ex As Exception

            End Try
            ' The grid resource handler of the previous connection is closed before the grid is
            ' rebound. A new one is created later only for the regions handled there; other
            ' regions leave cGridRes as Nothing.
            If Not cGridRes Is Nothing Then
                cGridRes.close()
                cGridRes = Nothing
            End If
            aktClsConn = newCls
            ' Clears the old styles so they do not carry over to the new table's columns.
            grid.Styles.Clear()
            grid.RowDivider.Color = System.Drawing.Color.DarkGray
            grid.RowDivider.Style = C1.Win.C1TrueDBGrid.LineStyleEnum.Raised
            grid.Tag = newCls
            grid.DataSource = newCls.DbDataSet.Tables(newCls.DBtable).DefaultView
            grid.DataMember = ""
            ' Sort order: by the first primary key column if one exists, otherwise by the first
            ' column for MDB views, otherwise unsorted. With a compound key, only its first column
            ' is used.
            If newCls.DbDataSet.Tables(newCls.DBtable).PrimaryKey.Count > 0 Then
                newCls.DbDataSet.Tables(newCls.DBtable).DefaultView.Sort = newCls.DbDataSet.Tables(newCls.DBtable).PrimaryKey(0).ColumnName
            Else
                If newCls.viewType = clsConn.enumViewType.MDB Then
                    newCls.DbDataSet.Tables(newCls.DBtable).DefaultView.Sort = newCls.DbDataSet.Tables(newCls.DBtable).Columns(0).ColumnName
                Else
                    newCls.DbDataSet.Tables(newCls.DBtable).DefaultView.Sort = ""
                End If
            End If
            ' Passing False lets the grid build its columns afresh from the new data source. The
            ' caption loop below walks those columns.
            grid.Rebind(False)
            Try
                ' MoveFirst can fail on an empty table; that case is ignored.
                grid.MoveFirst()
            Catch ex As Exception
            End Try
            ' This is set only after the binding has succeeded, so an error before this point
            ' leaves the return value as Nothing.
            newColCls = newCls
            colsCollection = Nothing
            colsCollection = newCls.DbDataSet.Tables(newCls.DBtable).Columns

            str = newCls.region.ToString
            res.resName = "System"
            str = res.resStr(str, clsResourceKeys.menueText.ToString("frmMain", str))
            grid.Caption = ""
            grid.Splits(0).Caption = ""

            ' Example: DBNameWithoutExt "Anlage" with DBtable "Params" gives the caption
            ' "Anlage/Params" (each part localised). When the table equals the database name, the
            ' caption is just "/Params", because it was cleared just above.
            If (newCls.viewType = clsConn.enumViewType.dom) Then
                If newCls.Caption Is Nothing Then
                    str = newCls.Bereich
                    res.resName = "System"
                    str = res.resStr(str, clsResourceKeys.menueText.ToString("frmMain", str))
                Else
                    str = newCls.Caption.ToString
                End If
                grid.Splits(0).Caption = str
            Else
                'db-Name
                If newCls.DBtable <> newCls.DBNameWithoutExt Then
                    str = newCls.DBNameWithoutExt
                    str = getSystemResWithoutPrefix(str)
                    grid.Splits(0).Caption = str
                End If
                'Tablen Name
                str = newCls.DBtable
                str = getSystemResWithoutPrefix(str)
                grid.Splits(0).Caption = grid.Splits(0).Caption & "/" & str
            End If


            ' All three column indexes are reset on every rebind, so indexes from the previous
            ' table never survive the switch.
            newCls.colPrimaryKey = -1 'no key found (yet)
            newCls.colRastend = -1
            newCls.colInput = -1
            For Each col In grid.Splits(0).DisplayColumns
                str = col.DataColumn.DataField
                res.resName = "System"
                ' Takes the localised column text from the System resources. When none is found
                ' (Nothing), it falls back to the DataColumn caption, which ADO.NET sets to the
                ' column name by default.
                col.DataColumn.Caption = res.resStr(str, clsResourceKeys.columnText)
                If col.DataColumn.Caption Is Nothing Then col.DataColumn.Caption = colsCollection(str).Caption
            Next
            'GridsTyp / BackColor einstellen
            Select Case newCls.region
                Case clsConnBuilder.enumRegion.Maschdat
                    grid.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Normal
                    grid.Style.BackColor = System.Drawing.Color.AliceBlue
                    grid.Style.BackColor2 = System.Drawing.Color.White
                Case clsConnBuilder.enumRegion.Maschkonst
                    grid.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Normal
                    grid.Style.BackColor = System.Drawing.Color.Beige
                    grid.Style.BackColor = System.Drawing.Color.BlanchedAlmond
                Case clsConnBuilder.enumRegion.SPSFehler
                    grid.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Normal
                    grid.Style.BackColor = System.Drawing.Color.AntiqueWhite
                    grid.Style.BackColor = System.Drawing.Color.FloralWhite
                Case clsConnBuilder.enumRegion.SPSHand
                    grid.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Normal
                    grid.Style.BackColor = System.Drawing.Color.Snow
                    grid.Style.BackColor = System.Drawing.Color.WhiteSmoke
                Case Else
                    grid.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.Normal
            End Select

        Catch ex As Exception
            ' The connection is fetched again so the message can name its table and file. The code
            ' after this block then still runs with it, even though the binding may be incomplete.
            newCls = colCls.Item(newClsID)
            cLog.msgBoxComm(ex, "Error rebind grid : " & newCls.DBtable & vbNewLine & newCls.FileName, True)
        End Try
        Try
            ' Form resources and menu visibility are rebuilt only when the region differs from the
            ' previous call. Switching between tables of the same region keeps the existing
            ' cFormRes.
            If Not lastRegion = newCls.region Then
                lastRegion = newCls.region
                If Not cFormRes Is Nothing Then
                    cFormRes.close()
                    cFormRes = Nothing
                End If
                ' blockSplit is raised only while clsFormRes is being constructed, and lowered
                ' right after.
                blockSplit = True
                cFormRes = New clsFormRes(Me, newCls.region.ToString, "System", Panel1, Nothing, False, flex, Me.Name, True, 0)
                blockSplit = False
                ' Restores the stored splitter distance only when splitMainDist is not Nothing
                ' (for a numeric field, that means not zero).
                If Not splitMainDist = Nothing Then SplitMain.SplitterDistance = splitMainDist
                'nur sichtbar machen wenn in config vorhanden
                Try
                    ' Menu entries follow the configuration flags. mnuMeldungen shares
                    ' flagMnuSPSError with mnuSPSError.
                    mnuMaschdat.Visible = flagMnuMaschdat
                    mnuMaschkonst.Visible = flagMnuMaschkonst
                    mnuSPSError.Visible = flagMnuSPSError
                    mnuMeldungen.Visible = flagMnuSPSError
                    mnuWatch.Visible = flagMnuWatch
                    mnuSPSHand.Visible = flagMnuSPSHand
                    mnuAchshand.Visible = flagMnuAchsHand
                    mnuNCIKanal.Visible = flagMnuNCIKanal
                    mnuAnlagenstatus.Visible = flagMnuAnlagenstatus
                    mnuTeileverfolgung.Visible = flagMnuTeileverfolgung
                    mnuCNC.Visible = flagMnuCNC
                Catch ex As Exception
                End Try
                aktFrmResName = newCls.region.ToString
            End If
            Try
                ' An empty picture name collapses the picture panel. Otherwise the image is loaded
                ' from the Bilder folder under appPath.
                If newCls.picture = "" Then
                    SplitGridPic.Panel2Collapsed = True
                Else
                    SplitGridPic.Panel2Collapsed = False
                    Try
                        ' The old image is disposed only after the new one is assigned, because
                        ' Image.FromFile keeps its file locked until disposal. If loading fails,
                        ' the previous image stays and the panel stays open.
                        Dim oldImg As System.Drawing.Image = SplitGridPic.Panel2.BackgroundImage
                        SplitGridPic.Panel2.BackgroundImage = System.Drawing.Image.FromFile(appPath & "\Bilder\" & newCls.picture)
                        If Not oldImg Is Nothing Then oldImg.Dispose()
                        SplitGridPic.Panel2.BackgroundImageLayout = ImageLayout.Zoom
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
                SplitGridPic.Panel2Collapsed = True
            End Try

            ' flagRebind brackets the tab rebuild. Because the rebuild's errors are swallowed, it
            ' is always lowered again afterwards.
            flagRebind = True
            Try
                ' All three pages are removed first and then re-added as needed, so the tab order
                ' follows the order of the Add calls. Example: region Maschkonst with both
                ' clsIdMaschdat and clsIdSPSHand set gives Maschdat, Maschkonst, SPSHand. grid1 is
                ' moved onto the selected page.
                TabMain.TabPages.Remove(TabPageMaschdat)
                TabMain.TabPages.Remove(TabPageMaschkonst)
                TabMain.TabPages.Remove(TabPageSPSHand)
                Dim combiGrid As Boolean
                Select Case newCls.region
                    Case clsConnBuilder.enumRegion.Maschdat
                        combiGrid = (newCls.clsIdMaschdat Is Nothing)
                        If TabMain.TabPages.Contains(TabPageMaschdat) = False Then TabMain.TabPages.Add(TabPageMaschdat)
                        TabMain.SelectTab(TabPageMaschdat)
                        TabPageMaschdat.Controls.Add(grid1)
                        ' combiGrid True means the page is hidden. The Maschkonst page is shown
                        ' only if the connection has a clsIdMaschkonst.
                        combiGrid = (newCls.clsIdMaschkonst Is Nothing)
                        If combiGrid Then
                            If TabMain.TabPages.Contains(TabPageMaschkonst) Then TabMain.TabPages.Remove(TabPageMaschkonst)
                        Else
                            If TabMain.TabPages.Contains(TabPageMaschkonst) = False Then TabMain.TabPages.Add(TabPageMaschkonst)
                        End If
                        ' The SPS-Hand page is hidden when clsIdSPSHand is missing, or when
                        ' flagSPSHandOnOff is 0, or when it is 2 and mnuVisibleOnOff is unchecked.
                        ' Example: value 2 with the menu checked shows the page.
                        combiGrid = (newCls.clsIdSPSHand Is Nothing)
                        If Not combiGrid Then
                            If flagSPSHandOnOff = 2 And Not Me.mnuVisibleOnOff.Checked Then combiGrid = True 'Statusleiste soll geöffnet sein
                            If flagSPSHandOnOff = 0 Then combiGrid = True 'gar nicht anzeigen=
                        End If
                        If combiGrid Then
                            If TabMain.TabPages.Contains(TabPageSPSHand) Then TabMain.TabPages.Remove(TabPageSPSHand)
                        Else
                            If TabMain.TabPages.Contains(TabPageSPSHand) = False Then TabMain.TabPages.Add(TabPageSPSHand)
                        End If

                    Case clsConnBuilder.enumRegion.Maschkonst
                        combiGrid = (newCls.clsIdMaschdat Is Nothing)
                        If combiGrid Then
                            If TabMain.TabPages.Contains(TabPageMaschdat) Then TabMain.TabPages.Remove(TabPageMaschdat)
                        Else
                            If TabMain.TabPages.Contains(TabPageMaschdat) = False Then TabMain.TabPages.Add(TabPageMaschdat)
                        End If
                        If TabMain.TabPages.Contains(TabPageMaschkonst) = False Then TabMain.TabPages.Add(TabPageMaschkonst)
                        TabMain.SelectTab(TabPageMaschkonst)
                        TabPageMaschkonst.Controls.Add(grid1)
                        combiGrid = (newCls.clsIdSPSHand Is Nothing)
                        If Not combiGrid Then
                            If flagSPSHandOnOff = 2 And Not Me.mnuVisibleOnOff.Checked Then combiGrid = True 'Statusleiste soll geöffnet sein
                            If flagSPSHandOnOff = 0 Then combiGrid = True 'gar nicht anzeigen=
                        End If
                        If combiGrid Then
                            If TabMain.TabPages.Contains(TabPageSPSHand) Then TabMain.TabPages.Remove(TabPageSPSHand)
                        Else
                            If TabMain.TabPages.Contains(TabPageSPSHand) = False Then TabMain.TabPages.Add(TabPageSPSHand)
                        End If
                    ' In the SPSHand region its own page is always added and selected, regardless
                    ' of flagSPSHandOnOff.
                    Case clsConnBuilder.enumRegion.SPSHand
                        combiGrid = (newCls.clsIdMaschdat Is Nothing)
                        If combiGrid Then
                            If TabMain.TabPages.Contains(TabPageMaschdat) Then TabMain.TabPages.Remove(TabPageMaschdat)
                        Else
                            If TabMain.TabPages.Contains(TabPageMaschdat) = False Then TabMain.TabPages.Add(TabPageMaschdat)
                        End If
                        combiGrid = (newCls.clsIdMaschkonst Is Nothing)
                        If combiGrid Then
                            If TabMain.TabPages.Contains(TabPageMaschkonst) Then TabMain.TabPages.Remove(TabPageMaschkonst)
                        Else
                            If TabMain.TabPages.Contains(TabPageMaschkonst) = False Then TabMain.TabPages.Add(TabPageMaschkonst)
                        End If
                        If TabMain.TabPages.Contains(TabPageSPSHand) = False Then TabMain.TabPages.Add(TabPageSPSHand)
                        TabMain.SelectTab(TabPageSPSHand)
                        TabPageSPSHand.Controls.Add(grid1)
                    ' Any other region is laid out like Maschdat: the grid goes onto the Maschdat
                    ' page.
                    Case Else
                        If TabMain.TabPages.Contains(TabPageMaschdat) = False Then TabMain.TabPages.Add(TabPageMaschdat)
                        TabMain.SelectTab(TabPageMaschdat)
                        TabPageMaschdat.Controls.Add(grid1)
                        combiGrid = (newCls.clsIdMaschkonst Is Nothing)
                        If combiGrid Then
                            If TabMain.TabPages.Contains(TabPageMaschkonst) Then TabMain.TabPages.Remove(TabPageMaschkonst)
                        Else
                            If TabMain.TabPages.Contains(TabPageMaschkonst) = False Then TabMain.TabPages.Add(TabPageMaschkonst)
                        End If

                        combiGrid = (newCls.clsIdSPSHand Is Nothing)
                        If Not combiGrid Then
                            If flagSPSHandOnOff = 2 And Not Me.mnuVisibleOnOff.Checked Then combiGrid = True 'Statusleiste soll geöffnet sein
                            If flagSPSHandOnOff = 0 Then combiGrid = True 'gar nicht anzeigen=
                        End If
                        If combiGrid Then
                            If TabMain.TabPages.Contains(TabPageSPSHand) Then TabMain.TabPages.Remove(TabPageSPSHand)
                        Else
                            If TabMain.TabPages.Contains(TabPageSPSHand) = False Then TabMain.TabPages.Add(TabPageSPSHand)
                        End If

                End Select
            Catch ex As Exception

            End Try
            flagRebind = False
            ' Hides mnuSPSError on every call, after the configuration flags were applied on a
            ' region change.
            mnuSPSError.Visible = False
            ' The F12 end button and the two Maschine user functions are set on every call,
            ' whatever the region.
            cFormRes.setFktButtonText(Keys.F12, 0, "Ende", getImageDef("Ende", ""), "Maschine", "Ende", False)
            cFormRes.addUserFkt("Maschine", "EditOnOff", False, projStyleIcons.StyleIcons.DefIconNames.flCaptionArrow_24_withCaption)
            cFormRes.addUserFkt("Maschine", "DownloadAll", False, projStyleIcons.StyleIcons.DefIconNames.flCaptionArrow_24_withCaption)
            grid.CellTips = C1.Win.C1TrueDBGrid.CellTipEnum.NoCellTips
            flex.ContextMenuStrip = Nothing
            Select Case newCls.region
                Case clsConnBuilder.enumRegion.SPSFehler
                    cGridRes = New clsGridRes(cFormRes, Me, grid, newCls.region.ToString, "System", True, True)
                Case clsConnBuilder.enumRegion.SPSHand
                    Try
                        ' Only the SPSHand region initialises cHand with the new connection. It
                        ' then gets the F5 set-bit button and the toggle/input functions.
                        cHand.init(newCls)
                    Catch ex As Exception
                    End Try
                    cGridRes = New clsGridRes(cFormRes, Me, grid, newCls.region.ToString, "System", False, True)
                    Try
                        cFormRes.setFktButtonText(Keys.F5, 0, "", getImageDef("HFTSETBIT", ""), "SPS-Hand", "setBit", True)
                        cFormRes.addUserFkt("SPS-Hand", "toggleRastend", True, projStyleIcons.StyleIcons.DefIconNames.flCaptionArrow_24_withCaption)
                        cFormRes.addUserFkt("SPS-Hand", "getInput", True, projStyleIcons.StyleIcons.DefIconNames.flCaptionArrow_24_withCaption)
                    Catch ex As Exception
                    End Try
                Case clsConnBuilder.enumRegion.Maschdat, clsConnBuilder.enumRegion.Maschkonst
                    Try
                        If cUser.isAdmin Then
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' The F11 download button is offered only when automatic download is off;
                        ' otherwise it is removed.
                        If Not flagAutodownload Then
                            'Send-Button
                            cFormRes.setFktButtonText(Keys.F11, 0, "Download", getImageDef("Download1", ""), newCls.region.ToString, "download", False)
                        Else
                            cFormRes.delFktButtonText(Keys.F11, 0, "Download", getImageDef("Download1", ""), newCls.region.ToString, "download", False, True)
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' The resource name joins the file name and the grid name with "#".
                        ' Example: "Anlage1" and "Grid" give "Anlage1#Grid". calcValue is set only
                        ' for these two regions.
                        cGridRes = New clsGridRes(cFormRes, Me, grid, newCls.FileNameWithoutExt & "#" & newCls.gridResName, "System", True, True)
                        cGridRes.calcValue = clsGridRes.calcValueType.calcEnglish
                    Catch ex As Exception

                    End Try
            End Select
            Try
                ' On a new start, edit mode comes from flagMaschdatEditOnOff (0 off, any other
                ' value on). Later calls keep the current menu state. Both paths apply it to the
                ' new connection.
                If NewStart Then
                    If flagMaschdatEditOnOff = 0 Then
                        mnuEditOnOff.Checked = False
                    Else
                        mnuEditOnOff.Checked = True
                    End If
                    editOnOff(mnuEditOnOff.Checked, newCls)
                Else
                    editOnOff(mnuEditOnOff.Checked, newCls)
                End If
            Catch ex As Exception

            End Try

            ' aktClsConn was already set earlier, so it points to the new connection even if
            ' getPLCVars throws.
            Try
                'PLC Adr. anpassen
                cConnData.getPLCVars(newCls)
                aktClsConn = newCls
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
        Try
            Show()
        Catch ex As Exception
        End Try
        Try
            ' Only the SPSHand region passes the current grid row to cHand; every other region
            ' passes -1.
            If Not cHand Is Nothing Then
                If aktClsConn.region = clsConnBuilder.enumRegion.SPSHand Then
                    cHand.rowChange(grid.Row)
                Else
                    cHand.rowChange(-1)
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            changeTabSel()
        Catch ex As Exception
        End Try
        Try
            showVisible(False)
        Catch ex As Exception
        End Try
' Jump target for a failed key lookup, which returns Nothing.
nullFehler2:
        Return newColCls

    End Function
    ''' <summary>
    ''' Always includes 0. Bit 1 adds 1, bit 2 adds 2–3, bit 4 adds 4–7 and bit 8 adds 8–15; higher
    ''' bits are ignored. Example: currentMember 5 gives " In (0,1,4,5,6,7)". The leading space lets
    ''' the result follow a column name directly.
    ''' </summary>
    Private Function getInFilterVal() As String
        Dim sIn As String = " In (0"
        Try

            If (cUser.currentMember And 1) = 1 Then
                sIn &= ",1"
            End If
            If (cUser.currentMember And 2) = 2 Then
                sIn &= ",2"
                sIn &= ",3"
            End If
            If (cUser.currentMember And 4) = 4 Then
                sIn &= ",4"
                sIn &= ",5"
                sIn &= ",6"
                sIn &= ",7"
            End If
            If (cUser.currentMember And 8) = 8 Then
                sIn &= ",8"
                sIn &= ",9"
                sIn &= ",10"
                sIn &= ",11"
                sIn &= ",12"
                sIn &= ",13"
                sIn &= ",14"
                sIn &= ",15"
            End If
            sIn &= ")"
        Catch ex As Exception
            ' Any failure falls back to the list that contains only 0.
            sIn = " In (0)"
        End Try
        Return sIn
    End Function
    ''' <summary>
    ''' Returns True only when exactly one row is affected. Table and column are bracket-quoted with
    ''' "]" doubled, so "Par]am" becomes "[Par]]am]". The where text is inserted unchanged. OleDb
    ''' binds the single "?" by position, so the parameter name has no effect.
    ''' </summary>
    Public Function updateAccess(ByVal conn As OleDb.OleDbConnection, ByVal table As String, ByVal where As String, ByVal Column As String, ByVal val As String) As Boolean
        updateAccess = True
        Dim sql As String = ""
        Dim com As OleDb.OleDbCommand
        Dim recEffect As Integer = 0
        Dim flagError As Boolean = False
        Try
            ' A failed open is reported but not fatal; the update block tries to open the
            ' connection again.
            If Not conn.State = ConnectionState.Open Then
                conn.Open()
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, "Error update Table:" & table & "   Column:" & Column & "  Where:" & where, True)
        End Try
        Try
            sql = "Update [" & table.Replace("]", "]]") & "] Set [" & Column.Replace("]", "]]") & "]=? Where " & where
            If Not conn.State = ConnectionState.Open Then
                conn.Open()
            End If
            com = New OleDb.OleDbCommand(sql, conn)
            com.Parameters.AddWithValue("@val", val)
            recEffect = com.ExecuteNonQuery
            updateAccess = True
        Catch ex As Exception
            ' The retry sends the value converted by getTypedValue (number, Boolean or the
            ' original string) in case the column rejected the plain string.
            Try
                sql = "Update [" & table.Replace("]", "]]") & "] Set [" & Column.Replace("]", "]]") & "]=? Where " & where
                If Not conn.State = ConnectionState.Open Then
                    conn.Open()
                End If
                com = New OleDb.OleDbCommand(sql, conn)
                com.Parameters.AddWithValue("@val", getTypedValue(val))
                recEffect = com.ExecuteNonQuery
                updateAccess = True
            Catch ex1 As Exception
                flagError = True
                cLog.msgBoxComm(ex1, "Error update Table:" & table & "   Column:" & Column & "  Where:" & where, True)
            End Try
        End Try
        Try
            ' If both attempts threw, recEffect stays 0 and the function returns False. flagError
            ' then prevents a second message for the same failure.
            If recEffect <> 1 Then
                updateAccess = False
                If Not flagError Then
                    If recEffect = 0 Then
                        cLog.msgBoxComm("Error update Table:" & table & "   Sql: " & sql)
                    Else
                        cLog.msgBoxComm("Error update Table:" & table & " " & recEffect & " Records effected!    Sql: " & sql)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Tries Double first with invariant culture, then Boolean, then keeps the string. Example:
    ''' "1.5" gives 1.5 and "1e3" gives 1000. "True" gives a Boolean. "1,5" fails both parses and
    ''' stays a string, because Float style allows no group separators.
    ''' </summary>
    Private Function getTypedValue(ByVal val As String) As Object
        Dim num As Double
        Dim flag As Boolean
        If Double.TryParse(val, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, num) Then
            Return num
        End If
        If Boolean.TryParse(val, flag) Then
            Return flag
        End If
        Return val
    End Function

End Class
