' Manages the runtime-control designer's context-menu actions and update callbacks. It changes a
' control's stacking by moving its row within tCtrl, and it applies picture and border-colour
' updates to late-bound controls. It also loads, clears, copies or renames the form configuration
' file named by dbName. The insert, new, copy and rename handlers each write ds to dbName before
' any prompt, so the on-disk file holds the current layout before it is replaced or duplicated.
' The two stacking handlers take the control from the menu's source control, reach its row through
' the late-bound crow member, and then save and redraw after the move. Late binding on sender, obj
' and userHandle needs Option Strict Off.
Option Strict Off
Option Explicit On

Imports C1.Win.C1TrueDBGrid


Partial Friend Class clsHandleRuntimeControls
	
    '----------------------------------------------------------------------
    ' Send Control to Background
    '----------------------------------------------------------------------
	Private Sub mnuCtrlBackground_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCtrlBackground.Click
		Dim ctrl As System.Windows.Forms.Control
		Dim obj As Object
        Dim r As DataRow = Nothing
        Dim pos As Integer, posR As Integer, refID As Integer
		Dim hx As Long, hy As Long, hh As Long, hw As Long
		Dim flagHasNeighbour As Boolean
		Dim x0 As Long, y0 As Long
		Dim newR As DataRow
		
		Try
			' sender is the menu item; its parent strip's SourceControl is the control the menu
			' was opened on, and that control's crow member holds a row whose ID is looked up in
			' tCtrl.
			ctrl = sender.GetCurrentParent().sourcecontrol
			obj = ctrl
			r = obj.crow
			
			' A DBNull or non-numeric bound makes CLng throw, which ends in the Catch and moves
			' nothing.
			hx = CLng(r.Item("Xpos"))
			hy = CLng(r.Item("YPos"))
			hh = CLng(r.Item("Height"))
			hw = CLng(r.Item("Width"))
			newR = Nothing
			
			refID = CInt(r.Item("ID"))
			' Find the BaseForm Row
			flagHasNeighbour = False
			' Finds the table index of the row with the same ID and copies its values into a new
			' row, because RemoveAt below detaches the original. If no ID matches, pos ends at
			' Rows.Count, newR stays Nothing and RemoveAt throws into the Catch.
			For pos = 0 To tCtrl.Rows.Count - 1
				r = tCtrl.Rows(pos)
				' Wenn neighbour gefunden wurde, dann continue exit
				If Not flagHasNeighbour Then
                    If r.Item("ID") = refID Then
                        ' base found 
                        flagHasNeighbour = True
                        newR = tCtrl.NewRow
                        newR.ItemArray = r.ItemArray
                        Exit For
                    End If
                End If
            Next pos
			If flagHasNeighbour Then
				'Max.
				flagHasNeighbour = False
				' Scans the rows after the control for one with a corner past its bottom-right
				' corner; for non-negative sizes each test reduces to x0 > hx + hw and y0 > hy +
				' hh, e.g. hx=10, hw=20 needs x0 > 30.
				For posR = pos + 1 To tCtrl.Rows.Count - 1
					r = tCtrl.Rows(posR)
					' Wenn neighbour gefunden wurde, dann continue exit
					x0 = CLng(r.Item("Xpos"))
					y0 = CLng(r.Item("YPos"))
					' wenn oberer punkt zwischen ecke liegt start punkt
                    ' von oben rechts
                    If x0 > hx And x0 > (hx + hw) Then
                        If y0 > hy And y0 > (hy + hh) Then
                            flagHasNeighbour = True
                            Exit For
                        End If
                    End If
                    ' von oben links
                    x0 = CLng(r.Item("Xpos") + r.Item("Width"))
                    y0 = CLng(r.Item("YPos"))
                    If x0 > hx And x0 > (hx + hw) Then
                        If y0 > hy And y0 > (hy + hh) Then
                            flagHasNeighbour = True
                            Exit For
                        End If
                    End If
                    '  von unten rechts
                    x0 = CLng(r.Item("Xpos"))
                    y0 = CLng(r.Item("YPos") + r.Item("Height"))
                    If x0 > hx And x0 > (hx + hw) Then
                        If y0 > hy And y0 > (hy + hh) Then
                            flagHasNeighbour = True
                            Exit For
                        End If
                    End If
                    '  von unten links
                    x0 = CLng(r.Item("Xpos") + r.Item("Width"))
                    y0 = CLng(r.Item("YPos") + r.Item("Height"))
                    If x0 > hx And x0 > (hx + hw) Then
                        If y0 > hy And y0 > (hy + hh) Then
                            flagHasNeighbour = True
                            Exit For
                        End If
                    End If
                Next posR
            End If

            ' Kein oberer Kein unterer
            flagHasNeighbour = False
            ' The scan result is reset just above, so posR always becomes the last index and the
            ' row always goes to the end of the table.
            If Not flagHasNeighbour Then
                flagHasNeighbour = True
                posR = tCtrl.Rows.Count - 1
            End If
            ' After RemoveAt the table has one row fewer, so InsertAt at the old last index
            ' appends: with 5 rows and the control at index 1, it is removed and then inserted at
            ' index 4, the new end.
            If flagHasNeighbour Then
                ' Move all together up
                tCtrl.Rows.RemoveAt(pos)
                ' Insert Neighbour like Sendtoback
                tCtrl.Rows.InsertAt(newR, posR)
                ' The control is repointed to the copy because its old row no longer belongs to
                ' tCtrl.
                obj.crow = newR
                save()
                resizePic(picAnlage, panAnlage, True)
                ' SendToBack makes the on-screen z-order match the row now at the end of tCtrl.
                ctrl.SendToBack()
            End If
        Catch ex As Exception
            cForm.msgBoxComm(ex)
        End Try
	End Sub

	'----------------------------------------------------------------------
	' Bring Control ist Foreground
	'----------------------------------------------------------------------
	Private Sub mnuCtrlForeground_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCtrlForeground.Click
		Dim ctrl As System.Windows.Forms.Control
		Dim obj As Object
        Dim r As DataRow = Nothing
		Dim posR As Integer, pos As Integer, refID As Integer
		Dim hx As Long, hy As Long, hh As Long, hw As Long
		Dim flagHasNeighbour As Boolean
		Dim x0 As Long, y0 As Long
		Dim hh0 As Long, hw0 As Long
		Dim newR As DataRow
		
		Try
			' Same lookup and bounds as the background handler.
			ctrl = sender.GetCurrentParent().sourcecontrol
			obj = ctrl
			r = obj.crow
			
			hx = CLng(r.Item("Xpos"))
			hy = CLng(r.Item("YPos"))
			hh = CLng(r.Item("Height"))
			hw = CLng(r.Item("Width"))
			newR = Nothing
			
			refID = CInt(r.Item("ID"))
			' Find the BaseForm Row
			flagHasNeighbour = False
			For pos = 0 To tCtrl.Rows.Count - 1
				r = tCtrl.Rows(pos)
				' Wenn neighbour gefunden wurde, dann continue exit
				If Not flagHasNeighbour Then
                    If r.Item("ID") = refID Then
                        ' base found 
                        flagHasNeighbour = True
                        newR = tCtrl.NewRow
                        newR.ItemArray = r.ItemArray
                        Exit For
                    End If
                End If
            Next pos
			If flagHasNeighbour Then
				'Max.
				flagHasNeighbour = False
				' Scans earlier rows backwards. The first test asks whether the row's left edge
				' lies within the control's width and the control's top within the row's height.
				' The other three tests are identical and ask whether the row's top-left corner is
				' inside the control, e.g. a control at 10,10 sized 20x20 matches a row at 25,15.
				For posR = pos - 1 To 0 Step -1
					r = tCtrl.Rows(posR)
					' Wenn neighbour gefunden wurde, dann continue exit
					x0 = CLng(r.Item("Xpos"))
					y0 = CLng(r.Item("YPos"))
					hh0 = CLng(r.Item("Height"))
					hw0 = CLng(r.Item("Width"))
					' wenn oberer punkt zwischen ecke liegt start punkt
					' von oben rechts
                    If x0 >= hx And x0 <= (hx + hw) Then
                        If hy >= y0 And hy <= (y0 + hh0) Then
                            flagHasNeighbour = True
                            Exit For
                        End If
                    End If
                    ' von oben links
                    If x0 >= hx And x0 <= (hx + hw) Then
                        If y0 >= hy And y0 <= (hy + hh) Then
                            flagHasNeighbour = True
                            Exit For
                        End If
                    End If
                    '  von unten rechts
                    If x0 >= hx And x0 <= (hx + hw) Then
                        If y0 >= hy And y0 <= (hy + hh) Then
                            flagHasNeighbour = True
                            Exit For
                        End If
                    End If
                    '  von unten links
                    If x0 >= hx And x0 <= (hx + hw) Then
                        If y0 >= hy And y0 <= (hy + hh) Then
                            flagHasNeighbour = True
                            Exit For
                        End If
                    End If
                Next posR
            End If
			' Kein oberer Kein unterer
			flagHasNeighbour = False
			' As in the background handler the scan result is discarded: posR is always 0, so the
			' row goes first in tCtrl, pairing with BringToFront.
			If Not flagHasNeighbour Then
				flagHasNeighbour = True
				posR = 0
			End If
			If flagHasNeighbour Then
				' Move all together up
				tCtrl.Rows.RemoveAt(pos)
				' Insert Neighbour like Sendtoback
				tCtrl.Rows.InsertAt(newR, posR)
				' Repointed for the same reason as in the background handler.
				obj.crow = newR
                save()
                resizePic(picAnlage, panAnlage, True)
                ctrl.BringToFront()
            End If
        Catch ex As Exception
            cForm.msgBoxComm(ex)
        End Try
	End Sub

	''' <summary>
	''' Loads a picture file into userHandle's image. It always returns 0 and swallows any error, so
	''' a failed load leaves the old image in place.
	''' </summary>
	Private Function UpdatePictureCallBack(ByVal userHandle As Object, ByVal data As Object) As Integer
        Dim hr As Integer = 0

        Try
            Dim pic As String
            pic = CStr(data)
            ' A name without a colon is taken as relative to appPathPicture; one with a drive
            ' colon, e.g. C:\x.png, is used as given.
            If InStr(pic, ":") = 0 Then pic = appPathPicture & "\" & pic
            If pic <> "" Then
                If System.IO.File.Exists(pic) Then
                    ' The new image is assigned before the old one is disposed, so the control
                    ' never holds a disposed image; Image.FromFile keeps the file open while the
                    ' image lives.
                    Dim oldImg As Object = userHandle.image
                    userHandle.image = System.Drawing.Image.FromFile(pic)
                    If oldImg IsNot Nothing Then oldImg.Dispose()
                End If
            End If

        Catch ex As Exception
        End Try
        UpdatePictureCallBack = hr

    End Function

	''' <summary>
	''' Only Int32 data is applied; other types and 0 leave the border unchanged, and the return is
	''' always 0.
	''' </summary>
	Private Function UpdateBorderColor(ByVal userHandle As Object, ByVal data As Object) As Integer
        Dim hr As Integer = 0

        Try
            If data.GetType.ToString = "System.Int32" Then
                Dim w As Integer = 0
                w = CInt(data)
                If w <> 0 Then
                    ' 1 to 167 are cast straight to KnownColor and -1 means transparent; any other
                    ' value is a Win32 COLORREF in 0x00BBGGRR order, e.g. 255 gives red and
                    ' 16711680 gives blue.
                    If w >= 1 And w <= 167 Then
                        Dim c As System.Drawing.KnownColor
                        c = w
                        userHandle.BorderColor = System.Drawing.Color.FromKnownColor(c)
                    Else
                        If w = -1 Then
                            userHandle.BorderColor = System.Drawing.Color.Transparent
                        Else
                            userHandle.BorderColor = System.Drawing.ColorTranslator.FromWin32(w)
                        End If
                    End If
                End If
            Else
            End If
        Catch ex As Exception
        End Try
        UpdateBorderColor = hr
    End Function

	''' <summary>
	''' Replaces the current form's configuration file with a chosen .xcon file and reloads ds from
	''' it; only the base form may do this.
	''' </summary>
	Private Sub mnuInsertForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInsertForm.Click
		Dim frmN As String
		
        frmN = frmName
		Try
            If baseFormName <> frmName Then
                cForm.msgBoxComm("SubForm can't be handled!")
                Exit Sub
            End If
        Catch ex As Exception
        End Try
		 
		Try
			' A failed save is ignored and the handler continues to the dialog.
			ds.WriteXml(dbName)
		Catch ex As Exception
		End Try
		
		Try
			Dim myOpenFileDialog As OpenFileDialog = New OpenFileDialog()
			myOpenFileDialog.InitialDirectory = appPath & "\LangRes\Form\FormConstruction"
			myOpenFileDialog.Filter = "*.xcon|*.xcon"
			Dim myDialogResult As DialogResult
			myDialogResult = myOpenFileDialog.ShowDialog()
			If myDialogResult = DialogResult.OK Then
				' MsgBox returns a MsgBoxResult, which is compared with DialogResult.OK; both use
				' the value 1 for OK.
				myDialogResult = MsgBox("Insert existing Formname?" & vbCrLf & "Current Formname:" & frmName & " will be overwritten!", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
				If myDialogResult = DialogResult.OK Then
					' Choosing the file already in use, compared case-insensitively, skips the
					' copy and only reloads it.
					If dbName.ToUpper = myOpenFileDialog.FileName.ToUpper Then
                        If baseFormName <> frmName Then
                            ' Given the guard at the top, frmName equals baseFormName here unless
                            ' that check threw, so the False branch is the normal path.
                            loadDataSetSetting(ds, frmName, True)
                        Else
                            loadDataSetSetting(ds, frmName, False)
                        End If
                        Exit Sub
                    End If
                    ' File.Move throws if the target exists, so the delete must come before
                    ' the move.
                    System.IO.File.Copy(myOpenFileDialog.FileName, dbName & ".tmp", True)
                    System.IO.File.Delete(dbName)
					System.IO.File.Move(dbName & ".tmp", dbName)
					If baseFormName <> frmName Then
						 loadDataSetSetting(ds, frmName, True)
					Else
						loadDataSetSetting(ds, frmName, False)
					End If
				End If
			End If
		Catch ex As Exception
		End Try
	End Sub
	
    ''' <summary>
    ''' Clears the current configuration after saving and a confirmation: deletes the file at
    ''' dbName, calls getSettingsName for the current name and writes ds back to dbName. Unlike
    ''' insert, copy and rename, it has no sub-form guard.
    ''' </summary>
    Private Sub mnuNewForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewForm.Click
        Dim frmN As String

        frmN = frmName

        Try
            ds.WriteXml(dbName)
        Catch ex As Exception
        End Try

        Try
            Dim myDialogResult As MsgBoxResult
            myDialogResult = MsgBox("Delete current configuration? All data will be lost!", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
            If myDialogResult = MsgBoxResult.Ok Then
                If System.IO.File.Exists(dbName) Then
                    System.IO.File.Delete(dbName)
                End If
                getSettingsName(frmN, False)
                ds.WriteXml(dbName)
            End If
        Catch ex As Exception
        End Try

    End Sub
	
    ''' <summary>
    ''' Writes the current ds under a form name the user enters, then returns the naming to the
    ''' current form.
    ''' </summary>
    Private Sub mnuCopyForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyForm.Click

        Dim frmN As String
        Dim target As String
        Dim answ As MsgBoxResult
        frmN = frmName
        Try
            If baseFormName <> frmName Then
                cForm.msgBoxComm("SubForm can't be handled!")
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            ds.WriteXml(dbName)
        Catch ex As Exception
        End Try

        Try
            target = InputBox("Copy Formname " & frmName & "  To:")
            If target <> "" Then
                ' The existence check and overwrite prompt read dbName, so they rely on this call
                ' pointing it at the target's file; both the cancel and success paths call
                ' getSettingsName(frmN, False) again to return to the current form.
                getSettingsName(target, False)
                If System.IO.File.Exists(dbName) Then
                    answ = MsgBox("File " & dbName & " exist's! Overwrite ?", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
                    If answ <> MsgBoxResult.Ok Then
                        getSettingsName(frmN, False)
                        Exit Sub
                    End If
                End If
                ' Writes the same in-memory ds that was just saved under the current name, so both
                ' files match.
                ds.WriteXml(dbName)
                getSettingsName(frmN, False)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Saves ds under a new name and makes that name the base form name; only Form construct types
    ''' on the base form may be renamed.
    ''' </summary>
    Private Sub mnuRenameForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRenameForm.Click

        Dim frmN As String
        Dim target As String
        Dim answ As MsgBoxResult
        frmN = frmName
        If constType <> clsPanelConstruction.enumConstructType.Form Then
            cForm.msgBoxComm("Rename can't be handled!")
            Exit Sub
        End If

        Try
            If baseFormName <> frmName Then
                cForm.msgBoxComm("SubForm can't be handled!")
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Try
            ds.WriteXml(dbName)
        Catch ex As Exception
        End Try

        Try
            target = InputBox("Rename Formname " & frmName & " to:")
            If target <> "" Then
                ' As in copy, dbName is read for the target after this call. On success
                ' getSettingsName is not called with frmN again, only baseFormName changes, and
                ' the old name's file is not deleted here.
                getSettingsName(target, False)
                If System.IO.File.Exists(dbName) Then
                    answ = MsgBox("File " & dbName & " exist's! Overwrite ?", MsgBoxStyle.OkCancel Or MsgBoxStyle.SystemModal)
                    If answ <> MsgBoxResult.Ok Then
                        getSettingsName(frmN, False)
                        Exit Sub
                    End If
                End If
                ds.WriteXml(dbName)
                baseFormName = target
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Enum EdgeEnum As Integer
        None = 0
        Right = 1
        Left = 2
        Top = 3
        Bottom = 4
        TopLeft = 5
        TopRight = 6
        ButtonLeft = 7
        ButtonRight = 8
    End Enum

    Friend Delegate Sub ResetZoomFactorEventHandler()

End Class
