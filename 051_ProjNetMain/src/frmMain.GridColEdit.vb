' Reacts to PLC show-window requests and handles cell editing in the main grid. A PLC trigger
' opens a bound view by window ID and/or runs a named window function, then clears the request
' variables on the PLC. For grid1, BeforeColEdit records the edited row and builds an optional
' drop-down list. AfterColUpdate and AfterColEdit read that stored row to clamp the "Wert" cell to
' its row's Min/Max, and AfterColEdit then passes the change to updateGrids. FetchCellStyle and
' FetchCellTips lock "Wert" cells by access rights, style manual-mode columns and show localised
' explanations as tool tips.
Imports System.Web
Imports ADODB
Imports C1.Win.C1TrueDBGrid

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles a PLC notification where UserUpdateHandle names the variable and data is its new
    ''' value; only a Boolean True for "ShowWindow" does anything. The return value is set only
    ''' once, to 0, so callers always get 0. Any error, including a non-Boolean or Nothing data, is
    ''' caught and ignored.
    ''' </summary>
    Private Function adsUpdateShowWindowId(ByVal UserUpdateHandle As Object, ByVal data As Object) As Integer
        adsUpdateShowWindowId = 0
        Try
            If data.GetType().Name = "Boolean" Then
                If CBool(data) = True Then
                    Dim wId As String = CStr(UserUpdateHandle)
                    Select Case wId
                        Case "ShowWindow"
                            Try
                                Dim winID As String = ""
                                Dim winFunc As String = ""
                                ' Both request fields are read before anything runs, because the
                                ' window ID branch below clears them on the PLC while the local
                                ' winFunc keeps its value.
                                cAds.ReadFromPLC(".ShowWindow.ID", winID, False)
                                cAds.ReadFromPLC(".ShowWindow.Func", winFunc, False)
                                ' An empty ID skips this part, so a request may carry only a
                                ' function name.
                                If winID <> "" Then
                                    ' colWindowID maps window IDs to clsConn objects, and the
                                    ' object's id selects what fMain.rebind shows.
                                    If colWindowID.Contains(winID) Then
                                        Dim conn As clsConn = CType(colWindowID.Item(winID), ProjNetMain.clsConn)
                                        hideSplitter = True
                                        fMain.rebind(conn.id)
                                        delWindowsId = ".ShowWindow.visible"
                                        ' The handshake clears "show", sets "visible" and blanks
                                        ' ID and Func so the PLC sees the request as done;
                                        ' delWindowsId remembers which flag was set.
                                        cAds.WriteToPLC(".ShowWindow.show", False, False)
                                        cAds.WriteToPLC(".ShowWindow.visible", True, False)
                                        cAds.WriteToPLC(".ShowWindow.ID", "", False)
                                        cAds.WriteToPLC(".ShowWindow.Func", "", False)
                                    Else
                                        cAds.WriteToPLC(".ShowWindow.show", False, False)
                                        cAds.WriteToPLC(".ShowWindow.ID", "", False)
                                        cAds.WriteToPLC(".ShowWindow.Func", "", False)
                                        ' An unknown ID also clears winFunc, so no function runs
                                        ' for that request.
                                        winFunc = ""
                                        cLog.msgBoxComm("Error Show WindowID <" & winID & "> not found !")
                                    End If
                                End If
                                ' winID is reused to hold the function name. Example: ID "A" found
                                ' with Func "ShowHand" rebinds to A's view and then runs
                                ' cBuild.showHand().
                                winID = winFunc
                                If winID <> "" Then

                                    ' Function names are matched case-insensitively by
                                    ' upper-casing them. Each known name opens one cBuild view and
                                    ' repeats the same show/visible handshake.
                                    Select Case winID.ToUpper
                                        Case "SHOWMASCHDAT"
                                            cBuild.show()
                                            cAds.WriteToPLC(".ShowWindow.show", False, False)
                                            cAds.WriteToPLC(".ShowWindow.visible", True, False)
                                            delWindowsId = ".ShowWindow.visible"
                                        Case "SHOWACHSHAND"
                                            cBuild.showAchshand()
                                            cAds.WriteToPLC(".ShowWindow.show", False, False)
                                            cAds.WriteToPLC(".ShowWindow.visible", True, False)
                                            delWindowsId = ".ShowWindow.visible"
                                        Case "SHOWNCIKANAL"
                                            cBuild.showNCIKanal()
                                            cAds.WriteToPLC(".ShowWindow.show", False, False)
                                            cAds.WriteToPLC(".ShowWindow.visible", True, False)
                                            delWindowsId = ".ShowWindow.visible"
                                        Case "SHOWANLAGENSTATUS"
                                            cBuild.showAnlagenstatus()
                                            cAds.WriteToPLC(".ShowWindow.show", False, False)
                                            cAds.WriteToPLC(".ShowWindow.visible", True, False)
                                            delWindowsId = ".ShowWindow.visible"
                                        Case "SHOWHANDTREE"
                                            cBuild.showHandTree()
                                            cAds.WriteToPLC(".ShowWindow.show", False, False)
                                            cAds.WriteToPLC(".ShowWindow.visible", True, False)
                                            delWindowsId = ".ShowWindow.visible"
                                        Case "SHOWHAND"
                                            cBuild.showHand()
                                            cAds.WriteToPLC(".ShowWindow.show", False, False)
                                            cAds.WriteToPLC(".ShowWindow.visible", True, False)
                                            delWindowsId = ".ShowWindow.visible"
                                        Case "SHOWLOGDATEI"
                                            cBuild.showLogdatei()
                                            cAds.WriteToPLC(".ShowWindow.show", False, False)
                                            cAds.WriteToPLC(".ShowWindow.visible", True, False)
                                            delWindowsId = ".ShowWindow.visible"
                                        Case "SHOWLOGIN"
                                            cBuild.showLogin()
                                            cAds.WriteToPLC(".ShowWindow.show", False, False)
                                            cAds.WriteToPLC(".ShowWindow.visible", True, False)
                                            delWindowsId = ".ShowWindow.visible"
                                        Case "SHOWPLCERRLIST"
                                            cBuild.showPlcErrList()
                                            cAds.WriteToPLC(".ShowWindow.show", False, False)
                                            cAds.WriteToPLC(".ShowWindow.visible", True, False)
                                            delWindowsId = ".ShowWindow.visible"

                                        ' The four part-tracking entries differ only in the buffer
                                        ' number 1 to 4 passed to showTeileverfolgung.
                                        Case "SHOWTEILEVERFOLGUNGBUF1"
                                            cBuild.showTeileverfolgung(1)
                                            cAds.WriteToPLC(".ShowWindow.show", False, False)
                                            cAds.WriteToPLC(".ShowWindow.visible", True, False)
                                            delWindowsId = ".ShowWindow.visible"

                                        Case "SHOWTEILEVERFOLGUNGBUF2"
                                            cBuild.showTeileverfolgung(2)
                                            cAds.WriteToPLC(".ShowWindow.show", False, False)
                                            cAds.WriteToPLC(".ShowWindow.visible", True, False)
                                            delWindowsId = ".ShowWindow.visible"

                                        Case "SHOWTEILEVERFOLGUNGBUF3"
                                            cBuild.showTeileverfolgung(3)
                                            cAds.WriteToPLC(".ShowWindow.show", False, False)
                                            cAds.WriteToPLC(".ShowWindow.visible", True, False)
                                            delWindowsId = ".ShowWindow.visible"
                                        Case "SHOWTEILEVERFOLGUNGBUF4"
                                            cBuild.showTeileverfolgung(4)
                                            cAds.WriteToPLC(".ShowWindow.show", False, False)
                                            cAds.WriteToPLC(".ShowWindow.visible", True, False)
                                            delWindowsId = ".ShowWindow.visible"
                                        Case "SHOWWATCHLIST"
                                            cBuild.showWatchList("")
                                            cAds.WriteToPLC(".ShowWindow.show", False, False)
                                            cAds.WriteToPLC(".ShowWindow.visible", True, False)
                                            delWindowsId = ".ShowWindow.visible"
                                        Case Else
                                            ' Names not in the list are passed whole to
                                            ' cBuild.handleFkt when they contain "~". Otherwise
                                            ' only "show" is cleared, "visible" is not set, and
                                            ' the name is reported.
                                            If winID.Contains("~") Then
                                                cBuild.handleFkt(winID)
                                                cAds.WriteToPLC(".ShowWindow.show", False, False)
                                                cAds.WriteToPLC(".ShowWindow.visible", True, False)
                                                delWindowsId = ".ShowWindow.visible"
                                            Else
                                                cAds.WriteToPLC(".ShowWindow.show", False, False)
                                                cLog.msgBoxComm("WindowFunc not found!  " & winID)
                                            End If
                                    End Select
                                End If
                            Catch ex As Exception
                                ' Errors from PLC access or from the show calls are reported with
                                ' this prefix and do not reach the outer handler.
                                cLog.msgBoxComm(ex, "Error Show WindowID:", True)
                            End Try

                    End Select
                End If
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Clamps a "Wert" edit into its row's Min/Max range as soon as the column is updated. It uses
    ''' the row stored by grid1_BeforeColEdit, not grid1.Row.
    ''' </summary>
    Private Sub grid1_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid1.AfterColUpdate
        Dim zeile = gridEditRow

        Try
            If e.Column.DataColumn.DataField = "Wert" Then
                Dim min As Double = 0.0
                Dim max As Double = 0.0
                Try
                    ' A blank Min skips the lower bound. A non-numeric Min or Wert makes CDbl
                    ' throw, and the catch skips only this check.
                    Dim tmp As String = grid1(zeile, "Min").ToString
                    If tmp <> "" Then
                        min = CDbl(tmp)
                        ' Example: Min "10" and Wert "4" sets Wert to 10 and shows the localised
                        ' "< Min Value " text followed by the row's Bezeichnung.
                        If CDbl(grid1(zeile, "Wert").ToString) < min Then
                            grid1(zeile, "Wert") = min
                            res.resName = "System"
                            Dim msg As String = res.resStr("< Min Value ")
                            cLog.msgBoxComm(msg & grid1(zeile, "Bezeichnung").ToString)
                        End If
                    End If
                Catch ex As Exception

                End Try
                ' The upper bound is checked after the lower one. If Min is above Max, a low value
                ' is raised to Min and then lowered to Max, so Max wins.
                Try
                    Dim tmp As String = grid1(zeile, "Max").ToString
                    If tmp <> "" Then
                        max = CDbl(tmp)
                        ' Example: Max "100" and Wert "150" sets Wert to 100 and reports it.
                        If CDbl(grid1(zeile, "Wert").ToString) > max Then
                            grid1(zeile, "Wert") = max
                            res.resName = "System"
                            Dim msg As String = res.resStr("> Max Value ")
                            cLog.msgBoxComm(msg & grid1(zeile, "Bezeichnung").ToString)
                        End If
                    End If
                Catch ex As Exception
                    max = 0.0
                End Try
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs before a cell enters edit mode. It stores the current row for the after-edit handlers
    ''' and decides whether the cell gets the shared gridDrop list.
    ''' </summary>
    Private Sub grid1_BeforeColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColEditEventArgs) Handles grid1.BeforeColEdit
        Try
            ' gridEditRow is shared with AfterColUpdate and AfterColEdit, which clamp and update
            ' this row after editing.
            gridEditRow = grid1.Row
        Catch ex As Exception
        End Try
        Try
            ' When the bound table has no "DropDown" column, no cell can have a list, so the
            ' button and auto drop-down are turned off and the method ends.
            If aktClsConn.DbDataSet.Tables(aktClsConn.DBtable).Columns.Contains("DropDown") = False Then
                grid1.Splits(0).DisplayColumns(e.ColIndex).Button = False         'Button wird anzeigt, wenn ausgeführt
                grid1.Splits(0).DisplayColumns(e.ColIndex).AutoDropDown = False   'Button wird anzeigt, wenn aktiv
                Return
            End If
        Catch ex As Exception
        End Try
        Try
            Dim dROP As Object = Nothing
            ' For Value and Wert updates the row's DropDown cell holds the list for the row
            ' itself. For Table updates it holds a Collection keyed by column DataField, so each
            ' column can have its own list.
            Select Case aktClsConn.updateType
                Case clsConn.enumUpdateType.Value
                    dROP = grid1.Columns("DropDown").Value
                Case clsConn.enumUpdateType.Wert
                    dROP = grid1.Columns("DropDown").Value
                Case clsConn.enumUpdateType.Table
                    Try
                        Dim dropCol As Collection = CType(grid1.Columns("DropDown").Value, Collection)
                        If dropCol.Contains(grid1.Columns(e.ColIndex).DataField) Then
                            dROP = dropCol(grid1.Columns(e.ColIndex).DataField)
                        End If
                    Catch ex As Exception
                        ' A missing Collection or a DropDown value of another type leaves dROP as
                        ' Nothing.
                        dROP = Nothing
                    End Try
            End Select

            Try
                ' When dROP is Nothing, none of the branches below run, so the column keeps its
                ' current button and drop-down settings.
                If Not dROP Is Nothing Then
                    If IsDBNull(dROP) = False Then
                        ' The value must be a Dictionary(Of String, String) of stored key and
                        ' display text. If the cast fails, the outer catch turns the drop-down
                        ' off.
                        Dim dd As Dictionary(Of String, String) = CType(dROP, Dictionary(Of String, String))
                        Dim list As New List(Of KeyValuePair(Of String, String))
                        Try
                            grid1.Columns(e.ColIndex).DropDown = gridDrop
                            grid1.Splits(0).DisplayColumns(e.ColIndex).AutoDropDown = True
                            gridDrop.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Office2010Blue
                        Catch ex As Exception
                        End Try

                        Try
                            If dd.Count > 0 Then
                                ' Each display text is looked up as cell text in the "System"
                                ' resources. An empty result falls back to the raw text, so
                                ' missing translations still show something.
                                For Each k As KeyValuePair(Of String, String) In dd
                                    Dim val_ As String = ""
                                    val_ = k.Value

                                    If val_ <> "" Then
                                        res.resName = "System"
                                        val_ = res.resStr(val_, clsResourceKeys.cellText)
                                    End If
                                    If val_ = "" Then val_ = k.Value
                                    list.Add(New KeyValuePair(Of String, String)(k.Key, val_))
                                Next
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            gridDrop.Font = New Font(gridDrop.Font.FontFamily, 10)
                            gridDrop.BorderStyle = BorderStyle.Fixed3D
                            gridDrop.Style.BackColor = Color.AliceBlue
                            gridDrop.DataMember = ""
                            ' The list is bound as KeyValuePair items, which gives gridDrop the
                            ' columns "Key" and "Value". Because ValueMember is "Key", choosing a
                            ' row writes the key, not the display text, into the cell.
                            gridDrop.DataSource = list
                            gridDrop.ValueMember = "Key"
                        Catch ex As Exception

                        End Try

                        Try
                            ' The rebind must come before the captions below, because the "Key"
                            ' and "Value" columns exist only after binding.
                            gridDrop.Rebind(False)
                        Catch ex As Exception

                        End Try
                        Try
                            res.resName = "System"
                            gridDrop.Columns("Key").Caption = res.resStr("Wert", clsResourceKeys.columnText)
                            gridDrop.DisplayColumns("Key").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Center
                            res.resName = "System"
                            gridDrop.Columns("Value").Caption = res.resStr("Bezeichnung", clsResourceKeys.columnText)
                        Catch ex As Exception

                        End Try
                        Try
                            For Each dc As C1DisplayColumn In gridDrop.DisplayColumns
                                dc.AutoSize()
                            Next
                        Catch ex As Exception

                        End Try
                        Try
                            Dim w As Integer = 0
                            ' The drop-down width is the sum of the auto-sized column widths plus
                            ' 6. For example, widths 60 and 140 give 206.
                            For Each dc As C1DisplayColumn In gridDrop.DisplayColumns
                                w += dc.Width
                            Next
                            gridDrop.RowHeight = 24
                            gridDrop.Width = w + 6
                        Catch ex As Exception
                        End Try
                    Else
                        ' A DBNull DropDown cell means this row has no list, so the button and
                        ' auto drop-down are turned off.
                        grid1.Splits(0).DisplayColumns(e.ColIndex).Button = False         'Button wird anzeigt, wenn ausgeführt
                        grid1.Splits(0).DisplayColumns(e.ColIndex).AutoDropDown = False   'Button wird anzeigt, wenn aktiv
                    End If
                End If

            Catch ex As Exception
                grid1.Splits(0).DisplayColumns(e.ColIndex).Button = False         'Button wird anzeigt, wenn ausgeführt
                grid1.Splits(0).DisplayColumns(e.ColIndex).AutoDropDown = False   'Button wird anzeigt, wenn aktiv
            End Try
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Runs after a cell edit ends. It turns off the column's drop-down button, clamps "Wert" the
    ''' same way as AfterColUpdate, then marks the active connection for update and calls
    ''' updateGrids for the stored row and edited column.
    ''' </summary>
    Private Sub grid1_AfterColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid1.AfterColEdit
        ' The Static busy flag keeps its value between calls. Any call that arrives while an
        ' earlier one is still running returns at once.
        Static busy As Boolean = False
        Dim autoEdit As Boolean = False

        Try
            If busy Then Return
        Catch ex As Exception
        End Try
        busy = True
        Dim zeile = gridEditRow

        Try
            ' Because autoEdit stays False, the button and auto drop-down turned on by
            ' BeforeColEdit are turned off again after every edit.
            grid1.Splits(0).DisplayColumns(e.ColIndex).Button = autoEdit         'Button wird anzeigt, wenn ausgeführt
            grid1.Splits(0).DisplayColumns(e.ColIndex).AutoDropDown = autoEdit   'Button wird anzeigt, wenn aktiv

            If e.Column.DataColumn.DataField = "Wert" Then
                Dim min As Double = 0.0
                Dim max As Double = 0.0
                Try
                    Dim tmp As String = grid1(zeile, "Min").ToString
                    If tmp <> "" Then
                        min = CDbl(tmp)
                        ' Same lower-bound clamp as in AfterColUpdate. A blank or non-numeric
                        ' bound skips that check.
                        If CDbl(grid1(zeile, "Wert").ToString) < min Then
                            grid1(zeile, "Wert") = min
                            res.resName = "System"
                            Dim msg As String = res.resStr("< Min Value ")
                            cLog.msgBoxComm(msg & grid1(zeile, "Bezeichnung").ToString)
                        End If
                    End If
                Catch ex As Exception

                End Try
                Try
                    Dim tmp As String = grid1(zeile, "Max").ToString
                    If tmp <> "" Then
                        max = CDbl(tmp)
                        ' Same upper-bound clamp, applied after the lower one.
                        If CDbl(grid1(zeile, "Wert").ToString) > max Then
                            grid1(zeile, "Wert") = max
                            res.resName = "System"
                            Dim msg As String = res.resStr("> Max Value ")
                            cLog.msgBoxComm(msg & grid1(zeile, "Bezeichnung").ToString)
                        End If
                    End If
                Catch ex As Exception
                    max = 0.0
                End Try
            End If
        Catch ex As Exception

        End Try
        Try

        Catch ex As Exception

        End Try
        Try
            ' flagUpdate is set before updateGrids runs. With no active connection, the edit is
            ' not passed on.
            If Not aktClsConn Is Nothing Then
                aktClsConn.flagUpdate = True
                updateGrids(gridEditRow, e.ColIndex, aktClsConn)
            End If
        Catch ex As Exception

        End Try
        ' busy is cleared only here. Every earlier step is inside its own Try, so the flag is
        ' reset on all paths.
        busy = False

    End Sub

    ''' <summary>
    ''' Sets the style of each cell as it is drawn. "Wert" cells are locked unless the user has the
    ''' rights in the row's LockedRights. For the SPSHand region, chosen columns are styled by
    ''' cHand.
    ''' </summary>
    Private Sub grid1_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles grid1.FetchCellStyle

        Try
            If e.Column.DataColumn.DataField = "Wert" Then
                Dim str As String = ""
                Try
                    str = grid1(e.Row, "LockedRights").ToString
                Catch ex As Exception
                    ' A missing or unreadable LockedRights counts as empty, and an empty value
                    ' leaves the cell editable.
                    str = ""
                End Try
                Try
                    Dim en As Boolean = True

                    If str <> "" Then
                        en = cUser.getEnabledAccess(str)
                    End If
                    e.CellStyle.Locked = Not en
                Catch ex As Exception
                    ' If the rights check throws, the cell is locked, so a failed check never
                    ' allows editing.
                    e.CellStyle.Locked = True
                End Try
            End If
        Catch ex As Exception
        End Try
        Try


            If Not aktClsConn Is Nothing Then
                If aktClsConn.region = clsConnBuilder.enumRegion.SPSHand Then

                    ' Each column index of the active connection gets its own cHand styling call.
                    ' A column matching more than one index gets each matching call.
                    If e.Col = aktClsConn.colPrimaryKey Then
                        cHand.setCellStyle(e)
                    End If
                    If e.Col = aktClsConn.colFunktion Then
                        cHand.setBorder(e)
                    End If
                    If e.Col = aktClsConn.colRastend Then
                        cHand.setRastend(e)
                    End If
                    If e.Col = aktClsConn.colInput Then
                        cHand.setInput(e)
                    End If
                End If
            End If
        Catch ex As Exception
            ' If styling fails, the cell's back color and background image are reset to their
            ' defaults.
            e.CellStyle.ResetBackColor()
            e.CellStyle.ResetBackgroundImage()
        End Try
    End Sub

    ''' <summary>
    ''' Shows the row's "Erklärung" text, looked up as a "System" cell text resource, as the tool
    ''' tip for any cell in that row.
    ''' </summary>
    Private Sub grid1_FetchCellTips(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellTipsEventArgs) Handles grid1.FetchCellTips
        Try
            Dim str As String = ""
            str = grid1(e.Row, "Erklärung").ToString
            If str <> "" Then
                res.resName = "System"
                str = res.resStr(str, clsResourceKeys.cellText)
            End If
            e.CellTip = str
        Catch ex As Exception
            ' A missing column or a lookup error gives an empty tip instead of an exception.
            e.CellTip = ""
        End Try
    End Sub

End Class
