' Binds the main form's data grid to the selected connection entry and controls which parts of the
' UI are shown. The index-based rebind picks a Maschdat, Maschkonst or SPSHand entry from colData
' and passes its id to the string rebind, which calls rebindGrid and sets grid visibility from
' user rights. If no such entry exists, it clears the form and resets the menus. aktFinalyse
' closes an edit session: it signals the PLC, optionally writes the grid data back, and releases
' cGridRes. hideDataEntrys sets each column's locked, focus and visible state by field name and
' user rights, using testDrop to mark drop-down columns for owner drawing.
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Has no Return statement, so callers always get 0. getFirstRegion only decides whether
    ''' anything is selected; the entry actually shown comes from colData, by indexColData or by a
    ''' scan.
    ''' </summary>
    Public Overridable Function rebind(ByVal indexColData As Integer) As Integer
        'Werte in grid1 eintragen
        Try
            Dim c As clsConn
            c = getFirstRegion()
            If c Is Nothing Then
' Reached directly when getFirstRegion returns Nothing, and by GoTo when colData holds no
' Maschdat, Maschkonst or SPSHand entry.
keineAuswahl:
                'keine Auswahl, grid1 leeren und sperren
                If Not (cFormRes Is Nothing) Then
                    ' The old form resource is closed before a new default one is created for
                    ' Panel1, so two never exist at once.
                    cFormRes.close()
                    cFormRes = Nothing
                End If
                initFlex()

                ' blockSplit stays True only while clsFormRes is being built, which keeps splitter
                ' handlers from reacting to the layout change.
                blockSplit = True
                cFormRes = New clsFormRes(Me, "Default", "System", Panel1, Nothing, False, Nothing, "frmMain", False, 0)
                blockSplit = False

                ' Restores the stored splitter position if one was saved.
                If splitMainDist <> Nothing Then SplitMain.SplitterDistance = splitMainDist
                mnuMaschdat.Visible = False
                mnuMaschkonst.Visible = False
                mnuSPSError.Visible = False
                mnuWatch.Visible = False
                mnuSPSHand.Visible = False
                ' These five menus follow their stored flags, while the five above are always
                ' hidden when nothing is selected.
                mnuAchshand.Visible = flagMnuAchsHand
                mnuNCIKanal.Visible = flagMnuNCIKanal
                mnuAnlagenstatus.Visible = flagMnuAnlagenstatus
                mnuTeileverfolgung.Visible = flagMnuTeileverfolgung
                mnuCNC.Visible = flagMnuCNC
                aktFrmResName = "frmMain"

                grid1.Visible = False
            Else
                'auswahl des ersten Eintrags, das heisst einzelne Anzeige
                c = colData.Item(indexColData)
                ' An entry whose region is already Maschdat, Maschkonst or SPSHand is used as is.
                ' Any other region makes the code search colData for the first entry with one of
                ' those regions.
                Select Case c.region
                    Case clsConnBuilder.enumRegion.Maschdat, clsConnBuilder.enumRegion.Maschkonst, clsConnBuilder.enumRegion.SPSHand
                        'bei Maschdat
                    Case Else
                        Try
                            ' The loop reuses c, so when GoTo sprung runs, c holds the first
                            ' matching entry in colData order. For example, with regions Watch,
                            ' Maschkonst, Maschdat, the Maschkonst entry is chosen.
                            For Each c In colData
                                Select Case c.region
                                    Case clsConnBuilder.enumRegion.Maschdat, clsConnBuilder.enumRegion.Maschkonst, clsConnBuilder.enumRegion.SPSHand
                                        GoTo sprung
                                End Select
                            Next
                            'wenn bis hier, dann ist keine Maschdat- oder MaschKonst-Tabelle aktiv
                            GoTo keineAuswahl
                        Catch ex As Exception
                            cLog.msgBoxComm(ex, "Error rebind(" & indexColData & ")", True)
                        End Try
                End Select
sprung:
                ' Binds the grid through the string overload using the chosen entry's id. The
                ' visibility checks that follow only ever show the grid; they never hide it.
                rebind(c.id)
                If c IsNot Nothing Then
                    ' When mnuVisibleOnOff is checked, the grid's visibility is left unchanged.
                    If Not mnuVisibleOnOff.Checked Then
                        If c.visibleRights <> "" Then
                            If cUser.getVisibleAccess(c.visibleRights) Then
                                grid1.Visible = True
                            End If
                        Else
                            grid1.Visible = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
    End Function
    ''' <summary>
    ''' Always returns 1. Errors are shown through cLog and not passed on to the caller.
    ''' </summary>
    Public Overridable Function rebind(ByVal clsID As String) As Integer
        'Datengrid für Logdateien einstellen
        Dim intRet As Int32 = 1
        Try
            ' rebindGrid receives the current connection and returns the new one, which replaces
            ' aktClsConn before the rights check.
            aktClsConn = rebindGrid(colData, clsID, aktClsConn, grid1)

            Dim c As clsConn
            c = aktClsConn
            If c IsNot Nothing Then
                If Not mnuVisibleOnOff.Checked Then
                    ' An empty visibleRights means there is no restriction. Otherwise, cUser
                    ' decides whether the grid is shown or hidden.
                    If c.visibleRights <> "" Then
                        If cUser.getVisibleAccess(c.visibleRights) Then
                            grid1.Visible = True
                        Else
                            grid1.Visible = False
                        End If
                    Else
                        grid1.Visible = True
                    End If
                End If
            End If

            grid1.Refresh()
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try

        Return intRet
    End Function

    ''' <summary>
    ''' Called when leaving an edit. It always resets gridEditRow to -1, except for a Watch
    ''' connection, which returns before that reset.
    ''' </summary>
    Public Function aktFinalyse() As Integer
        Dim c As clsConn
        Try
            ' delWindowsId is cleared after writing False to the PLC, so the write happens only
            ' once per set id, and the splitter is restored. Errors here are ignored.
            If delWindowsId <> "" Then
                cAds.WriteToPLC(delWindowsId, False, False)
                delWindowsId = ""
                SplitMain.SplitterDistance = splitMainDist
            End If
        Catch ex As Exception
        End Try
        Try
            c = aktClsConn
            If c IsNot Nothing Then
                If c.region = clsConnBuilder.enumRegion.Watch Then Exit Function
                Try
                    ' With flagAutodownload set, pending grid edits are committed with Update and
                    ' UpdateData before the data row is written through writeMaschdat.
                    If flagAutodownload Then
                        grid1.Update()
                        grid1.UpdateData()
                        cWriteMaschdat.writeMaschdat(cConnData.getConnDataRow(c))
                    End If
                Catch ex As Exception
                    cLog.msgBoxComm(ex, True)
                End Try
                Try
                    ' Errors from cellDataChanged are ignored so that cGridRes is still closed
                    ' afterwards.
                    cellDataChanged()
                Catch ex As Exception
                End Try
                If cGridRes IsNot Nothing Then
                    cGridRes.close()
                    cGridRes = Nothing
                End If
            End If
        Catch ex As Exception
            cLog.msgBoxComm(ex, True)
        End Try
        gridEditRow = -1
    End Function

    ''' <summary>
    ''' Marks a display column for owner drawing when the current row has a non-null drop-down entry
    ''' for it. Only Maschdat and Maschkonst connections whose table has a DropDown column qualify.
    ''' </summary>
    Private Sub testDrop(ByVal c As C1.Win.C1TrueDBGrid.C1DisplayColumn)
        Try
            If aktClsConn Is Nothing Then Exit Sub
            Select Case aktClsConn.region
                Case clsConnBuilder.enumRegion.Maschdat, clsConnBuilder.enumRegion.Maschkonst
                    'weiter gehts
                Case Else
                    Exit Sub
            End Select
        Catch
        End Try
        Try
            ' If this check throws, the error is ignored and the code goes on to read the DropDown
            ' value.
            If Not aktClsConn.DbDataSet.Tables(aktClsConn.DBtable).Columns.Contains("DropDown") Then Exit Sub
        Catch
        End Try
        Try
            Dim o As Object = Nothing
            Select Case aktClsConn.updateType
                Case clsConn.enumUpdateType.Value
                    o = grid1.Columns("DropDown").Value
                Case clsConn.enumUpdateType.Wert
                    o = grid1.Columns("DropDown").Value
                ' For the Table update type, the DropDown cell holds a Collection keyed by field
                ' name, and the entry for this column's DataField is used. A missing key or a cell
                ' that is not a Collection leaves o as Nothing.
                Case clsConn.enumUpdateType.Table  ' Wert oder Value hängt ab von Feld Tabelle
                    Try
                        Dim col As Microsoft.VisualBasic.Collection = DirectCast(grid1.Columns("DropDown").Value, Collection)
                        If col.Contains(c.DataColumn.DataField) Then
                            o = col.Item(c.DataColumn.DataField)
                        End If
                    Catch ex As Exception
                        o = Nothing
                    End Try
            End Select
            Try
                If Not o Is Nothing Then
                    If Not IsDBNull(o) Then
                        ' OwnerDraw is only ever switched on here, never off.
                        c.OwnerDraw = True
                    End If
                End If
            Catch
            End Try
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' onOff allows editing of the value columns and of the remaining visible columns. It only
    ''' takes effect when the user has the rights given by lockedRights.
    ''' </summary>
    Private Sub hideDataEntrys(ByVal cls As clsConn, ByVal onOff As Boolean)
        Try
            Dim clm As C1.Win.C1TrueDBGrid.C1DisplayColumn
            Dim f As String  'Feldname
            Dim i As Integer
            Dim indexIndex As Integer
            Dim userRight As Boolean

            i = 0
            indexIndex = -1
            userRight = True
            ' An empty lockedRights means every user counts as having edit rights.
            If cls.lockedRights <> "" Then
                userRight = cUser.getEnabledAccess(cls.lockedRights)
            End If

            For Each clm In grid1.Splits(0).DisplayColumns
                f = clm.DataColumn.DataField
                f = f.ToUpper

                ' This is the default for every column. Most of the cases below then override it.
                clm.Locked = Not userRight

                ' Field names are compared in upper case, so "Wert" and "WERT" are handled the
                ' same way.
                Select Case f
                    Case "IDENT"
                        clm.Locked = True
                        clm.AllowFocus = True
                    Case "ID"
                        clm.Locked = True
                        clm.AllowFocus = True
                    Case "BEZEICHNUNG"
                        clm.Locked = True
                        clm.AllowFocus = False
                    Case "ERKLÄRUNG"
                        clm.Locked = True
                        clm.AllowFocus = False
                        clm.Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Near
                    Case "DIM"
                        clm.Locked = True
                        clm.AllowFocus = False

                    Case "MIN"
                        clm.Locked = True
                        clm.AllowFocus = False
                    Case "MAX"
                        clm.Locked = True
                        clm.AllowFocus = False

                    Case "DROPDOWN"
                        clm.Visible = False
                        clm.AllowFocus = False
                    Case "NODE"
                        clm.Visible = False
                        clm.AllowFocus = False
                    Case "DATATYPE"
                        clm.Visible = False
                        clm.AllowFocus = False
                    Case "VARTYPE"
                        clm.Visible = False
                        clm.AllowFocus = False
                    Case "AREA"
                        clm.Visible = False
                        clm.AllowFocus = False
                    Case "VARLENGTH"
                        clm.Visible = False
                        clm.AllowFocus = False
                    Case "LOCKEDRIGHTS"
                        clm.Visible = False
                        clm.AllowFocus = False
                    Case "VISIBLERIGHTS"
                        clm.Visible = False
                        clm.AllowFocus = False
                    Case "VISIBLEVAR"
                        clm.Visible = False
                        clm.AllowFocus = False
                    Case "CLS"
                        clm.Visible = False
                        clm.AllowFocus = False

                    ' Wert and Value are editable only when the user has rights and onOff is True.
                    ' They always remain focusable.
                    Case "WERT"
                        If userRight Then
                            clm.Locked = Not onOff
                        Else
                            clm.Locked = True
                        End If
                        clm.AllowFocus = True
                        testDrop(clm)
                    Case "VALUE"
                        If userRight Then
                            clm.Locked = Not onOff
                        Else
                            clm.Locked = True
                        End If
                        clm.AllowFocus = True
                        testDrop(clm)

                    ' The index column is shown, read-only, only for the xml view type. Its
                    ' position is stored so it can be moved later.
                    Case "INDEX"
                        'Adressliste
                        If cls.viewType = clsConn.enumViewType.xml Then
                            clm.Locked = True
                            clm.Visible = True
                            clm.AllowFocus = False
                            indexIndex = i
                        Else
                            clm.Visible = False
                        End If
                    Case Else
                        ' Hidden columns are skipped, so their Locked state stays as set by the
                        ' default line above.
                        If clm.Visible Then  '2014-04-03
                            If userRight Then
                                If onOff Then
                                    ' A visible column is editable only if the user has rights,
                                    ' onOff is True and cGridRes reports no lock for the field.
                                    ' This step calls into cGridRes.
                                    If Not cGridRes.getLockedUserRights(clm.DataColumn.DataField, True) Then
                                        clm.Locked = Not onOff
                                    Else
                                        clm.Locked = True
                                    End If
                                Else
                                    clm.Locked = True
                                End If
                            Else
                                clm.Locked = True
                            End If
                            testDrop(clm)
                        End If
                End Select
                ' Any field containing "_ID" is hidden after its case has run, so this also
                ' applies to fields that a case made visible.
                If f.Contains("_ID") Then
                    clm.Visible = False
                End If
                i += 1
            Next

            Try
                ' indexIndex is -1 when no index column is shown and 0 when it is already first,
                ' so only a later position moves it. For example, at position 3 the column is
                ' removed at 3 and reinserted at 0.
                If indexIndex > 0 Then
                    'indexfeld ganz nach vorne
                    If grid1.Columns.IndexOf("index") <> 0 Then
                        clm = grid1.Splits(0).DisplayColumns.Item("index")
                        grid1.Splits(0).DisplayColumns.RemoveAt(indexIndex)
                        clm.Visible = True
                        grid1.Splits(0).DisplayColumns.Insert(0, clm)
                    End If
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

End Class
