' Rebuilds the machine tree in the flex grid from the connections in colFlex, and can first
' refresh which areas are hidden by reading visibility variables through cAds. When
' flagRefreshVisible is set, variables read as False mark connection tables and dataset rows as
' invisible. The results go into colInvisibleBereich and colInvisibleVars and are written to the
' two config files under appPath. The grid, fPlcMan and fWatchTree are then reinitialised, the
' grid and the three tool menus are cleared, and each connection's backslash-separated Bereich
' path becomes one grid node per level, with the connection attached to the leaf row. A static
' busy flag blocks re-entry, almost every step swallows its own exceptions so the rest still runs,
' and init is set at the end.
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    Sub fillFlex()
        ' Re-entry guard. A call made while a rebuild is running returns at once. Static locals in
        ' an instance method belong to each form instance.
        Static busy As Boolean = False
        ' Images already loaded are reused across rebuilds, keyed by full file path. Nothing in
        ' this method evicts an entry, so a file replaced on disk keeps its old image while this
        ' form lives.
        Static iconCache As New Dictionary(Of String, Image)
        Dim i As Integer
        Dim areaParts() As String
        Dim areaName As String
        Dim parentPath As String
        Dim j As Integer
        Dim flagOb As Boolean
        ' Keys are the path keys placed during this call only. The collection is local, so every
        ' rebuild starts with none.
        Dim colObj As New Microsoft.VisualBasic.Collection
        Dim bp As String
        Dim bp0 As String
        Dim k As Integer
        Dim l As Integer
        ' Set when a dataset row loses its "64" VisibleRights mark. After the visibility refresh
        ' this triggers a full region rescan.
        Dim flagReRescanAllRegions As Boolean = False


        If busy Then Exit Sub
        busy = True
        Try
            Try
                ' Ensures colFlex exists, so the enumerations below never see Nothing.
                If colFlex Is Nothing Then colFlex = New Dictionary(Of String, clsConn)
            Catch ex As Exception

            End Try
            Try
                ' Runs on every call, before the optional PLC refresh.
                initInvisibleCols()
                ' The PLC visibility refresh runs only when requested. The flag is cleared at the
                ' end of this block, so later calls skip the reads until something sets it again.
                If flagRefreshVisible Then
                    Dim AdsError As Boolean = False
                    Dim flagInvisible As Boolean = False
                    Dim flagvisibleVar As Boolean = False
                    ' Tables hidden because their connection's visibleVar reads False. The second
                    ' loop adds tables beneath them.
                    Dim colInvisibleTabs As New Microsoft.VisualBasic.Collection
                    ' Row-level visibility variables that read False. These are written to
                    ' VisibleVarsConfigFile.
                    Dim colAllTabs As New Microsoft.VisualBasic.Collection
                    Dim c0 As Windows.Forms.Cursor = Cursor.Current
                    Dim pr As New clsProgress(Me)
                    Try
                        Cursor.Current = Cursors.WaitCursor
                    Catch ex As Exception
                    End Try
                    Try
                        Dim adsRunning As Boolean = True
                        Dim conn As clsConn
                        ' Without a running cAds, no PLC reads happen and the stored invisible
                        ' lists and files stay as they were. The only exception is the file
                        ' clearing further down.
                        If Not (cAds.isRunning) Then adsRunning = False
                        For Each conn In colFlex.Values
                            ' Recorded even when cAds is not running. Its value decides whether
                            ' TreeConfigFile is emptied later.
                            If conn.visibleVar <> "" Then flagInvisible = True
                            If adsRunning Then
                                Try
                                    If conn.visibleVar <> "" Then
                                        Dim pb As Boolean = True
                                        Try
                                            ' pb starts True. The code treats a result of 0 as
                                            ' success and then reads pb as the variable's value.
                                            Dim readResult As Long = cAds.ReadFromPLC(conn.visibleVar, pb, False)
                                            pr.text = "Reading Visiblevars!"
                                            If readResult = 0 Then
                                                If pb = False Then
                                                    ' Keyed Collection add. The Contains check prevents
                                                    ' a duplicate-key exception when several connections
                                                    ' share one DBtable.
                                                    If Not colInvisibleTabs.Contains(conn.DBtable) Then
                                                        colInvisibleTabs.Add(conn.DBtable, conn.DBtable)
                                                    End If
                                                End If
                                            Else
                                                ' A failed read sets AdsError, which later stops the
                                                ' invisible lists and files from being replaced with
                                                ' partial results.
                                                Call cBuild.msgBoxComm("AdsError ReadFromPlc:" & conn.visibleVar)
                                                AdsError = True
                                            End If

                                        Catch ex As Exception
                                            Call cBuild.msgBoxComm(ex, "Error ReadFromPlc:" & conn.visibleVar)
                                            AdsError = True
                                        End Try
                                    End If

                                Catch ex As Exception
                                End Try
                                Try
                                    ' Per-row visibility variables are read only for dom
                                    ' connections whose update type is Wert, from the VisibleVar
                                    ' column of their DBtable.
                                    If conn.viewType = clsConn.enumViewType.dom And conn.updateType = clsConn.enumUpdateType.Wert Then
                                        For Each dr As DataRow In conn.DbDataSet.Tables(conn.DBtable).Rows
                                            Try
                                                ' An exception here, such as a missing VisibleVar
                                                ' column, is caught by the outer handler, which ends
                                                ' the row loop for this connection.
                                                Dim m2 As String = dr.Item("VisibleVar").ToString
                                                Try
                                                    If m2 <> "" Then
                                                        flagvisibleVar = True
                                                        ' A variable already found False in this pass is not
                                                        ' read again, and its row is marked directly.
                                                        ' Variables that read True are not recorded, so they
                                                        ' are read again for each row that names them.
                                                        If Not colAllTabs.Contains(m2) Then
                                                            Dim bl As Boolean = True
                                                            Dim readResultTab As Long = cAds.ReadFromPLC(m2, bl, False)
                                                            pr.text = "Reading Visiblevars!"
                                                            If readResultTab = 0 Then
                                                                ' False hides the row: its name is recorded for the
                                                                ' file and VisibleRights is set to "64".
                                                                If bl = False Then
                                                                    If Not colAllTabs.Contains(m2) Then
                                                                        colAllTabs.Add(m2, m2)
                                                                    End If
                                                                    dr.Item("VisibleRights") = "64"
                                                                Else
                                                                    ' Only a "64" set by this mechanism is reset to 0.
                                                                    ' Other VisibleRights values are left alone. A reset
                                                                    ' requests cBuild.rescanAllRegion after the refresh.
                                                                    If dr.Item("VisibleRights").ToString = "64" Then
                                                                        dr.Item("VisibleRights") = 0
                                                                        flagReRescanAllRegions = True
                                                                    End If
                                                                End If
                                                            Else
                                                                ' A nonzero result counts as a read error, the same
                                                                ' as an exception.
                                                                AdsError = True
                                                                Call cBuild.msgBoxComm("AdsError ReadFromPlcTabs:" & conn.visibleVar)
                                                            End If
                                                        Else
                                                            ' Same marking as a fresh False read, without
                                                            ' another PLC call.
                                                            dr.Item("VisibleRights") = "64"
                                                        End If
                                                    End If
                                                Catch ex As Exception
                                                    Call cBuild.msgBoxComm(ex, "ReadFromPlcTabs:" & conn.visibleVar)
                                                    AdsError = True
                                                End Try
                                            Catch ex As Exception
                                                ' Any error outside the inner handler stops
                                                ' processing the remaining rows of this connection's
                                                ' table.
                                                Try
                                                    Exit For
                                                Catch
                                                End Try
                                            End Try

                                        Next
                                    End If
                                Catch ex0 As Exception
                                End Try
                            End If

                        Next
                        ' Children of hidden tables are hidden too. For example, if "A" is
                        ' invisible, a dom connection with DBtable "A\B" is added as well.
                        ' Matching needs the trailing backslash, so "AB" is not affected.
                        If adsRunning Then
                            Try
                                Dim conn2 As clsConn
                                For Each conn2 In colFlex.Values
                                    Try
                                        If conn2.viewType = clsConn.enumViewType.dom Then
                                            For Each invTab In colInvisibleTabs
                                                Dim tabName As String = invTab
                                                ' StartsWith with only a String argument compares
                                                ' case-sensitively, culture-aware.
                                                If conn2.DBtable.StartsWith(tabName & "\") Then
                                                    If Not colInvisibleTabs.Contains(conn2.DBtable) Then
                                                        colInvisibleTabs.Add(conn2.DBtable, conn2.DBtable)
                                                    End If
                                                End If

                                            Next
                                        End If
                                    Catch ex As Exception
                                        AdsError = True
                                        Call cBuild.msgBoxComm(ex, "Error Add Flexentry's")
                                    End Try
                                Next
                            Catch ex As Exception
                                AdsError = True
                                Call cBuild.msgBoxComm(ex, "Error Add Flexentry's")
                            End Try

                            ' The stored lists and both files are replaced only when every read
                            ' and propagation step succeeded. Otherwise the previous values stay
                            ' in force.
                            If AdsError = False Then
                                Try
                                    Dim sb1 As New Text.StringBuilder

                                    ' Rebuilt from scratch, so areas whose variable reads True
                                    ' again drop out. Each entry becomes one line of
                                    ' TreeConfigFile.
                                    colInvisibleBereich = New Microsoft.VisualBasic.Collection
                                    For Each item In colInvisibleTabs
                                        Dim entry As String = item

                                        If Not colInvisibleBereich.Contains(entry) Then
                                            colInvisibleBereich.Add(entry, entry)
                                            sb1.AppendLine(entry)
                                        End If
                                    Next

                                    ' The file holds exactly the entries now in
                                    ' colInvisibleBereich, one per line.
                                    IO.File.WriteAllText(appPath & TreeConfigFile, sb1.ToString)
                                Catch ex As Exception
                                End Try
                                Try
                                    Dim sb2 As New Text.StringBuilder
                                    ' Same rebuild for the row-level variables, written to
                                    ' VisibleVarsConfigFile.
                                    colInvisibleVars = New Microsoft.VisualBasic.Collection
                                    For Each item In colAllTabs
                                        Dim entry As String = item
                                        If Not colInvisibleVars.Contains(entry) Then
                                            colInvisibleVars.Add(entry, entry)
                                            sb2.AppendLine(entry)
                                        End If
                                    Next

                                    IO.File.WriteAllText(appPath & VisibleVarsConfigFile, sb2.ToString)
                                Catch ex As Exception
                                End Try
                            End If

                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' When no connection defines a visibleVar, TreeConfigFile is emptied. This
                        ' happens even when cAds is not running or a read failed. The same applies
                        ' to the row-level file when no VisibleVar was found.
                        If flagInvisible = False Then
                            IO.File.WriteAllText(appPath & TreeConfigFile, "")
                        End If
                        If flagvisibleVar = False Then
                            IO.File.WriteAllText(appPath & VisibleVarsConfigFile, "")

                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' Restores the cursor saved before the reads. The progress window is
                        ' closed right after.
                        Cursor.Current = c0
                    Catch ex As Exception
                    End Try
                    pr.close()
                    pr = Nothing
                    ' Reached only if nothing above escaped its own handlers. An exception thrown
                    ' earlier in this block leaves the flag set, so the next call tries the
                    ' refresh again.
                    flagRefreshVisible = False
                End If
            Catch ex As Exception
            End Try
            ' Runs outside the refresh block, so it still happens if that block failed after a row
            ' was reset.
            If flagReRescanAllRegions = True Then
                Try
                    Call cBuild.rescanAllRegion()
                Catch ex As Exception
                End Try
            End If

            Try
                ' The grid, fPlcMan and fWatchTree are reinitialised before the rows are rebuilt.
                initFlex()
            Catch ex As Exception
            End Try
            Try
                fPlcMan.reInit()
            Catch ex As Exception
            End Try
            Try
                fWatchTree.reInit()
            Catch ex As Exception
            End Try

            Try
                ' The grid is disabled and hidden while rows are rebuilt, then shown again after
                ' the loop.
                flex.Enabled = False
                flex.Visible = False
                If flex.Rows.Count > 0 Then
                    flex.Rows.RemoveRange(0, flex.Rows.Count)
                End If
                ' Leaves one fixed header row. Column 0 shows the name and icon, and column 1
                ' holds the path key used to find rows.
                flex.Rows.Count = 1
                flex.Rows.Fixed = 1
                flex.Cols.Count = 2
                flex.Cols.Fixed = 0


                ' The key column stays hidden. Its text is what the row search compares against.
                flex.Cols(1).Visible = False
                ' i starts at 1, the first data row after the fixed header.
                i = flex.Rows.Count

                ' The tool menus are rebuilt by fillToolMenu only for connections placed in this
                ' pass. Their item counts set the three menu flags at the end.
                mnuMaschdat.DropDownItems.Clear()
                mnuMaschkonst.DropDownItems.Clear()
                mnuSPSHand.DropDownItems.Clear()
                Dim p As clsConn
                For Each p In colFlex.Values
                    Try
                        ' With the visibility toggle off and flagSPSHandOnOff at 2 or more,
                        ' manual-operation connections are skipped unless they also carry Maschdat
                        ' or Maschkonst ids.
                        If p.region = clsConnBuilder.enumRegion.SPSHand Then
                            If mnuVisibleOnOff.Checked = False Then
                                If flagSPSHandOnOff >= 2 Then
                                    If p.clsIdMaschdat Is Nothing And p.clsIdMaschkonst Is Nothing Then
                                        Continue For
                                    End If
                                End If
                            End If
                        End If
                        ' Connections of the SPSFehler and SPSTexte regions never get tree rows.
                        If p.region = clsConnBuilder.enumRegion.SPSFehler Then
                            Continue For
                        End If
                        If p.region = clsConnBuilder.enumRegion.SPSTexte Then
                            Continue For
                        End If
                        Try
                            ' The toggle checked shows everything. Otherwise a connection is
                            ' skipped when cUser denies its visibleRights or its DBtable is listed
                            ' as an invisible area. If these checks throw, the connection is still
                            ' placed.
                            If mnuVisibleOnOff.Checked = False Then
                                If p.visibleRights <> "" Then
                                    If cUser.getVisibleAccess(p.visibleRights) = False Then
                                        Continue For
                                    End If
                                End If
                                If colInvisibleBereich.Contains(p.DBtable) Then
                                    Continue For
                                End If
                            End If
                        Catch ex As Exception
                        End Try


                        ' Each backslash-separated part is one tree level. For example,
                        ' "Line1\Press\Tool" yields three levels.
                        areaParts = p.Bereich.Split("\")
                        k = 0
                        ' k skips the first flagIgnoreBase parts only if more parts remain. With
                        ' flagIgnoreBase = 1, "Plant\A" starts at "A", but a single-part "Plant"
                        ' keeps k = 0.
                        If areaParts.Length > flagIgnoreBase Then
                            k = flagIgnoreBase
                        End If
                        parentPath = ""
                        For j = k To areaParts.GetUpperBound(0)
                            flagOb = True

                            If flagOb Then

                                areaName = areaParts(j)
                                If areaName <> "" Then
                                    bp0 = ""
                                    ' bp0 is the key path from part k to part j, each part
                                    ' prefixed with a backslash. For "A\B\C" with k = 0, j = 1
                                    ' gives "\A\B".
                                    For l = k To j
                                        bp0 = bp0 & "\" & areaParts(l)
                                    Next

                                    ' At the level just above the leaf, the path is remembered as
                                    ' parentPath. For "A\B\C" it becomes "\A\B". For a single-part
                                    ' Bereich it stays "".
                                    If j = areaParts.GetUpperBound(0) - 1 Then
                                        parentPath = bp0
                                    End If

                                    bp = bp0
                                    ' An intermediate level already placed in this rebuild is
                                    ' skipped, so shared parents appear once. The last level
                                    ' always goes on to be placed or merged.
                                    If colObj.Contains(bp0) Then
                                        If j < areaParts.GetUpperBound(0) Then
                                            Continue For
                                        End If
                                    Else
                                        ' For MDB connections a new leaf is keyed with its
                                        ' parent's path. "\A\B\C" is stored as "\A\B", so its key
                                        ' matches the parent row.
                                        If p.viewType = clsConn.enumViewType.MDB Then
                                            If j = areaParts.GetUpperBound(0) Then
                                                bp = parentPath
                                            End If
                                        End If
                                    End If


                                    ' Only the key is used later, through Contains. The stored row
                                    ' index is not read back in this method.
                                    If Not colObj.Contains(bp) Then
                                        colObj.Add(i, bp)
                                    End If
                                    Dim found As Integer = -1
                                    Dim foundP As Integer = -1
                                    If colObj.Contains(bp) Then
                                        ' All data rows are scanned. foundP ends as the last dom
                                        ' row whose key equals bp ignoring case. found ends as the
                                        ' last row whose key is parentPath or lies beneath it,
                                        ' which is where a new leaf is inserted.
                                        For ii = flex.Rows.Fixed To flex.Rows.Count - 1
                                            Dim s As String
                                            Try

                                                s = flex(ii, 1).ToString

                                                If s <> "" Then
                                                    ' Exact key matches are sought only for dom
                                                    ' connections. For other view types foundP stays -1,
                                                    ' and the merge branch below never runs.
                                                    If p.viewType = clsConn.enumViewType.dom Then
                                                        If s.ToUpper = bp.ToUpper Then
                                                            foundP = ii
                                                        End If
                                                    End If
                                                    If parentPath <> "" Then
                                                        If s.Equals(parentPath, StringComparison.OrdinalIgnoreCase) OrElse s.StartsWith(parentPath & "\", StringComparison.OrdinalIgnoreCase) Then
                                                            found = ii
                                                        End If
                                                    End If
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        Next
                                    End If
                                    ' A dom leaf whose key already has a row is merged into that
                                    ' row rather than duplicated.
                                    If foundP >= 0 Then
                                        If j = areaParts.GetUpperBound(0) Then
                                            Dim clsAct As clsConn = Nothing
                                            clsAct = flex.GetUserData(foundP, 0)

                                            ' The row exists but has no connection yet, typically
                                            ' an intermediate node created for another path. It
                                            ' becomes this leaf, and the jump keeps its existing
                                            ' name, because foundP is still set.
                                            If clsAct Is Nothing Then
                                                i = foundP
                                                flex(i, 1) = bp
                                                GoTo label14
                                            Else
                                                ' The row already carries a connection and no parent
                                                ' row was found. A child row is inserted right below
                                                ' it, one level deeper, with key bp0 & "\" &
                                                ' areaName; for example "\A" becomes "\A\A". foundP
                                                ' is reset so that label14 writes the name.
                                                If found < 0 Then
                                                    i = foundP
                                                    i += 1
                                                    flex.Rows.Insert(i)
                                                    flex.Rows(i).IsNode = True
                                                    flex.Rows(i).Node.Level = flex.Rows(foundP).Node.Level + 1
                                                    flex(i, 1) = bp0 & "\" & areaName

                                                    foundP = -1
                                                    GoTo label14
                                                End If
                                            End If
                                        End If

                                    End If
                                    foundP = -1
                                    ' When a parent row exists and is not the last row, the new
                                    ' row goes directly after its last descendant. Otherwise it is
                                    ' appended at the end.
                                    If found >= 0 And found <> flex.Rows.Count - 1 Then
                                        i = found
                                        i += 1

                                        flex.Rows.Insert(i)
                                    Else
                                        i = flex.Rows.Count
                                        flex.Rows.Add()
                                    End If
                                    flex.Rows(i).IsNode = True
                                    ' A Bereich starting with "\" has an empty first part, which
                                    ' is never placed, so levels count from j - 1: "\A\B" puts A
                                    ' at level 0. Otherwise the level is j - k, so with k = 1
                                    ' "Plant\A\B" also puts A at level 0.
                                    If areaParts(0) = "" And k = 0 Then
                                        flex.Rows(i).Node.Level = j - 1
                                    Else
                                        flex.Rows(i).Node.Level = j - k
                                    End If
                                    flex(i, 1) = bp

label14:
                                    ' bp is reused here for the display name derived from the path
                                    ' part.
                                    bp = getSystemResWithoutPrefix(areaName)
                                    ' New rows get the name. A merged row keeps its existing name,
                                    ' and a mismatch is only logged.
                                    If foundP < 0 Then
                                        flex(i, 0) = bp
                                    Else
                                        If flex(i, 0).ToString <> bp Then
                                            Try
                                                cLog.msgBoxComm("Different Area-Names found " & bp & "/" & flex(i, 0).ToString & "  Row:" & i)
                                            Catch ex As Exception
                                            End Try
                                        End If
                                    End If
                                    ' Only the last path part holds the connection, menu entries
                                    ' and icon. Intermediate rows get the Level0 style.
                                    If j = areaParts.GetUpperBound(0) Then
                                        Dim p0 As clsConn
                                        Dim iconMask As Integer
                                        iconMask = 0
                                        p0 = p
                                        ' bp0 is reused for the first raw path part, even when k
                                        ' skipped it. fillToolMenu receives it together with the
                                        ' leaf name.
                                        bp0 = areaParts(0)
                                        ' This user data is what the foundP check reads when a
                                        ' later connection reaches the same key.
                                        flex.SetUserData(i, 0, p0)
                                        flex.Rows(i).Style = flex.Styles("Level1")


                                        If Not p0.clsIdMaschdat Is Nothing Then
                                            fillToolMenu(p0.clsIdMaschdat, bp0, areaName)
                                            ' iconMask is a bit mask: 1 for data, 2 for constants, 4 for
                                            ' manual operation. It selects the default icon, so
                                            ' data plus manual operation gives 5 and
                                            ' "Maschdat5.png".
                                            iconMask = iconMask Or 1
                                        End If
                                        If Not p0.clsIdMaschkonst Is Nothing Then
                                            fillToolMenu(p0.clsIdMaschkonst, bp0, areaName)
                                            iconMask = iconMask Or 2
                                        End If

                                        ' Manual-operation entries are added, and bit 4 is set,
                                        ' only when flagSPSHandOnOff = 1 or the visibility toggle
                                        ' is checked.
                                        If Not p0.clsIdSPSHand Is Nothing Then
                                            If flagSPSHandOnOff = 1 Or mnuVisibleOnOff.Checked = True Then

                                                fillToolMenu(p0.clsIdSPSHand, bp0, areaName)
                                                iconMask = iconMask Or 4
                                            End If

                                        End If
                                        Try

                                            ' A connection-specific icon file under appPath\Bilder
                                            ' takes precedence over the default icon chosen by
                                            ' iconMask.
                                            If p0.icon <> "" Then
                                                Try
                                                    If IO.File.Exists(appPath & "\Bilder\" & p0.icon) Then
                                                        Dim iconPath As String = appPath & "\Bilder\" & p0.icon
                                                        ' The image is copied into a new Bitmap and the file
                                                        ' image is disposed, so only the in-memory copy
                                                        ' stays in the cache.
                                                        If Not iconCache.ContainsKey(iconPath) Then
                                                            Using fileImg As Image = Image.FromFile(iconPath)
                                                                iconCache(iconPath) = New Bitmap(fileImg)
                                                            End Using
                                                        End If
                                                        flex.SetCellImage(i, 0, iconCache(iconPath))
                                                    Else
                                                        ' An icon named in the connection but missing on
                                                        ' disk falls back to the default icon built from iconMask.
                                                        GoTo labelSetArea
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            Else
labelSetArea:
                                                Try
                                                    ' The image list follows treeFontSize: 12 or more
                                                    ' uses imgMaschdat, 10–11 the 24 list, 8–9 the 20
                                                    ' list, 6–7 the 16 list. Below 6 no icon is set.
                                                    If treeFontSize >= 12 Then
                                                        flex.SetCellImage(i, 0, fRefresh.imgMaschdat.Images("Maschdat" & iconMask & ".png"))
                                                    Else
                                                        If treeFontSize >= 10 Then
                                                            flex.SetCellImage(i, 0, fRefresh.imgMaschdat24.Images("Maschdat" & iconMask & ".png"))
                                                        Else
                                                            If treeFontSize >= 8 Then
                                                                flex.SetCellImage(i, 0, fRefresh.imgMaschdat20.Images("Maschdat" & iconMask & ".png"))
                                                            Else
                                                                If treeFontSize >= 6 Then
                                                                    flex.SetCellImage(i, 0, fRefresh.imgMaschdat16.Images("Maschdat" & iconMask & ".png"))
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Catch ex As Exception
                                                End Try


                                            End If

                                        Catch ex As Exception

                                        End Try
                                    Else
                                        ' Rows for levels above the leaf get the Level0 style.
                                        flex.Rows(i).Style = flex.Styles("Level0")
                                    End If


                                End If
                            End If
                        Next
                    Catch ex As Exception
                        ' A failure on one connection is logged and the loop continues with the
                        ' next.
                        Call cLog.msgBoxComm(ex, "Error Fill Machine-Tree", True)
                    End Try
                Next
            Catch ex As Exception
                Call cLog.msgBoxComm(ex, "Error Fill Machine-Tree", True)
            End Try
            Try

                ' The grid is shown again even if the fill loop failed part way.
                flex.Enabled = True
                flex.Visible = True

                flex.ScrollBars = ScrollBars.Both
                flex.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.AlwaysVisible
                flex.ExtendLastCol = True
            Catch ex As Exception

            End Try

            Try
                ' These flags record whether each tool menu received any entries in this rebuild.
                flagMnuMaschdat = mnuMaschdat.DropDownItems.Count > 0
                flagMnuMaschkonst = mnuMaschkonst.DropDownItems.Count > 0
                flagMnuSPSHand = mnuSPSHand.DropDownItems.Count > 0
            Catch ex As Exception
            End Try
            Try
                ' Shows the tree at outline level 0 after all rows are placed.
                flex.Tree.Show(0)
            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try
        ' Always reached, because the outer Try catches everything, so a failed rebuild never
        ' leaves the guard set.
        busy = False

        ' Set after every completed call, whether or not individual steps failed.
        init = True

    End Sub


End Class
