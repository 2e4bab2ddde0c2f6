' Handles the operations grid of the machining form. It filters the grid's rows, writes edited
' cells back to the Bearbeitungsdaten table, keeps formulas in step with edited cells, and shows
' the parameters and pictures for the selected row. Column filters become a RowFilter on
' gridViewTab, which always starts with the current profile id when one is set. An edit runs
' BeforeColEdit and BeforeColUpdate, which hold the old cell value in vBeforeColUpdateArgs.
' AfterColEdit then uses that value to rename or update formulas, saves through updateAccess and
' redraws with showDXF. Moving to a row calls refreshPara, which filters the parameter views by
' the row's ids and calls showNCPic to choose the pictures.
Imports C1.Win.C1TrueDBGrid
Imports ProjNetMain
Imports projNetSlide
Imports projNetProfil.modProfil

Partial Friend Class frmBearbeitungen
    Inherits System.Windows.Forms.Form

    Dim bRefreshGrid As Boolean = False
    Dim selParaChange As Boolean = False
    Public settingsChanged As Boolean = False
    Dim currentRow As Integer = -1
    ''' <summary>
    ''' Name of the profile being edited; it is handed to downlProfil and the formula calls, and
    ''' showNCPic uses it as a folder name for tool pictures.
    ''' </summary>
    Dim aktprofil As String = ""

    Dim isDXFInit As Boolean = False
    ''' <summary>
    ''' Row index for the next AfterColEdit; -1 means the grid's current row is used. A value of 0
    ''' or more replaces grid.Row once and is then reset to -1.
    ''' </summary>
    Dim updateIndx As Integer = -1

    Public Sub New()
        MyBase.New()
        '        This call is required by the Windows Form Designer.
        Me.InitializeComponent()
        ' refreshFrm runs only after InitializeComponent, so that the grids and menus it touches
        ' already exist.
        refreshFrm()

    End Sub

    Private Sub getFilter()
        Try
            Dim filter As String, mFilter As String
            Dim col As C1DataColumn

            ' Filtering is turned off in the grid itself, so rows are filtered only by the
            ' RowFilter that this method builds on gridViewTab.
            grid.AllowFilter = False

            filter = ""
            If idProfil <> "" Then
                filter = "IDProfilName=" & idProfil
            Else
                filter = ""
            End If

            ' With flagBearbFilter at 0, the column filter texts are ignored and only the profile
            ' part is applied. A failing filter is silently skipped here.
            If flagBearbFilter = 0 Then
                Try
                    gridViewTab.RowFilter = filter
                Catch ex As Exception

                End Try
                Exit Sub ''ohne Filter
            End If

            For Each col In grid.Columns
                mFilter = ""
                mFilter = col.FilterText
                mFilter = mFilter.Replace("'", "''")
                If mFilter <> "" Then
                    If filter <> "" Then filter = filter & " and "
                    ' Numeric text in a string column matches anywhere in the value, and other
                    ' text matches the start. For example, "5" in Wkz gives "[Wkz] Like '%5%'",
                    ' and "Nut" in Bezeichnung gives "Bezeichnung Like 'Nut%'". Both parts are
                    ' joined to "IDProfilName=12" with " and ".
                    If col.DataType.Name = "String" Then
                        If IsNumeric(mFilter) Then
                            filter = filter & "[" & col.DataField & "] Like '%" & mFilter & "%'"
                        Else
                            filter = filter & col.DataField & " Like '" & mFilter & "%'"
                        End If
                    Else
                        ' Non-string columns are converted to text so that the same starts-with
                        ' Like test can be used on numbers and dates.
                        filter = filter & "Convert(" & col.DataField & ", 'System.String') Like '" & mFilter & "%'"
                    End If
                End If
            Next
            ' Quotes in the filter text are doubled. If the expression is still invalid, RowFilter
            ' throws, the catch reports it and the previous filter stays.
            gridViewTab.RowFilter = filter
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try
    End Sub

    Private Sub grid_FilterChange(sender As Object, e As EventArgs) Handles grid.FilterChange
        Try
            ' getFilter reports its own errors through app.msgBoxComm, so nothing is added here.
            getFilter()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub grid_AfterColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles grid.AfterColEdit
        ' The static flag blocks re-entry while an edit is being processed, for example when the
        ' refresh or recalculation below moves the grid. Every later step is wrapped in its own
        ' Try, so the flag is cleared again at the end.
        Static v As Boolean
        Try
            If v Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        v = True

        Dim strObj As String
        Dim irgendwas As String, irgendwo As Integer

        Try

            irgendwo = grid.Row
            If updateIndx >= 0 Then
                irgendwo = updateIndx
                updateIndx = -1
            End If

            Dim wkz As String, bnr As String, bez As String
            ' The profile and parameter ids come from the grid's current row, while Wkz, BNr and
            ' Bezeichnung are read from row irgendwo. updateBearbTab sets grid.Row before reading
            ' the ids for this reason.
            strObj = grid.Columns("IDProfilname").Text
            irgendwas = grid.Columns("IDParameter").Text

            downlProfil = aktprofil
            Dim feldname As String = e.Column.DataColumn.DataField
            Dim csValue As String = Me.grid(irgendwo, e.ColIndex).ToString
            wkz = grid.Columns("Wkz").CellText(irgendwo)
            bnr = grid.Columns("BNr").CellText(irgendwo)
            bez = grid.Columns("Bezeichnung").CellText(irgendwo)
            Dim feldNameUCase As String = e.Column.DataColumn.DataField.ToUpper

            Try
                If flagStatusMsg > 0 Then
                    app.msgBoxComm("Update Bearb Row: " & irgendwo & "  Col: " & e.ColIndex, False, True)
                End If
            Catch
            End Try


            Try
                ' The connection is closed and reopened before the key lookup and the write, so
                ' that a connection left open by earlier work starts in a fresh state.
                If connProf.State = ConnectionState.Open Then connProf.Close()
                connProf.Open()
            Catch ex As Exception
                app.msgBoxComm(ex)
            End Try


            Try
                ' Looks up the edited row by profile, tool and operation number. The reader is
                ' closed before the same connection is used again.
                sql = "Select BNr from Bearbeitungsdaten where (IDProfilname=? and Wkz=? and BNr=?);"
                cTmp = New OleDb.OleDbCommand(sql, connProf)
                cTmp.Parameters.AddWithValue("@IDProfilname", strObj)
                cTmp.Parameters.AddWithValue("@Wkz", wkz)
                cTmp.Parameters.AddWithValue("@BNr", bnr)
                rTmp = cTmp.ExecuteReader
                If rTmp.HasRows Then
                    rTmp.Close()
                    Select Case feldNameUCase
                        Case "BEZEICHNUNG", "WKZ", "BNR"
                    End Select
                End If
                rTmp.Close()
            Catch ex As Exception
            End Try

            Try
                Dim pTemp As String = aktprofil
                If Not cFormel Is Nothing Then
                    ' When a key column changes, its old value from vBeforeColUpdateArgs is passed
                    ' as the old name and the current values as the new name. For example, Wkz
                    ' changed from 3 to 5 with BNr 10 renames the formula from (bez, 3, 10) to
                    ' (bez, 5, 10). Any other column goes to deleteFormel with the status
                    ' updateFormelAfterEdit. A non-numeric Wkz or BNr makes CLng throw, and the
                    ' formula step is then skipped.
                    Select Case feldNameUCase
                        Case "BEZEICHNUNG"
                            cFormel.renameFormel(aktprofil, vBeforeColUpdateArgs.OldValue.ToString, CLng(wkz), CLng(bnr), bez, CLng(wkz), CLng(bnr))
                        Case "WKZ"
                            cFormel.renameFormel(aktprofil, bez, CLng(vBeforeColUpdateArgs.OldValue.ToString), CLng(bnr), bez, CLng(wkz), CLng(bnr))
                        Case "BNR"
                            cFormel.renameFormel(aktprofil, bez, CLng(wkz), CLng(vBeforeColUpdateArgs.OldValue.ToString), bez, CLng(wkz), CLng(bnr))
                        Case Else
                            cFormel.deleteFormel(bez, CLng(wkz), CLng(bnr), feldname, pTemp, csValue, clsProfilFormeln.enumFormelDelStatus.updateFormelAfterEdit)
                    End Select

                End If
            Catch ex As Exception
            End Try

            Try
                ' For an edited key column, wkz or bnr is set back to its pre-edit value. The row
                ' is then written using profile id and parameter id as the key. If updateAccess
                ' reports a failure, the refresh menu item reloads the data.
                Select Case feldNameUCase
                    Case "WKZ"
                        wkz = CStr(vBeforeColUpdateArgs.OldValue)
                    Case "BNR"
                        bnr = CStr(vBeforeColUpdateArgs.OldValue)
                End Select
                If Not updateAccess(connProf, "Bearbeitungsdaten", "(IDProfilName=" & strObj & " and IDParameter=" & irgendwas & ")",
                                     feldname, csValue, "") Then mnuRefresh.PerformClick()
            Catch ex As Exception
            End Try

            Try
                ' Only Wkz, BNr and Bezeichnung edits recalculate the current operation; Exit Try
                ' skips calcCurrentBearb for all other columns.
                Select Case feldNameUCase
                    Case "WKZ", "BNR", "BEZEICHNUNG"
                    Case Else
                        Exit Try
                End Select
                calcCurrentBearb()
            Catch ex As Exception
            End Try


            Exit Try
        Catch ex As Exception

            Exit Try
        End Try

        Try
            ' The profile drawing is redrawn after every edit, including edits whose save step
            ' failed.
            showDXF()
        Catch ex As Exception
        End Try
        v = False
        Exit Sub
    End Sub
    Private Sub grid_BeforeColEdit(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColEditEventArgs) Handles grid.BeforeColEdit
        Try
            ' Stores the cell value at edit start into the args object held from the previous
            ' update. If none is held yet, the assignment throws and is ignored. BeforeColUpdate
            ' then replaces the whole object with the grid's args for this update.
            vBeforeColUpdateArgs.OldValue = Me.grid(grid.Row, e.ColIndex)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub grid_BeforeColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles grid.BeforeColUpdate
        Try
            vBeforeColUpdateArgs = e

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes one cell back in the same way as AfterColEdit does for non-key columns: it updates
    ''' formulas through deleteFormel and saves with updateAccess. It does not rename formulas,
    ''' recalculate or redraw.
    ''' </summary>
    Private Sub updateBearbTab(row As Integer, col As Integer)

        Try
            If flagStatusMsg > 0 Then
                app.msgBoxComm("UpdateBearbTab Row: " & row & "  Col: " & col, False, True)
            End If
        Catch
        End Try

        Try
            ' The grid cursor is moved first, because the id columns below are read through Text,
            ' which refers to the current row.
            grid.Row = row : grid.Col = col

            Dim wkz As String, bnr As String, bez As String
            Dim strObj As String
            Dim irgendwas As String

            strObj = grid.Columns("IDProfilname").Text
            irgendwas = grid.Columns("IDParameter").Text

            downlProfil = aktprofil
            Dim feldname As String = grid.Columns(col).DataField
            Dim csValue As String = Me.grid(row, col).ToString
            wkz = grid.Columns("Wkz").CellText(row)
            bnr = grid.Columns("BNr").CellText(row)


            Try
                bez = grid.Columns("Bezeichnung").CellText(row)

                Dim pTemp As String = aktprofil
                If Not cFormel Is Nothing Then cFormel.deleteFormel(bez, CLng(wkz), CLng(bnr), feldname, pTemp, csValue, clsProfilFormeln.enumFormelDelStatus.updateFormelAfterEdit)
            Catch ex As Exception
            End Try


            If Not updateAccess(connProf, "Bearbeitungsdaten", "(IDProfilName=" & strObj & " and IDParameter=" & irgendwas & ")",
                                 feldname, csValue, "") Then mnuRefresh.PerformClick()
            Exit Try

        Catch ex As Exception

            Exit Try
        End Try

        Exit Sub


    End Sub

    ''' <summary>
    ''' A value the grid can't store is reported, the edit dropped and the stored row shown again (as
    ''' ProjNetMain's clsGridRes does for its grids).
    ''' </summary>
    Private Sub grid_Error(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ErrorEventArgs) Handles grid.Error, gridKopf.Error, gridPara.Error
        Try
            app.msgBoxComm(e.Exception, "Grid Error :" & e.Exception.Message)
        Catch ex As Exception
        End Try
        Try
            ' Editing is ended before RefetchRow, so that the reloaded row is not overwritten by
            ' the rejected value that is still in the editor. sender is late-bound, so these calls
            ' go to whichever of the three grids raised the error.
            sender.EditActive = False
            sender.RefetchRow()
            e.Handled = True
            e.Continue = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub grid_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles grid.RowColChange
        Try
            ' Row changes are ignored while the grid is hidden, so loading data into a hidden form
            ' does not refresh parameters or pictures.
            If Not grid.Visible Then Exit Sub
            refreshPara(grid.Row)
        Catch ex As Exception
        End Try
    End Sub

    Sub refreshPara(Optional row As Integer = -1)
        ' The static flag stops nested calls, for example when showNCPic or the filter changes
        ' trigger grid events. Each step has its own Try, so the flag is always cleared.
        Static v As Boolean
        If v Then Exit Sub
        v = True


        Dim pTxtBez As String = ""
        Try
            If row = -1 Then row = grid.Row
            ' The parameter view is created on first use and kept, sorted by parameter name.
            If gridViewPara Is Nothing Then
                gridViewPara = dsProfPara.Tables(qProfPara).DefaultView
                gridViewPara.Sort = "IDParameterName"
            End If
        Catch
        End Try

        Try
            idParameter = ""
            idParameter = grid.Columns("IDParameter").CellText(row)

            ' A row without a parameter id filters on -1 and sets idParameter to "-1". This keeps
            ' the later CInt(idParameter) from failing on an empty string.
            If idParameter = "" Then
                gridViewPara.RowFilter = "IDParameter=-1"
                idParameter = "-1"
            Else
                gridViewPara.RowFilter = "IDParameter=" & idParameter
            End If

        Catch
        End Try
        Try
            idBearbeitung = "" : idBearbeitung = grid.Columns("IDBearbeitung").CellText(row)
            If idBearbeitung = "" Then
                dvStdPara.RowFilter = "IDBearbeitung=-1"
            Else
                dvStdPara.RowFilter = "IDBearbeitung=" & idBearbeitung
            End If
        Catch

        End Try
        Try
            If resGPara Is Nothing Then
                pTxtBez = "Parameter"
            Else
                pTxtBez = resGPara.GetCaptionText("Parameter")
            End If
        Catch ex As Exception
            pTxtBez = "Parameter"
        End Try

        Try
            ' The caption compares the parameter count with the standard-parameter count. With 5
            ' and 3 the selector turns yellow and shows "5 Parameter   (3 Std-P.)". When the
            ' counts are equal, the colour is reset and only the count is shown. With 2 and 4 it
            ' turns red and reports the missing parameters.
            If gridViewPara.Count > dvStdPara.Count Then
                gridPara.RecordSelectorStyle.BackColor = Color.Yellow
                gridPara.Caption = gridViewPara.Count & " " & pTxtBez & "   (" & dvStdPara.Count & " " & app.resStr("Std-P.") & ")"
            Else
                If gridViewPara.Count = dvStdPara.Count Then
                    gridPara.RecordSelectorStyle.ResetBackColor()
                    gridPara.Caption = gridViewPara.Count & " " & pTxtBez
                Else
                    gridPara.RecordSelectorStyle.BackColor = Color.Red
                    gridPara.Caption = app.resStr("Parameter missing!") & "   " & gridViewPara.Count & " " & pTxtBez & "  from " & dvStdPara.Count & " " & app.resStr("Std-Parameter found")
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            showNCPic(CInt(idParameter), row)
        Catch
        End Try
        v = False
    End Sub

    Private Sub mnuProfilliste_Click(sender As Object, e As EventArgs) Handles mnuProfilliste.Click
        Try
            ' editDone runs before the profile list is shown and this form is hidden.
            editDone()
            fProfListe.showListe()
            Me.Hide()
        Catch

        End Try
    End Sub

    Sub showNCPic(idPara As Integer, row As Integer)
        Dim Pic As String, fnam As String, fnam1 As String, pfad As String, fundPfad As String
        Dim wkz As Integer = 0, bnr As Integer = 0, bez As String = "", upr As String = ""
        Try
            If cDirData Is Nothing Then Exit Sub
        Catch ex As Exception
        End Try

        Try
            ' Wkz and BNr must convert to integers. If any read fails, both picture controls are
            ' cleared and nothing else is shown.
            wkz = CInt(grid.Columns("Wkz").CellText(row))
            bnr = CInt(grid.Columns("BNr").CellText(row))
            bez = grid.Columns("Bezeichnung").CellText(row)
            upr = grid.Columns("UPR").CellText(row)
        Catch ex As Exception
            Try

                CtrlNetSlideBearb.FileName = "" : CtrlNetSlideNC.FileName = ""
                Exit Sub
            Catch ex2 As Exception
            End Try
            Exit Sub
        End Try

        Pic = ""
        Try
            pfad = ""
            ' The tool picture is looked for only when both numbers are positive. In mode 1 the
            ' name is toolchar plus Wkz in three digits and BNr in four: Wkz 7 and BNr 12 give
            ' toolchar & "0070012" in the current profile's folder. Mode 3 uses Wkz, and every
            ' other mode uses BNr, in the shared WkzBearb folder.
            If flagToolPic > 0 Then
                If wkz > 0 And bnr > 0 Then
                    Select Case flagToolPic
                        Case 1
                            pfad = appPath & "\Bilder\Profile\" & aktprofil
                            fnam = toolchar & Format(wkz, "000") & Format(bnr, "0000")
                            fnam1 = pfad & "\" & fnam
                        Case 2
                            pfad = appPath & "\Bilder\Profile\WkzBearb"
                            fnam = toolchar & bnr
                            fnam1 = pfad & "\" & fnam
                        Case 3
                            pfad = appPath & "\Bilder\Profile\WkzBearb"
                            fnam = toolchar & wkz
                            fnam1 = pfad & "\" & fnam
                        Case Else
                            pfad = appPath & "\Bilder\Profile\WkzBearb"
                            fnam = toolchar & bnr
                            fnam1 = pfad & "\" & fnam
                    End Select
                    ' cDirData.find returns the found path; an empty result is treated as not
                    ' found throughout this method.
                    Pic = cDirData.find(fnam1)
                End If
            End If
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

        Dim PicNC As String = ""
        Try
            If flagNCPic > 0 Then
                ' Mode 1 searches by Bezeichnung and tries the parameter-specific file first. With
                ' bez "Nut" and idPara 40 it tries "Nut-40" and then "Nut", each with profilExt.
                ' Every other mode searches by UPR. From mode 3 up, a UPR miss jumps back to the
                ' Bezeichnung search.
                Select Case flagNCPic
                    Case 1 ''Bezeichnungen 
NCBezeichnung:
                        Err.Clear()
                        If Len(bez) > 0 Then
                            If Err.Number = 0 Then
                                pfad = appPath & "\Bilder\Profile\NC-Bearbeitungen"
                                fnam1 = pfad & "\" & bez
                                If idPara <> 0 Then
                                    fnam1 = pfad & "\" & bez & "-" & idPara & profilExt
                                    fundPfad = cDirData.find(fnam1)
                                    If fundPfad <> "" Then
                                        PicNC = fundPfad
                                    Else
                                        fnam1 = pfad & "\" & bez & profilExt
                                        fundPfad = cDirData.find(fnam1)
                                        If fundPfad <> "" Then PicNC = fundPfad
                                    End If
                                Else
                                    fnam1 = pfad & "\" & bez & profilExt
                                    fundPfad = cDirData.find(fnam1)
                                    If fundPfad <> "" Then PicNC = fundPfad
                                End If
                            End If
                        End If
                    Case Else
                        Err.Clear()
                        If Len(upr) > 0 Then
                            If Err.Number = 0 Then
                                pfad = appPath & "\Bilder\Profile\NC-Bearbeitungen"
                                fnam1 = pfad & "\" & upr & profilExt
                                fundPfad = cDirData.find(fnam1)
                                If fundPfad <> "" Then
                                    PicNC = fundPfad
                                Else
                                    If flagNCPic >= 3 Then GoTo NCBezeichnung
                                End If
                            End If
                        End If
                End Select
            End If
        Catch
        End Try

        Try
            ' From mode 4 up, the operation control shows the tool picture, or the NC picture when
            ' there is no tool picture; the NC control then stays empty. Below mode 4, each
            ' picture goes to its own control.
            If flagNCPic >= 4 Then
                If Pic = "" Then
                    CtrlNetSlideBearb.FileName = PicNC
                    CtrlNetSlideNC.FileName = ""
                Else
                    CtrlNetSlideBearb.FileName = Pic
                    CtrlNetSlideNC.FileName = PicNC
                End If
            Else
                CtrlNetSlideNC.FileName = PicNC
                CtrlNetSlideBearb.FileName = Pic
            End If
        Catch ex As Exception
            app.msgBoxComm(ex)
        End Try

        Try
            showDXF()
        Catch
        End Try

        Try
            ' The current picture is the NC picture if one was found, otherwise the tool picture,
            ' otherwise the profile picture.
            aktPic = aktProfPic
            If Pic <> "" Then aktPic = Pic
            If PicNC <> "" Then aktPic = PicNC
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A new parameter row is drawn into the profile picture: showDXF takes the parameter of the
    ''' current gridPara row while that grid has focus.
    ''' </summary>
    Private Sub gridPara_RowColChange(sender As Object, e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles gridPara.RowColChange
        Try
            If Not gridPara.Visible Then Exit Sub
            showDXF()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears the filter text of every operation column and applies the remaining profile filter.
    ''' </summary>
    Private Sub mnuLoescheFilter_Click(sender As Object, e As EventArgs) Handles mnuLoescheFilter.Click, mnuPopUpBearbDelFilter.Click
        Try
            For Each col As C1DataColumn In grid.Columns
                col.FilterText = ""
            Next
            getFilter()
            ' The grid is repainted, so the cleared filter cells appear empty.
            grid.Refresh()
        Catch ex As Exception
        End Try
    End Sub

End Class
